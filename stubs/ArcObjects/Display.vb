' Stand-in for ArcObjects' Display library (ArcGIS is not on this machine). There is no renderer
' here: the screen display draws by writing each drawing call to standard output.
Imports System.Globalization
Imports System.Threading
Imports ESRI.ArcGIS.Geometry

Namespace ESRI.ArcGIS.Display

    Public Enum esriScreenCache As Short
        esriAllScreenCaches = -2
        esriNoScreenCache = -1
    End Enum

    Public Interface IDisplayTransformation
        Property VisibleBounds As IEnvelope
        Property ReferenceScale As Double
        ReadOnly Property ScaleRatio As Double
        Function FromPoints(ByVal points As Double) As Double
    End Interface

    Public Interface IDisplay
        ReadOnly Property DisplayTransformation As IDisplayTransformation
    End Interface

    Public Interface IScreenDisplay
        Inherits IDisplay
        Sub StartDrawing(ByVal hDC As Integer, ByVal cacheID As Short)
        Sub SetSymbol(ByVal sym As ISymbol)
        Sub DrawPoint(ByVal Point As IGeometry)
        Sub FinishDrawing()
        Sub Invalidate(ByVal rect As IEnvelope, ByVal [erase] As Boolean, ByVal cacheID As Short)
    End Interface

    ''' <summary>
    ''' Maps the visible bounds onto a device of the given size in pixels, at 96 pixels an inch.
    ''' </summary>
    Public Class DisplayTransformation
        Implements IDisplayTransformation

        ''' <summary>
        ''' The resolution is fixed here at 96 pixels an inch, whatever the device, whereas
        ''' ArcObjects takes the resolution from the device it draws on.
        ''' </summary>
        Private Const Dpi As Double = 96, MetresPerDegree As Double = 111319.49
        Private ReadOnly m_iWidth As Integer
        Private m_pBounds As Envelope

        Public Sub New(ByVal pBounds As IEnvelope, ByVal iWidth As Integer)
            m_pBounds = CType(pBounds, Envelope)
            m_iWidth = iWidth
        End Sub

        ''' <summary>Reads give a copy; setting new bounds is written to standard output.</summary>
        Public Property VisibleBounds As IEnvelope Implements IDisplayTransformation.VisibleBounds
            Get
                Dim pCopy As New Envelope With {.SpatialReference = m_pBounds.SpatialReference}
                pCopy.PutCoords(m_pBounds.XMin, m_pBounds.YMin, m_pBounds.XMax, m_pBounds.YMax)
                Return pCopy
            End Get
            Set(ByVal value As IEnvelope)
                m_pBounds = CType(value, Envelope)
                Console.WriteLine("VisibleBounds " & m_pBounds.ToString())
            End Set
        End Property

        Public Property ReferenceScale As Double Implements IDisplayTransformation.ReferenceScale

        ''' <summary>Ground distance over screen distance, with degrees taken at the equator.</summary>
        Public ReadOnly Property ScaleRatio As Double Implements IDisplayTransformation.ScaleRatio
            Get
                Return (m_pBounds.XMax - m_pBounds.XMin) * MetresPerDegree / (m_iWidth / Dpi * 0.0254)
            End Get
        End Property

        ''' <summary>Map units for a size in points (1/72 inch).</summary>
        Public Function FromPoints(ByVal points As Double) As Double Implements IDisplayTransformation.FromPoints
            Return points / 72 * Dpi * (m_pBounds.XMax - m_pBounds.XMin) / m_iWidth
        End Function
    End Class

    ''' <summary>
    ''' Invalidate queues the repaint on the message loop, as Windows does: DisplayStarted, the map's
    ''' visible layers drawn through the callback the map's window hands in, DisplayFinished.
    ''' </summary>
    Public Class ScreenDisplay
        Implements IScreenDisplay

        Public Event DisplayInvalidated(ByVal Display As IDisplay, ByVal rect As IEnvelope, ByVal [erase] As Boolean, ByVal cacheID As Short)
        Public Event DisplayScrolled(ByVal Display As IDisplay, ByVal deltaX As Integer, ByVal deltaY As Integer)
        Public Event DisplayStarted(ByVal Display As IDisplay)
        Public Event DisplayFinished(ByVal Display As IDisplay)

        Private ReadOnly m_pTransformation As DisplayTransformation
        Private ReadOnly m_DrawLayers As Action(Of IDisplay)
        Private m_pSymbol As ISymbol
        Private m_bRepaintQueued As Boolean

        Public Sub New(ByVal pBounds As IEnvelope, ByVal iWidth As Integer, ByVal drawLayers As Action(Of IDisplay))
            m_pTransformation = New DisplayTransformation(pBounds, iWidth)
            m_DrawLayers = drawLayers
        End Sub

        Public ReadOnly Property DisplayTransformation As IDisplayTransformation Implements IDisplay.DisplayTransformation
            Get
                Return m_pTransformation
            End Get
        End Property

        ''' <summary>
        ''' The device context and cache ID are ignored here, whereas ArcObjects draws into the
        ''' device context and cache it is given.
        ''' </summary>
        Public Sub StartDrawing(ByVal hDC As Integer, ByVal cacheID As Short) Implements IScreenDisplay.StartDrawing
            m_pSymbol = Nothing
        End Sub

        Public Sub SetSymbol(ByVal sym As ISymbol) Implements IScreenDisplay.SetSymbol
            m_pSymbol = sym
        End Sub

        Public Sub DrawPoint(ByVal Point As IGeometry) Implements IScreenDisplay.DrawPoint
            Dim pPoint As IPoint = CType(Point, IPoint)
            ' Only character marker symbols work here, and their angle and offsets are not output,
            ' whereas ArcObjects draws a point with any marker symbol that has been set.
            Dim pSymbol As ICharacterMarkerSymbol = CType(m_pSymbol, ICharacterMarkerSymbol)
            Dim pColor As IRgbColor = CType(pSymbol.Color, IRgbColor)
            Console.WriteLine(String.Format(CultureInfo.InvariantCulture, "DrawPoint {0:F6} {1:F6} {2} {3} {4}pt RGB({5},{6},{7})",
                pPoint.X, pPoint.Y, pSymbol.Font.Name, pSymbol.CharacterIndex, pSymbol.Size, pColor.Red, pColor.Green, pColor.Blue))
        End Sub

        Public Sub FinishDrawing() Implements IScreenDisplay.FinishDrawing
            m_pSymbol = Nothing
        End Sub

        Public Sub Invalidate(ByVal rect As IEnvelope, ByVal [erase] As Boolean, ByVal cacheID As Short) Implements IScreenDisplay.Invalidate
            Console.WriteLine("Invalidate " & If(rect Is Nothing, "all", rect.ToString()))
            RaiseEvent DisplayInvalidated(Me, rect, [erase], cacheID)
            ' The whole map is redrawn here whatever rect says, and only one repaint is queued for
            ' any number of calls made before it runs, whereas ArcObjects invalidates only the
            ' given rectangle.
            If m_bRepaintQueued Then Return
            m_bRepaintQueued = True
            SynchronizationContext.Current.Post(AddressOf Repaint, Nothing)
        End Sub

        Private Sub Repaint(ByVal state As Object)
            m_bRepaintQueued = False
            RaiseEvent DisplayStarted(Me)
            m_DrawLayers(Me)
            RaiseEvent DisplayFinished(Me)
        End Sub
    End Class

    Public Interface ISymbol
    End Interface

    Public Interface IColor
    End Interface

    Public Interface IRgbColor
        Inherits IColor
        Property Red As Integer
        Property Green As Integer
        Property Blue As Integer
    End Interface

    Public Class RgbColor
        Implements IRgbColor
        Public Property Red As Integer Implements IRgbColor.Red
        Public Property Green As Integer Implements IRgbColor.Green
        Public Property Blue As Integer Implements IRgbColor.Blue
    End Class

    Public Interface IMarkerSymbol
        Inherits ISymbol
        Property Color As IColor
        Property Size As Double
        Property Angle As Double
        Property XOffset As Double
        Property YOffset As Double
    End Interface

    Public Interface ICharacterMarkerSymbol
        Inherits IMarkerSymbol
        Property CharacterIndex As Integer
        Property Font As stdole.IFontDisp
    End Interface

    Public Class CharacterMarkerSymbol
        Implements ICharacterMarkerSymbol
        Public Property Color As IColor Implements IMarkerSymbol.Color
        Public Property Size As Double Implements IMarkerSymbol.Size
        Public Property Angle As Double Implements IMarkerSymbol.Angle
        Public Property XOffset As Double Implements IMarkerSymbol.XOffset
        Public Property YOffset As Double Implements IMarkerSymbol.YOffset
        Public Property CharacterIndex As Integer Implements ICharacterMarkerSymbol.CharacterIndex
        Public Property Font As stdole.IFontDisp Implements ICharacterMarkerSymbol.Font
    End Class

    Public Interface IStyleGalleryItem
        ReadOnly Property Item As Object
    End Interface

End Namespace

Namespace stdole

    Public Interface IFontDisp
        Property Name As String
        Property Size As Decimal
    End Interface

    ''' <summary>Stand-in for OLE's font object: a name and a size in points.</summary>
    Public Class StdFont
        Implements IFontDisp
        Public Property Name As String Implements IFontDisp.Name
        Public Property Size As Decimal Implements IFontDisp.Size
    End Class

End Namespace
