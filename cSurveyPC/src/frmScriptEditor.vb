Namespace cSurveyPC
    ''' <summary>
    ''' Script editor window (nothing in the program opens it yet).
    ''' </summary>
    Public Class frmScriptEditor
        Inherits cForm
    End Class
End Namespace
