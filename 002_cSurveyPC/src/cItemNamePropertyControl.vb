Namespace cSurveyPC
    ''' <summary>
    ''' Property panel part that shows the name of the selected item.
    ''' </summary>
    Public Class cItemNamePropertyControl
        Inherits UserControl
    End Class
End Namespace
