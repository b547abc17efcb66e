Namespace cSurveyPC
    ''' <summary>
    ''' Base form of the program's windows.
    ''' </summary>
    Public Class cForm
        Inherits Form
    End Class
End Namespace
