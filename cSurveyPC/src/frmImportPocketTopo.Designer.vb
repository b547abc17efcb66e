Namespace cSurveyPC
    Partial Class frmImportPocketTopo
        Friend WithEvents txtFilename As TextBox
        Friend WithEvents chkPocketTopoImportData As CheckBox
        Friend WithEvents chkPocketTopoImportGraphics As CheckBox
        Friend WithEvents txtCaveName As TextBox
        Friend WithEvents txtPrefix As TextBox

        Private Sub InitializeComponent()
            Me.txtFilename = New TextBox With {.Width = 360, .ReadOnly = True}
            Me.chkPocketTopoImportData = New CheckBox With {.Text = "Import shots", .Checked = True, .AutoSize = True}
            Me.chkPocketTopoImportGraphics = New CheckBox With {.Text = "Import drawings", .Checked = True, .AutoSize = True}
            Me.txtCaveName = New TextBox With {.Width = 200}
            Me.txtPrefix = New TextBox With {.Width = 80}
            Dim cmdOk As New Button With {.Text = "OK", .DialogResult = DialogResult.OK}
            Dim cmdCancel As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel}
            Dim pnlImport As New FlowLayoutPanel With {.Dock = DockStyle.Fill, .FlowDirection = FlowDirection.TopDown}
            pnlImport.Controls.AddRange({txtFilename, chkPocketTopoImportData, chkPocketTopoImportGraphics,
                New Label With {.Text = "Cave (empty: the file's name)", .AutoSize = True}, txtCaveName,
                New Label With {.Text = "Station prefix", .AutoSize = True}, txtPrefix, cmdOk, cmdCancel})
            Me.Controls.Add(pnlImport)
            Me.AcceptButton = cmdOk
            Me.CancelButton = cmdCancel
            Me.ClientSize = New Size(380, 300)
            Me.Text = "PocketTopo import"
        End Sub
    End Class
End Namespace
