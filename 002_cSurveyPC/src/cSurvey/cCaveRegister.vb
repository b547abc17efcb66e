Namespace cSurveyPC.cSurvey
    ''' <summary>
    ''' The survey's cave register, which frmCaveRegister shows (an empty holder until that form is written).
    ''' </summary>
    Public Class cCaveRegister
    End Class
End Namespace
