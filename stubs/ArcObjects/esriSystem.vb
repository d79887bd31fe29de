' Stand-in for ArcObjects' esriSystem library (ArcGIS is not on this machine): the members that the
' GPS layer calls, doing their own work here.
Imports ESRI.ArcGIS.Display

Namespace ESRI.ArcGIS.esriSystem

    Public Enum esriDrawPhase
        esriDPGeography = 1
    End Enum

    Public Interface ITrackCancel
    End Interface

    Public Class UID
        Public Property Value As Object
    End Class

    Public Interface IPropertySet
        Sub SetProperty(ByVal Name As String, ByVal Value As Object)
        Function GetProperty(ByVal Name As String) As Object
    End Interface

    Public Class PropertySet
        Implements IPropertySet

        Private ReadOnly m_Values As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)

        Public Sub SetProperty(ByVal Name As String, ByVal Value As Object) Implements IPropertySet.SetProperty
            m_Values(Name) = Value
        End Sub

        Public Function GetProperty(ByVal Name As String) As Object Implements IPropertySet.GetProperty
            ' A name that was never set throws KeyNotFoundException here. Names match regardless
            ' of case.
            Return m_Values(Name)
        End Function
    End Class

    Public Interface IVariantStream
        Function Read() As Object
        Sub Write(ByVal Value As Object)
    End Interface

    Public Interface IPersistVariant
        Sub Load(ByVal Stream As IVariantStream)
        Sub Save(ByVal Stream As IVariantStream)
    End Interface

    Public Interface IXMLPersistedObject
        Property [Object] As Object
    End Interface

    Public Class XMLPersistedObjectClass
        Implements IXMLPersistedObject
        Public Property [Object] As Object Implements IXMLPersistedObject.Object
    End Class

    Public Interface IXMLSerializer
        Function SaveToString(ByVal obj As Object, ByVal env As Object, ByVal flags As Object) As String
        Function LoadFromString(ByVal xml As String, ByVal env As Object, ByVal flags As Object) As Object
    End Interface

    ''' <summary>
    ''' Writes a persisted symbol as one XML element named after its class, and reads it back into a
    ''' new symbol. Character marker symbols are the only symbols here.
    ''' </summary>
    Public Class XMLSerializerClass
        Implements IXMLSerializer

        Public Function SaveToString(ByVal obj As Object, ByVal env As Object, ByVal flags As Object) As String Implements IXMLSerializer.SaveToString
            ' ArcObjects' serializer takes any XML-persistable object and honours env and flags.
            ' This stub ignores env and flags and handles only character marker symbols. Anything
            ' else fails the casts.
            Dim pSymbol As ICharacterMarkerSymbol = CType(CType(obj, IXMLPersistedObject).Object, ICharacterMarkerSymbol)
            Dim pColor As IRgbColor = CType(pSymbol.Color, IRgbColor)
            Return (<CharacterMarkerSymbol CharacterIndex=<%= pSymbol.CharacterIndex %> Size=<%= pSymbol.Size %>
                        Angle=<%= pSymbol.Angle %> XOffset=<%= pSymbol.XOffset %> YOffset=<%= pSymbol.YOffset %>
                        Red=<%= pColor.Red %> Green=<%= pColor.Green %> Blue=<%= pColor.Blue %>
                        Font=<%= pSymbol.Font.Name %> FontSize=<%= pSymbol.Font.Size %>/>).ToString()
        End Function

        Public Function LoadFromString(ByVal xml As String, ByVal env As Object, ByVal flags As Object) As Object Implements IXMLSerializer.LoadFromString
            Dim x As XElement = XElement.Parse(xml)
            If x.Name <> "CharacterMarkerSymbol" Then Throw New NotSupportedException("Not a persisted symbol: " & x.Name.LocalName)
            Dim pSymbol As New CharacterMarkerSymbol With {
                .CharacterIndex = CInt(x.Attribute("CharacterIndex")), .Size = CDbl(x.Attribute("Size")),
                .Angle = CDbl(x.Attribute("Angle")), .XOffset = CDbl(x.Attribute("XOffset")), .YOffset = CDbl(x.Attribute("YOffset")),
                .Color = New RgbColor With {.Red = CInt(x.Attribute("Red")), .Green = CInt(x.Attribute("Green")), .Blue = CInt(x.Attribute("Blue"))},
                .Font = New stdole.StdFont With {.Name = x.@Font, .Size = CDec(x.Attribute("FontSize"))}}
            Return New XMLPersistedObjectClass With {.Object = pSymbol}
        End Function
    End Class

End Namespace
