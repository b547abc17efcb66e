Namespace cSurveyPC
    ''' <summary>
    ''' About box: the program's name and version.
    ''' </summary>
    Public Class frmAbout
        Inherits cForm

        ''' <summary>
        ''' Builds the dialog in code; the label fills the space above the bottom-docked OK button.
        ''' </summary>
        Public Sub New()
            Dim lblInfo As New Label With {.Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleCenter,
                .Text = "Cave survey editor" & vbCrLf & "Version " & GetReleaseVersion()}
            Dim cmdOk As New Button With {.Text = "OK", .Dock = DockStyle.Bottom, .DialogResult = DialogResult.OK}
            Controls.AddRange({lblInfo, cmdOk})
            ' With the button's DialogResult set to OK, pressing Enter closes the dialog and
            ' ShowDialog returns OK.
            AcceptButton = cmdOk
            ClientSize = New Size(300, 140)
            FormBorderStyle = FormBorderStyle.FixedDialog
            Text = "About"
        End Sub
    End Class
End Namespace
