' Runs a GPS real-time feed on a serial port, shows each fix in the form's labels and draws a
' marker for the latest position on a screen display, erasing the previous marker. The display and
' spatial reference come in through the Set procedures; without them fixes are still shown but
' nothing is drawn. SetLayer must come before the symbol button is used. Each PositionUpdated
' event flows through FeedEvent, GetGPSData, UpdateItems and DrawGPSPoint. The m_bEnabled flag,
' shared with the display event handlers, drops fixes that arrive while a fix is still being
' handled or the display is redrawing. ShutDown stops the feed, erases the markers and resets the
' labels.
Imports System.Runtime.InteropServices
Imports System.Windows.Forms.Form
Imports ESRI.ArcGIS
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Controls
Imports ESRI.ArcGIS.ArcMapUI

Public Class GPSControllerForm

#Region "Class-level symbols"
    Private m_pLayer As IGPSLayer
    ''' <summary>
    ''' Gate for feed events: false while a fix is processed, while the feed is being started, and
    ''' between a display's DisplayStarted/Invalidated/Scrolled and DisplayFinished; fixes arriving
    ''' while it is false are dropped, not queued.
    ''' </summary>
    Private m_bEnabled As Boolean
    Private m_pFeedMan As IRealTimeFeedManager
    Private WithEvents m_GPSFeed As GpsFeed
    Private m_pWGS84 As IGeographicCoordinateSystem
    ''' <summary>
    ''' Map point is the latest fix projected into m_pSR; the previous point is the marker still on
    ''' screen that must be erased before the next draw.
    ''' </summary>
    Private m_pMapPoint As IPoint
    Private m_pPrevPoint As IPoint
    Private m_pSD As IScreenDisplay
    Private m_pSR As ISpatialReference
    ''' <summary>
    ''' Declared WithEvents so the DisplayInvalidated, DisplayScrolled, DisplayStarted and
    ''' DisplayFinished handlers below follow whichever display SetDisplay last assigned.
    ''' </summary>
    Private WithEvents m_pDisplayEvents As ScreenDisplay
    Private m_bPanToPoint As Boolean
    ''' <summary>
    ''' Marker size in points, used both for the default character symbol and for the box
    ''' UndrawPoint invalidates.
    ''' </summary>
    Private m_dPtSize As Double
    Private m_pMapSymbol As IMarkerSymbol = Nothing
#End Region

#Region "Set-procedures"
    Public Sub SetLayer(ByVal pLayer As IGPSLayer)
        m_pLayer = pLayer
    End Sub

    Public Sub SetMarkerSymbol(ByVal pMarkerSymbol As IMarkerSymbol)
        m_pMapSymbol = pMarkerSymbol
    End Sub

    ''' <summary>
    ''' The IDisplay passed in must also be a ScreenDisplay, since it is assigned to both fields;
    ''' reassigning the WithEvents field detaches the handlers from the old display and attaches
    ''' them to the new one.
    ''' </summary>
    Public Sub SetDisplay(ByVal pDisplay As IDisplay)
        m_pSD = Nothing
        m_pDisplayEvents = Nothing
        System.GC.Collect()
        m_pSD = pDisplay
        m_pDisplayEvents = pDisplay
    End Sub

    Public Sub SetSpatialRef(ByVal pSR As ISpatialReference)
        m_pSR = Nothing
        System.GC.Collect()
        m_pSR = pSR
    End Sub

#End Region

