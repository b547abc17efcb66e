Namespace cSurveyPC
    Partial Class frmManageWorkspaces
        Friend WithEvents lstWorkspaces As ListBox
        Friend WithEvents txtName As TextBox
        Friend WithEvents cmdSave As Button
        Friend WithEvents cmdApply As Button
        Friend WithEvents cmdDelete As Button

        Private Sub InitializeComponent()
            Me.lstWorkspaces = New ListBox With {.Dock = DockStyle.Fill}
            Me.txtName = New TextBox With {.Width = 160}
            Me.cmdSave = New Button With {.Text = "Save"}
            Me.cmdApply = New Button With {.Text = "Apply"}
            Me.cmdDelete = New Button With {.Text = "Delete"}
            Dim pnlButtons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .AutoSize = True}
            pnlButtons.Controls.AddRange({txtName, cmdSave, cmdApply, cmdDelete})
            Me.Controls.AddRange({lstWorkspaces, pnlButtons})
            Me.ClientSize = New Size(420, 300)
            Me.Text = "Workspaces"
        End Sub
    End Class
End Namespace
