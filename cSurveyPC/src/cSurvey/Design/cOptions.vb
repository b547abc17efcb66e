Namespace cSurveyPC.cSurvey.Design
    ''' <summary>
    ''' How a design is painted.
    ''' </summary>
    Public Class cOptions
        ' Design: pens and brushes; Areas: only the fills; Combined: fills under the lines.
        Public Enum DesignStyleEnum
            Design = 0
            Areas = 1
            Combined = 2
        End Enum

        <Flags>
        Public Enum DrawSegmentsOptionsEnum
            None = 0
            Surface = 1
            Duplicate = 2
        End Enum

        Public Enum DrawModelModeEnum
            Wireframe = 0
            Solid = 1
        End Enum

        Public Enum DrawModelColoringModeEnum
            Plain = 0
            Depth = 1
        End Enum

        Public Property DesignStyle As DesignStyleEnum
        ' Paint the shots and stations under the items.
        Public Property DrawSegments As Boolean = True
        Public Property DrawSegmentsOptions As DrawSegmentsOptionsEnum
        Public Property SegmentColor As Color = Color.Red
        Public Property SelectionColor As Color = Color.DodgerBlue
        ' The 3D view's model (the shots as a solid): shown, how, and how coloured.
        Public Property DrawModel As Boolean
        Public Property DrawModelMode As DrawModelModeEnum
        Public Property DrawModelColoringMode As DrawModelColoringModeEnum
        Public Property DrawModelColorGray As Boolean

        Public Function GetPenDefaultWidth(Type As cPen.PenTypeEnum) As Single
            Return cGenericPens.GetDefaultWidth(Type)
        End Function
    End Class
End Namespace
