Imports ArcMap
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports GPSLayer
Imports Microsoft.Win32

''' <summary>The command that adds the GPS layer, its registration, and the layer in the map.</summary>
Public Class LayerTests
    Inherits Harness

    ''' <summary>
    ''' This implements IApplication but not IMxApplication, standing for a host other than ArcMap.
    ''' </summary>
    Private Class OtherApplication
        Implements IApplication
        Public ReadOnly Property Document As IDocument Implements IApplication.Document
    End Class

    <Fact>
    Public Sub CommandAddsOneGPSLayerAndOnlyInArcMap()
        Dim pCommand As New AddLayerCommand()
        pCommand.OnCreate(New OtherApplication())
        Assert.False(pCommand.Enabled)

        Dim pWindow As MainWindow = NewArcMap(-180, -90, 180, 90)
        ' The first click adds the layer silently. The second finds it and only shows the message,
        ' leaving a single layer.
        Assert.Empty(Messages(Sub() Click(pWindow, "Add GPS Layer")))
        Assert.Equal({"Layer already added"}, Messages(Sub() Click(pWindow, "Add GPS Layer")))
        Assert.IsType(Of GPSLayerClass)(pWindow.ArcMap.MxDocument.Map.LayerList.Single())

        ' The GPS layer is hidden inside a group. The command must still find it and add nothing,
        ' so the group stays the map's only layer.
        Dim pGroup As New GroupLayer()
        pGroup.Add(New GPSLayerClass())
        pWindow.ArcMap.MxDocument.Map = New Map()
        pWindow.ArcMap.MxDocument.Map.AddLayer(pGroup)
        Assert.Equal({"Layer already added"}, Messages(Sub() Click(pWindow, "Add GPS Layer")))
        Assert.Same(pGroup, pWindow.ArcMap.MxDocument.Map.LayerList.Single())
    End Sub

    <Fact>
    Public Sub RegistrationPutsTheCommandInArcMapsCategoryAndTakesItOut()
        Dim sKey As String = "CLSID\{1220bed4-185e-44eb-900f-3476729c1412}\Implemented Categories\" & MxCommands.CATID
        ' Unregistering first makes the check independent of whatever an earlier run left in the
        ' registry. Under Mono that registry is kept in files.
        AddLayerCommand.UnregisterFunction(GetType(AddLayerCommand))
        Assert.Null(Registry.ClassesRoot.OpenSubKey(sKey))
        AddLayerCommand.RegisterFunction(GetType(AddLayerCommand))
        Assert.NotNull(Registry.ClassesRoot.OpenSubKey(sKey))
    End Sub

    <Fact>
    Public Sub GPSLayerTakesTheViewWhenDrawnAndItsWindowFollowsVisible()
        Dim pWindow As MainWindow = NewArcMap(-123, 45, -122, 46)
        Click(pWindow, "Add GPS Layer")
        Dim pLayer As ILayer = pWindow.ArcMap.MxDocument.Map.LayerList.Single()
        Assert.Equal("GPS", pLayer.Name)
        Assert.Equal("GPSLayer.GPSLayerClass", pLayer.ID.Value)
        Assert.Equal(CInt(esriDrawPhase.esriDPGeography), pLayer.SupportedDrawPhases)
        ' Before the layer is ticked and drawn, its area of interest is empty.
        Assert.True(pLayer.AreaOfInterest.IsEmpty)

        pWindow.Contents.SetItemChecked(0, True)
        ' Ticking draws the layer, which takes the current view, -123 to -122 by 45 to 46, as its
        ' area of interest and shows the controller window.
        Assert.True(WaitFor(Function() Not pLayer.AreaOfInterest.IsEmpty))
        Assert.Equal("-123.000000 45.000000 -122.000000 46.000000", pLayer.AreaOfInterest.ToString())
        Assert.Equal("GPS Layer", Application.OpenForms.OfType(Of GPSControllerForm)().Single(Function(f) f.Visible).Text)

        pWindow.Contents.SetItemChecked(0, False)
        Assert.Empty(Application.OpenForms.OfType(Of GPSControllerForm)().Where(Function(f) f.Visible))
    End Sub
End Class
