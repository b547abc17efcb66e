Namespace cSurveyPC.cSurvey
    Public Class cSurvey
    End Class
End Namespace
