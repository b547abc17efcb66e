Namespace cSurveyPC
    ''' <summary>
    ''' The undo steps of the current editing tools; Undo takes back the last one.
    ''' </summary>
    Public Class frmUndoManager
        Inherits cForm

        Public Event OnUndo(Sender As Object, e As EventArgs)

        Private oUndo As cSurvey.Helper.Editor.cUndo
        Private lstSteps As New ListBox With {.Dock = DockStyle.Fill}
        Private cmdUndo As New Button With {.Text = "Undo", .Dock = DockStyle.Bottom}

        Public Sub New()
            AddHandler cmdUndo.Click, AddressOf cmdUndo_Click
            Controls.AddRange({lstSteps, cmdUndo})
            FormBorderStyle = FormBorderStyle.SizableToolWindow
            ShowInTaskbar = False
            ClientSize = New Size(240, 300)
            Text = "Undo"
        End Sub

        ' The undo history shown; set again whenever the current tools change.
        Public Property Undo As cSurvey.Helper.Editor.cUndo
            Get
                Return oUndo
            End Get
            Set(value As cSurvey.Helper.Editor.cUndo)
                oUndo = value
                RefreshSteps()
            End Set
        End Property

        Public Sub RefreshSteps()
            lstSteps.Items.Clear()
            If oUndo IsNot Nothing Then
                For i As Integer = 1 To oUndo.Count - 1
                    lstSteps.Items.Add("Step " & i)
                Next
            End If
            cmdUndo.Enabled = oUndo IsNot Nothing AndAlso oUndo.IsUndoable
        End Sub

        ' Closing hides the window, so the main form can show it again.
        Protected Overrides Sub OnFormClosing(e As FormClosingEventArgs)
            MyBase.OnFormClosing(e)
            If e.CloseReason = CloseReason.UserClosing Then
                e.Cancel = True
                Hide()
            End If
        End Sub

        ' The steps are listed afresh each time the window is shown.
        Protected Overrides Sub OnVisibleChanged(e As EventArgs)
            MyBase.OnVisibleChanged(e)
            If Visible Then RefreshSteps()
        End Sub

        Private Sub cmdUndo_Click(sender As Object, e As EventArgs)
            oUndo.Undo()
            RefreshSteps()
            RaiseEvent OnUndo(Me, EventArgs.Empty)
        End Sub
    End Class
End Namespace