#Region "Public Subs/Functions"
    ''' <summary>
    ''' Errors from Stop are swallowed so the buttons, markers and labels are always reset. Both
    ''' markers are erased before the point fields are cleared. Lat/Lon return to "0" because
    ''' GetGPSData parses them with CDbl as its fallback values.
    ''' </summary>
    Public Sub ShutDown()
        Dim pRTF As IRealTimeFeed = m_GPSFeed
        If Not pRTF Is Nothing Then
            Try
                pRTF.Stop()
            Catch ex As Exception

            End Try
            pRTF = Nothing
            m_GPSFeed = Nothing
            m_pFeedMan = Nothing
        End If
        m_bEnabled = False
        btnStart.Enabled = True
        btnStop.Enabled = False
        btnDetect.Enabled = True
        If Not m_pPrevPoint Is Nothing Then
            UndrawPoint(m_pPrevPoint)
        End If
        If Not m_pMapPoint Is Nothing Then
            UndrawPoint(m_pMapPoint)
        End If
        m_pMapPoint = Nothing
        m_pPrevPoint = Nothing
        lblLon.Text = "0"
        lblLat.Text = "0"
        lblStatus.Text = "N/A"
        lblPDOP.Text = "N/A"
        lblSatCount.Text = "N/A"
        System.GC.Collect()
    End Sub

#End Region

#Region "Form Controls Subs/Functions"
    ''' <summary>
    ''' Fills the port list from the system serial port names; with no ports the combo stays empty
    ''' and unselected.
    ''' </summary>
    Private Sub GPSControllerForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'load combo box with COM port names and select the first item
        m_dPtSize = 22#
        cbComPort.Items.Clear()
        Dim port As String
        For Each port In My.Computer.Ports.SerialPortNames
            cbComPort.Items.Add(port)
        Next
        If cbComPort.Items.Count > 0 Then
            cbComPort.SelectedIndex = 0
        End If
    End Sub

    Private Sub GPSControllerForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ShutDown()
    End Sub

    Private Sub chkPan_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPan.CheckedChanged
        m_bPanToPoint = chkPan.Checked
    End Sub

    Private Sub btnDetect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDetect.Click
        Dim bFound As Boolean
        Dim port As String

        ' Both buttons stay off during the scan so Start or a second scan cannot run alongside it.
        ' Afterwards Start comes back only when no feed is running. The first port that answers wins.
        btnDetect.Enabled = False
        btnStart.Enabled = False
        bFound = False
        For Each port In My.Computer.Ports.SerialPortNames
            bFound = TestComPort(port)
            If bFound Then
                MsgBox("GPS found on " & port & ".", MsgBoxStyle.Information)
                cbComPort.Text = port
                btnDetect.Enabled = True
                btnStart.Enabled = m_GPSFeed Is Nothing
                Exit Sub
            End If
        Next port
        MsgBox("GPS port not found.", MsgBoxStyle.Exclamation)
        btnDetect.Enabled = True
        btnStart.Enabled = m_GPSFeed Is Nothing
    End Sub

    ''' <summary>
    ''' Cancelling the dialog keeps the current symbol; on OK the chosen symbol is used both for the
    ''' on-screen marker here and by the layer.
    ''' </summary>
    Private Sub btnSymbol_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSymbol.Click
        Using frmSymbol As New SymbolForm

            If frmSymbol.ShowDialog <> Windows.Forms.DialogResult.OK Then Exit Sub

            m_pMapSymbol = frmSymbol.MarkerSymbol
            m_pLayer.SetSymbol(m_pMapSymbol)
        End Using
    End Sub

    ''' <summary>
    ''' The gate is closed first so feed events raised while the feed starts are ignored until the
    ''' last line reopens it. On failure the partly built feed is released and the buttons keep
    ''' their state.
    ''' </summary>
    Private Sub btnStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStart.Click
        m_bEnabled = False
        Try
            InitGPSFeed()
        Catch ex As Exception
            MsgBox("Error initializing GPS feed.", MsgBoxStyle.Exclamation)
            m_GPSFeed = Nothing
            m_pFeedMan = Nothing
            System.GC.Collect()
            Exit Sub
        End Try
        btnStart.Enabled = False
        btnStop.Enabled = True
        btnDetect.Enabled = True
        m_bEnabled = True
    End Sub

    Private Sub btnStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStop.Click
        ShutDown()
    End Sub

    Private Sub m_GPSFeed_PositionUpdated(ByRef position As esriGpsPositionInfo, ByVal estimate As Boolean) Handles m_GPSFeed.PositionUpdated
        FeedEvent()
    End Sub

    ''' <summary>
    ''' Any redraw, scroll or invalidation of the display pauses drawing; only DisplayFinished
    ''' reopens the gate, so a fix arriving mid-redraw is not drawn over a half-painted screen.
    ''' </summary>
    Private Sub m_pDisplayEvents_DisplayInvalidated(ByVal Display As Display.IDisplay, ByVal rect As Geometry.IEnvelope, ByVal [erase] As Boolean, ByVal cacheID As Short) Handles m_pDisplayEvents.DisplayInvalidated
        m_bEnabled = False
    End Sub

    Private Sub m_pDisplayEvents_DisplayScrolled(ByVal Display As Display.IDisplay, ByVal deltaX As Integer, ByVal deltaY As Integer) Handles m_pDisplayEvents.DisplayScrolled
        m_bEnabled = False
    End Sub

    Private Sub m_pDisplayEvents_DisplayStarted(ByVal Display As Display.IDisplay) Handles m_pDisplayEvents.DisplayStarted
        m_bEnabled = False
    End Sub

    Private Sub m_pDisplayEvents_DisplayFinished(ByVal Display As Display.IDisplay) Handles m_pDisplayEvents.DisplayFinished
        m_bEnabled = True
    End Sub

