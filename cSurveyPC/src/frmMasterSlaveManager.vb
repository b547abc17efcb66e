Namespace cSurveyPC
    ''' <summary>
    ''' The surveys linked to this one: the survey is the master, each linked file a slave whose
    ''' shots it can show beside its own.
    ''' </summary>
    Public Class frmMasterSlaveManager
        Inherits cForm

        Public Sub New(Survey As cSurvey.cSurvey)
            Dim lblInfo As New Label With {.Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleCenter,
                .Text = "Master: " & Survey.Name & vbCrLf & If(Survey.Filename = "", "(not saved)", Survey.Filename)}
            Controls.Add(lblInfo)
            ClientSize = New Size(360, 120)
            Text = "Master and slave surveys"
        End Sub
    End Class
End Namespace
