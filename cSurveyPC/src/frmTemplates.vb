Namespace cSurveyPC
    ''' <summary>
    ''' Lists the templates; in save mode it asks the name of a new one, otherwise it deletes them.
    ''' </summary>
    Public Class frmTemplates
        Inherits cForm

        ''' <summary>
        ''' In save mode the name box and OK show and Delete is hidden; otherwise only Delete shows.
        ''' </summary>
        Public Sub New(TemplatesPath As String, Templates As List(Of cSurvey.cTemplateEntry), SaveMode As Boolean)
            InitializeComponent()
            For Each oTemplate As cSurvey.cTemplateEntry In Templates
                lstTemplates.Items.Add(oTemplate)
            Next
            ' The items are the template entries themselves, shown by their Name property, so
            ' SelectedItem is the entry and carries its Filename.
            lstTemplates.DisplayMember = "Name"
            txtName.Visible = SaveMode
            cmdOk.Visible = SaveMode
            cmdDelete.Visible = Not SaveMode
        End Sub

        Private Sub lstTemplates_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstTemplates.SelectedIndexChanged
            ' Picking a template copies its name into the box, so saving then reuses that name.
            If lstTemplates.SelectedItem IsNot Nothing Then txtName.Text = lstTemplates.SelectedItem.Name
        End Sub

        Private Sub txtName_TextChanged(sender As Object, e As EventArgs) Handles txtName.TextChanged
            ' OK is enabled only for a non-blank name with no character invalid in a file name;
            ' "cave/2", for example, keeps it disabled.
            cmdOk.Enabled = txtName.Text.Trim <> "" AndAlso txtName.Text.IndexOfAny(IO.Path.GetInvalidFileNameChars) < 0
        End Sub

        Private Sub cmdDelete_Click(sender As Object, e As EventArgs) Handles cmdDelete.Click
            If lstTemplates.SelectedItem Is Nothing Then Exit Sub
            ' The file goes first, then the entry from the list box; the Templates list given to
            ' the constructor is not changed.
            IO.File.Delete(lstTemplates.SelectedItem.Filename)
            lstTemplates.Items.Remove(lstTemplates.SelectedItem)
        End Sub
    End Class
End Namespace
