' Stand-in for My.Computer.Ports.SerialPortNames off Windows, compiled into GPSLayer there alone.
' Mono names serial ports /dev/ttyS0 and so on, which the controller form's COMn parsing can't read,
' so this lists the COMn entries of the working folder, where the GPS receiver stand-in links its port.
Imports System.Collections.ObjectModel
Imports System.IO
Imports System.Linq
Imports System.Text.RegularExpressions

Namespace My

    Partial Friend Class MyComputer
        Public Shadows ReadOnly Property Ports As New WorkingFolderPorts
    End Class

    Friend Class WorkingFolderPorts
        Public ReadOnly Property SerialPortNames As ReadOnlyCollection(Of String)
            Get
                Return Array.AsReadOnly((From sEntry In Directory.GetFileSystemEntries(".")
                                         Let sName = Path.GetFileName(sEntry)
                                         Where Regex.IsMatch(sName, "^COM\d+$")
                                         Order By CInt(sName.Substring(3))
                                         Select sName).ToArray())
            End Get
        End Property
    End Class

End Namespace
