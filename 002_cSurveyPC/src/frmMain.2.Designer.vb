Namespace cSurveyPC
Partial Class frmMain
    Inherits cForm

    Friend WithEvents ToolStripMenuItem24 As ToolStripSeparator
    Friend WithEvents txtPropPenDecorationSpacePercentage As NumericUpDown
    Friend WithEvents pnlPropSegmentsBinding As Panel
    Friend WithEvents lvPropSegmentsBinded As System.Windows.Forms.ListView
    Friend WithEvents colPropSegmentsBindedSegment As System.Windows.Forms.ColumnHeader
    Friend WithEvents cmdPropSegmentsRebind As Button
    Friend WithEvents chkPropSegmentsLocked As CheckBox
    Friend WithEvents Label41 As Label
    Friend WithEvents sbMain As StatusStrip
    Friend WithEvents pnlStatusText As ToolStripStatusLabel
    Friend WithEvents pnlStatusProgress As ToolStripProgressBar
    Friend WithEvents ToolStripStatusLabel2 As ToolStripStatusLabel
    Friend WithEvents ToolStripMenuItem27 As ToolStripSeparator
    Friend WithEvents btnZoomsToFit As ToolStripMenuItem
    Friend WithEvents tipDefault As ToolTip
    Friend WithEvents mnuDesignItemGenericCombineAllSequences As ToolStripMenuItem
    Friend WithEvents lblPropBrushClipartDensity As Label
    Friend WithEvents txtPropBrushClipartDensity As NumericUpDown
    Friend WithEvents lblPropBrushClipartZoomFactor As Label
    Friend WithEvents txtPropBrushClipartZoomFactor As NumericUpDown
    Friend WithEvents cmdPropBrushReseed As Button
    Friend WithEvents cmdPropBrushBrowseClipart As Button
    Friend WithEvents lblPropBrushClipartImage As Label
    Friend WithEvents tblPropBrush As TableLayoutPanel
    Friend WithEvents pnlPropBrushGeneric As Panel
    Friend WithEvents pnlPropBrushCustom As Panel
    Friend WithEvents picPropBrushClipartImage As PictureBox
    Friend WithEvents tblPropPen As TableLayoutPanel
    Friend WithEvents pnlPropPenGeneric As Panel
    Friend WithEvents pnlPropPenCustom As Panel
    Friend WithEvents lblPropBrushClipartAngle As Label
    Friend WithEvents txtPropBrushClipartAngle As NumericUpDown
    Friend WithEvents lblPropBrushClipartAngleMode As Label
    Friend WithEvents cboPropBrushClipartAngleMode As ComboBox
    Friend WithEvents ToolStripSeparator12 As ToolStripSeparator
    Friend WithEvents ToolStripMenuItem28 As ToolStripSeparator
    Friend WithEvents btnUndo As ToolStripButton
    Friend WithEvents mnuEditUndo As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem29 As ToolStripSeparator
    Friend WithEvents mnuZoom As ToolStripMenuItem
    Friend WithEvents mnuZoomZoomCenter As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem30 As ToolStripSeparator
    Friend WithEvents mnuZoomZoomToFit As ToolStripMenuItem
    Friend WithEvents mnuZoomZoomIn As ToolStripMenuItem
    Friend WithEvents mnuZoomZoomOut As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem31 As ToolStripSeparator
    Friend WithEvents pnlPropSign As Panel
    Friend WithEvents cboPropSignRotateMode As ComboBox
    Friend WithEvents lblPropSignRotateMode As Label
    Friend WithEvents cboPropSignSize As ComboBox
    Friend WithEvents lblPropSignSize As Label
    Friend WithEvents pnlPropTextFont As Panel
End Class
End Namespace
