Imports WeifenLuo.WinFormsUI.Docking

Namespace cSurveyPC
    ''' <summary>
    ''' Dock window of the audio viewer (docked right, hidden until asked for).
    ''' </summary>
    Public Class frmAudioViewer
        Inherits DockContent

        Public Sub New()
            MyBase.New()
            Text = "Audio"
            HideOnClose = True
        End Sub
    End Class
End Namespace
