Imports WeifenLuo.WinFormsUI.Docking

Namespace cSurveyPC
    ''' <summary>
    ''' Dock window of the image viewer (docked right, hidden until asked for).
    ''' </summary>
    Public Class frmImageViewer
        Inherits DockContent

        Public Sub New()
            MyBase.New()
            Text = "Image"
            HideOnClose = True
        End Sub
    End Class
End Namespace
