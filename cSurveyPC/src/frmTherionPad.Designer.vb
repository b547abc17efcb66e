Namespace cSurveyPC
    Partial Class frmTherionPad
        Friend WithEvents cmdExport3D As Button
        Friend WithEvents cmdExportPlan As Button
        Friend WithEvents cmdExportProfile As Button
        Friend WithEvents txtOutput As TextBox

        Private Sub InitializeComponent()
            Me.cmdExport3D = New Button With {.Text = "3D model...", .AutoSize = True}
            Me.cmdExportPlan = New Button With {.Text = "Plan...", .AutoSize = True}
            Me.cmdExportProfile = New Button With {.Text = "Profile...", .AutoSize = True}
            Me.txtOutput = New TextBox With {.Dock = DockStyle.Fill, .Multiline = True, .ReadOnly = True, .ScrollBars = ScrollBars.Both}
            Dim pnlButtons As New FlowLayoutPanel With {.Dock = DockStyle.Top, .AutoSize = True}
            pnlButtons.Controls.AddRange({cmdExport3D, cmdExportPlan, cmdExportProfile})
            Me.Controls.AddRange({txtOutput, pnlButtons})
            Me.ClientSize = New Size(500, 300)
            Me.Text = "Therion"
        End Sub
    End Class
End Namespace
