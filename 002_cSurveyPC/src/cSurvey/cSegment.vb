Namespace cSurveyPC.cSurvey
    Public Class cSegment
    End Class
End Namespace
