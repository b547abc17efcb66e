Namespace cSurveyPC
Partial Class frmMain

    Inherits cSurveyPC.cForm

    Friend WithEvents mnuDesignItemImageRealSizeImage As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator6 As ToolStripSeparator
    Friend WithEvents mnuDesignItemImageRealSize100 As ToolStripMenuItem
    Friend WithEvents mnuDesignItemImageRealSize250 As ToolStripMenuItem
    Friend WithEvents mnuDesignItemImageRealSize500 As ToolStripMenuItem
    Friend WithEvents mnuDesignItemGeneric As ToolStripMenuItem
    Friend WithEvents mnuDesignItemGenericCombine As ToolStripMenuItem
    Friend WithEvents mnuDesignItemGenericDivide As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem12 As ToolStripSeparator
    Friend WithEvents mnuDesignItemGenericReorderSequence As ToolStripMenuItem
    Friend WithEvents mnuDesignItemRotate15 As ToolStripMenuItem
    Friend WithEvents mnuDesignItemRotate45 As ToolStripMenuItem
    Friend WithEvents cboSegmentCaveList As cCaveInfoCombobox
    Friend WithEvents lblSegmentCave As Label
    Friend WithEvents mnuSegmentsReplicateData As ToolStripMenuItem
    Friend WithEvents mnuViewObjectProp As ToolStripMenuItem
    Friend WithEvents tabObjectProp As TabControl
    Friend WithEvents tabObjectPropMain As TabPage
    Friend WithEvents pnlPropInfo As Panel
    Friend WithEvents pnlPropSize As Panel
    Friend WithEvents txtPropWidth As TextBox
    Friend WithEvents txtPropHeight As TextBox
    Friend WithEvents lblPropWidthUM As Label
    Friend WithEvents lblPropHeightUM As Label
    Friend WithEvents Label14 As Label
    Friend WithEvents pnlPropPosition As Panel
    Friend WithEvents cmdPropMoveRight As Button
    Friend WithEvents cmdPropMoveBottom As Button
    Friend WithEvents cmdPropMoveLeft As Button
    Friend WithEvents cmdPropMoveTop As Button
    Friend WithEvents txtPropLeft As TextBox
    Friend WithEvents txtPropTop As TextBox
    Friend WithEvents lblPropLeftUM As Label
    Friend WithEvents lblPropTopUM As Label
    Friend WithEvents lblPropPosition As Label
    Friend WithEvents pnlPropPen As Panel
    Friend WithEvents cboPropPenPattern As ComboBox
    Friend WithEvents lblPropPenPattern As Label
    Friend WithEvents cmdPropPenColorBrowse As Button
    Friend WithEvents Label18 As Label
    Friend WithEvents Label20 As Label
    Friend WithEvents txtPropPenWidth As NumericUpDown
    Friend WithEvents pnlPropBrush As Panel
    Friend WithEvents cboPropBrushPattern As ComboBox
    Friend WithEvents cmdPropBrushColor As Button
    Friend WithEvents Label22 As Label
    Friend WithEvents lblpropbrushcolor As Label
    Friend WithEvents picPropPenColor As PictureBox
    Friend WithEvents picPropBrushColor As PictureBox
End Class
End Namespace
