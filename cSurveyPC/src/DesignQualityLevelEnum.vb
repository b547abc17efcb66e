Namespace cSurveyPC
    ''' <summary>
    ''' How finely the map is drawn.
    ''' </summary>
    Public Enum DesignQualityLevelEnum
        Base = 0
        MediumQuality = 1
        HighQuality = 2
    End Enum
End Namespace
