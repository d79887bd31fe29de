' Stand-in for ArcObjects' Framework, ArcMapUI and add-in libraries and for the ADF base classes
' (ArcGIS is not on this machine). The ArcMap stand-in in stubs/ArcMap implements the interfaces.
Imports System.Drawing
Imports Microsoft.Win32
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Framework

Namespace ESRI.ArcGIS.Framework

    Public Interface IDocument
    End Interface

    Public Interface IApplication
        ReadOnly Property Document As IDocument
    End Interface

    Public Interface IDockableWindowManager
    End Interface

End Namespace

Namespace ESRI.ArcGIS.ArcMapUI

    Public Interface IMxApplication
    End Interface

    Public Interface IMxDocument
        Inherits IDocument
        ReadOnly Property FocusMap As IMap
    End Interface

    Public Interface IDocumentEvents_Event
    End Interface

End Namespace

Namespace ESRI.ArcGIS.ADF.BaseClasses

    ''' <summary>A command that the host shows as a button: its caption and whether it is enabled.</summary>
    Public MustInherit Class BaseCommand
        Protected m_category, m_caption, m_message, m_toolTip, m_name As String
        Protected m_bitmap As Bitmap
        Protected m_enabled As Boolean = True

        Public ReadOnly Property Caption As String
            Get
                Return m_caption
            End Get
        End Property

        Public ReadOnly Property Enabled As Boolean
            Get
                Return m_enabled
            End Get
        End Property

        Public MustOverride Sub OnCreate(ByVal hook As Object)

        Public Overridable Sub OnClick()
        End Sub
    End Class

End Namespace

Namespace ESRI.ArcGIS.ADF.CATIDs

    ''' <summary>
    ''' ArcMap's command category: a class key in the registry marked as implementing it (under Mono
    ''' the registry is kept in files).
    ''' </summary>
    Public NotInheritable Class MxCommands
        Public Const CATID As String = "{B18B6CEC-B085-4209-88A3-C86C22F2ADE6}"

        Public Shared Sub Register(ByVal regKey As String)
            Registry.SetValue(regKey & "\Implemented Categories\" & CATID, "", "")
        End Sub

        Public Shared Sub Unregister(ByVal regKey As String)
            Using pClass As RegistryKey = Registry.ClassesRoot.OpenSubKey(regKey.Substring(regKey.IndexOf("\"c) + 1), True)
                pClass?.DeleteSubKeyTree("Implemented Categories\" & CATID, False)
            End Using
        End Sub
    End Class

End Namespace

Namespace ESRI.ArcGIS.Desktop.AddIns

    <AttributeUsage(AttributeTargets.Class)>
    Public NotInheritable Class StartupObjectAttribute
        Inherits Attribute
    End Class

    ''' <summary>The host calls Initialize with its application when it loads the add-in, and Shutdown on exit.</summary>
    Public MustInherit Class AddInEntryPoint
        Protected MustOverride Function Initialize(ByVal hook As Object) As Boolean
        Protected MustOverride Sub Shutdown()
    End Class

    Public MustInherit Class Button
        Protected Overridable Sub OnClick()
        End Sub
        Protected Overridable Sub OnUpdate()
        End Sub
    End Class

End Namespace
