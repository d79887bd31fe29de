' Stand-in for ArcObjects' Carto library (ArcGIS is not on this machine): the layer and map
' interfaces, and the GPS feed, which reads NMEA 0183 sentences from the port named COM & CommPort
' in the working folder as a file (Mono's SerialPort can't open the receiver stand-in's
' pseudo-terminal).
Imports System.Globalization
Imports System.Runtime.InteropServices
Imports System.Threading
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Geometry

Namespace ESRI.ArcGIS.Carto

    Public Interface ILayer
        ReadOnly Property AreaOfInterest As IEnvelope
        Property Cached As Boolean
        Sub Draw(ByVal DrawPhase As esriDrawPhase, ByVal Display As IDisplay, ByVal TrackCancel As ITrackCancel)
        Property MaximumScale As Double
        Property MinimumScale As Double
        Property Name As String
        Property ShowTips As Boolean
        WriteOnly Property SpatialReference As ISpatialReference
        ReadOnly Property SupportedDrawPhases As Integer
        ReadOnly Property TipText(ByVal x As Double, ByVal y As Double, ByVal Tolerance As Double) As String
        ReadOnly Property Valid As Boolean
        Property Visible As Boolean
        ReadOnly Property ID As UID
    End Interface

    Public Interface IEnumLayer
        Sub Reset()
        Function [Next]() As ILayer
    End Interface

    ''' <summary>ComImport, so that C# reads the parameterized Layers as an indexer.</summary>
    <ComImport(), Guid("d6e85442-9ae0-41a6-a0d0-1ffd2eab0794")>
    Public Interface IMap
        ReadOnly Property Layers(ByVal uid As UID, ByVal recursive As Boolean) As IEnumLayer
        Sub AddLayer(ByVal Layer As ILayer)
    End Interface

    Public Enum esriGpsConnectionStatus
        esriGpsConnectionStatusNotConnected
        esriGpsConnectionStatusConnected
        esriGpsConnectionStatusUnstableConnection
    End Enum

    Public Enum esriGpsParity
        esriGpsParityNone
    End Enum

    Public Enum esriGpsStopBits
        esriGpsStopBitsOne
    End Enum

    Public Structure esriGpsPositionInfo
        Public latitude As Double
        Public longitude As Double
        Public hours As Short
        Public minutes As Short
        Public seconds As Short
        Public pos2dValid As Boolean
        Public satellitesInUse As Integer
    End Structure

    Public Structure esriGpsDOPInfo
        Public pdop As Double
    End Structure

    Public Interface IGpsConnection
        Property CommPort As Short
        Property BaudRate As Integer
        Property DataBits As Integer
        Property Parity As esriGpsParity
        Property StopBits As esriGpsStopBits
    End Interface

    Public Interface IGpsFeed
        ReadOnly Property Connection As IGpsConnection
        ReadOnly Property TestStatus As esriGpsConnectionStatus
    End Interface

    Public Interface IRealTimeFeed
        Sub Start()
        Sub [Stop]()
        ReadOnly Property CurrentPosition As esriGpsPositionInfo
        ReadOnly Property CurrentDopInfo As esriGpsDOPInfo
        ReadOnly Property CurrentSatelliteCount As Integer
    End Interface

    Public Interface IRealTimeFeedManager
        ReadOnly Property GpsFeed As IGpsFeed
    End Interface

    Public Class RealTimeFeedManagerClass
        Implements IRealTimeFeedManager
        Public ReadOnly Property GpsFeed As IGpsFeed = New GpsFeed() Implements IRealTimeFeedManager.GpsFeed
    End Class

    ''' <summary>
    ''' The feed is its own connection. GGA gives time, position, fix and satellites in use and ends a
    ''' fix; GSA gives PDOP; GSV gives satellites in view. A sentence whose checksum fails is skipped.
    ''' </summary>
    Public Class GpsFeed
        Implements IGpsFeed, IRealTimeFeed, IGpsConnection

        Public Event PositionUpdated(ByRef position As esriGpsPositionInfo, ByVal estimate As Boolean)

        Private Const TestWait As Integer = 2500
        Private m_pPort As StreamReader
        Private m_pContext As SynchronizationContext
        Private m_Position As esriGpsPositionInfo
        Private m_Dop As esriGpsDOPInfo
        Private m_iSatsInView As Integer
        Private m_bHasFix, m_bFailed As Boolean

        Public Property CommPort As Short Implements IGpsConnection.CommPort
        ''' <summary>
        ''' Baud rate, data bits, parity and stop bits are stored here but never read, since the
        ''' port is read as a file, whereas ArcObjects applies them to the serial connection.
        ''' </summary>
        Public Property BaudRate As Integer Implements IGpsConnection.BaudRate
        Public Property DataBits As Integer Implements IGpsConnection.DataBits
        Public Property Parity As esriGpsParity Implements IGpsConnection.Parity
        Public Property StopBits As esriGpsStopBits Implements IGpsConnection.StopBits

        Public ReadOnly Property Connection As IGpsConnection Implements IGpsFeed.Connection
            Get
                Return Me
            End Get
        End Property

        <DllImport("libc")>
        Private Shared Function tcflush(ByVal fd As Integer, ByVal queue As Integer) As Integer
        End Function

        ''' <summary>
        ''' A port that isn't there throws, as a missing COM port does. Input that came before the port
        ''' was opened is dropped (TCIFLUSH), as a serial driver does on open.
        ''' </summary>
        Private Function OpenPort() As StreamReader
            Dim pPort As New FileStream("COM" & CommPort, FileMode.Open, FileAccess.Read)
            tcflush(CInt(pPort.SafeFileHandle.DangerousGetHandle()), 0)
            Return New StreamReader(pPort, Text.Encoding.ASCII)
        End Function

        ''' <summary>
        ''' Connected when a good sentence arrives within the wait, unstable when only sentences with
        ''' bad checksums arrive, not connected when nothing arrives.
        ''' </summary>
        Public ReadOnly Property TestStatus As esriGpsConnectionStatus Implements IGpsFeed.TestStatus
            Get
                Dim pPort As StreamReader = OpenPort()
                Dim status As esriGpsConnectionStatus = esriGpsConnectionStatus.esriGpsConnectionStatusNotConnected
                Dim pListener As New Thread(
                    Sub()
                        Try
                            Dim sLine As String = pPort.ReadLine()
                            While sLine IsNot Nothing
                                If IsValidSentence(sLine) Then
                                    status = esriGpsConnectionStatus.esriGpsConnectionStatusConnected
                                    Exit While
                                End If
                                status = esriGpsConnectionStatus.esriGpsConnectionStatusUnstableConnection
                                sLine = pPort.ReadLine()
                            End While
                        Catch ex As Exception
                        End Try
                    End Sub) With {.IsBackground = True}
                pListener.Start()
                pListener.Join(TestWait)
                pPort.Dispose()
                Return status
            End Get
        End Property

        ''' <summary>Position updates are raised on the thread that called Start.</summary>
        Public Sub Start() Implements IRealTimeFeed.Start
            m_pPort = OpenPort()
            m_pContext = SynchronizationContext.Current
            Dim pReader As New Thread(AddressOf ReadPort) With {.IsBackground = True}
            pReader.Start(m_pPort)
        End Sub

        Public Sub [Stop]() Implements IRealTimeFeed.Stop
            Dim pPort As StreamReader = m_pPort
            m_pPort = Nothing
            pPort?.Dispose()
        End Sub

        Private Sub ReadPort(ByVal state As Object)
            Dim pPort As StreamReader = CType(state, StreamReader)
            Try
                Dim sLine As String = pPort.ReadLine()
                While sLine IsNot Nothing AndAlso pPort Is m_pPort
                    If ReadSentence(sLine) Then RaiseUpdate()
                    sLine = pPort.ReadLine()
                End While
            Catch ex As Exception
            End Try
            If pPort Is m_pPort Then
                ' The port can't be read any longer: the last update tells the reader so.
                m_bFailed = True
                RaiseUpdate()
            End If
        End Sub

        Private Sub RaiseUpdate()
            Dim pRaise As SendOrPostCallback =
                Sub(state)
                    If m_pPort Is Nothing Then Return
                    Dim position As esriGpsPositionInfo = m_Position
                    RaiseEvent PositionUpdated(position, False)
                End Sub
            If m_pContext Is Nothing Then pRaise(Nothing) Else m_pContext.Post(pRaise, Nothing)
        End Sub

        Private Shared Function IsValidSentence(ByVal sLine As String) As Boolean
            Dim iStar As Integer = sLine.LastIndexOf("*"c)
            If Not sLine.StartsWith("$") OrElse iStar < 0 OrElse iStar + 3 > sLine.Length Then Return False
            Dim iSum As Integer = 0
            For Each c As Char In sLine.Substring(1, iStar - 1)
                iSum = iSum Xor AscW(c)
            Next
            Return String.Equals(iSum.ToString("X2"), sLine.Substring(iStar + 1, 2), StringComparison.OrdinalIgnoreCase)
        End Function

        ''' <summary>Reads one sentence into the latest fix; True when it was a GGA.</summary>
        Private Function ReadSentence(ByVal sLine As String) As Boolean
            If Not IsValidSentence(sLine) Then Return False
            Dim f() As String = sLine.Substring(1, sLine.LastIndexOf("*"c) - 1).Split(","c)
            SyncLock Me
                Select Case f(0).Substring(2)
                    Case "GGA"
                        m_Position.hours = CShort(f(1).Substring(0, 2))
                        m_Position.minutes = CShort(f(1).Substring(2, 2))
                        m_Position.seconds = CShort(f(1).Substring(4, 2))
                        m_Position.latitude = Degrees(f(2), f(3) = "S")
                        m_Position.longitude = Degrees(f(4), f(5) = "W")
                        m_Position.pos2dValid = f(6) <> "" AndAlso f(6) <> "0"
                        m_Position.satellitesInUse = CInt(Number(f(7)))
                        m_bHasFix = True
                        Return True
                    Case "GSA"
                        m_Dop.pdop = Number(f(15))
                    Case "GSV"
                        m_iSatsInView = CInt(Number(f(3)))
                End Select
            End SyncLock
            Return False
        End Function

        Private Shared Function Number(ByVal sField As String) As Double
            If sField = "" Then Return 0
            Return Double.Parse(sField, CultureInfo.InvariantCulture)
        End Function

        ''' <summary>NMEA writes ddmm.mmmm (dddmm.mmmm for longitude).</summary>
        Private Shared Function Degrees(ByVal sField As String, ByVal bNegative As Boolean) As Double
            Dim dValue As Double = Number(sField)
            Dim dDegrees As Double = Math.Floor(dValue / 100) + (dValue Mod 100) / 60
            Return If(bNegative, -dDegrees, dDegrees)
        End Function

        ''' <summary>Throws while there is no fix, or once the port can't be read.</summary>
        Private Sub CheckReadable()
            If m_bFailed OrElse Not m_bHasFix Then Throw New IOException("No GPS data on COM" & CommPort)
        End Sub

        Public ReadOnly Property CurrentPosition As esriGpsPositionInfo Implements IRealTimeFeed.CurrentPosition
            Get
                CheckReadable()
                SyncLock Me
                    Return m_Position
                End SyncLock
            End Get
        End Property

        Public ReadOnly Property CurrentDopInfo As esriGpsDOPInfo Implements IRealTimeFeed.CurrentDopInfo
            Get
                CheckReadable()
                Return m_Dop
            End Get
        End Property

        Public ReadOnly Property CurrentSatelliteCount As Integer Implements IRealTimeFeed.CurrentSatelliteCount
            Get
                CheckReadable()
                Return m_iSatsInView
            End Get
        End Property
    End Class

End Namespace
