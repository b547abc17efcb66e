Namespace cSurveyPC.cSurvey
    ''' <summary>
    ''' The survey's cave register, handed to frmCaveRegister; it holds nothing.
    ''' </summary>
    Public Class cCaveRegister
    End Class
End Namespace
