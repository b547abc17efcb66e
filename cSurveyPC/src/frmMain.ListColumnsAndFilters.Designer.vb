Namespace cSurveyPC
Partial Class frmMain
    Inherits cSurveyPC.cForm

    Friend WithEvents cPropName As cItemNamePropertyControl
    Friend WithEvents chkPropCrossSectionMarkerArrowSizeEnabled As System.Windows.Forms.CheckBox
    Friend WithEvents cboPropCrossSectionMarkerArrowSize As System.Windows.Forms.ComboBox
    Friend WithEvents lblPropCrossSectionMarkerArrowSize As System.Windows.Forms.Label
    Friend WithEvents pnlStatusDesignWarpingState As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lvTrigPoints As BrightIdeasSoftware.FastObjectListView
    Friend WithEvents colTrigpointsStation As BrightIdeasSoftware.OLVColumn
    Friend WithEvents colTrigpointsX As BrightIdeasSoftware.OLVColumn
    Friend WithEvents colTrigpointsY As BrightIdeasSoftware.OLVColumn
    Friend WithEvents colTrigpointsZ As BrightIdeasSoftware.OLVColumn
    Friend WithEvents colTrigpointsCoordinate As BrightIdeasSoftware.OLVColumn
    Friend WithEvents colTrigpointsNote As BrightIdeasSoftware.OLVColumn
    Friend WithEvents colTrigpointsLatitude As BrightIdeasSoftware.OLVColumn
    Friend WithEvents colTrigpointsLongitude As BrightIdeasSoftware.OLVColumn
    Friend WithEvents colTrigpointsAltitude As BrightIdeasSoftware.OLVColumn
    Friend WithEvents colTrigpointsEntrance As BrightIdeasSoftware.OLVColumn
    Friend WithEvents colTrigpointInExploration As BrightIdeasSoftware.OLVColumn
    Friend WithEvents colTrigpointsSpecial As BrightIdeasSoftware.OLVColumn
    Friend WithEvents mnuViewWorkspacesRestore As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem115 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuViewWorkspacesSep2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btnWorkspaceSep1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btnWorkspaceSep2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btnWorkspacesManage As System.Windows.Forms.ToolStripButton
    Friend WithEvents chkLayerWhiteboard As System.Windows.Forms.CheckBox
    Friend WithEvents chkLayerInvertFilter As System.Windows.Forms.Button
    Friend WithEvents btnFilterWhiteboard As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnFilterInvertFilter As System.Windows.Forms.ToolStripButton
    Friend WithEvents cboPropSignFlip As System.Windows.Forms.ComboBox
    Friend WithEvents lblPropSignFlip As System.Windows.Forms.Label
    Friend WithEvents colSegmentSession As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colCaveBranchColor As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colFrom As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colTo As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colDist As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colDirezione As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colInclinazione As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colSinistra As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colDestra As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colAlto As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colBasso As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colInverted As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents colExclude As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents colSegmentNote As System.Windows.Forms.DataGridViewImageColumn
    Friend WithEvents colSegmentImage As System.Windows.Forms.DataGridViewImageColumn
    Friend WithEvents mnuFileSaveAsTemplate As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileManageTemplates As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem56 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents colTrigpointsConnections As BrightIdeasSoftware.OLVColumn
    Friend WithEvents colTrigpointsCustomConnections As BrightIdeasSoftware.OLVColumn
    Friend WithEvents colTrigpointsConnectionsCount As BrightIdeasSoftware.OLVColumn
    Friend WithEvents txtPropImageRotateAngle As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblPropImageRotateAngle As System.Windows.Forms.Label
    Friend WithEvents chkPropRotateCenterOnOrigin As System.Windows.Forms.CheckBox
End Class
End Namespace
