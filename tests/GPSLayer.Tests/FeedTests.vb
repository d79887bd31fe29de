''' <summary>The controller window's port list, Detect, Start and Stop, and the readings.</summary>
Public Class FeedTests
    Inherits Harness

    <Fact>
    Public Sub PortListHoldsTheWorkingFoldersPortsWithTheFirstSelected()
        File.WriteAllText("COM10", "")
        File.WriteAllText("COM2", "")
        Dim pForm = ShowGPSLayer(NewArcMap(-180, -90, 180, 90))
        Assert.Equal({"COM2", "COM10"}, pForm.cbComPort.Items.Cast(Of String)())
        Assert.Equal("COM2", pForm.cbComPort.Text)
    End Sub

    <Fact>
    Public Sub DetectSelectsThePortWithAReceiver()
        ' COM1 is an empty file that yields no sentences. Detect has to pass over it and pick
        ' COM4, where the receiver runs.
        File.WriteAllText("COM1", "")
        StartReceiver("COM4", Fix("120000", "4530.0000,N", "12230.0000,W"))
        Dim pForm = ShowGPSLayer(NewArcMap(-180, -90, 180, 90))
        Assert.Equal({"GPS found on COM4."}, Messages(Sub() pForm.btnDetect.PerformClick()))
        Assert.Equal("COM4", pForm.cbComPort.Text)
    End Sub

    <Fact>
    Public Sub DetectSaysWhenNoPortAnswersAndCountsAnUnstableOne()
        File.WriteAllText("COM1", "")
        Dim pForm = ShowGPSLayer(NewArcMap(-180, -90, 180, 90))
        Assert.Equal({"GPS port not found."}, Messages(Sub() pForm.btnDetect.PerformClick()))
        ' No receiver process runs for COM5. The port is a plain file holding one GGA sentence,
        ' yet Detect still reports it and Start becomes enabled.
        File.WriteAllLines("COM5", {"$GPGGA,120000,4530.0000,N,12230.0000,W,1,07,1.0,545.4,M,46.9,M,,*00"})
        Assert.Equal({"GPS found on COM5."}, Messages(Sub() pForm.btnDetect.PerformClick()))
        Assert.True(pForm.btnStart.Enabled)
    End Sub

    <Fact>
    Public Sub StartRunsTheFeedAndStopResetsTheReadings()
        ' COM1 is a directory, so the first listed port cannot be opened as a feed. Start shows
        ' the error and stays enabled.
        Directory.CreateDirectory("COM1")
        StartReceiver("COM2", Fix("120000", "4530.0000,N", "12230.0000,W"))
        Dim pForm = ShowGPSLayer(NewArcMap(-180, -90, 180, 90))
        Assert.Equal({"Error initializing GPS feed."}, Messages(Sub() pForm.btnStart.PerformClick()))
        Assert.True(pForm.btnStart.Enabled)

        ' The list is sorted, so index 1 is COM2, where the receiver runs.
        pForm.cbComPort.SelectedIndex = 1
        pForm.btnStart.PerformClick()
        Assert.False(pForm.btnStart.Enabled)
        Assert.True(pForm.btnStop.Enabled)
        Assert.True(WaitFor(Function() pForm.lblStatus.Text = "12:00:00; Valid"))
        ' Detect while the feed runs must not re-enable Start.
        Messages(Sub() pForm.btnDetect.PerformClick())
        Assert.False(pForm.btnStart.Enabled)
        pForm.btnStop.PerformClick()
        Assert.Equal({"0", "0", "N/A", "N/A", "N/A"}, {pForm.lblLat.Text, pForm.lblLon.Text, pForm.lblStatus.Text, pForm.lblPDOP.Text, pForm.lblSatCount.Text})
        Assert.True(pForm.btnStart.Enabled)
        Assert.False(pForm.btnStop.Enabled)

        pForm.btnStart.PerformClick()
        Assert.True(WaitFor(Function() Output.ToString().Contains("DrawPoint")))
        ' Closing the controller window must also stop drawing, checked over the next 1.5 seconds.
        pForm.Close()
        Dim iOutput As Integer = Output.ToString().Length
        WaitFor(Function() False, 1.5)
        Assert.DoesNotContain("DrawPoint", Output.ToString().Substring(iOutput))
    End Sub

    <Fact>
    Public Sub AFixShowsItsReadingsAndOneWithoutAFixAWarning()
        StartReceiver("COM1", Fix("093502", "4807.0380,N", "01131.0000,E"), Fix("093503", "4807.0380,N", "01131.0000,E", 0))
        Dim pForm = ShowGPSLayer(NewArcMap(-180, -90, 180, 90))
        pForm.btnStart.PerformClick()
        Assert.True(WaitFor(Function() pForm.lblStatus.Text = "09:35:02; Valid"))
        ' The latitude is 48 + 7.038/60 = 48.117300 and the longitude is 11 + 31/60 = 11.516667.
        ' PDOP 1.8 comes from GSA. "7 / 9" is the 7 satellites in use from GGA over the 9 in view
        ' from GSV.
        Assert.Equal({"48.117300", "11.516667", "1.8", "7 / 9"}, {pForm.lblLat.Text, pForm.lblLon.Text, pForm.lblPDOP.Text, pForm.lblSatCount.Text})
        ' Quality 0 in the second fix's GGA gives a Warning, and PDOP and satellite count drop
        ' back to N/A.
        Assert.True(WaitFor(Function() pForm.lblStatus.Text = "09:35:03; Warning"))
        Assert.Equal({"N/A", "N/A"}, {pForm.lblPDOP.Text, pForm.lblSatCount.Text})
    End Sub

    <Fact>
    Public Sub AFeedThatCanNoLongerBeReadSaysSo()
        ' No receiver feeds COM1. It is a file with one fix and nothing after it, and the status
        ' is expected to end as "Could not read data."
        File.WriteAllLines("COM1", Fix("093502", "4807.0380,N", "01131.0000,E").Select(AddressOf Sentence))
        Dim pForm = ShowGPSLayer(NewArcMap(-180, -90, 180, 90))
        pForm.btnStart.PerformClick()
        Assert.True(WaitFor(Function() pForm.lblStatus.Text = "Could not read data."))
    End Sub
End Class
