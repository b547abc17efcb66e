Namespace cSurveyPC
    ''' <summary>
    ''' Property panel part that shows the name of the selected item.
    ''' </summary>
    Public Class cItemNamePropertyControl
        Inherits UserControl

        Public Sub New()
            AutoSizeMode = AutoSizeMode.GrowAndShrink
        End Sub
    End Class
End Namespace
