' Stand-in for ArcMap, the host program of ArcGIS Desktop (not on this machine). It does ArcMap's part
' for the GPS layer and no more: an application whose document's focus map is in WGS 84, a toolbar
' with the add-in's buttons and the registered commands, a table of contents, and Save and Open.
' Usage: ArcMap.exe [xmin ymin xmax ymax], the visible bounds (the whole world by default).
Imports System.Globalization
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Desktop.AddIns
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geometry

Public Module Program
    <STAThread()>
    Public Sub Main(ByVal args() As String)
        Dim pBounds As New Envelope()
        If args.Length = 4 Then
            Dim d() As Double = args.Select(Function(s) Double.Parse(s, CultureInfo.InvariantCulture)).ToArray()
            pBounds.PutCoords(d(0), d(1), d(2), d(3))
        Else
            pBounds.PutCoords(-180, -90, 180, 90)
        End If
        Application.Run(New MainWindow(pBounds))
    End Sub
End Module

Public Class ArcMapApplication
    Implements IApplication, IMxApplication

    Public ReadOnly Property MxDocument As New MxDocument()

    Public ReadOnly Property Document As IDocument Implements IApplication.Document
        Get
            Return MxDocument
        End Get
    End Property
End Class

''' <summary>
''' The map document. Save writes each IPersistVariant layer's ID and what its Save writes; Open
''' makes each layer from its ID's ProgId, calls Load with what was written, then adds it.
''' </summary>
Public Class MxDocument
    Implements IMxDocument

    Public Property Map As New Map()

    Public ReadOnly Property FocusMap As IMap Implements IMxDocument.FocusMap
        Get
            Return Map
        End Get
    End Property

    Public Sub Save(ByVal sPath As String)
        Dim pSerializer As New XMLSerializerClass()
        ' The document is written here as XML, while ArcMap writes .mxd documents in a binary
        ' format, so a document saved by one can't be opened by the other.
        Dim pDocument = <MapDocument/>
        For Each pLayer In Map.LayerList.OfType(Of IPersistVariant)()
            Dim pStream As New VariantStream()
            pLayer.Save(pStream)
            pDocument.Add(<Layer ID=<%= CType(pLayer, ILayer).ID.Value %>>
                              <%= From o In pStream.Items Select XElement.Parse(pSerializer.SaveToString(New XMLPersistedObjectClass With {.Object = o}, Nothing, Nothing)) %>
                          </Layer>)
        Next
        pDocument.Save(sPath)
    End Sub

    Public Sub Open(ByVal sPath As String)
        Dim pSerializer As New XMLSerializerClass()
        Dim pMap As New Map()
        For Each x In XElement.Load(sPath).<Layer>
            Dim pStream As New VariantStream()
            For Each pItem In x.Elements()
                pStream.Write(CType(pSerializer.LoadFromString(pItem.ToString(), Nothing, Nothing), IXMLPersistedObject).Object)
            Next
            Dim pLayer As IPersistVariant = CType(CreateObject(x.@ID), IPersistVariant)
            pLayer.Load(pStream)
            pMap.AddLayer(CType(pLayer, ILayer))
        Next
        ' The old map's layers are only set invisible here and stay in memory, whereas ArcMap
        ' closes the current document when it opens another.
        For Each pLayer In Map.LayerList
            pLayer.Visible = False
        Next
        Map = pMap
    End Sub
End Class

