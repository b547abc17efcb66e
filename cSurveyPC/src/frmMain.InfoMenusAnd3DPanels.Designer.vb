Namespace cSurveyPC
Partial Class frmMain
    Inherits cForm

    Friend WithEvents pnlTrigpointName As System.Windows.Forms.Panel
    Friend WithEvents mnuTrigpointInfo As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuTrigpointInfoCopy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTrigpointInfoCopyAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem108 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuTrigpointInfoCopyValue As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTrigpointInfoCopyAllValue As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem109 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuSegmentInfoCopyValue As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSegmentInfoCopyAllValue As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmdPropTrigpointGoto As System.Windows.Forms.Button
    Friend WithEvents cmdPropSegmentGoto As System.Windows.Forms.Button
    Friend WithEvents mnuPlotInfoEntrance As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pnlPropCaveBranches As System.Windows.Forms.Panel
    Friend WithEvents pnlPropCaveBranchesColor As System.Windows.Forms.Panel
    Friend WithEvents mnuDesignItemItemsCombineGroup As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDesignItemItemsCombineConcretionClipart As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDesignItemItemsCombineRockClipart As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem111 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItem110 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuDesignItemItemsCombineSignClipart As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDesignItemClipart As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDesignItemClipartSaveInGallery As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem112 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuDesignItemClipartExport As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDesignItemSign As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDesignItemSignSaveInGallery As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem113 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuDesignItemSignExport As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents chkSegmentZSurvey As System.Windows.Forms.CheckBox
    Friend WithEvents chkSegmentCutSplay As System.Windows.Forms.CheckBox
    Friend WithEvents lbl3dPlotModelColoringMode As System.Windows.Forms.Label
    Friend WithEvents cbo3dPlotModelColoringMode As System.Windows.Forms.ComboBox
    Friend WithEvents cbo3dPlotModelMode As System.Windows.Forms.ComboBox
    Friend WithEvents chk3DPlotShowModel As System.Windows.Forms.CheckBox
    Friend WithEvents chkTrigpointZTurn As System.Windows.Forms.CheckBox
    Friend WithEvents pnl3dPlotModel As System.Windows.Forms.Panel
    Friend WithEvents chk3dModelColorGray As System.Windows.Forms.CheckBox
    Friend WithEvents lbl3dPlotModelMode As System.Windows.Forms.Label
    Friend WithEvents pnl3DPlot As System.Windows.Forms.Panel
    Friend WithEvents pnl3DSurface As System.Windows.Forms.Panel
    Friend WithEvents pnlDesignPlot As System.Windows.Forms.Panel
    Friend WithEvents pnlDesignSurface As System.Windows.Forms.Panel
    Friend WithEvents mnuDesignItemSegmentSplayCreateBorder As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDesignItemSegmentSplayBar1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuDesignItemSegmentSplayCreateBorderPanel As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents txtPropPlanSplayInclinationRangeMin As System.Windows.Forms.NumericUpDown
End Class
End Namespace
