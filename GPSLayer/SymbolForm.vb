Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Controls

''' <summary>
''' Dialog that sets MarkerSymbol; after an OK result, Nothing means the default marker is wanted.
''' </summary>
Public Class SymbolForm

    Private WithEvents AxSymbolControl1 As AxSymbologyControl
    Public MarkerSymbol As IMarkerSymbol

    Private Sub SymbolForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Dynamically create a new Symbology Control and place on top of the picture
        Dim c As New ESRI.ArcGIS.Controls.AxSymbologyControl
        ' The control is configured and added to the form between BeginInit and EndInit.
        c.BeginInit()
        With c
            .Location = pbSymbol.Location
            .Size = pbSymbol.Size
            .Name = "SymControl"
        End With
        Me.Controls.Add(c)
        c.EndInit()

        'bring the control to the front of everything
        c.BringToFront()
        Me.AxSymbolControl1 = c

        'Clean up
        pbSymbol.Visible = False
        ' Select stays disabled until a symbol is picked, because its handler reads MarkerSymbol.
        btnSelect.Enabled = False
    End Sub

    Private Sub btnLoad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLoad.Click
        'Prompts the user to select a new marker style file and loads it.

        'Open a file dialog 
        Dim ofDlg As New OpenFileDialog
        ofDlg.Filter = "Style files (*.ServerStyle)|*.ServerStyle"
        ofDlg.Title = "Load Style File"
        If ofDlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Try
                'Get file name from the dialog and load it into the control
                Dim styleFileName As String = ofDlg.FileName
                'Set Style Control to markers
                Me.AxSymbolControl1.StyleClass = esriSymbologyStyleClass.esriStyleClassMarkerSymbols
                'Load Symbol Style File
                Me.AxSymbolControl1.LoadStyleFile(styleFileName)
            Catch ex As Exception
                MsgBox("Could not open style file.")
            End Try
        End If
    End Sub

    Private Sub btnSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelect.Click
        '  Assign user selected color in the red, green, blue textboxes to the marker and return this form

        Try
            Dim rgb As IRgbColor
            rgb = MarkerSymbol.Color
            ' CByte accepts 0 to 255; text such as "256" or "abc" throws, so the message shows and
            ' the dialog stays open.
            rgb.Red = CByte(tbRed.Text)
            rgb.Green = CByte(tbGreen.Text)
            rgb.Blue = CByte(tbBlue.Text)
            MarkerSymbol.Color = rgb
            ' Setting DialogResult closes the modal dialog.
            Me.DialogResult = Windows.Forms.DialogResult.OK
        Catch ex As Exception
            MsgBox("Assigning color.")
        End Try
    End Sub

    Private Sub btnReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReset.Click
        'Use default style
        MarkerSymbol = Nothing
        ' Nothing with OK tells the caller to use the default marker.
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub SymbolSelected(ByVal sender As Object, ByVal StyleGalleryItem As Object) Handles AxSymbolControl1.OnItemSelected
        ' Called when the ESRI Symbology Control raises a symbol selected event
        btnSelect.Enabled = True

        Try
            ' Pull a marker symbol from what was returned
            Dim item As IStyleGalleryItem = AxSymbolControl1.GetStyleClass(AxSymbolControl1.StyleClass).GetSelectedItem
            ' A non-marker item returns early and keeps the previous MarkerSymbol; Select stays off
            ' while there is none.
            If Not TypeOf item.Item Is IMarkerSymbol Then
                btnSelect.Enabled = Not MarkerSymbol Is Nothing
                MsgBox("Not a marker symbol.")
                Return
            End If
            MarkerSymbol = item.Item
            ' For a nice user feel, update the RGB numeric text boxes
            Dim color As IRgbColor = MarkerSymbol.Color
            ' Refilling the boxes means Select reapplies this symbol's own colour unless the user
            ' edits them.
            tbRed.Text = color.Red.ToString
            tbGreen.Text = color.Green.ToString
            tbBlue.Text = color.Blue.ToString
        Catch ex As Exception
            MsgBox("Error selecting symbol.")
        End Try

    End Sub
End Class
