Namespace cSurveyPC
    ''' <summary>
    ''' The handle of a selected item's frame that the mouse has grabbed.
    ''' </summary>
    Public Enum AnchorRectangleTypeEnum
        None = 0
    End Enum
End Namespace
