Imports System.Threading
Imports ESRI.ArcGIS.Display

''' <summary>Each fix drawn on the map, the previous marker erased, Pan To Point.</summary>
Public Class DrawTests
    Inherits Harness

    <Fact>
    Public Sub FixesAreDrawnInTheViewThePreviousErasedAndPanFollowsOneOutside()
        StartReceiver("COM1", Fix("120000", "4530.0000,N", "12230.0000,W"), Fix("120001", "4536.0000,N", "12236.0000,W"), Fix("120002", "4530.0000,N", "10000.0000,W"))
        Dim pWindow = NewArcMap(-123, 45, -122, 46)
        Dim pForm = ShowGPSLayer(pWindow)
        pForm.btnStart.PerformClick()
        ' Expects the first marker drawn, then the area around it invalidated (a box of half-size
        ' 0.021667 about -122.5, 45.5), and only then the second fix drawn.
        Assert.True(WaitFor(Function() Output.ToString().Replace(vbCr, "").Contains(
                        "DrawPoint -122.500000 45.500000 ESRI Default Marker 46 22pt RGB(255,0,0)" & vbLf &
                        "Invalidate -122.521667 45.478333 -122.478333 45.521667" & vbLf &
                        "DrawPoint -122.600000 45.600000")))

        pForm.chkPan.Checked = True
        ' With Pan ticked, the third fix lies outside the view. The view keeps its 1 by 1 size and
        ' is centred on it, as Envelope.CenterAt does: -100 ± 0.5 and 45.5 ± 0.5.
        Assert.True(WaitFor(Function() Output.ToString().Contains("VisibleBounds -100.500000 45.000000 -99.500000 46.000000")))
        Assert.DoesNotContain("DrawPoint -100.000000", Output.ToString())
    End Sub

    <Fact>
    Public Sub UpdatesWhileTheMapRedrawsAreDroppedAndUntickingErasesTheMarker()
        StartReceiver("COM1", Fix("120000", "4530.0000,N", "12230.0000,W"), Fix("120001", "4536.0000,N", "12236.0000,W"))
        Dim pWindow = NewArcMap(-123, 45, -122, 46)
        Dim pForm = ShowGPSLayer(pWindow)
        pForm.btnStart.PerformClick()
        ' A status other than N/A means at least one fix has been read before the redraw is
        ' forced.
        Assert.True(WaitFor(Function() pForm.lblStatus.Text <> "N/A"))

        Dim sBefore As String = Nothing, sAfter As String = Nothing, sDrawn As String = Nothing
        ' Runs once, inside the first redraw after this point. It holds the display busy for 2.5
        ' seconds while pumping messages, so fixes arrive mid-draw. It records the status and the
        ' output written meanwhile.
        AddHandler pWindow.Display.DisplayStarted,
            Sub(d)
                If sBefore IsNot Nothing Then Return
                sBefore = pForm.lblStatus.Text
                Dim iOutput As Integer = Output.ToString().Length
                WaitFor(Function() False, 2.5)
                sAfter = pForm.lblStatus.Text
                sDrawn = Output.ToString().Substring(iOutput)
            End Sub
        pWindow.Display.Invalidate(Nothing, True, esriScreenCache.esriNoScreenCache)
        Assert.True(WaitFor(Function() sAfter IsNot Nothing))
        ' The status is unchanged and nothing is drawn, so the updates that came during the redraw
        ' were dropped rather than queued.
        Assert.Equal(sBefore, sAfter)
        Assert.DoesNotContain("DrawPoint", sDrawn)
        Assert.True(WaitFor(Function() pForm.lblStatus.Text <> sBefore))

        pWindow.Contents.SetItemChecked(0, False)
        ' The character classes accept the box of either fix. The marker last drawn is erased,
        ' then the whole display is invalidated, and nothing follows.
        Assert.Matches("Invalidate -122\.[56]21667 45\.[45]78333 -122\.[45]78333 45\.[56]21667\s+Invalidate all\s*$", Output.ToString())
    End Sub

    <Fact>
    Public Sub StopWhileThePreviousMarkerIsErasedDrawsNothingMore()
        StartReceiver("COM1", Fix("120000", "4530.0000,N", "12230.0000,W"), Fix("120001", "4536.0000,N", "12236.0000,W"))
        Dim pWindow = NewArcMap(-123, 45, -122, 46)
        Dim pForm = ShowGPSLayer(pWindow)
        ' The recorder is built before it is installed, so its m_pLoop captures the real
        ' message-loop context and not itself.
        Dim pLoop = SynchronizationContext.Current, pRecorder As New FaultRecorder()
        ' It is current only during the Start click. Callbacks posted through a context captured
        ' in that click go through the recorder, which keeps their exceptions.
        SynchronizationContext.SetSynchronizationContext(pRecorder)
        pForm.btnStart.PerformClick()
        SynchronizationContext.SetSynchronizationContext(pLoop)
        Assert.True(WaitFor(Function() Output.ToString().Contains("DrawPoint")))

        Dim iOutput As Integer = -1
        AddHandler pWindow.Display.DisplayStarted,
            Sub(d)
                If iOutput >= 0 Then Return
                pForm.btnStop.PerformClick()
                iOutput = Output.ToString().Length
            End Sub
        Assert.True(WaitFor(Function() iOutput >= 0))
        WaitFor(Function() False, 1.5)
        ' No posted callback threw after Stop, and nothing was drawn in the 1.5 seconds that
        ' followed.
        Assert.Empty(pRecorder.Faults)
        Assert.DoesNotContain("DrawPoint", Output.ToString().Substring(iOutput))
    End Sub

    ''' <summary>Keeps what a position update throws, which Mono's message loop drops.</summary>
    Private Class FaultRecorder
        Inherits SynchronizationContext
        Public ReadOnly Faults As New List(Of Exception)
        ''' <summary>
        ''' This is read when the instance is constructed. The recorder must be built while the
        ''' loop's own context is still current, or Post would recurse into itself.
        ''' </summary>
        Private ReadOnly m_pLoop As SynchronizationContext = Current

        ''' <summary>
        ''' Only Post is wrapped. Send falls back to the base class, which runs the callback
        ''' directly without catching.
        ''' </summary>
        Public Overrides Sub Post(ByVal d As SendOrPostCallback, ByVal state As Object)
            m_pLoop.Post(
                Sub(s)
                    Try
                        d(s)
                    Catch ex As Exception
                        Faults.Add(ex)
                    End Try
                End Sub, state)
        End Sub
    End Class
End Class
