Imports System.Reflection
Imports System.Threading
Imports ArcMap
Imports ESRI.ArcGIS.Geometry

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Starts the program as the ArcMap stand-in joins it, in a working folder of its own, with the GPS
''' receiver stand-in on its ports, and answers the windows that it opens.
''' </summary>
Public MustInherit Class Harness
    Implements IDisposable

    Protected ReadOnly Output As New StringWriter()
    Private ReadOnly m_pReceivers As New List(Of Process)

    Protected Sub New()
        Environment.CurrentDirectory = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "gps-" & Guid.NewGuid().ToString("N"))).FullName
        GPSLayer.My.MySettings.Default.MarkerSymbol = ""
        Console.SetOut(Output)
    End Sub

    ''' <summary>The ArcMap stand-in's window over the given bounds.</summary>
    Protected Shared Function NewArcMap(ByVal xmin As Double, ByVal ymin As Double, ByVal xmax As Double, ByVal ymax As Double) As MainWindow
        Dim pBounds As New Envelope()
        pBounds.PutCoords(xmin, ymin, xmax, ymax)
        Return New MainWindow(pBounds)
    End Function

    ''' <summary>Clicks the toolbar button with that caption.</summary>
    Protected Shared Sub Click(ByVal pWindow As MainWindow, ByVal sCaption As String)
        pWindow.ToolBar.Items.Cast(Of ToolStripItem)().Single(Function(i) i.Text = sCaption).PerformClick()
    End Sub

    ''' <summary>Adds the GPS layer by the command and ticks it: its controller window opens.</summary>
    Protected Shared Function ShowGPSLayer(ByVal pWindow As MainWindow) As GPSLayer.GPSControllerForm
        Click(pWindow, "Add GPS Layer")
        pWindow.Contents.SetItemChecked(0, True)
        WaitFor(Function() False, 0.2)
        Return Application.OpenForms.OfType(Of GPSLayer.GPSControllerForm)().Single()
    End Function

    ''' <summary>Starts the receiver stand-in on sPort, sending these fixes as its track.</summary>
    Protected Sub StartReceiver(ByVal sPort As String, ByVal ParamArray fixes As String()())
        File.WriteAllLines(sPort & ".nmea", fixes.SelectMany(Function(f) f).Select(AddressOf Sentence))
        Dim sReceiver As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "gps-receiver")
        m_pReceivers.Add(Process.Start(New ProcessStartInfo("bash", sReceiver & " " & sPort & " " & sPort & ".nmea") With {.UseShellExecute = False}))
        Assert.True(WaitFor(Function() File.Exists(sPort)))
    End Sub

    ''' <summary>A fix: GSA (PDOP 1.8), GSV (9 satellites in view), then GGA with 7 in use, which ends it.</summary>
    Protected Shared Function Fix(ByVal sTime As String, ByVal sLatitude As String, ByVal sLongitude As String, Optional ByVal iQuality As Integer = 1) As String()
        Return {"GPGSA,A,3,04,05,09,12,24,,,,,,,,1.8,1.0,1.5", "GPGSV,3,1,09,04,40,083,46",
                "GPGGA," & sTime & "," & sLatitude & "," & sLongitude & "," & iQuality & ",07,1.0,545.4,M,46.9,M,,"}
    End Function

    Protected Shared Function Sentence(ByVal sBody As String) As String
        Return "$" & sBody & "*" & sBody.Aggregate(0, Function(sum, c) sum Xor AscW(c)).ToString("X2")
    End Function

    ''' <summary>Pumps the message loop until the condition holds or the seconds run out.</summary>
    Protected Shared Function WaitFor(ByVal pCondition As Func(Of Boolean), Optional ByVal dSeconds As Double = 10) As Boolean
        Dim pUntil As Date = Date.Now.AddSeconds(dSeconds)
        While Date.Now < pUntil
            Application.DoEvents()
            If pCondition() Then Return True
            Thread.Sleep(20)
        End While
        Return pCondition()
    End Function

    ''' <summary>
    ''' Runs pAction, closing each message box that it opens, and hands each other modal window it
    ''' opens to pDialog once. Gives the texts of the message boxes.
    ''' </summary>
    Protected Shared Function Messages(ByVal pAction As Action, Optional ByVal pDialog As Action(Of Form) = Nothing) As List(Of String)
        Dim pTexts As New List(Of String), pAnswered As New List(Of Form)
        Dim pFailure As Exception = Nothing
        Dim pTimer As New Windows.Forms.Timer With {.Interval = 150}
        AddHandler pTimer.Tick,
            Sub()
                For Each f In Application.OpenForms.Cast(Of Form)().Where(Function(o) o.Modal AndAlso Not pAnswered.Contains(o)).ToArray()
                    pAnswered.Add(f)
                    If f.GetType().Name = "MessageBoxForm" Then
                        ' Mono's message box keeps its text in this field.
                        pTexts.Add(CStr(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)))
                        f.Close()
                    ElseIf pDialog IsNot Nothing Then
                        Try
                            pDialog(f)
                        Catch ex As Exception
                            pFailure = ex
                            f.Close()
                        End Try
                    End If
                Next
            End Sub
        pTimer.Start()
        Try
            pAction()
        Finally
            pTimer.Stop()
        End Try
        If pFailure IsNot Nothing Then Throw pFailure
        Return pTexts
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each f In Application.OpenForms.Cast(Of Form)().ToArray()
            f.Close()
        Next
        For Each p In m_pReceivers
            p.Kill()
        Next
        Console.SetOut(New StreamWriter(Console.OpenStandardOutput()) With {.AutoFlush = True})
    End Sub
End Class