''' <summary>Values written and read back in order.</summary>
Public Class VariantStream
    Implements IVariantStream

    Public ReadOnly Items As New List(Of Object)
    Private m_iNext As Integer

    Public Function Read() As Object Implements IVariantStream.Read
        m_iNext += 1
        Return Items(m_iNext - 1)
    End Function

    Public Sub Write(ByVal Value As Object) Implements IVariantStream.Write
        Items.Add(Value)
    End Sub
End Class

''' <summary>The focus map, in WGS 84. AddLayer gives the layer the map's spatial reference.</summary>
Public Class Map
    Implements IMap

    Public Event LayerAdded(ByVal Layer As ILayer)
    Public ReadOnly LayerList As New List(Of ILayer)
    ''' <summary>
    ''' The spatial reference is fixed at WGS 84 here, whereas in ArcMap a map with no coordinate
    ''' system takes one from the first layer added to it.
    ''' </summary>
    Private ReadOnly m_pSpatialReference As ISpatialReference =
        New SpatialReferenceEnvironmentClass().CreateGeographicCoordinateSystem(esriSRGeoCSType.esriSRGeoCS_WGS1984)

    ''' <summary>Every layer (the type filter is Nothing here), and with recursive those in group layers too.</summary>
    Public ReadOnly Property Layers(ByVal uid As UID, ByVal recursive As Boolean) As IEnumLayer Implements IMap.Layers
        Get
            Return New EnumLayer(Walk(LayerList, recursive))
        End Get
    End Property

    Private Shared Function Walk(ByVal pLayers As List(Of ILayer), ByVal recursive As Boolean) As IEnumerable(Of ILayer)
        Return pLayers.SelectMany(Function(l) If(recursive AndAlso TypeOf l Is GroupLayer,
                                                 {l}.Concat(Walk(CType(l, GroupLayer).LayerList, True)), {l}))
    End Function

    Public Sub AddLayer(ByVal Layer As ILayer) Implements IMap.AddLayer
        Layer.SpatialReference = m_pSpatialReference
        LayerList.Add(Layer)
        RaiseEvent LayerAdded(Layer)
    End Sub

    Public Sub Draw(ByVal Display As IDisplay)
        ' Only the geography phase is drawn here, with no cancel tracker, whereas ArcMap also
        ' draws the annotation and selection phases of layers that support them.
        For Each pLayer In LayerList.Where(Function(l) l.Visible)
            pLayer.Draw(esriDrawPhase.esriDPGeography, Display, Nothing)
        Next
    End Sub
End Class

Public Class EnumLayer
    Implements IEnumLayer

    Private ReadOnly m_pLayers As List(Of ILayer)
    Private m_iNext As Integer

    Public Sub New(ByVal pLayers As IEnumerable(Of ILayer))
        m_pLayers = pLayers.ToList()
    End Sub

    Public Sub Reset() Implements IEnumLayer.Reset
        m_iNext = 0
    End Sub

    Public Function [Next]() As ILayer Implements IEnumLayer.Next
        If m_iNext >= m_pLayers.Count Then Return Nothing
        m_iNext += 1
        Return m_pLayers(m_iNext - 1)
    End Function
End Class

''' <summary>A plain group layer: it draws its visible layers.</summary>
Public Class GroupLayer
    Implements ILayer

    Public ReadOnly LayerList As New List(Of ILayer)
    Private m_pSpatialReference As ISpatialReference

    Public Sub Add(ByVal pLayer As ILayer)
        pLayer.SpatialReference = m_pSpatialReference
        LayerList.Add(pLayer)
    End Sub

    Public ReadOnly Property AreaOfInterest As IEnvelope Implements ILayer.AreaOfInterest
        Get
            Return New EnvelopeClass()
        End Get
    End Property
    Public Property Cached As Boolean Implements ILayer.Cached
    Public Property MaximumScale As Double Implements ILayer.MaximumScale
    Public Property MinimumScale As Double Implements ILayer.MinimumScale
    Public Property Name As String = "Group" Implements ILayer.Name
    Public Property ShowTips As Boolean Implements ILayer.ShowTips
    Public Property Visible As Boolean Implements ILayer.Visible
    Public ReadOnly Property Valid As Boolean = True Implements ILayer.Valid
    Public ReadOnly Property SupportedDrawPhases As Integer = esriDrawPhase.esriDPGeography Implements ILayer.SupportedDrawPhases
    Public ReadOnly Property ID As UID = New UID With {.Value = "ArcMap.GroupLayer"} Implements ILayer.ID

    Public WriteOnly Property SpatialReference As ISpatialReference Implements ILayer.SpatialReference
        Set(ByVal value As ISpatialReference)
            m_pSpatialReference = value
            LayerList.ForEach(Sub(l) l.SpatialReference = value)
        End Set
    End Property

    Public ReadOnly Property TipText(ByVal x As Double, ByVal y As Double, ByVal Tolerance As Double) As String Implements ILayer.TipText
        Get
            Return Nothing
        End Get
    End Property

    Public Sub Draw(ByVal DrawPhase As esriDrawPhase, ByVal Display As IDisplay, ByVal TrackCancel As ITrackCancel) Implements ILayer.Draw
        For Each pLayer In LayerList.Where(Function(l) l.Visible)
            pLayer.Draw(DrawPhase, Display, TrackCancel)
        Next
    End Sub
End Class

