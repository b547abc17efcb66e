Namespace cSurveyPC.cSurvey.Design.Items
    Public Interface cIItemClipartBase
        ''' <summary>
        ''' Says whether a clipart's SVG comes from a file or from a resource.
        ''' </summary>
        Enum cClipartDataFormatEnum
            SVGFile = 0
            SVGResource = 1
        End Enum
    End Interface
End Namespace
