' A map layer that draws nothing itself but hosts a GPS controller form, handing it the display,
' spatial reference and marker symbol the map supplies. Setting Visible to True creates or reuses
' the form and pushes the current state into it, while setting it to False shuts the form down and
' drops it. Two symbols are kept: a user symbol stored as XML in application settings, loaded by
' the constructor and rewritten by SetSymbol, and a document symbol read from the map document
' stream. The user symbol takes precedence whenever both exist.
Imports System.Runtime.InteropServices
Imports System.Runtime.InteropServices.ComTypes

Imports ESRI.ArcGIS
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Controls
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.ArcMapUI

<ComClass("4398611e-297d-4ea8-996f-899ddb735c8d", "b81fde1a-90bd-4752-81d2-96df734c99fc", "f3bcc750-6afe-4f37-ab9c-0845f5a7f9f0"), ProgId("GPSLayer.GPSLayerClass")> _
Public Class GPSLayerClass
    Implements ILayer, IPersistVariant, IGPSLayer

    Private m_sName As String = "GPS"
    Private m_bVisible As Boolean = False
    ' This will be the GPS form for this layer
    Private m_pGPSForm As GPSControllerForm = Nothing
    Private m_pUserMarkerSymbol As IMarkerSymbol ' This is the current user-selected symbol
    Private m_pDocMarkerSymbol As IMarkerSymbol ' This is the current map document marker symbol
    Private m_pDisplay As IDisplay
    Private m_pSR As ISpatialReference

    ' Class constructor.  
    Public Sub New()
        ' Loads the user symbol saved in settings, so it is ready before any map document is
        ' loaded or the form is shown.
        GetUserMarkerSymbol()
    End Sub

    Public Function GetDisplay() As IDisplay Implements IGPSLayer.GetDisplay
        Return m_pDisplay
    End Function

    ''' <summary>
    ''' Passing Nothing clears the user choice, and the form then falls back to the document symbol
    ''' if one was loaded; the settings are rewritten in either case.
    ''' </summary>
    Public Sub SetSymbol(ByVal pMarkerSymbol As IMarkerSymbol) Implements IGPSLayer.SetSymbol
        m_pUserMarkerSymbol = pMarkerSymbol
        If m_pUserMarkerSymbol Is Nothing Then
            If Not m_pDocMarkerSymbol Is Nothing Then
                m_pGPSForm.SetMarkerSymbol(m_pDocMarkerSymbol)
            End If
        End If

        SetUserMarkerSymbol()
    End Sub

#Region "Layer Implementation"

    ''' <summary>
    ''' Before the first Draw no display is known, so an empty envelope is returned; afterwards it
    ''' is the visible extent of the last display drawn to.
    ''' </summary>
    Public ReadOnly Property AreaOfInterest() As IEnvelope Implements ILayer.AreaOfInterest
        Get
            If m_pDisplay Is Nothing Then
                Return New EnvelopeClass()
            Else
                Return m_pDisplay.DisplayTransformation.VisibleBounds
            End If
        End Get
    End Property

    ''' <summary>
    ''' Always reports a cached layer; the assigned value is ignored.
    ''' </summary>
    Public Property Cached() As Boolean Implements ILayer.Cached
        Get
            Return True
        End Get
        Set(ByVal Value As Boolean)

        End Set
    End Property

    ''' <summary>
    ''' Nothing is drawn here; the call only captures the display. The display is compared by
    ''' reference, so it is forwarded to the form only when the instance changes.
    ''' </summary>
    Public Sub Draw(ByVal DrawPhase As esriDrawPhase, ByVal Display As IDisplay, ByVal TrackCancel As ITrackCancel) Implements ILayer.Draw
        If Not Display Is m_pDisplay Then
            m_pDisplay = Display
            If Not m_pGPSForm Is Nothing Then
                m_pGPSForm.SetDisplay(Display)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Both scale limits read as zero and ignore assignments.
    ''' </summary>
    Public Property MaximumScale() As Double Implements ILayer.MaximumScale
        Get
            Return 0
        End Get
        Set(ByVal Value As Double)

        End Set
    End Property

    Public Property MinimumScale() As Double Implements ILayer.MinimumScale
        Get
            Return 0
        End Get
        Set(ByVal Value As Double)

        End Set
    End Property

    Public Property Name() As String Implements ILayer.Name
        Get
            Return m_sName
        End Get
        Set(ByVal Value As String)
            m_sName = Value
        End Set
    End Property

    Public Property ShowTips() As Boolean Implements ILayer.ShowTips
        Get
            Return False
        End Get
        Set(ByVal Value As Boolean)

        End Set
    End Property

    ''' <summary>
    ''' The reference is kept even when no form exists, so Visible can pass it to a form created
    ''' later.
    ''' </summary>
    Public WriteOnly Property SpatialReference() As ESRI.ArcGIS.Geometry.ISpatialReference Implements ILayer.SpatialReference
        Set(ByVal sr As ESRI.ArcGIS.Geometry.ISpatialReference)
            m_pSR = sr
            If Not m_pGPSForm Is Nothing Then
                m_pGPSForm.SetSpatialRef(m_pSR)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Only the geography phase is requested, so the map calls Draw only in that phase.
    ''' </summary>
    Public ReadOnly Property SupportedDrawPhases() As Integer Implements ILayer.SupportedDrawPhases
        Get
            'Draw the GPS output on the esriDPGeography draw phase
            Return esriDrawPhase.esriDPGeography
        End Get
    End Property

    Public ReadOnly Property TipText(ByVal x As Double, ByVal y As Double, ByVal Tolerance As Double) As String Implements ILayer.TipText
        Get
            Return vbNullString
        End Get
    End Property

    Public ReadOnly Property Valid() As Boolean Implements ILayer.Valid
        Get
            Return True
        End Get
    End Property

    Public Property Visible() As Boolean Implements ILayer.Visible
        Get
            Return m_bVisible
        End Get
        Set(ByVal value As Boolean)
            If value = True Then

                Dim bCreateNew As Boolean = False
                If m_pGPSForm Is Nothing Then
                    bCreateNew = True
                Else
                    ' A closed form reports Created as False and cannot be shown again, so the
                    ' reference is dropped and a new form is built.
                    If m_pGPSForm.Created = False Then
                        m_pGPSForm = Nothing
                        GC.Collect()
                        bCreateNew = True
                    End If
                End If
                If bCreateNew Then
                    m_pGPSForm = New GPSControllerForm()
                    ' Gives the new form a reference back to this layer.
                    m_pGPSForm.SetLayer(Me)
                End If

                ' Check for user symbol
                If Not m_pUserMarkerSymbol Is Nothing Then
                    m_pGPSForm.SetMarkerSymbol(m_pUserMarkerSymbol)
                ElseIf Not m_pDocMarkerSymbol Is Nothing Then
                    m_pGPSForm.SetMarkerSymbol(m_pDocMarkerSymbol)
                End If
                If (Not m_pDisplay Is Nothing) Then
                    m_pGPSForm.SetDisplay(m_pDisplay)
                End If
                ' Sent even when Nothing, so the form always receives the layer's current spatial
                ' reference.
                m_pGPSForm.SetSpatialRef(m_pSR)
                m_pGPSForm.Show()
            Else
                If Not m_pGPSForm Is Nothing Then
                    ' The form is shut down before it is hidden and released, and a later Visible
                    ' = True builds a fresh one.
                    m_pGPSForm.ShutDown()
                    If m_pGPSForm.Visible = True Then
                        m_pGPSForm.Hide()
                    End If
                    m_pGPSForm = Nothing
                    GC.Collect()
                End If
            End If
            m_bVisible = value
        End Set

    End Property

    ''' <summary>
    ''' The UID value matches the ProgId declared on this class.
    ''' </summary>
    Public ReadOnly Property ID() As ESRI.ArcGIS.esriSystem.UID Implements ILayer.ID
        Get
            Dim pUID As UID
            pUID = New UID
            pUID.Value = "GPSLayer.GPSLayerClass"
            Return pUID
        End Get
    End Property