''' <summary>
''' ArcMap's window: it loads the add-in and the registered commands onto the toolbar, lists the focus
''' map's layers in the table of contents and draws the map on its screen display.
''' </summary>
Public Class MainWindow
    Inherits Form

    Public ReadOnly ArcMap As New ArcMapApplication()
    Public ReadOnly Display As ScreenDisplay
    Public ReadOnly ToolBar As New ToolStrip()
    Public ReadOnly Contents As New CheckedListBox With {.Dock = DockStyle.Fill, .CheckOnClick = True, .DisplayMember = "Name"}
    Private m_pAddIn As AddInEntryPoint

    Public Sub New(ByVal pBounds As IEnvelope)
        Text = "ArcMap"
        ClientSize = New Drawing.Size(400, 300)
        StartPosition = FormStartPosition.Manual
        Location = New Drawing.Point(320, 0)
        Controls.Add(Contents)
        Controls.Add(ToolBar)
        AddHandler Contents.ItemCheck, AddressOf Contents_ItemCheck
        Display = New ScreenDisplay(pBounds, 800, Sub(d) ArcMap.MxDocument.Map.Draw(d))
        Dim sFolder As String = AppDomain.CurrentDomain.BaseDirectory
        ' ArcMap finds an add-in through its packaged configuration file, but here the assembly's
        ' types and attributes alone decide what is loaded.
        LoadAddIn(Assembly.LoadFrom(Path.Combine(sFolder, "AddGPSLayer.dll")))
        RegisterCommands(Assembly.LoadFrom(Path.Combine(sFolder, "GPSLayer.dll")))
        ToolBar.Items.Add("Save", Nothing, Sub() ChooseFile(New SaveFileDialog(), AddressOf ArcMap.MxDocument.Save))
        ToolBar.Items.Add("Open", Nothing, Sub() ChooseFile(New OpenFileDialog(), AddressOf OpenDocument))
        ShowContents()
    End Sub

    ''' <summary>Creates the class marked StartupObject, hands it the application, and adds a button for each Button class.</summary>
    Public Sub LoadAddIn(ByVal pAssembly As Assembly)
        For Each t In pAssembly.GetTypes()
            If t.IsDefined(GetType(StartupObjectAttribute), False) Then
                m_pAddIn = CType(Activator.CreateInstance(t), AddInEntryPoint)
                CallHidden(GetType(AddInEntryPoint), "Initialize", m_pAddIn, ArcMap)
            ElseIf t.IsSubclassOf(GetType(ESRI.ArcGIS.Desktop.AddIns.Button)) Then
                Dim pButton As Object = Activator.CreateInstance(t)
                ' OnUpdate is never called here, so each add-in button stays enabled, unlike
                ' ArcMap, which calls OnUpdate repeatedly to refresh a button's state.
                ToolBar.Items.Add(t.Name, Nothing, Sub() CallHidden(GetType(ESRI.ArcGIS.Desktop.AddIns.Button), "OnClick", pButton))
            End If
        Next
    End Sub

    Private Shared Sub CallHidden(ByVal t As Type, ByVal sMethod As String, ByVal pTarget As Object, ByVal ParamArray args() As Object)
        t.GetMethod(sMethod, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(pTarget, args)
    End Sub

    ''' <summary>
    ''' Calls the ComRegisterFunction methods as regasm does, then adds a button for each command in
    ''' ArcMap's command category, created from its CLSID and handed the application.
    ''' </summary>
    Public Sub RegisterCommands(ByVal pAssembly As Assembly)
        For Each t In pAssembly.GetTypes()
            For Each m In t.GetMethods(BindingFlags.Public Or BindingFlags.Static).Where(Function(f) f.IsDefined(GetType(ComRegisterFunctionAttribute), False))
                m.Invoke(Nothing, {t})
            Next
        Next
        Using pClasses As RegistryKey = Registry.ClassesRoot.OpenSubKey("CLSID")
            For Each sClassId In pClasses.GetSubKeyNames().Where(Function(k) pClasses.OpenSubKey(k & "\Implemented Categories\" & MxCommands.CATID) IsNot Nothing)
                Dim t As Type = AppDomain.CurrentDomain.GetAssemblies().SelectMany(Function(a) a.GetTypes()).FirstOrDefault(Function(c) c.GUID = New Guid(sClassId))
                If t Is Nothing Then Continue For
                Dim pCommand As BaseCommand = CType(Activator.CreateInstance(t), BaseCommand)
                pCommand.OnCreate(ArcMap)
                ' Enabled is read once here, when the button is made, whereas ArcMap reads a
                ' command's Enabled again each time it updates its toolbars.
                ToolBar.Items.Add(pCommand.Caption, Nothing, Sub() pCommand.OnClick()).Enabled = pCommand.Enabled
            Next
        End Using
    End Sub

    Private Sub ChooseFile(ByVal pDialog As FileDialog, ByVal pAction As Action(Of String))
        pDialog.Filter = "Map documents (*.mxd)|*.mxd"
        If pDialog.ShowDialog(Me) = DialogResult.OK Then pAction(pDialog.FileName)
    End Sub

    Public Sub OpenDocument(ByVal sPath As String)
        ArcMap.MxDocument.Open(sPath)
        ShowContents()
        Display.Invalidate(Nothing, True, esriScreenCache.esriNoScreenCache)
    End Sub

    Private Sub ShowContents()
        Contents.Items.Clear()
        Contents.Items.AddRange(ArcMap.MxDocument.Map.LayerList.ToArray())
        AddHandler ArcMap.MxDocument.Map.LayerAdded, Sub(l) Contents.Items.Add(l)
    End Sub

    ''' <summary>Ticking a layer sets Visible and draws the map.</summary>
    Private Sub Contents_ItemCheck(ByVal sender As Object, ByVal e As ItemCheckEventArgs)
        CType(Contents.Items(e.Index), ILayer).Visible = (e.NewValue = CheckState.Checked)
        Display.Invalidate(Nothing, True, esriScreenCache.esriNoScreenCache)
    End Sub

    Protected Overrides Sub OnFormClosed(ByVal e As FormClosedEventArgs)
        If m_pAddIn IsNot Nothing Then CallHidden(GetType(AddInEntryPoint), "Shutdown", m_pAddIn)
        MyBase.OnFormClosed(e)
    End Sub
End Class
