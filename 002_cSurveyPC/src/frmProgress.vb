Namespace cSurveyPC
    ''' <summary>
    ''' Progress of a long operation: a text, a bar, the percentage and, where allowed, a cancel button.
    ''' </summary>
    Public Class frmProgress
        Inherits cForm

        Friend lblText As New Label With {.Dock = DockStyle.Top, .Height = 30}
        Friend pbProgress As New ProgressBar With {.Dock = DockStyle.Top}
        Friend lblPercentage As New Label With {.Dock = DockStyle.Top, .TextAlign = ContentAlignment.MiddleCenter}
        Friend WithEvents cmdCancel As New Button With {.Text = "Cancel", .Dock = DockStyle.Bottom}

        Public Sub New()
            Controls.AddRange({cmdCancel, lblPercentage, pbProgress, lblText})
            FormBorderStyle = FormBorderStyle.FixedDialog
            ControlBox = False
            ShowInTaskbar = False
            ClientSize = New Size(360, 110)
            Text = "Progress"
        End Sub

        ' True once the user pressed Cancel.
        Public ReadOnly Property Cancelled As Boolean

        Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
            _Cancelled = True
        End Sub
    End Class
End Namespace
