Namespace cSurveyPC.cSurvey.Design.Items
    Public Interface cIItemLineableText
        ''' <summary>
        ''' An unset field holds Left, the enum's zero value.
        ''' </summary>
        Enum TextAlignmentEnum
            Left = 0
            Center = 1
            Right = 2
        End Enum

        Property TextAlignment As TextAlignmentEnum
    End Interface
End Namespace