#End Region

#Region "GPSFeed Subs/Functions"
    ''' <summary>
    ''' The port number is the text after the first three characters of the port name, e.g. "COM12"
    ''' has length 5, Right takes 2 characters, giving 12. The link is fixed at 4800 baud, 8 data
    ''' bits, no parity, one stop bit. An exception here propagates to btnStart_Click.
    ''' </summary>
    Private Sub InitGPSFeed()
        Dim pGPSFeed As IGpsFeed
        Dim pGPSConnection As IGpsConnection
        Dim pRTF As IRealTimeFeed
        Dim sPortNum As String
        Dim iPortNum As Short

        'set com port and baud rate
        m_pFeedMan = New RealTimeFeedManagerClass()
        m_GPSFeed = m_pFeedMan.GpsFeed
        pGPSFeed = m_GPSFeed
        pGPSConnection = pGPSFeed.Connection
        sPortNum = cbComPort.Text
        iPortNum = CShort(Strings.Right(sPortNum, (sPortNum.Length - 3)))
        pGPSConnection.CommPort = iPortNum
        pGPSConnection.BaudRate = 4800
        pGPSConnection.DataBits = 8
        pGPSConnection.Parity = ESRI.ArcGIS.Carto.esriGpsParity.esriGpsParityNone
        pGPSConnection.StopBits = ESRI.ArcGIS.Carto.esriGpsStopBits.esriGpsStopBitsOne

        'start GPS feed
        pRTF = pGPSFeed
        pRTF.Start()
    End Sub

    ''' <summary>
    ''' Closes the gate for the duration so a re-entrant PositionUpdated, such as one raised during
    ''' DoEvents in DrawGPSPoint, returns at once.
    ''' </summary>
    Private Sub FeedEvent()
        Dim pPropSet As IPropertySet
        Dim bSuccess As Boolean
        Dim dLat, dLon As Double


        If m_bEnabled = False Then
            Exit Sub
        End If
        m_bEnabled = False

        'Get the GPS data from the feed
        pPropSet = GetGPSData()
        ' Labels are updated before Success is checked, so a failed read still shows the "Could
        ' not read data." status with the last known coordinates.
        UpdateItems(pPropSet)
        bSuccess = pPropSet.GetProperty("Success")
        If bSuccess = False Then
            m_bEnabled = True
            Exit Sub
        End If
        dLat = pPropSet.GetProperty("Lat")
        dLon = pPropSet.GetProperty("Lon")

        'Draw the current point
        DrawGPSPoint(dLon, dLat)
        ' Stays closed when Stop or closing the window shut the feed down during the drawing.
        m_bEnabled = Not m_GPSFeed Is Nothing
    End Sub

    ''' <summary>
    ''' Defaults are read back from the labels, so a failed read returns the last displayed values
    ''' with Success False and only Status changed.
    ''' </summary>
    Private Function GetGPSData() As IPropertySet
        'return property set, where success = true -- filled with lat/lon/status/pdop/satcount data.
        'If success = false, data could not be read from GPS unit
        Dim pPropSet As IPropertySet
        Dim pRTF As IRealTimeFeed

        Dim bValid As Boolean
        Dim dLat, dLon As Double
        Dim pDOP As esriGpsDOPInfo
        Dim pPosition As esriGpsPositionInfo
        Dim iSatsInView, iSatsInUse As Long
        Dim sStatus, sPDOP, sSatCount As String

        pPropSet = New PropertySet

        'setup default variables
        dLon = CDbl(lblLon.Text)
        dLat = CDbl(lblLat.Text)
        sStatus = lblStatus.Text
        sPDOP = lblPDOP.Text
        sSatCount = lblSatCount.Text
        pPropSet.SetProperty("Success", False)
        pPropSet.SetProperty("Lat", dLat)
        pPropSet.SetProperty("Lon", dLon)
        pPropSet.SetProperty("Status", sStatus)
        pPropSet.SetProperty("PDOP", sPDOP)
        pPropSet.SetProperty("SatCount", sSatCount)

        'get data from GPS unit
        Try
            ' Any exception while reading DOP, satellite count or position is treated as a read
            ' failure rather than propagated.
            pRTF = m_GPSFeed
            pDOP = pRTF.CurrentDopInfo
            iSatsInView = pRTF.CurrentSatelliteCount
            pPosition = pRTF.CurrentPosition
            iSatsInUse = pPosition.satellitesInUse
        Catch ex As Exception
            'Could not read data from GPS/receiver/port.
            sStatus = "Could not read data."
            pPropSet.SetProperty("Status", sStatus)
            GetGPSData = pPropSet
            Exit Function
        End Try

        'Convert GPS data to strings, as necessary
        bValid = CBool(pPosition.pos2dValid)
        If bValid = False Then
            sPDOP = "N/A"
            sSatCount = "N/A"
        Else
            sPDOP = CStr(pDOP.pdop)
            ' Shown as used over in view, e.g. 7 in use of 11 visible gives "7 / 11".
            sSatCount = iSatsInUse & " / " & iSatsInView
        End If
        dLon = pPosition.longitude
        dLat = pPosition.latitude
        ' Fix time is formatted with two digits each, e.g. 14, 5, 9 becomes "14:05:09", then ";
        ' Valid" or "; Warning" is appended.
        sStatus = String.Format("{0:D2}:{1:D2}:{2:D2}", CInt(pPosition.hours), CInt(pPosition.minutes), CInt(pPosition.seconds))
        If bValid = True Then
            sStatus = sStatus & "; Valid"
        Else
            sStatus = sStatus & "; Warning"
        End If

        'fill property set with gps data and set "success" property to TRUE
        pPropSet.SetProperty("Success", True)
        pPropSet.SetProperty("Lat", dLat)
        pPropSet.SetProperty("Lon", dLon)
        pPropSet.SetProperty("Status", sStatus)
        pPropSet.SetProperty("PDOP", sPDOP)
        pPropSet.SetProperty("SatCount", sSatCount)

        'Return property set
        GetGPSData = pPropSet
    End Function

    ''' <summary>
    ''' Takes a WGS 84 longitude/latitude, projects it into m_pSR, then either pans to it when it
    ''' lies outside the visible bounds and panning is on, or erases the old marker and draws the
    ''' new one.
    ''' </summary>
    Private Sub DrawGPSPoint(ByVal dLon As Double, ByVal dLat As Double)
        Dim pSF As ISpatialReferenceFactory
        Dim pPt As IPoint
        Dim pGeom As IGeometry
        Dim pRelOp As IRelationalOperator
        Dim pCMS As ICharacterMarkerSymbol
        Dim pColor As IRgbColor
        Dim pScreen As IScreenDisplay
        Dim pDT As IDisplayTransformation
        Dim pFont As stdole.IFontDisp
        Dim pEnv As IEnvelope

        ' The WGS 84 coordinate system is created once and reused for every fix.
        If m_pWGS84 Is Nothing Then
            pSF = New SpatialReferenceEnvironmentClass
            m_pWGS84 = pSF.CreateGeographicCoordinateSystem(ESRI.ArcGIS.Geometry.esriSRGeoCSType.esriSRGeoCS_WGS1984)
        End If
        If m_pSR Is Nothing Then Exit Sub

        'construct new point
        pPt = New ESRI.ArcGIS.Geometry.Point
        ' X is longitude and Y latitude, matching the geographic coordinate system assigned next.
        pPt.PutCoords(dLon, dLat)
        pGeom = pPt

        'set spatial reference to wgs 84
        pGeom.SpatialReference = m_pWGS84

        'project new point
        pPt.Project(m_pSR)

        'set the previous point's geometry, if available and new point
        If m_pMapPoint IsNot Nothing AndAlso m_pPrevPoint Is Nothing Then
            ' Kept so the old marker can be erased before the new one is drawn. A point still kept
            ' is the last one drawn: the points after it fell outside the view and were not drawn.
            m_pPrevPoint = m_pMapPoint
        End If
        m_pMapPoint = pPt

        'store current screen
        pScreen = m_pSD
        If pScreen Is Nothing Then Exit Sub

        'check if point is within extent.  Pan to point if necessary
        pDT = pScreen.DisplayTransformation
        pEnv = pDT.VisibleBounds
        pRelOp = pEnv
        If pRelOp.Contains(m_pMapPoint) = False Then
            ' With panning off an off-screen fix is recorded but not drawn. With panning on, the
            ' previous marker is forgotten rather than erased because the whole screen is
            ' invalidated, which repaints it without any marker.
            If m_bPanToPoint Then
                m_pPrevPoint = Nothing
                pEnv.CenterAt(m_pMapPoint)
                pDT.VisibleBounds = pEnv
                m_pSD.Invalidate(Nothing, True, esriScreenCache.esriNoScreenCache)
            End If
        Else
            ' Without a chosen symbol a default is built once and kept: character 46 of the marker
            ' font, pure red, m_dPtSize points, no rotation or offset.
            If m_pMapSymbol Is Nothing Then
                pFont = New stdole.StdFont
                pFont.Name = "ESRI Default Marker"
                pFont.Size = CDec(m_dPtSize)
                pColor = New RgbColor
                pColor.Red = 255
                pColor.Green = 0
                pColor.Blue = 0
                pCMS = New CharacterMarkerSymbol
                With pCMS
                    .Angle = 0.0#
                    .CharacterIndex = 46
                    .Color = pColor
                    .Font = pFont
                    .Size = m_dPtSize
                    .XOffset = 0.0#
                    .YOffset = 0.0#
                End With
                m_pMapSymbol = pCMS
            End If

            If Not m_pPrevPoint Is Nothing Then
                UndrawPoint(m_pPrevPoint)
                m_pPrevPoint = Nothing
                GC.Collect()
                ' DoEvents lets the invalidated area repaint before the new marker is drawn, so
                ' the erase does not wipe it; it also lets other events, including Stop, run here.
                Application.DoEvents()
                ' Stop, or closing the window, during DoEvents has cleared the point: nothing to draw.
                If m_pMapPoint Is Nothing Then Exit Sub
            End If

            With m_pSD
                ' Drawing on all screen caches keeps the marker visible until UndrawPoint
                ' invalidates its area.
                .StartDrawing(0, esriScreenCache.esriAllScreenCaches)
                .SetSymbol(m_pMapSymbol)
                .DrawPoint(m_pMapPoint)
                .FinishDrawing()
            End With
        End If
    End Sub

