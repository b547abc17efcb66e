Namespace cSurveyPC
    ''' <summary>
    ''' Shows an image item's picture and lets the user replace it from a file.
    ''' </summary>
    Public Class frmImageEdit
        Inherits cForm

        ''' <summary>
        ''' The item gets the picture back only in OnFormClosed; until then the picture box holds
        ''' the working image.
        ''' </summary>
        Private oItem As cSurvey.Design.Items.cItemImage
        Private picImage As New PictureBox With {.Dock = DockStyle.Fill, .SizeMode = PictureBoxSizeMode.Zoom}

        Public Sub New(Survey As cSurvey.cSurvey, Item As cSurvey.Design.Items.cIItemImage)
            oItem = Item
            ' Shows the item's current image; the item is left untouched while the dialog is open.
            picImage.Image = oItem.Image
            Dim cmdBrowse As New Button With {.Text = "Browse...", .AutoSize = True}
            AddHandler cmdBrowse.Click, AddressOf cmdBrowse_Click
            Dim cmdOk As New Button With {.Text = "OK", .DialogResult = DialogResult.OK}
            Dim cmdCancel As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel}
            Dim pnlButtons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .AutoSize = True}
            pnlButtons.Controls.AddRange({cmdBrowse, cmdOk, cmdCancel})
            Controls.AddRange({picImage, pnlButtons})
            AcceptButton = cmdOk
            CancelButton = cmdCancel
            ClientSize = New Size(400, 360)
            Text = "Image"
        End Sub

        Private Sub cmdBrowse_Click(sender As Object, e As EventArgs)
            Using oDialog As New OpenFileDialog With {.Filter = "Images|*.png;*.jpg;*.jpeg;*.bmp;*.gif|All files|*.*"}
                ' A cancelled file dialog keeps the picture shown; browsing twice keeps only the
                ' last file.
                If oDialog.ShowDialog(Me) = DialogResult.OK Then picImage.Image = Image.FromFile(oDialog.FileName)
            End Using
        End Sub

        Protected Overrides Sub OnFormClosed(e As FormClosedEventArgs)
            ' Only OK writes back: Browse followed by Cancel or the close box leaves the item's
            ' image as it was.
            If DialogResult = DialogResult.OK Then oItem.Image = picImage.Image
            ' The base call comes after, so FormClosed handlers see the item already updated.
            MyBase.OnFormClosed(e)
        End Sub
    End Class
End Namespace
