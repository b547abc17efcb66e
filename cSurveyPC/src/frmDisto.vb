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
    End Class
End Namespace
