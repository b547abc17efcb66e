Namespace cSurveyPC
    Partial Class frmTemplates
        Friend WithEvents lstTemplates As ListBox
        Friend WithEvents txtName As TextBox
        Friend WithEvents cmdOk As Button
        Friend WithEvents cmdDelete As Button

        Private Sub InitializeComponent()
            Me.lstTemplates = New ListBox With {.Dock = DockStyle.Fill}
            Me.txtName = New TextBox With {.Width = 200}
            Me.cmdOk = New Button With {.Text = "Save", .DialogResult = DialogResult.OK, .Enabled = False}
            Me.cmdDelete = New Button With {.Text = "Delete"}
            Dim cmdClose As New Button With {.Text = "Close", .DialogResult = DialogResult.Cancel}
            Dim pnlButtons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .AutoSize = True}
            pnlButtons.Controls.AddRange({txtName, cmdOk, cmdDelete, cmdClose})
            Me.Controls.AddRange({lstTemplates, pnlButtons})
            Me.AcceptButton = cmdOk
            Me.CancelButton = cmdClose
            Me.ClientSize = New Size(440, 300)
            Me.Text = "Templates"
        End Sub
    End Class
End Namespace
