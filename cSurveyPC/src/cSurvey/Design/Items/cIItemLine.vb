Namespace cSurveyPC.cSurvey.Design.Items
    Public Interface cIItemLine
        Enum LineTypeEnum
            Lines = 0
            Splines = 1
            Beziers = 2
        End Enum

        ''' <summary>
        ''' cItemFreeHandLine starts at Splines, and it also uses Splines when a loaded element has
        ''' no linetype.
        ''' </summary>
        Property LineType As LineTypeEnum
        Sub ReducePoints(Precision As Single)
    End Interface
End Namespace
