Namespace cSurveyPC.cSurvey
    ''' <summary>
    ''' The survey's GPS settings.
    ''' </summary>
    Public Class cGPS
        Public Property Enabled As Boolean
    End Class
End Namespace
