Imports WeifenLuo.WinFormsUI.Docking

Namespace cSurveyPC
    ''' <summary>
    ''' Floating dock window of the text editor (hidden until asked for).
    ''' </summary>
    Public Class frmTextPopup
        Inherits DockContent

        Public Sub New()
            MyBase.New()
            Text = "Text"
            HideOnClose = True
        End Sub
    End Class
End Namespace
