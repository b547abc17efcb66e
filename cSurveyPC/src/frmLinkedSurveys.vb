Imports WeifenLuo.WinFormsUI.Docking

Namespace cSurveyPC
    ''' <summary>
    ''' Dock window of the surveys linked to the current one; it asks the main form for the survey's file name.
    ''' </summary>
    Public Class frmLinkedSurveys
        Inherits DockContent

        Public Class cFilenameRequestEventArgs
            Inherits EventArgs

            Public Property Filename As String
        End Class

        Public Event OnFilenameRequest(sender As Object, e As cFilenameRequestEventArgs)

        Public Sub New()
            MyBase.New()
            Text = "Linked surveys"
            HideOnClose = True
        End Sub
    End Class
End Namespace
