Namespace cSurveyPC
    ''' <summary>
    ''' Survey properties: the name, GPS, the origin station, the splay mode and the line type of new drawings.
    ''' </summary>
    Public Class frmSurveyProperty
        Inherits cForm

        ''' <summary>
        ''' The survey the dialog reads its values from and that OK writes back to.
        ''' </summary>
        Private oSurvey As cSurvey.cSurvey
        Friend txtName As New TextBox With {.Width = 240}
        Friend chkGPSEnabled As New CheckBox With {.Text = "GPS enabled", .AutoSize = True}
        ''' <summary>
        ''' cboOrigin keeps the default editable style, so an origin can be typed as well as picked
        ''' from the station names.
        ''' </summary>
        Friend cboOrigin As New ComboBox With {.Width = 160}
        Friend cboSplayMode As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Width = 160}
        Friend cboLineType As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Width = 160}
        Friend WithEvents cmdOk As New Button With {.Text = "OK", .DialogResult = DialogResult.OK}

        Public Sub New(Survey As cSurvey.cSurvey)
            oSurvey = Survey
            txtName.Text = Survey.Name
            chkGPSEnabled.Checked = Survey.Properties.GPS.Enabled
            cboOrigin.Items.AddRange(Survey.TrigPoints.Select(Function(oTrigPoint) oTrigPoint.Name).ToArray)
            ' Setting Text shows the stored origin even when it is not among the listed stations.
            cboOrigin.Text = Survey.Properties.Origin
            cboSplayMode.Items.AddRange({"None", "Automatic"})
            ' SplayMode is stored as the list index, so the items must stay in the order of its
            ' values.
            cboSplayMode.SelectedIndex = Survey.Properties.SplayMode
            cboLineType.Items.AddRange({"Lines", "Splines", "Beziers"})
            ' The line type comes from the survey's design properties, falling back to the global
            ' setting "design.linetype" and then to Splines; the index is taken as the enum value,
            ' so the three items must follow its numbering.
            cboLineType.SelectedIndex = CInt(Survey.Properties.DesignProperties.GetValue("LineType", Survey.GetGlobalSetting("design.linetype", cSurvey.Design.Items.cIItemLine.LineTypeEnum.Splines)))
            Dim pnlProperty As New FlowLayoutPanel With {.Dock = DockStyle.Fill, .FlowDirection = FlowDirection.TopDown}
            ' The top-down flow lays the controls out in array order, each label above its field,
            ' with OK and Cancel at the end.
            pnlProperty.Controls.AddRange({New Label With {.Text = "Name", .AutoSize = True}, txtName, chkGPSEnabled,
                New Label With {.Text = "Origin station", .AutoSize = True}, cboOrigin,
                New Label With {.Text = "Splays", .AutoSize = True}, cboSplayMode,
                New Label With {.Text = "Line type of new drawings", .AutoSize = True}, cboLineType,
                cmdOk, New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel}})
            Controls.Add(pnlProperty)
            ' Enter presses OK; Cancel only sets its DialogResult, so closing through it leaves
            ' the survey unchanged.
            AcceptButton = cmdOk
            ClientSize = New Size(280, 330)
            FormBorderStyle = FormBorderStyle.FixedDialog
            Text = "Survey properties"
        End Sub

        Private Sub cmdOk_Click(sender As Object, e As EventArgs) Handles cmdOk.Click
            ' The name is stored as typed, while the origin is trimmed.
            oSurvey.Name = txtName.Text
            oSurvey.Properties.GPS.Enabled = chkGPSEnabled.Checked
            oSurvey.Properties.Origin = cboOrigin.Text.Trim
            oSurvey.Properties.SplayMode = cboSplayMode.SelectedIndex
            ' The line type goes into the survey's design properties, where the constructor looks
            ' first.
            oSurvey.Properties.DesignProperties.SetValue("LineType", cboLineType.SelectedIndex)
        End Sub
    End Class
End Namespace
