Namespace cSurveyPC
    Partial Class frmFind
        Friend WithEvents cboFind As ComboBox
        Friend WithEvents cboFindWhere As ComboBox
        Friend WithEvents chkWholeWord As CheckBox
        Friend WithEvents chkJollyChars As CheckBox
        Friend WithEvents cmdOk As Button

        Private Sub InitializeComponent()
            Me.cboFind = New ComboBox With {.Width = 240}
            Me.cboFindWhere = New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList}
            Me.cboFindWhere.Items.AddRange({"Shots", "Stations"})
            Me.chkWholeWord = New CheckBox With {.Text = "Whole word", .AutoSize = True}
            Me.chkJollyChars = New CheckBox With {.Text = "Wildcards (* ?)", .AutoSize = True}
            Me.cmdOk = New Button With {.Text = "Find next"}
            Dim pnlFind As New FlowLayoutPanel With {.Dock = DockStyle.Fill}
            pnlFind.Controls.AddRange({cboFind, cboFindWhere, chkWholeWord, chkJollyChars, cmdOk})
            Me.Controls.Add(pnlFind)
            Me.AcceptButton = cmdOk
            Me.ClientSize = New Size(400, 100)
            Me.ShowInTaskbar = False
            Me.Text = "Find"
        End Sub
    End Class
End Namespace