#End Region

#Region "PersistVariant implementation"

    ''' <summary>
    ''' Reads one object from the document stream. A failed read or a Nothing result leaves the
    ''' earlier document symbol in place.
    ''' </summary>
    Public Sub Load(ByVal Stream As IVariantStream) Implements IPersistVariant.Load
        Dim pDocSymbol As IMarkerSymbol = Nothing
        Try
            pDocSymbol = Stream.Read()
        Catch ex As Exception
            pDocSymbol = Nothing
        End Try
        If Not pDocSymbol Is Nothing Then
            m_pDocMarkerSymbol = pDocSymbol
        End If

        ' Releases this side's COM reference to the stream once reading is finished.
        If Marshal.IsComObject(Stream) Then Marshal.ReleaseComObject(Stream)

    End Sub

    ''' <summary>
    ''' Only the user symbol is written, and only when one is set. With no user symbol, nothing is
    ''' written, and Load later keeps the earlier document symbol.
    ''' </summary>
    Public Sub Save(ByVal Stream As IVariantStream) Implements IPersistVariant.Save
        If m_pUserMarkerSymbol Is Nothing Then
            Return
        End If

        Try
            Stream.Write(m_pUserMarkerSymbol)
        Catch ex As Exception

        End Try

        If Marshal.IsComObject(Stream) Then Marshal.ReleaseComObject(Stream)
    End Sub

#End Region

    ''' <summary>
    ''' Serializes the user symbol to an XML string with the ArcObjects XML serializer and stores it
    ''' in application settings, where GetUserMarkerSymbol reads it back on the next construction.
    ''' </summary>
    Private Sub SetUserMarkerSymbol()
        If m_pUserMarkerSymbol Is Nothing Then
            My.Settings.MarkerSymbol = ""
            My.Settings.Save()
        End If

        Try
            Dim pXmlPersistedObject As IXMLPersistedObject
            pXmlPersistedObject = New XMLPersistedObjectClass()
            pXmlPersistedObject.Object = m_pUserMarkerSymbol
            Dim pXMLSerializer As IXMLSerializer = New XMLSerializerClass()
            Dim sSaveXML As String = pXMLSerializer.SaveToString(pXmlPersistedObject, Nothing, Nothing)


            My.Settings.MarkerSymbol = sSaveXML
            My.Settings.Save()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' A missing or empty setting means no saved symbol. Any parse failure is swallowed, leaving
    ''' the user symbol Nothing.
    ''' </summary>
    Private Sub GetUserMarkerSymbol()
        Dim sLoadXML As String = My.Settings.MarkerSymbol
        If sLoadXML Is Nothing Or sLoadXML = "" Then
            Return
        End If
        Try
            Dim pXMLSerializer As IXMLSerializer = New XMLSerializerClass()
            Dim pXmlPersistedObject As IXMLPersistedObject
            pXmlPersistedObject = pXMLSerializer.LoadFromString(sLoadXML, Nothing, Nothing)
            m_pUserMarkerSymbol = pXmlPersistedObject.Object
        Catch ex As Exception

        End Try

    End Sub

End Class
