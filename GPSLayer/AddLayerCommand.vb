Option Strict On
Option Explicit On

Imports System
Imports System.Runtime.InteropServices
Imports System.Drawing
Imports System.Windows.Forms

Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports System.Diagnostics

''' <summary>
''' ComClass gives the class its COM identity, ClassId.
''' </summary>
<ComClass(AddLayerCommand.ClassId, AddLayerCommand.InterfaceId, AddLayerCommand.EventsId), _
ProgId("GPSLayer.AddLayerCommand")> _
Public NotInheritable Class AddLayerCommand
	Inherits BaseCommand

#Region "COM Registration Function(s)"
	<ComRegisterFunction(), ComVisible(False)> _
	Public Shared Sub RegisterFunction(ByVal registerType As Type)
		' Required for ArcGIS Component Category Registrar support
		ArcGISCategoryRegistration(registerType)
	End Sub

	<ComUnregisterFunction(), ComVisible(False)> _
	Public Shared Sub UnregisterFunction(ByVal registerType As Type)
		' Required for ArcGIS Component Category Registrar support
		ArcGISCategoryUnregistration(registerType)
	End Sub

#Region "ArcGIS Component Category Registrar generated code"
	''' <summary>
	''' Required method for ArcGIS Component Category registration -
	''' Do not modify the contents of this method with the code editor.
	''' </summary>
	Private Shared Sub ArcGISCategoryRegistration(ByVal registerType As Type)
		' Doubled braces become literal braces, giving for example
		' "HKEY_CLASSES_ROOT\CLSID\{1220bed4-185e-44eb-900f-3476729c1412}".
		Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
		MxCommands.Register(regKey)

	End Sub
	''' <summary>
	''' Required method for ArcGIS Component Category unregistration -
	''' Do not modify the contents of this method with the code editor.
	''' </summary>
	Private Shared Sub ArcGISCategoryUnregistration(ByVal registerType As Type)
		Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
		MxCommands.Unregister(regKey)

	End Sub

#End Region
#End Region

    Public Const ClassId As String = "1220bed4-185e-44eb-900f-3476729c1412"
    Public Const InterfaceId As String = "1c40b5a6-b95f-4cd3-8afe-7f1f0f20031d"
    Public Const EventsId As String = "12c61582-6205-454d-902b-c6042e132ba3" 'These GUIDs provide the COM identity for this class and its COM interfaces. If you change them, existing clients will no longer be able to access the class.

    'A variable for holding a reference to the application can be useful.
    Private m_application As IApplication

    Public Sub New()
        'Base class constructor will set necessary values for category, caption, message, toolTip, name, and bitmap
        MyBase.New()

        MyBase.m_category = "GPS" 'localizable text
        MyBase.m_caption = "Add GPS Layer" 'localizable text 
        MyBase.m_message = "" 'localizable text 
        MyBase.m_toolTip = "Add GPS Layer" 'localizable text 
        MyBase.m_name = "GPS_AddGPSLayer" 'unique id, non-localizable (e.g. "MyCategory_MyCommand")
        Try
            Dim bitmapResourceName As String = Me.GetType().Name + ".bmp"
            ' The bitmap is read as a resource named after the class, here "AddLayerCommand.bmp".
            ' If it is missing, the error is only traced and the command is still built.
            MyBase.m_bitmap = New Bitmap(Me.GetType(), bitmapResourceName)
        Catch ex As Exception
            System.Diagnostics.Trace.WriteLine(ex.Message, "Invalid Bitmap")
        End Try
    End Sub

    'overrides
    Public Overrides Sub OnCreate(ByVal hook As Object)
        If hook Is Nothing Then
            Return
        End If

        m_application = CType(hook, IApplication)

        'Disable if it is not ArcMap
        If TypeOf hook Is IMxApplication Then
            MyBase.m_enabled = True
        Else
            MyBase.m_enabled = False
        End If
    End Sub

    Public Overrides Sub OnClick()
        ' This relies on OnCreate having stored the application. The command is only enabled when
        ' the hook is ArcMap.
        Dim pMxDocument As IMxDocument = CType(m_application.Document, IMxDocument)
        Dim pMap As IMap = pMxDocument.FocusMap

        Dim pLayer As ILayer
        Dim pLayers As IEnumLayer
        ' Nothing as the type filter returns every layer, and True also walks into group layers,
        ' so a GPS layer nested in a group still counts as already added.
        pLayers = pMap.Layers(Nothing, True)
        pLayers.Reset()
        pLayer = pLayers.Next
        While (Not pLayer Is Nothing)
            If TypeOf (pLayer) Is IGPSLayer Then
                MsgBox("Layer already added", MsgBoxStyle.Exclamation)
                Return
            End If
            pLayer = pLayers.Next
        End While

        ' Reached only when the walk found no IGPSLayer, so this command never adds a second GPS
        ' layer to the focus map.
        pMap.AddLayer(New GPSLayerClass)
    End Sub

End Class
