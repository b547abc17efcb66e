Namespace cSurveyPC.cSurvey.Design
    Public Interface cIDesign
        ''' <summary>
        ''' Plan is 0, so it is the default of an unset value.
        ''' </summary>
        Enum cDesignTypeEnum
            Plan = 0
            Profile = 1
            ThreeDModel = 2
        End Enum
    End Interface
End Namespace
