' Stand-in for ArcObjects' Geometry library (ArcGIS is not on this machine): points, envelopes and
' the geographic coordinate systems that the GPS layer uses.
Namespace ESRI.ArcGIS.Geometry

    Public Enum esriSRGeoCSType
        esriSRGeoCS_WGS1984 = 4326
    End Enum

    Public Interface ISpatialReference
        ReadOnly Property FactoryCode As Integer
    End Interface

    Public Interface IGeographicCoordinateSystem
        Inherits ISpatialReference
    End Interface

    Public Class GeographicCoordinateSystem
        Implements IGeographicCoordinateSystem
        Public Sub New(ByVal iFactoryCode As Integer)
            FactoryCode = iFactoryCode
        End Sub
        Public ReadOnly Property FactoryCode As Integer Implements ISpatialReference.FactoryCode
    End Class

    Public Interface ISpatialReferenceFactory
        Function CreateGeographicCoordinateSystem(ByVal gcsType As Integer) As IGeographicCoordinateSystem
    End Interface

    Public Class SpatialReferenceEnvironmentClass
        Implements ISpatialReferenceFactory
        Public Function CreateGeographicCoordinateSystem(ByVal gcsType As Integer) As IGeographicCoordinateSystem Implements ISpatialReferenceFactory.CreateGeographicCoordinateSystem
            Return New GeographicCoordinateSystem(gcsType)
        End Function
    End Class

    Public Interface IGeometry
        Property SpatialReference As ISpatialReference
        ReadOnly Property IsEmpty As Boolean
    End Interface

    Public Interface IPoint
        Inherits IGeometry
        Property X As Double
        Property Y As Double
        Sub PutCoords(ByVal X As Double, ByVal Y As Double)
        Sub Project(ByVal newReferenceSystem As ISpatialReference)
    End Interface

    Public Interface IEnvelope
        Inherits IGeometry
        Sub PutCoords(ByVal XMin As Double, ByVal YMin As Double, ByVal XMax As Double, ByVal YMax As Double)
        Sub CenterAt(ByVal p As IPoint)
    End Interface

    Public Interface IRelationalOperator
        Function Contains(ByVal other As IGeometry) As Boolean
    End Interface

    Public Class Point
        Implements IPoint

        Public Property SpatialReference As ISpatialReference Implements IGeometry.SpatialReference
        Public Property X As Double = Double.NaN Implements IPoint.X
        Public Property Y As Double = Double.NaN Implements IPoint.Y

        Public ReadOnly Property IsEmpty As Boolean Implements IGeometry.IsEmpty
            Get
                Return Double.IsNaN(X) OrElse Double.IsNaN(Y)
            End Get
        End Property

        Public Sub PutCoords(ByVal X As Double, ByVal Y As Double) Implements IPoint.PutCoords
            Me.X = X
            Me.Y = Y
        End Sub

        ''' <summary>
        ''' Only geographic systems exist here, so a point projected into the system it is in keeps its
        ''' coordinates; there is no transformation between two different ones.
        ''' </summary>
        Public Sub Project(ByVal newReferenceSystem As ISpatialReference) Implements IPoint.Project
            ' Public ArcObjects projects a point's coordinates into the new system. This stub
            ' never transforms. A differing factory code throws NotSupportedException. Otherwise
            ' the new reference is only assigned and X and Y stay as they were.
            If SpatialReference IsNot Nothing AndAlso newReferenceSystem.FactoryCode <> SpatialReference.FactoryCode Then
                Throw New NotSupportedException("No transformation from " & SpatialReference.FactoryCode & " to " & newReferenceSystem.FactoryCode)
            End If
            SpatialReference = newReferenceSystem
        End Sub
    End Class

    Public Class Envelope
        Implements IEnvelope, IRelationalOperator

        Public Property SpatialReference As ISpatialReference Implements IGeometry.SpatialReference
        Public Property XMin As Double = Double.NaN
        Public Property YMin As Double = Double.NaN
        Public Property XMax As Double = Double.NaN
        Public Property YMax As Double = Double.NaN

        Public ReadOnly Property IsEmpty As Boolean Implements IGeometry.IsEmpty
            Get
                Return Double.IsNaN(XMin)
            End Get
        End Property

        Public Sub PutCoords(ByVal XMin As Double, ByVal YMin As Double, ByVal XMax As Double, ByVal YMax As Double) Implements IEnvelope.PutCoords
            Me.XMin = XMin
            Me.YMin = YMin
            Me.XMax = XMax
            Me.YMax = YMax
        End Sub

        Public Sub CenterAt(ByVal p As IPoint) Implements IEnvelope.CenterAt
            Dim dHalfWidth As Double = (XMax - XMin) / 2, dHalfHeight As Double = (YMax - YMin) / 2
            PutCoords(p.X - dHalfWidth, p.Y - dHalfHeight, p.X + dHalfWidth, p.Y + dHalfHeight)
        End Sub

        ''' <summary>Points are the only geometries tested against an envelope here.</summary>
        Public Function Contains(ByVal other As IGeometry) As Boolean Implements IRelationalOperator.Contains
            ' Public ArcObjects accepts any geometry here. This stub casts to IPoint, so any other
            ' geometry fails with InvalidCastException. Its bounds test is inclusive, so a point
            ' on an edge counts as contained.
            Dim p As IPoint = CType(other, IPoint)
            Return p.X >= XMin AndAlso p.X <= XMax AndAlso p.Y >= YMin AndAlso p.Y <= YMax
        End Function

        Public Overrides Function ToString() As String
            Return String.Format(Globalization.CultureInfo.InvariantCulture, "{0:F6} {1:F6} {2:F6} {3:F6}", XMin, YMin, XMax, YMax)
        End Function
    End Class

    Public Class EnvelopeClass
        Inherits Envelope
    End Class

End Namespace
