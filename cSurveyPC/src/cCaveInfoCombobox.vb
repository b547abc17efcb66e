Namespace cSurveyPC
    ''' <summary>
    ''' Combo box listing the survey's caves.
    ''' </summary>
    Public Class cCaveInfoCombobox
        Inherits ComboBox
    End Class
End Namespace
