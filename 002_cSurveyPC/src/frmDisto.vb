Namespace cSurveyPC
    ''' <summary>
    ''' Window of the laser distance meter. The device and its connection are not rebuilt here:
    ''' the window only opens and closes.
    ''' </summary>
    Public Class frmDisto
        Inherits cForm

        Public Sub New()
            Controls.Add(New Label With {.Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleCenter, .Text = "No laser meter connected."})
            ClientSize = New Size(300, 120)
            Text = "Disto"
        End Sub

        ' Closing hides the window, so the main form can show it again.
        Protected Overrides Sub OnFormClosing(e As FormClosingEventArgs)
            MyBase.OnFormClosing(e)
            If e.CloseReason = CloseReason.UserClosing Then
                e.Cancel = True
                Hide()
            End If
        End Sub
    End Class
End Namespace