#End Region

#Region "GUI Updates"
    ''' <summary>
    ''' Coordinates are shown with six decimals, e.g. -122.4194 becomes "-122.419400". Each label is
    ''' refreshed so it repaints at once while the feed event is still running.
    ''' </summary>
    Private Sub UpdateItems(ByVal pPropSet As IPropertySet)
        Dim dLat, dLon As Double
        Dim sStatus, sLat, sLon, sPDOP, sSatCount As String

        dLat = pPropSet.GetProperty("Lat")
        dLon = pPropSet.GetProperty("Lon")
        sStatus = CStr(pPropSet.GetProperty("Status"))
        sPDOP = pPropSet.GetProperty("PDOP")
        sSatCount = pPropSet.GetProperty("SatCount")

        sLat = String.Format("{0:F6}", dLat)
        sLon = String.Format("{0:F6}", dLon)
        lblLat.Text = sLat
        lblLat.Refresh()
        lblLon.Text = sLon
        lblLon.Refresh()
        lblPDOP.Text = sPDOP
        lblPDOP.Refresh()
        lblSatCount.Text = sSatCount
        lblSatCount.Refresh()
        lblStatus.Text = sStatus
        lblStatus.Refresh()

        If sStatus = "N/A" Then
            Exit Sub
        End If

    End Sub

