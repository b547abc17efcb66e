Namespace cSurveyPC.cSurvey.Design.Items
    Public Interface cIItemSign
        Enum SignEnum
            Undefined = 0
        End Enum
    End Interface
End Namespace
