Namespace cSurveyPC.cSurvey.Design
    ''' <summary>
    ''' The survey's generic pens, brushes and fonts for the editor.
    ''' </summary>
    Public Class cEditPaintObjects
        Private oSurvey As cSurvey

        Public Sub New(Survey As cSurvey)
            oSurvey = Survey
        End Sub
    End Class
End Namespace