#End Region

#Region "Map-point Procedures"
    ''' <summary>
    ''' Invalidates a square around the point so the display repaints it without the marker; empty
    ''' geometry is skipped. The square uses m_dPtSize even when a custom symbol is set.
    ''' </summary>
    Private Sub UndrawPoint(ByVal pPoint As IPoint)
        Dim pEnv As IEnvelope
        Dim pDT As IDisplayTransformation
        Dim pScreen As IScreenDisplay
        Dim pGeom As IGeometry
        Dim dMapPtSize, dPixelExtent, dRefScale, dScaleRatio, dx, dy As Double

        pGeom = pPoint
        If pGeom.IsEmpty Then Exit Sub

        pScreen = m_pSD
        pDT = pScreen.DisplayTransformation
        dMapPtSize = m_dPtSize
        dRefScale = pDT.ReferenceScale
        ' With a reference scale the size in points is scaled by reference scale over current
        ' scale, e.g. 22 at reference 10000 and scale 20000 gives 11; 4 points of margin are then
        ' added before converting to map units.
        If dRefScale <> 0.0# Then
            dScaleRatio = pDT.ScaleRatio
            dMapPtSize = dMapPtSize * dRefScale / dScaleRatio
        End If
        dMapPtSize += 4
        dPixelExtent = pDT.FromPoints(dMapPtSize)
        dx = pPoint.X
        dy = pPoint.Y
        pEnv = New Envelope
        ' The square is centered on the point with side dPixelExtent in map units, e.g. 26 points
        ' at 0.5 map units per point gives 13, spanning 6.5 each way.
        pEnv.PutCoords(dx - dPixelExtent / 2, dy - dPixelExtent / 2, dx + dPixelExtent / 2, dy + dPixelExtent / 2)
        m_pSD.Invalidate(pEnv, False, esriScreenCache.esriAllScreenCaches)
    End Sub

