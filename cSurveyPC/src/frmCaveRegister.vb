Namespace cSurveyPC
    ''' <summary>
    ''' Lists the caves of the survey.
    ''' </summary>
    Public Class frmCaveRegister
        Inherits cForm

        ''' <summary>
        ''' One list row per cave info of the survey's properties, in collection order; rows keep
        ''' only the names, so a row cannot lead back to its entry.
        ''' </summary>
        Public Sub New(Survey As cSurvey.cSurvey, Register As cSurvey.cCaveRegister)
            Dim lstCaves As New ListBox With {.Dock = DockStyle.Fill}
            For Each oCaveInfo As cSurvey.cCaveInfo In Survey.Properties.CaveInfos
                lstCaves.Items.Add(oCaveInfo.Name)
            Next
            Controls.Add(lstCaves)
            ClientSize = New Size(300, 240)
            Text = "Caves"
        End Sub
    End Class
End Namespace
