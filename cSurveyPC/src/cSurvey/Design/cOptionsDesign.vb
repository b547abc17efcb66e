Namespace cSurveyPC.cSurvey.Design
    ''' <summary>
    ''' Painting options of the plan and profile editor.
    ''' </summary>
    Public Class cOptionsDesign
        Inherits cOptions

        ' How the items of caves and branches other than the current one are painted.
        Public Enum UnselectedLevelDrawingModeEnum
            Wireframe = 0
            OnlyCaveBorders = 1
            None = 2
        End Enum

        Public Property UnselectedLevelDrawingMode As UnselectedLevelDrawingModeEnum
        Public Property WireframeColor As Color = Color.LightGray
    End Class
End Namespace
