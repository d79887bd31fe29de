' Stand-in for ArcObjects' symbology control (ArcGIS is not on this machine): a list of the marker
' symbols of a style file. A style file here is an XML list of Item elements, each with a Name and one
' symbol in the form of the XML serializer stand-in (XMLSerializerClass).
Imports System.ComponentModel
Imports System.Windows.Forms
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.esriSystem

Namespace ESRI.ArcGIS.Controls

    Public Enum esriSymbologyStyleClass
        esriStyleClassMarkerSymbols
    End Enum

    Public Interface ISymbologyStyleClass
        Function GetSelectedItem() As IStyleGalleryItem
    End Interface

    Public Class StyleGalleryItem
        Implements IStyleGalleryItem
        Public Property Name As String
        Public Property Item As Object Implements IStyleGalleryItem.Item
        Public Overrides Function ToString() As String
            Return Name
        End Function
    End Class

    Public Class AxSymbologyControl
        Inherits ListBox
        Implements ISupportInitialize, ISymbologyStyleClass

        Public Event OnItemSelected(ByVal sender As Object, ByVal StyleGalleryItem As Object)

        Public Property StyleClass As esriSymbologyStyleClass

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            SuspendLayout()
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            ResumeLayout()
        End Sub

        ''' <summary>A file that isn't a style file throws, and the list keeps what it had.</summary>
        Public Sub LoadStyleFile(ByVal fileName As String)
            Dim pSerializer As New XMLSerializerClass()
            Dim pItems = From x In XElement.Load(fileName).<Item>
                         Select New StyleGalleryItem With {.Name = x.@Name,
                             .Item = CType(pSerializer.LoadFromString(x.Elements().Single().ToString(), Nothing, Nothing), IXMLPersistedObject).Object}
            Dim pLoaded() As StyleGalleryItem = pItems.ToArray()
            Items.Clear()
            Items.AddRange(pLoaded)
        End Sub

        ''' <summary>The control lists one style class at a time, so it is its own style class.</summary>
        Public Function GetStyleClass(ByVal styleClass As esriSymbologyStyleClass) As ISymbologyStyleClass
            Return Me
        End Function

        Public Function GetSelectedItem() As IStyleGalleryItem Implements ISymbologyStyleClass.GetSelectedItem
            Return CType(SelectedItem, IStyleGalleryItem)
        End Function

        Protected Overrides Sub OnSelectedIndexChanged(ByVal e As EventArgs)
            MyBase.OnSelectedIndexChanged(e)
            If SelectedItem IsNot Nothing Then RaiseEvent OnItemSelected(Me, SelectedItem)
        End Sub
    End Class

End Namespace
