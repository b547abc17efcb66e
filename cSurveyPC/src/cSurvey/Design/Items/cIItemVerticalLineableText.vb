Namespace cSurveyPC.cSurvey.Design.Items
    Public Interface cIItemVerticalLineableText
        ''' <summary>
        ''' An unset alignment holds Top, the zero value.
        ''' </summary>
        Enum TextVerticalAlignmentEnum
            Top = 0
            Middle = 1
            Bottom = 2
        End Enum

        Property TextVerticalAlignment As TextVerticalAlignmentEnum
    End Interface
End Namespace
