Imports ArcMap
Imports ESRI.ArcGIS.Controls
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.esriSystem
Imports GPSLayer

''' <summary>Choosing the marker, and keeping it in the user settings and the map document.</summary>
Public Class SymbolTests
    Inherits Harness

    ''' <summary>
    ''' Character 40 of the font at 14 points in pure blue, which are the exact values the drawing
    ''' test expects in its DrawPoint output.
    ''' </summary>
    Private Shared Function BlueMarker() As IMarkerSymbol
        Return New CharacterMarkerSymbol With {.CharacterIndex = 40, .Size = 14, .Color = New RgbColor With {.Blue = 255},
                                               .Font = New stdole.StdFont With {.Name = "ESRI Default Marker", .Size = 14}}
    End Function

    <Fact>
    Public Sub PickedMarkerTakesTheTypedColourAndReachesTheLayer()
        Dim pForm = ShowGPSLayer(NewArcMap(-180, -90, 180, 90))
        Dim pColourMessages As List(Of String) = Nothing
        ' The first action opens the dialog, and the second runs against the form that appears;
        ' message boxes shown in the meantime are collected and returned.
        Messages(Sub() pForm.btnSymbol.PerformClick(),
                 Sub(f)
                     Dim pDialog = CType(f, SymbolForm)
                     Dim pControl = CType(pDialog.Controls("SymControl"), AxSymbologyControl)
                     pControl.LoadStyleFile(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "markers.ServerStyle"))
                     ' Index 1 of the style file is a marker whose colour is green 128, so the
                     ' text boxes must show 0, 128, 0.
                     pControl.SelectedIndex = 1
                     Assert.Equal({"0", "128", "0"}, {pDialog.tbRed.Text, pDialog.tbGreen.Text, pDialog.tbBlue.Text})
                     ' 256 lies outside a colour channel's range, so Select must show exactly one
                     ' message and leave the dialog open.
                     pDialog.tbRed.Text = "256"
                     pColourMessages = Messages(Sub() pDialog.btnSelect.PerformClick())
                     Assert.True(pDialog.Visible)
                     pDialog.tbRed.Text = "0"
                     pDialog.tbBlue.Text = "255"
                     pDialog.btnSelect.PerformClick()
                 End Sub)
        Assert.Equal({"Assigning color."}, pColourMessages)
        ' Green keeps 128 from the style, while red and blue come from the boxes, giving
        ' RGB(0,128,255) in the stored XML.
        Assert.Matches("CharacterIndex=""40"".*Red=""0"" Green=""128"" Blue=""255""", Global.GPSLayer.My.MySettings.Default.MarkerSymbol)

        ' Reset must clear the stored marker to an empty string.
        Messages(Sub() pForm.btnSymbol.PerformClick(), Sub(f) CType(f, SymbolForm).btnReset.PerformClick())
        Assert.Equal("", Global.GPSLayer.My.MySettings.Default.MarkerSymbol)
    End Sub

    <Fact>
    Public Sub UserMarkerReachesNewLayersUntilTheDefaultIsRestored()
        Dim pLayer As New GPSLayerClass()
        ' The symbol is set on one layer but checked on a fresh one, so it has to be held outside
        ' the instance.
        pLayer.SetSymbol(BlueMarker())
        Dim pStream As New VariantStream()
        CType(New GPSLayerClass(), IPersistVariant).Save(pStream)
        Assert.Equal(255, CType(CType(pStream.Items.Single(), IMarkerSymbol).Color, IRgbColor).Blue)

        pLayer.SetSymbol(Nothing)
        pStream = New VariantStream()
        CType(New GPSLayerClass(), IPersistVariant).Save(pStream)
        ' With the user marker cleared, a new layer saves no symbol at all.
        Assert.Empty(pStream.Items)
    End Sub

    <Fact>
    Public Sub DocumentMarkerIsDrawnWhenNoUserMarkerIsSet()
        StartReceiver("COM1", Fix("120000", "4530.0000,N", "12230.0000,W"))
        Dim pWindow = NewArcMap(-123, 45, -122, 46)
        Click(pWindow, "Add GPS Layer")
        Dim pLayer = CType(pWindow.ArcMap.MxDocument.Map.LayerList.Single(), IGPSLayer)
        ' This marker goes into map.mxd, and clearing it afterwards removes only the user marker.
        pLayer.SetSymbol(BlueMarker())
        pWindow.ArcMap.MxDocument.Save("map.mxd")
        pLayer.SetSymbol(Nothing)

        pWindow.OpenDocument("map.mxd")
        ' Reopening builds a new layer instance, so its marker can only come from the document.
        Assert.NotSame(pLayer, pWindow.ArcMap.MxDocument.Map.LayerList.Single())
        pWindow.Contents.SetItemChecked(0, True)
        ' The condition never holds, so this simply waits 0.2 seconds.
        WaitFor(Function() False, 0.2)
        Application.OpenForms.OfType(Of GPSControllerForm)().Single(Function(f) f.Visible).btnStart.PerformClick()
        ' The fix 4530.0000,N 12230.0000,W is 45°30' north and 122°30' west, hence 45.5 and
        ' -122.5.
        Assert.True(WaitFor(Function() Output.ToString().Contains("DrawPoint -122.500000 45.500000 ESRI Default Marker 40 14pt RGB(0,0,255)")))
    End Sub
End Class
