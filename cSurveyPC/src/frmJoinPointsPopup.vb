Imports WeifenLuo.WinFormsUI.Docking

Namespace cSurveyPC
    ''' <summary>
    ''' Floating dock window of the join points (hidden until asked for).
    ''' </summary>
    Public Class frmJoinPointsPopup
        Inherits DockContent

        Public Sub New()
            MyBase.New()
            Text = "Join points"
            HideOnClose = True
        End Sub
    End Class
End Namespace
