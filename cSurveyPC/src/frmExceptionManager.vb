Namespace cSurveyPC
    ''' <summary>
    ''' Shows an exception that reached the user, with the survey it happened in.
    ''' </summary>
    Public Class frmExceptionManager
        Inherits cForm

        Public Sub New(Survey As cSurvey.cSurvey, Text As String, Ex As Exception)
            Dim txtException As New TextBox With {.Dock = DockStyle.Fill, .Multiline = True, .ReadOnly = True, .ScrollBars = ScrollBars.Both,
                .Text = If(Text = "", "", Text & vbCrLf) & Ex.ToString}
            Dim cmdOk As New Button With {.Text = "OK", .Dock = DockStyle.Bottom, .DialogResult = DialogResult.OK}
            Controls.AddRange({txtException, cmdOk})
            AcceptButton = cmdOk
            ClientSize = New Size(500, 300)
            Me.Text = "Error"
        End Sub
    End Class
End Namespace
