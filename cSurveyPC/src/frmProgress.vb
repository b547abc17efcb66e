Namespace cSurveyPC
    ''' <summary>
    ''' Progress of a long operation: a text, a bar and the percentage.
    ''' </summary>
    Public Class frmProgress
        Inherits cForm

        ''' <summary>
        ''' The controls are Friend so the caller sets the text, the bar's value and the percentage
        ''' directly.
        ''' </summary>
        Friend lblText As New Label With {.Dock = DockStyle.Top, .Height = 30}
        Friend pbProgress As New ProgressBar With {.Dock = DockStyle.Top}
        Friend lblPercentage As New Label With {.Dock = DockStyle.Top, .TextAlign = ContentAlignment.MiddleCenter}

        Public Sub New()
            ' Top-docked controls stack from the end of the collection, so lblText ends up on top,
            ' the bar under it and the percentage last.
            Controls.AddRange({lblPercentage, pbProgress, lblText})
            FormBorderStyle = FormBorderStyle.FixedDialog
            ' With no control box the caption has no close button.
            ControlBox = False
            ShowInTaskbar = False
            ClientSize = New Size(360, 110)
            Text = "Progress"
        End Sub
    End Class
End Namespace