#End Region

#Region "Test GPS Connection Subs-functions"
    ''' <summary>
    ''' Builds a throwaway feed manager with the same port parsing and 8N1 settings at 4800 baud as
    ''' InitGPSFeed, and asks only for the connection status without starting a feed.
    ''' </summary>
    Private Function TestComPort(ByVal sPortName As String) As Boolean
        Dim pFeedMan As IRealTimeFeedManager
        Dim pGPSFeed As IGpsFeed
        Dim pGPSConnection As IGpsConnection
        Dim sPortNum As String
        Dim iPortNum As Short
        Dim pConnStatus As esriGpsConnectionStatus
        Dim bPoss As Boolean

        'set port and baud rate
        pFeedMan = New RealTimeFeedManagerClass
        pGPSFeed = pFeedMan.GpsFeed
        pGPSConnection = pGPSFeed.Connection
        sPortNum = sPortName
        iPortNum = CShort(Strings.Right(sPortNum, (sPortNum.Length - 3)))
        pGPSConnection.CommPort = iPortNum
        pGPSConnection.BaudRate = 4800
        pGPSConnection.DataBits = 8
        pGPSConnection.Parity = ESRI.ArcGIS.Carto.esriGpsParity.esriGpsParityNone
        pGPSConnection.StopBits = ESRI.ArcGIS.Carto.esriGpsStopBits.esriGpsStopBitsOne
        bPoss = True

        'test connection with GPS feed
        Try
            pConnStatus = pGPSFeed.TestStatus
        Catch ex As Exception
            bPoss = False
        End Try

        'clear objects
        pGPSConnection = Nothing
        pGPSFeed = Nothing
        pFeedMan = Nothing
        System.GC.Collect()
        If Not bPoss Then
            Return False
        End If

        'return connection status results
        If pConnStatus = esriGpsConnectionStatus.esriGpsConnectionStatusConnected Then Return True
        If pConnStatus = esriGpsConnectionStatus.esriGpsConnectionStatusUnstableConnection Then Return True
        Return False
    End Function
#End Region

End Class
