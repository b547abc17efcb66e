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
    Friend WithEvents mnuFileExportTrack As ToolStripMenuItem
    Friend WithEvents btnExportTrack As ToolStripMenuItem
    Friend WithEvents mnuFileExport3D As ToolStripMenuItem
    Friend WithEvents btnExport3D As ToolStripMenuItem
    Friend WithEvents btnCopy As ToolStripButton
    Friend WithEvents btnCut As ToolStripButton
    Friend WithEvents btnDelete As ToolStripButton
    Friend WithEvents btnEndEdit As ToolStripButton
    Friend WithEvents btnExport As ToolStripDropDownButton
    Friend WithEvents btnLayer_Base As ToolStripButton
    Friend WithEvents btnLayer_Borders As ToolStripButton
    Friend WithEvents btnLayer_Rocks As ToolStripButton
    Friend WithEvents btnLayer_Signs As ToolStripButton
    Friend WithEvents btnLayer_Soil As ToolStripButton
    Friend WithEvents btnLayer_TerrainLevel As ToolStripButton
    Friend WithEvents btnLayer_Water As ToolStripButton
    Friend WithEvents btnPaste As ToolStripButton
    Friend WithEvents btnPenSmooting As ToolStripButton
    Friend WithEvents btnEditDelete As ToolStripButton
    Friend WithEvents btnProperty As ToolStripButton
    Friend WithEvents btnPropWarningClose As Button
    Friend WithEvents btnViewer As ToolStripButton
    Friend WithEvents cboPensSmooting As ToolStripComboBox
    Friend WithEvents cboPropBrushHatch As ComboBox
    Friend WithEvents cboPropBrushPatternPen As ComboBox
    Friend WithEvents cboPropBrushPatternType As ComboBox
    Friend WithEvents cboPropImageResizeMode As ComboBox
    Friend WithEvents cboPropPenDecoration As ComboBox
    Friend WithEvents cboPropPenDecorationAlignment As ComboBox
    Friend WithEvents cboPropPenStyle As ComboBox
    Friend WithEvents cboPropSign As ComboBox
    Friend WithEvents cboPropTextFontChar As ComboBox
    Friend WithEvents cboPropTextStyle As ComboBox
    Friend WithEvents cboSessionList As ComboBox
    Friend WithEvents chkDesignRotateCenterOnOrigin As CheckBox
    Friend WithEvents chkDesignSnapToGrid As CheckBox
    Friend WithEvents chkDesignStyle0 As CheckBox
    Friend WithEvents chkDesignStyle1 As CheckBox
    Friend WithEvents chkDesignStyle2 As CheckBox
    Friend WithEvents chkDesignUnselectedLevelDrawingMode0 As CheckBox
    Friend WithEvents chkDesignUnselectedLevelDrawingMode1 As CheckBox
    Friend WithEvents chkDesignUnselectedLevelDrawingMode2 As CheckBox
    Friend WithEvents chkPropLock As CheckBox
    Friend WithEvents cmdDesignRotateRightByDegree As Button
    Friend WithEvents cmdPropBringAhead As Button
    Friend WithEvents cmdPropBringOnTop As Button
    Friend WithEvents cmdPropFlipH As Button
    Friend WithEvents cmdPropFlipV As Button
    Friend WithEvents cmdPropImageBrowse As Button
    Friend WithEvents cmdPropImageScale100 As Button
    Friend WithEvents cmdPropImageScale250 As Button
    Friend WithEvents cmdPropImageScale500 As Button
    Friend WithEvents cmdPropItemsHAlignCenter As Button
    Friend WithEvents cmdPropItemsHAlignLeft As Button
    Friend WithEvents cmdPropItemsHAlignRight As Button
    Friend WithEvents cmdPropItemsHSpace As Button
    Friend WithEvents cmdPropItemsVAlignBottom As Button
    Friend WithEvents cmdPropItemsVAlignMiddle As Button
    Friend WithEvents cmdPropItemsVAlignTop As Button
    Friend WithEvents cmdPropItemsVSpace As Button
    Friend WithEvents cmdPropPointsSequencesClose As Button
    Friend WithEvents cmdPropPointsSequencesCombine As Button
    Friend WithEvents cmdPropPointsSequencesDelete As Button
    Friend WithEvents cmdPropPointsSequencesRevert As Button
    Friend WithEvents cmdPropRotateLeft As Button
    Friend WithEvents cmdPropRotateRight As Button
    Friend WithEvents cmdPropSendBehind As Button
    Friend WithEvents cmdPropSendToBottom As Button
    Friend WithEvents grdSegments As DataGridView
    Friend WithEvents grdTrigPointAliases As DataGridView
    Friend WithEvents imlPopup As ImageList
    Friend WithEvents lblDesignSnapToGrid0 As Label
    Friend WithEvents lblDesignSnapToGridUM As Label
    Friend WithEvents lblPropPopupWarning As Label
    Friend WithEvents lvSegmentInfo As ListView
    Friend WithEvents lvTrigpointInfo As ListView
    Friend WithEvents mnuAliasesRemove As ToolStripMenuItem
    Friend WithEvents mnuAliasesRemoveAll As ToolStripMenuItem
    Friend WithEvents mnuDesignEndEdit As ToolStripMenuItem
    Friend WithEvents mnuDesignItem As ContextMenuStrip
    Friend WithEvents mnuDesignItemAreaFromSequence As ToolStripMenuItem
    Friend WithEvents mnuDesignItemAreaFromSequenceBar As ToolStripSeparator
    Friend WithEvents mnuDesignItemBar0 As ToolStripSeparator
    Friend WithEvents mnuDesignItemBar2 As ToolStripSeparator
    Friend WithEvents mnuDesignItemBar3 As ToolStripSeparator
    Friend WithEvents mnuDesignItemBar4 As ToolStripSeparator
    Friend WithEvents mnuDesignItemBar5 As ToolStripSeparator
    Friend WithEvents mnuDesignItemBar6 As ToolStripSeparator
    Friend WithEvents mnuDesignItemBar8 As ToolStripSeparator
    Friend WithEvents mnuDesignItemBringAhead As ToolStripMenuItem
    Friend WithEvents mnuDesignItemBringOnTop As ToolStripMenuItem
    Friend WithEvents mnuDesignItemChangeTo As ToolStripMenuItem
    Friend WithEvents mnuDesignItemCopy As ToolStripMenuItem
    Friend WithEvents mnuDesignItemCut As ToolStripMenuItem
    Friend WithEvents mnuDesignItemDelete As ToolStripMenuItem
    Friend WithEvents mnuDesignItemFlip As ToolStripMenuItem
    Friend WithEvents mnuDesignItemGenericCloseAllSequences As ToolStripMenuItem
    Friend WithEvents mnuDesignItemGenericWiden As ToolStripMenuItem
    Friend WithEvents mnuDesignItemHiddenInDesign As ToolStripMenuItem
    Friend WithEvents mnuDesignItemImage As ToolStripMenuItem
    Friend WithEvents mnuDesignItemImageChange As ToolStripMenuItem
    Friend WithEvents mnuDesignItemImageResizeMode As ToolStripMenuItem
    Friend WithEvents mnuDesignItemImageResizeMode0 As ToolStripMenuItem
    Friend WithEvents mnuDesignItemImageResizeMode1 As ToolStripMenuItem
    Friend WithEvents mnuDesignItemInfo As ToolStripMenuItem
    Friend WithEvents mnuDesignItemItems As ToolStripMenuItem
    Friend WithEvents mnuDesignItemItemsCombine As ToolStripMenuItem
    Friend WithEvents mnuDesignItemLegend As ToolStripMenuItem
    Friend WithEvents mnuDesignItemLock As ToolStripMenuItem
    Friend WithEvents mnuDesignItemPaste As ToolStripMenuItem
    Friend WithEvents mnuDesignItemPasteSpecial As ToolStripMenuItem
    Friend WithEvents mnuDesignItemPlot As ToolStripMenuItem
    Friend WithEvents mnuDesignItemPoint As ContextMenuStrip
    Friend WithEvents mnuDesignItemPointAdd As ToolStripMenuItem
    Friend WithEvents mnuDesignItemPointCloseSegment As ToolStripMenuItem
    Friend WithEvents mnuDesignItemPointConvert As ToolStripMenuItem
    Friend WithEvents mnuDesignItemPointConvertBar As ToolStripSeparator
    Friend WithEvents mnuDesignItemPointDelete As ToolStripMenuItem
    Friend WithEvents mnuDesignItemPointDeleteSegment As ToolStripMenuItem
    Friend WithEvents mnuDesignItemPointNewFromSequence0 As ToolStripMenuItem
    Friend WithEvents mnuDesignItemPointNewFromSequence1 As ToolStripMenuItem
    Friend WithEvents mnuDesignItemPointNewFromSequenceBar As ToolStripSeparator
    Friend WithEvents mnuDesignItemPointPlot As ToolStripMenuItem
    Friend WithEvents mnuDesignItemPointPlotBar As ToolStripSeparator
    Friend WithEvents mnuDesignItemPointRevertSegment As ToolStripMenuItem
    Friend WithEvents mnuDesignItemPointSegmentBar As ToolStripSeparator
    Friend WithEvents mnuDesignItemPointSegmentCombine As ToolStripMenuItem
    Friend WithEvents mnuDesignItemPointSegmentDivide As ToolStripMenuItem
    Friend WithEvents mnuDesignItemPointSegmentDivideAndJoin As ToolStripMenuItem
    Friend WithEvents mnuDesignItemRotate As ToolStripMenuItem
    Friend WithEvents mnuDesignItemSegment As ToolStripMenuItem
    Friend WithEvents mnuDesignItemSegmentDirection As ToolStripMenuItem
    Friend WithEvents mnuDesignItemSegmentDirection3 As ToolStripMenuItem
    Friend WithEvents mnuDesignItemSegmentDirection4 As ToolStripMenuItem
    Friend WithEvents mnuDesignItemSegmentInvert As ToolStripMenuItem
    Friend WithEvents mnuDesignItemSegmentSetCoordinate As ToolStripMenuItem
    Friend WithEvents mnuDesignItemSegmentSetCoordinateCP As ToolStripMenuItem
    Friend WithEvents mnuDesignItemSegmentSplay As ToolStripMenuItem
    Friend WithEvents mnuDesignItemSegmentTrigpoint As ToolStripMenuItem
    Friend WithEvents mnuDesignItemSendBehind As ToolStripMenuItem
    Friend WithEvents mnuDesignItemSendCopyTo As ToolStripMenuItem
    Friend WithEvents mnuDesignItemSendToBottom As ToolStripMenuItem
    Friend WithEvents mnuDesignItemSketch As ToolStripMenuItem
    Friend WithEvents mnuDesignNonePaste As ToolStripMenuItem
    Friend WithEvents mnuDesignObjectProp As ToolStripMenuItem
    Friend WithEvents mnuEditCopy As ToolStripMenuItem
    Friend WithEvents mnuEditCut As ToolStripMenuItem
    Friend WithEvents mnuEditDelete As ToolStripMenuItem
    Friend WithEvents mnuEditFind As ToolStripMenuItem
    Friend WithEvents mnuEditPaste As ToolStripMenuItem
    Friend WithEvents mnuEditSelectAll As ToolStripMenuItem
    Friend WithEvents mnuFileCleanUp As ToolStripMenuItem
    Friend WithEvents mnuFileImportPocketTopo As ToolStripMenuItem
    Friend WithEvents mnuFileExport As ToolStripMenuItem
    Friend WithEvents mnuFilePrint As ToolStripMenuItem
    Friend WithEvents mnuFileTherion As ToolStripMenuItem
    Friend WithEvents mnuHelpInfo As ToolStripMenuItem
    Friend WithEvents mnuLayersAndItemsSelectAllInCurrentLevel As ToolStripMenuItem
    Friend WithEvents mnuSegmentsCopy As ToolStripMenuItem
    Friend WithEvents mnuSegmentsCut As ToolStripMenuItem
    Friend WithEvents mnuSegmentsDelete As ToolStripMenuItem
    Friend WithEvents mnuSegmentsFind As ToolStripMenuItem
    Friend WithEvents mnuSegmentsPaste As ToolStripMenuItem
    Friend WithEvents mnuSegmentsTrigPoints As ToolStripMenuItem
    Friend WithEvents mnuSegmentsTrigPointsFrom As ToolStripMenuItem
    Friend WithEvents mnuSegmentsTrigPointsTo As ToolStripMenuItem
    Friend WithEvents mnuTrigPointsFind As ToolStripMenuItem
    Friend WithEvents mnuViewBars As ToolStripMenuItem
    Friend WithEvents mnuViewBarsLayer As ToolStripMenuItem
    Friend WithEvents mnuViewBarsLog As ToolStripMenuItem
    Friend WithEvents mnuViewBarsMain As ToolStripMenuItem
    Friend WithEvents mnuViewBarsPen As ToolStripMenuItem
    Friend WithEvents mnuViewBarsPens As ToolStripMenuItem
    Friend WithEvents mnuViewBarsTools As ToolStripMenuItem
    Friend WithEvents mnuViewBarsView As ToolStripMenuItem
    Friend WithEvents mnuViewBarsWorkspaces As ToolStripMenuItem
    Friend WithEvents mnuViewGraphics0 As ToolStripMenuItem
    Friend WithEvents mnuViewGraphics1 As ToolStripMenuItem
    Friend WithEvents mnuViewGraphics2 As ToolStripMenuItem
    Friend WithEvents mnuViewPlotSegments As ToolStripMenuItem
    Friend WithEvents mnuViewPlotShowAlso As ToolStripMenuItem
    Friend WithEvents mnuViewPlotShowAlso1 As ToolStripMenuItem
    Friend WithEvents mnuViewPlotShowAlso2 As ToolStripMenuItem
    Friend WithEvents optPropObjectSequence As RadioButton
    Friend WithEvents optPropTextAlignCenter As RadioButton
    Friend WithEvents optPropTextAlignLeft As RadioButton
    Friend WithEvents optPropTextAlignRight As RadioButton
    Friend WithEvents optPropTextVAlignBottom As RadioButton
    Friend WithEvents optPropTextVAlignCenter As RadioButton
    Friend WithEvents optPropTextVAlignTop As RadioButton
    Friend WithEvents picPropPopupWarning As PictureBox
    Friend WithEvents pnlDesignCombineColorMode As Panel
    Friend WithEvents pnlPropPopup As Panel
    Friend WithEvents pnlStatusDesignSnapToGrid As ToolStripStatusLabel
    Friend WithEvents tmrClipboard As Timer
    Friend WithEvents tvLayers2 As BrightIdeasSoftware.TreeListView
    Friend WithEvents txtDesignLeft As TextBox
    Friend WithEvents txtDesignRotate As TextBox
    Friend WithEvents txtDesignScaleHeight As NumericUpDown
    Friend WithEvents txtDesignScaleWidth As NumericUpDown
    Friend WithEvents txtDesignSnapToGrid As NumericUpDown
    Friend WithEvents txtDesignTop As TextBox
    Friend WithEvents txtPropImageScaleFree As NumericUpDown
    Friend WithEvents txtPropRotate As TextBox
    Friend WithEvents txtPropScaleHeight As NumericUpDown
    Friend WithEvents txtPropScaleWidth As NumericUpDown

    Friend pnlDockData As Panel
    Friend pnlDockLayers As Panel
    Friend WithEvents btnDesignPlan As ToolStripButton
    Friend WithEvents btnDesignProfile As ToolStripButton
    Friend WithEvents btnDesign3D As ToolStripButton

    Private Sub InitializeComponent()
        Me.btnAltMode = New ToolStripButton("Alternative")
        Me.btnCopy = New ToolStripButton("Copy")
        Me.btnCut = New ToolStripButton("Cut")
        Me.btnDelete = New ToolStripButton("Delete")
        Me.btnEndEdit = New ToolStripButton("End edit")
        Me.btnExport = New ToolStripDropDownButton("Export")
        Me.btnExport3D = New ToolStripMenuItem("3D model...")
        Me.btnExportTrack = New ToolStripMenuItem("Track...")
        Me.btnFilterInvertFilter = New System.Windows.Forms.ToolStripButton("Invert filter")
        Me.btnFilterWhiteboard = New System.Windows.Forms.ToolStripButton("Whiteboard")
        Me.btnLayer_Base = New ToolStripButton("Base")
        Me.btnLayer_Borders = New ToolStripButton("Borders")
        Me.btnLayer_Rocks = New ToolStripButton("Rocks")
        Me.btnLayer_Signs = New ToolStripButton("Signs")
        Me.btnLayer_Soil = New ToolStripButton("Soil")
        Me.btnLayer_TerrainLevel = New ToolStripButton("Ceiling")
        Me.btnLayer_Water = New ToolStripButton("Water and floor")
        Me.btnMultiSelMode1 = New ToolStripButton("Select")
        Me.btnMultiSelMode2 = New ToolStripButton("Select (touch)")
        Me.btnPaste = New ToolStripButton("Paste")
        Me.btnPenSmooting = New ToolStripButton("Smoothing")
        Me.btnEditDelete = New ToolStripButton("Delete")
        Me.btnProperty = New ToolStripButton("Properties")
        Me.btnPropWarningClose = New Button
        Me.btnScrollMode = New ToolStripButton("Scroll")
        Me.btnUndo = New ToolStripButton("Undo")
        Me.btnViewer = New ToolStripButton("Viewer")
        Me.btnWorkspaceSep1 = New System.Windows.Forms.ToolStripSeparator
        Me.btnWorkspaceSep2 = New System.Windows.Forms.ToolStripSeparator
        Me.btnWorkspacesManage = New System.Windows.Forms.ToolStripButton("Workspaces...")
        Me.btnZoomsToFit = New ToolStripMenuItem("Zoom to fit")
        Me.cbo3dPlotModelColoringMode = New System.Windows.Forms.ComboBox
        Me.cbo3dPlotModelMode = New System.Windows.Forms.ComboBox
        Me.cboPensSmooting = New ToolStripComboBox
        Me.cboPropBrushClipartAngleMode = New ComboBox
        Me.cboPropBrushHatch = New ComboBox
        Me.cboPropBrushPattern = New ComboBox
        Me.cboPropBrushPatternPen = New ComboBox
        Me.cboPropBrushPatternType = New ComboBox
        Me.cboPropCrossSectionMarkerArrowSize = New System.Windows.Forms.ComboBox
        Me.cboPropImageResizeMode = New ComboBox
        Me.cboPropPenDecoration = New ComboBox
        Me.cboPropPenDecorationAlignment = New ComboBox
        Me.cboPropPenPattern = New ComboBox
        Me.cboPropPenStyle = New ComboBox
        Me.cboPropSign = New ComboBox
        Me.cboPropSignFlip = New System.Windows.Forms.ComboBox
        Me.cboPropSignRotateMode = New ComboBox
        Me.cboPropSignSize = New ComboBox
        Me.cboPropTextFontChar = New ComboBox
        Me.cboPropTextStyle = New ComboBox
        Me.cboSegmentCaveList = New cCaveInfoCombobox
        Me.cboSessionList = New ComboBox
        Me.chk3dModelColorGray = New System.Windows.Forms.CheckBox
        Me.chk3DPlotShowModel = New System.Windows.Forms.CheckBox
        Me.chkDesignRotateCenterOnOrigin = New CheckBox
        Me.chkDesignSnapToGrid = New CheckBox
        Me.chkDesignStyle0 = New CheckBox
        Me.chkDesignStyle1 = New CheckBox
        Me.chkDesignStyle2 = New CheckBox
        Me.chkDesignUnselectedLevelDrawingMode0 = New CheckBox
        Me.chkDesignUnselectedLevelDrawingMode1 = New CheckBox
        Me.chkDesignUnselectedLevelDrawingMode2 = New CheckBox
        Me.chkLayerInvertFilter = New System.Windows.Forms.Button
        Me.chkLayerWhiteboard = New System.Windows.Forms.CheckBox
        Me.chkPropCrossSectionMarkerArrowSizeEnabled = New System.Windows.Forms.CheckBox
        Me.chkPropLock = New CheckBox
        Me.chkPropRotateCenterOnOrigin = New System.Windows.Forms.CheckBox
        Me.chkPropSegmentsLocked = New CheckBox
        Me.chkSegmentCutSplay = New System.Windows.Forms.CheckBox
        Me.chkSegmentZSurvey = New System.Windows.Forms.CheckBox
        Me.chkTrigpointZTurn = New System.Windows.Forms.CheckBox
        Me.cmdDesignRotateRightByDegree = New Button
        Me.cmdPropBringAhead = New Button
        Me.cmdPropBringOnTop = New Button
        Me.cmdPropBrushBrowseClipart = New Button
        Me.cmdPropBrushColor = New Button
        Me.cmdPropBrushReseed = New Button
        Me.cmdPropFlipH = New Button
        Me.cmdPropFlipV = New Button
        Me.cmdPropImageBrowse = New Button
        Me.cmdPropImageScale100 = New Button
        Me.cmdPropImageScale250 = New Button
        Me.cmdPropImageScale500 = New Button
        Me.cmdPropItemsHAlignCenter = New Button
        Me.cmdPropItemsHAlignLeft = New Button
        Me.cmdPropItemsHAlignRight = New Button
        Me.cmdPropItemsHSpace = New Button
        Me.cmdPropItemsVAlignBottom = New Button
        Me.cmdPropItemsVAlignMiddle = New Button
        Me.cmdPropItemsVAlignTop = New Button
        Me.cmdPropItemsVSpace = New Button
        Me.cmdPropMoveBottom = New Button
        Me.cmdPropMoveLeft = New Button
        Me.cmdPropMoveRight = New Button
        Me.cmdPropMoveTop = New Button
        Me.cmdPropPenColorBrowse = New Button
        Me.cmdPropPointsSequencesClose = New Button
        Me.cmdPropPointsSequencesCombine = New Button
        Me.cmdPropPointsSequencesDelete = New Button
        Me.cmdPropPointsSequencesRevert = New Button
        Me.cmdPropRotateLeft = New Button
        Me.cmdPropRotateRight = New Button
        Me.cmdPropSegmentGoto = New System.Windows.Forms.Button
        Me.cmdPropSegmentsRebind = New Button
        Me.cmdPropSendBehind = New Button
        Me.cmdPropSendToBottom = New Button
        Me.cmdPropTrigpointGoto = New System.Windows.Forms.Button
        Me.colAlto = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colBasso = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colCaveBranchColor = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colDestra = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colDirezione = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colDist = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colExclude = New System.Windows.Forms.DataGridViewCheckBoxColumn
        Me.colFrom = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colInclinazione = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colInverted = New System.Windows.Forms.DataGridViewCheckBoxColumn
        Me.colPropSegmentsBindedSegment = New System.Windows.Forms.ColumnHeader
        Me.colSegmentImage = New System.Windows.Forms.DataGridViewImageColumn
        Me.colSegmentNote = New System.Windows.Forms.DataGridViewImageColumn
        Me.colSegmentSession = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colSinistra = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colTo = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colTrigpointInExploration = New BrightIdeasSoftware.OLVColumn
        Me.colTrigpointsAltitude = New BrightIdeasSoftware.OLVColumn
        Me.colTrigpointsConnections = New BrightIdeasSoftware.OLVColumn
        Me.colTrigpointsConnectionsCount = New BrightIdeasSoftware.OLVColumn
        Me.colTrigpointsCoordinate = New BrightIdeasSoftware.OLVColumn
        Me.colTrigpointsCustomConnections = New BrightIdeasSoftware.OLVColumn
        Me.colTrigpointsEntrance = New BrightIdeasSoftware.OLVColumn
        Me.colTrigpointsLatitude = New BrightIdeasSoftware.OLVColumn
        Me.colTrigpointsLongitude = New BrightIdeasSoftware.OLVColumn
        Me.colTrigpointsNote = New BrightIdeasSoftware.OLVColumn
        Me.colTrigpointsSpecial = New BrightIdeasSoftware.OLVColumn
        Me.colTrigpointsStation = New BrightIdeasSoftware.OLVColumn
        Me.colTrigpointsX = New BrightIdeasSoftware.OLVColumn
        Me.colTrigpointsY = New BrightIdeasSoftware.OLVColumn
        Me.colTrigpointsZ = New BrightIdeasSoftware.OLVColumn
        Me.cPropName = New cItemNamePropertyControl
        Me.grdSegments = New DataGridView
        Me.grdTrigPointAliases = New DataGridView
        Me.imlPopup = New ImageList
        Me.Label14 = New Label
        Me.Label18 = New Label
        Me.Label20 = New Label
        Me.Label22 = New Label
        Me.Label41 = New Label
        Me.lbl3dPlotModelColoringMode = New System.Windows.Forms.Label
        Me.lbl3dPlotModelMode = New System.Windows.Forms.Label
        Me.lblDesignSnapToGrid0 = New Label
        Me.lblDesignSnapToGridUM = New Label
        Me.lblPropBrushClipartAngle = New Label
        Me.lblPropBrushClipartAngleMode = New Label
        Me.lblPropBrushClipartDensity = New Label
        Me.lblPropBrushClipartImage = New Label
        Me.lblPropBrushClipartZoomFactor = New Label
        Me.lblpropbrushcolor = New Label
        Me.lblPropCrossSectionMarkerArrowSize = New System.Windows.Forms.Label
        Me.lblPropHeightUM = New Label
        Me.lblPropImageRotateAngle = New System.Windows.Forms.Label
        Me.lblPropLeftUM = New Label
        Me.lblPropPenPattern = New Label
        Me.lblPropPopupWarning = New Label
        Me.lblPropPosition = New Label
        Me.lblPropSignFlip = New System.Windows.Forms.Label
        Me.lblPropSignRotateMode = New Label
        Me.lblPropSignSize = New Label
        Me.lblPropTopUM = New Label
        Me.lblPropWidthUM = New Label
        Me.lblSegmentCave = New Label
        Me.lvPropSegmentsBinded = New System.Windows.Forms.ListView
        Me.lvSegmentInfo = New ListView
        Me.lvTrigpointInfo = New ListView
        Me.lvTrigPoints = New BrightIdeasSoftware.FastObjectListView
        Me.mnuAliasesRemove = New ToolStripMenuItem("Remove")
        Me.mnuAliasesRemoveAll = New ToolStripMenuItem("Remove all")
        Me.mnuDesignEndEdit = New ToolStripMenuItem("End edit")
        Me.mnuDesignItem = New ContextMenuStrip
        Me.mnuDesignItemAreaFromSequence = New ToolStripMenuItem("Area from sequence")
        Me.mnuDesignItemAreaFromSequenceBar = New ToolStripSeparator
        Me.mnuDesignItemBar0 = New ToolStripSeparator
        Me.mnuDesignItemBar2 = New ToolStripSeparator
        Me.mnuDesignItemBar3 = New ToolStripSeparator
        Me.mnuDesignItemBar4 = New ToolStripSeparator
        Me.mnuDesignItemBar5 = New ToolStripSeparator
        Me.mnuDesignItemBar6 = New ToolStripSeparator
        Me.mnuDesignItemBar8 = New ToolStripSeparator
        Me.mnuDesignItemBringAhead = New ToolStripMenuItem("Bring ahead")
        Me.mnuDesignItemBringOnTop = New ToolStripMenuItem("Bring on top")
        Me.mnuDesignItemChangeTo = New ToolStripMenuItem("Change to")
        Me.mnuDesignItemClipart = New System.Windows.Forms.ToolStripMenuItem("Clipart")
        Me.mnuDesignItemClipartExport = New System.Windows.Forms.ToolStripMenuItem("Export...")
        Me.mnuDesignItemClipartSaveInGallery = New System.Windows.Forms.ToolStripMenuItem("Save in gallery")
        Me.mnuDesignItemCopy = New ToolStripMenuItem("Copy")
        Me.mnuDesignItemCut = New ToolStripMenuItem("Cut")
        Me.mnuDesignItemDelete = New ToolStripMenuItem("Delete")
        Me.mnuDesignItemFlip = New ToolStripMenuItem("Flip")
        Me.mnuDesignItemGeneric = New ToolStripMenuItem("Sequences")
        Me.mnuDesignItemGenericCloseAllSequences = New ToolStripMenuItem("Close all sequences")
        Me.mnuDesignItemGenericCombine = New ToolStripMenuItem("Combine")
        Me.mnuDesignItemGenericCombineAllSequences = New ToolStripMenuItem("Combine all sequences")
        Me.mnuDesignItemGenericDivide = New ToolStripMenuItem("Divide")
        Me.mnuDesignItemGenericReorderSequence = New ToolStripMenuItem("Reorder sequences")
        Me.mnuDesignItemGenericWiden = New ToolStripMenuItem("Widen")
        Me.mnuDesignItemHiddenInDesign = New ToolStripMenuItem("Hidden in design")
        Me.mnuDesignItemImage = New ToolStripMenuItem("Image")
        Me.mnuDesignItemImageChange = New ToolStripMenuItem("Change...")
        Me.mnuDesignItemImageRealSize100 = New ToolStripMenuItem("1:100")
        Me.mnuDesignItemImageRealSize250 = New ToolStripMenuItem("1:250")
        Me.mnuDesignItemImageRealSize500 = New ToolStripMenuItem("1:500")
        Me.mnuDesignItemImageRealSizeImage = New ToolStripMenuItem("Image size")
        Me.mnuDesignItemImageResizeMode = New ToolStripMenuItem("Resize mode")
        Me.mnuDesignItemImageResizeMode0 = New ToolStripMenuItem("Keep ratio")
        Me.mnuDesignItemImageResizeMode1 = New ToolStripMenuItem("Free")
        Me.mnuDesignItemInfo = New ToolStripMenuItem("Info")
        Me.mnuDesignItemItems = New ToolStripMenuItem("Items")
        Me.mnuDesignItemItemsCombine = New ToolStripMenuItem("Combine")
        Me.mnuDesignItemItemsCombineConcretionClipart = New System.Windows.Forms.ToolStripMenuItem("Concretion clipart")
        Me.mnuDesignItemItemsCombineGroup = New System.Windows.Forms.ToolStripMenuItem("Group")
        Me.mnuDesignItemItemsCombineRockClipart = New System.Windows.Forms.ToolStripMenuItem("Rock clipart")
        Me.mnuDesignItemItemsCombineSignClipart = New System.Windows.Forms.ToolStripMenuItem("Sign clipart")
        Me.mnuDesignItemLegend = New ToolStripMenuItem("Legend")
        Me.mnuDesignItemLock = New ToolStripMenuItem("Lock")
        Me.mnuDesignItemPaste = New ToolStripMenuItem("Paste")
        Me.mnuDesignItemPasteSpecial = New ToolStripMenuItem("Paste special")
        Me.mnuDesignItemPlot = New ToolStripMenuItem("Plot")
        Me.mnuDesignItemPoint = New ContextMenuStrip
        Me.mnuDesignItemPointAdd = New ToolStripMenuItem("Add point")
        Me.mnuDesignItemPointCloseSegment = New ToolStripMenuItem("Close sequence")
        Me.mnuDesignItemPointConvert = New ToolStripMenuItem("Convert")
        Me.mnuDesignItemPointConvertBar = New ToolStripSeparator
        Me.mnuDesignItemPointDelete = New ToolStripMenuItem("Delete point")
        Me.mnuDesignItemPointDeleteSegment = New ToolStripMenuItem("Delete sequence")
        Me.mnuDesignItemPointNewFromSequence0 = New ToolStripMenuItem("New item from sequence")
        Me.mnuDesignItemPointNewFromSequence1 = New ToolStripMenuItem("New item from sequences")
        Me.mnuDesignItemPointNewFromSequenceBar = New ToolStripSeparator
        Me.mnuDesignItemPointPlot = New ToolStripMenuItem("Plot")
        Me.mnuDesignItemPointPlotBar = New ToolStripSeparator
        Me.mnuDesignItemPointRevertSegment = New ToolStripMenuItem("Invert sequence")
        Me.mnuDesignItemPointSegmentBar = New ToolStripSeparator
        Me.mnuDesignItemPointSegmentCombine = New ToolStripMenuItem("Combine sequences")
        Me.mnuDesignItemPointSegmentDivide = New ToolStripMenuItem("Divide sequence")
        Me.mnuDesignItemPointSegmentDivideAndJoin = New ToolStripMenuItem("Divide and join")
        Me.mnuDesignItemRotate = New ToolStripMenuItem("Rotate")
        Me.mnuDesignItemRotate15 = New ToolStripMenuItem("15°")
        Me.mnuDesignItemRotate45 = New ToolStripMenuItem("45°")
        Me.mnuDesignItemSegment = New ToolStripMenuItem("Shot")
        Me.mnuDesignItemSegmentDirection = New ToolStripMenuItem("Direction")
        Me.mnuDesignItemSegmentDirection3 = New ToolStripMenuItem("Whole branch")
        Me.mnuDesignItemSegmentDirection4 = New ToolStripMenuItem("Flip whole branch")
        Me.mnuDesignItemSegmentInvert = New ToolStripMenuItem("Invert")
        Me.mnuDesignItemSegmentSetCoordinate = New ToolStripMenuItem("Set coordinates")
        Me.mnuDesignItemSegmentSetCoordinateCP = New ToolStripMenuItem("Set coordinates from the marked point")
        Me.mnuDesignItemSegmentSplay = New ToolStripMenuItem("Splay")
        Me.mnuDesignItemSegmentSplayBar1 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuDesignItemSegmentSplayCreateBorder = New System.Windows.Forms.ToolStripMenuItem("Create border")
        Me.mnuDesignItemSegmentSplayCreateBorderPanel = New System.Windows.Forms.ToolStripMenuItem("Create border...")
        Me.mnuDesignItemSegmentTrigpoint = New ToolStripMenuItem("Station")
        Me.mnuDesignItemSendBehind = New ToolStripMenuItem("Send behind")
        Me.mnuDesignItemSendCopyTo = New ToolStripMenuItem("Send copy to")
        Me.mnuDesignItemSendToBottom = New ToolStripMenuItem("Send to bottom")
        Me.mnuDesignItemSign = New System.Windows.Forms.ToolStripMenuItem("Sign")
        Me.mnuDesignItemSignExport = New System.Windows.Forms.ToolStripMenuItem("Export...")
        Me.mnuDesignItemSignSaveInGallery = New System.Windows.Forms.ToolStripMenuItem("Save in gallery")
        Me.mnuDesignItemSketch = New ToolStripMenuItem("Sketch")
        Me.mnuDesignNonePaste = New ToolStripMenuItem("Paste")
        Me.mnuDesignObjectProp = New ToolStripMenuItem("Properties")
        Me.mnuEditCopy = New ToolStripMenuItem("Copy") With {.ShortcutKeys = Keys.Control Or Keys.C}
        Me.mnuEditCut = New ToolStripMenuItem("Cut") With {.ShortcutKeys = Keys.Control Or Keys.X}
        Me.mnuEditDelete = New ToolStripMenuItem("Delete") With {.ShortcutKeys = Keys.Delete}
        Me.mnuEditFind = New ToolStripMenuItem("Find...") With {.ShortcutKeys = Keys.Control Or Keys.F}
        Me.mnuEditPaste = New ToolStripMenuItem("Paste") With {.ShortcutKeys = Keys.Control Or Keys.V}
        Me.mnuEditSelectAll = New ToolStripMenuItem("Select all") With {.ShortcutKeys = Keys.Control Or Keys.A}
        Me.mnuEditUndo = New ToolStripMenuItem("Undo") With {.ShortcutKeys = Keys.Control Or Keys.Z}
        Me.mnuFileCleanUp = New ToolStripMenuItem("Clean up")
        Me.mnuFileImportPocketTopo = New ToolStripMenuItem("Import PocketTopo...")
        Me.mnuFileExport = New ToolStripMenuItem("Export")
        Me.mnuFileExport3D = New ToolStripMenuItem("3D model...")
        Me.mnuFileExportTrack = New ToolStripMenuItem("Track...")
        Me.mnuFileManageTemplates = New System.Windows.Forms.ToolStripMenuItem("Manage templates...")
        Me.mnuFilePrint = New ToolStripMenuItem("Print...")
        Me.mnuFileSaveAsTemplate = New System.Windows.Forms.ToolStripMenuItem("Save as template...")
        Me.mnuFileTherion = New ToolStripMenuItem("Therion...")
        Me.mnuHelpInfo = New ToolStripMenuItem("About...")
        Me.mnuLayersAndItemsSelectAllInCurrentLevel = New ToolStripMenuItem("Select all in this level")
        Me.mnuPlotInfoEntrance = New System.Windows.Forms.ToolStripMenuItem("Entrance")
        Me.mnuSegmentInfoCopyAllValue = New System.Windows.Forms.ToolStripMenuItem("Copy all values")
        Me.mnuSegmentInfoCopyValue = New System.Windows.Forms.ToolStripMenuItem("Copy value")
        Me.mnuSegmentsCopy = New ToolStripMenuItem("Copy")
        Me.mnuSegmentsCut = New ToolStripMenuItem("Cut")
        Me.mnuSegmentsDelete = New ToolStripMenuItem("Delete")
        Me.mnuSegmentsFind = New ToolStripMenuItem("Find...")
        Me.mnuSegmentsPaste = New ToolStripMenuItem("Paste")
        Me.mnuSegmentsReplicateData = New ToolStripMenuItem("Replicate data")
        Me.mnuSegmentsTrigPoints = New ToolStripMenuItem("Stations")
        Me.mnuSegmentsTrigPointsFrom = New ToolStripMenuItem("From")
        Me.mnuSegmentsTrigPointsTo = New ToolStripMenuItem("To")
        Me.mnuTrigpointInfo = New System.Windows.Forms.ContextMenuStrip
        Me.mnuTrigpointInfoCopy = New System.Windows.Forms.ToolStripMenuItem("Copy")
        Me.mnuTrigpointInfoCopyAll = New System.Windows.Forms.ToolStripMenuItem("Copy all")
        Me.mnuTrigpointInfoCopyAllValue = New System.Windows.Forms.ToolStripMenuItem("Copy all values")
        Me.mnuTrigpointInfoCopyValue = New System.Windows.Forms.ToolStripMenuItem("Copy value")
        Me.mnuTrigPointsFind = New ToolStripMenuItem("Find...")
        Me.mnuViewBars = New ToolStripMenuItem("Bars")
        Me.mnuViewBarsLayer = New ToolStripMenuItem("Layers")
        Me.mnuViewBarsLog = New ToolStripMenuItem("Log")
        Me.mnuViewBarsMain = New ToolStripMenuItem("Main")
        Me.mnuViewBarsPen = New ToolStripMenuItem("Pen")
        Me.mnuViewBarsPens = New ToolStripMenuItem("Pens")
        Me.mnuViewBarsTools = New ToolStripMenuItem("Tools")
        Me.mnuViewBarsView = New ToolStripMenuItem("View")
        Me.mnuViewBarsWorkspaces = New ToolStripMenuItem("Workspaces")
        Me.mnuViewGraphics0 = New ToolStripMenuItem("Base quality")
        Me.mnuViewGraphics1 = New ToolStripMenuItem("Medium quality")
        Me.mnuViewGraphics2 = New ToolStripMenuItem("High quality")
        Me.mnuViewObjectProp = New ToolStripMenuItem("Object properties")
        Me.mnuViewPlotSegments = New ToolStripMenuItem("Show shots")
        Me.mnuViewPlotShowAlso = New ToolStripMenuItem("Show also")
        Me.mnuViewPlotShowAlso1 = New ToolStripMenuItem("Surface")
        Me.mnuViewPlotShowAlso2 = New ToolStripMenuItem("Duplicate")
        Me.mnuViewWorkspacesRestore = New System.Windows.Forms.ToolStripMenuItem("Restore default")
        Me.mnuViewWorkspacesSep2 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuZoom = New ToolStripMenuItem("Zoom")
        Me.mnuZoomZoomCenter = New ToolStripMenuItem("Center")
        Me.mnuZoomZoomIn = New ToolStripMenuItem("Zoom in")
        Me.mnuZoomZoomOut = New ToolStripMenuItem("Zoom out")
        Me.mnuZoomZoomToFit = New ToolStripMenuItem("Zoom to fit")
        Me.optPropObjectSequence = New RadioButton
        Me.optPropTextAlignCenter = New RadioButton
        Me.optPropTextAlignLeft = New RadioButton
        Me.optPropTextAlignRight = New RadioButton
        Me.optPropTextVAlignBottom = New RadioButton
        Me.optPropTextVAlignCenter = New RadioButton
        Me.optPropTextVAlignTop = New RadioButton
        Me.picMap = New System.Windows.Forms.PictureBox
        Me.picPropBrushClipartImage = New PictureBox
        Me.picPropBrushColor = New PictureBox
        Me.picPropPenColor = New PictureBox
        Me.picPropPopupWarning = New PictureBox
        Me.pnl3DPlot = New System.Windows.Forms.Panel
        Me.pnl3dPlotModel = New System.Windows.Forms.Panel
        Me.pnl3DSurface = New System.Windows.Forms.Panel
        Me.pnlDesignCombineColorMode = New Panel
        Me.pnlDesignPlot = New System.Windows.Forms.Panel
        Me.pnlDesignSurface = New System.Windows.Forms.Panel
        Me.pnlDockData = New Panel
        Me.pnlDockLayers = New Panel
        Me.pnlPropBrush = New Panel
        Me.pnlPropBrushCustom = New Panel
        Me.pnlPropBrushGeneric = New Panel
        Me.pnlPropCaveBranches = New System.Windows.Forms.Panel
        Me.pnlPropCaveBranchesColor = New System.Windows.Forms.Panel
        Me.pnlPropInfo = New Panel
        Me.pnlPropPen = New Panel
        Me.pnlPropPenCustom = New Panel
        Me.pnlPropPenGeneric = New Panel
        Me.pnlPropPopup = New Panel
        Me.pnlPropPosition = New Panel
        Me.pnlPropSegmentsBinding = New Panel
        Me.pnlPropSign = New Panel
        Me.pnlPropSize = New Panel
        Me.pnlPropTextFont = New Panel
        Me.pnlStatusDesignSnapToGrid = New ToolStripStatusLabel
        Me.pnlStatusDesignWarpingState = New System.Windows.Forms.ToolStripStatusLabel
        Me.pnlStatusProgress = New ToolStripProgressBar
        Me.pnlStatusText = New ToolStripStatusLabel
        Me.pnlTrigpointName = New System.Windows.Forms.Panel
        Me.sbMain = New StatusStrip
        Me.tabObjectProp = New TabControl
        Me.tabObjectPropMain = New TabPage
        Me.tbDesign = New ToolStrip
        Me.tbLayers = New ToolStrip
        Me.tblPropBrush = New TableLayoutPanel
        Me.tblPropPen = New TableLayoutPanel
        Me.tbMain = New ToolStrip
        Me.tbPens = New ToolStrip
        Me.tbView = New ToolStrip
        Me.tbWorkspaces = New ToolStrip
        Me.tipDefault = New ToolTip
        Me.tmrClipboard = New Timer
        Me.ToolStripMenuItem108 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripMenuItem109 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripMenuItem110 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripMenuItem111 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripMenuItem112 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripMenuItem113 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripMenuItem115 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripMenuItem12 = New ToolStripSeparator
        Me.ToolStripMenuItem24 = New ToolStripSeparator
        Me.ToolStripMenuItem27 = New ToolStripSeparator
        Me.ToolStripMenuItem28 = New ToolStripSeparator
        Me.ToolStripMenuItem29 = New ToolStripSeparator
        Me.ToolStripMenuItem30 = New ToolStripSeparator
        Me.ToolStripMenuItem31 = New ToolStripSeparator
        Me.ToolStripMenuItem56 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripSeparator12 = New ToolStripSeparator
        Me.ToolStripSeparator6 = New ToolStripSeparator
        Me.ToolStripStatusLabel2 = New ToolStripStatusLabel
        Me.tsMain = New ToolStripContainer
        Me.tvLayers2 = New BrightIdeasSoftware.TreeListView
        Me.txtDesignLeft = New TextBox
        Me.txtDesignRotate = New TextBox
        Me.txtDesignScaleHeight = New NumericUpDown
        Me.txtDesignScaleWidth = New NumericUpDown
        Me.txtDesignSnapToGrid = New NumericUpDown
        Me.txtDesignTop = New TextBox
        Me.txtPropBrushClipartAngle = New NumericUpDown
        Me.txtPropBrushClipartDensity = New NumericUpDown
        Me.txtPropBrushClipartZoomFactor = New NumericUpDown
        Me.txtPropHeight = New TextBox
        Me.txtPropImageRotateAngle = New System.Windows.Forms.NumericUpDown
        Me.txtPropImageScaleFree = New NumericUpDown
        Me.txtPropLeft = New TextBox
        Me.txtPropPenDecorationSpacePercentage = New NumericUpDown
        Me.txtPropPenWidth = New NumericUpDown
        Me.txtPropPlanSplayInclinationRangeMin = New System.Windows.Forms.NumericUpDown
        Me.txtPropRotate = New TextBox
        Me.txtPropScaleHeight = New NumericUpDown
        Me.txtPropScaleWidth = New NumericUpDown
        Me.txtPropTop = New TextBox
        Me.txtPropWidth = New TextBox
        Me.btnPropWarningClose.Text = "X"
        Me.chk3dModelColorGray.Text = "Gray"
        Me.chk3DPlotShowModel.Text = "Show model"
        Me.chkDesignRotateCenterOnOrigin.Text = "About the origin"
        Me.chkDesignSnapToGrid.Text = "Snap to grid"
        Me.chkDesignStyle0.Text = "Lines"
        Me.chkDesignStyle1.Text = "Areas"
        Me.chkDesignStyle2.Text = "Combined colours"
        Me.chkDesignUnselectedLevelDrawingMode0.Text = "Normal"
        Me.chkDesignUnselectedLevelDrawingMode1.Text = "Grayed"
        Me.chkDesignUnselectedLevelDrawingMode2.Text = "Hidden"
        Me.chkLayerInvertFilter.Text = "Invert filter"
        Me.chkLayerWhiteboard.Text = "Whiteboard"
        Me.chkPropCrossSectionMarkerArrowSizeEnabled.Text = "Arrow size"
        Me.chkPropLock.Text = "Locked"
        Me.chkPropRotateCenterOnOrigin.Text = "About the origin"
        Me.chkPropSegmentsLocked.Text = "Locked"
        Me.chkSegmentCutSplay.Text = "Cut splay"
        Me.chkSegmentZSurvey.Text = "Z survey"
        Me.chkTrigpointZTurn.Text = "Z turn"
        Me.cmdDesignRotateRightByDegree.Text = "Rotate"
        Me.cmdPropBringAhead.Text = "Bring ahead"
        Me.cmdPropBringOnTop.Text = "Bring on top"
        Me.cmdPropBrushBrowseClipart.Text = "Clipart..."
        Me.cmdPropBrushColor.Text = "Colour..."
        Me.cmdPropBrushReseed.Text = "Reseed"
        Me.cmdPropFlipH.Text = "Flip H"
        Me.cmdPropFlipV.Text = "Flip V"
        Me.cmdPropImageBrowse.Text = "Browse..."
        Me.cmdPropImageScale100.Text = "1:100"
        Me.cmdPropImageScale250.Text = "1:250"
        Me.cmdPropImageScale500.Text = "1:500"
        Me.cmdPropItemsHAlignCenter.Text = "Center"
        Me.cmdPropItemsHAlignLeft.Text = "Left"
        Me.cmdPropItemsHAlignRight.Text = "Right"
        Me.cmdPropItemsHSpace.Text = "H space"
        Me.cmdPropItemsVAlignBottom.Text = "Bottom"
        Me.cmdPropItemsVAlignMiddle.Text = "Middle"
        Me.cmdPropItemsVAlignTop.Text = "Top"
        Me.cmdPropItemsVSpace.Text = "V space"
        Me.cmdPropMoveBottom.Text = "Down"
        Me.cmdPropMoveLeft.Text = "Left"
        Me.cmdPropMoveRight.Text = "Right"
        Me.cmdPropMoveTop.Text = "Up"
        Me.cmdPropPenColorBrowse.Text = "Colour..."
        Me.cmdPropPointsSequencesClose.Text = "Close"
        Me.cmdPropPointsSequencesCombine.Text = "Combine"
        Me.cmdPropPointsSequencesDelete.Text = "Delete"
        Me.cmdPropPointsSequencesRevert.Text = "Invert"
        Me.cmdPropRotateLeft.Text = "90° left"
        Me.cmdPropRotateRight.Text = "90° right"
        Me.cmdPropSegmentGoto.Text = "Go to shot"
        Me.cmdPropSegmentsRebind.Text = "Rebind"
        Me.cmdPropSendBehind.Text = "Send behind"
        Me.cmdPropSendToBottom.Text = "Send to bottom"
        Me.cmdPropTrigpointGoto.Text = "Go to station"
        Me.colAlto.HeaderText = "Up"
        Me.colBasso.HeaderText = "Down"
        Me.colDestra.HeaderText = "Right"
        Me.colDirezione.HeaderText = "Bearing"
        Me.colDist.HeaderText = "Distance"
        Me.colExclude.HeaderText = "Exclude"
        Me.colFrom.HeaderText = "From"
        Me.colInclinazione.HeaderText = "Inclination"
        Me.colInverted.HeaderText = "Inverted"
        Me.colPropSegmentsBindedSegment.Text = "Shot"
        Me.colSegmentSession.HeaderText = "Session"
        Me.colSinistra.HeaderText = "Left"
        Me.colTo.HeaderText = "To"
        Me.colTrigpointInExploration.Text = "In exploration"
        Me.colTrigpointsAltitude.Text = "Altitude"
        Me.colTrigpointsConnections.Text = "Connections"
        Me.colTrigpointsConnectionsCount.Text = "Count"
        Me.colTrigpointsCoordinate.Text = "Coordinate"
        Me.colTrigpointsCustomConnections.Text = "Custom connections"
        Me.colTrigpointsEntrance.Text = "Entrance"
        Me.colTrigpointsLatitude.Text = "Latitude"
        Me.colTrigpointsLongitude.Text = "Longitude"
        Me.colTrigpointsNote.Text = "Note"
        Me.colTrigpointsSpecial.Text = "Special"
        Me.colTrigpointsStation.Text = "Station"
        Me.colTrigpointsX.Text = "X"
        Me.colTrigpointsY.Text = "Y"
        Me.colTrigpointsZ.Text = "Z"
        Me.Label14.Text = "Size"
        Me.Label18.Text = "Colour"
        Me.Label20.Text = "Width"
        Me.Label22.Text = "Pattern"
        Me.Label41.Text = "Binded shots"
        Me.lbl3dPlotModelColoringMode.Text = "Colouring"
        Me.lbl3dPlotModelMode.Text = "Model"
        Me.lblDesignSnapToGrid0.Text = "Grid"
        Me.lblDesignSnapToGridUM.Text = "m"
        Me.lblPropBrushClipartAngle.Text = "Angle"
        Me.lblPropBrushClipartAngleMode.Text = "Angle mode"
        Me.lblPropBrushClipartDensity.Text = "Density"
        Me.lblPropBrushClipartImage.Text = "Clipart"
        Me.lblPropBrushClipartZoomFactor.Text = "Zoom"
        Me.lblpropbrushcolor.Text = "Colour"
        Me.lblPropCrossSectionMarkerArrowSize.Text = "Arrow size"
        Me.lblPropHeightUM.Text = "m"
        Me.lblPropImageRotateAngle.Text = "Rotation"
        Me.lblPropLeftUM.Text = "m"
        Me.lblPropPenPattern.Text = "Pattern"
        Me.lblPropPosition.Text = "Position"
        Me.lblPropSignFlip.Text = "Flip"
        Me.lblPropSignRotateMode.Text = "Rotate mode"
        Me.lblPropSignSize.Text = "Size"
        Me.lblPropTopUM.Text = "m"
        Me.lblPropWidthUM.Text = "m"
        Me.lblSegmentCave.Text = "Cave"
        Me.optPropObjectSequence.Text = "Sequence"
        Me.optPropTextAlignCenter.Text = "Center"
        Me.optPropTextAlignLeft.Text = "Left"
        Me.optPropTextAlignRight.Text = "Right"
        Me.optPropTextVAlignBottom.Text = "Bottom"
        Me.optPropTextVAlignCenter.Text = "Middle"
        Me.optPropTextVAlignTop.Text = "Top"
        Me.tabObjectPropMain.Text = "Object"
        Me.SuspendLayout()

        ' Menu bar
        Dim mnuMain As New MenuStrip
        Dim mnuFile As New ToolStripMenuItem("File")
        Dim mnuEdit As New ToolStripMenuItem("Edit")
        Dim mnuView As New ToolStripMenuItem("View")
        Dim mnuViewGraphics As New ToolStripMenuItem("Graphics")
        Dim mnuViewWorkspaces As New ToolStripMenuItem("Workspaces")
        Dim mnuHelp As New ToolStripMenuItem("Help")
        mnuMain.Items.AddRange({mnuFile, mnuEdit, mnuView, mnuZoom, mnuHelp})
        mnuFile.DropDownItems.AddRange({mnuFileSaveAsTemplate, mnuFileManageTemplates, ToolStripMenuItem56, mnuFileExport, mnuFileTherion, mnuFilePrint, mnuFileCleanUp})
        mnuFile.DropDownItems.Add(mnuFileImportPocketTopo)
        mnuFileExport.DropDownItems.AddRange({mnuFileExport3D, mnuFileExportTrack})
        mnuEdit.DropDownItems.AddRange({mnuEditUndo, ToolStripMenuItem28, mnuEditCut, mnuEditCopy, mnuEditPaste, mnuEditDelete, ToolStripMenuItem29, mnuEditSelectAll, mnuEditFind})
        mnuView.DropDownItems.AddRange({mnuViewBars, mnuViewObjectProp, mnuViewGraphics, mnuViewPlotSegments, mnuViewPlotShowAlso, mnuViewWorkspaces})
        mnuViewBars.DropDownItems.AddRange({mnuViewBarsMain, mnuViewBarsView, mnuViewBarsLayer, mnuViewBarsTools, mnuViewBarsPens, mnuViewBarsPen, mnuViewBarsWorkspaces, mnuViewBarsLog})
        mnuViewGraphics.DropDownItems.AddRange({mnuViewGraphics0, mnuViewGraphics1, mnuViewGraphics2})
        mnuViewPlotShowAlso.DropDownItems.AddRange({mnuViewPlotShowAlso1, mnuViewPlotShowAlso2})
        mnuViewWorkspaces.DropDownItems.AddRange({mnuViewWorkspacesRestore, mnuViewWorkspacesSep2})
        mnuZoom.DropDownItems.AddRange({mnuZoomZoomCenter, ToolStripMenuItem30, mnuZoomZoomToFit, mnuZoomZoomIn, mnuZoomZoomOut})
        mnuHelp.DropDownItems.Add(mnuHelpInfo)

        ' Context menus
        mnuDesignItem.Items.AddRange({mnuDesignItemInfo, mnuDesignItemBar0, mnuDesignItemCut, mnuDesignItemCopy, mnuDesignItemPaste, mnuDesignItemPasteSpecial, mnuDesignItemDelete, mnuDesignItemBar2, mnuDesignItemBringAhead, mnuDesignItemBringOnTop, mnuDesignItemSendBehind, mnuDesignItemSendToBottom, mnuDesignItemBar3, mnuDesignItemSendCopyTo, mnuDesignItemFlip, mnuDesignItemRotate, mnuDesignItemChangeTo, mnuDesignItemBar4, mnuDesignItemPlot, mnuDesignItemBar5, mnuDesignItemLock, mnuDesignItemHiddenInDesign, mnuDesignItemBar6, mnuDesignItemItems, mnuDesignItemBar8, mnuDesignItemSegment, mnuDesignItemClipart, mnuDesignItemSign, mnuDesignItemImage, mnuDesignItemGeneric, mnuDesignItemSketch, mnuDesignItemLegend, ToolStripMenuItem24, mnuDesignEndEdit, mnuDesignObjectProp})
        mnuDesignItemRotate.DropDownItems.AddRange({mnuDesignItemRotate15, mnuDesignItemRotate45})
        mnuDesignItemItems.DropDownItems.Add(mnuDesignItemItemsCombine)
        mnuDesignItemItemsCombine.DropDownItems.AddRange({mnuDesignItemItemsCombineGroup, ToolStripMenuItem111, mnuDesignItemItemsCombineConcretionClipart, mnuDesignItemItemsCombineRockClipart, ToolStripMenuItem110, mnuDesignItemItemsCombineSignClipart})
        mnuDesignItemSegment.DropDownItems.AddRange({mnuDesignItemSegmentInvert, mnuDesignItemSegmentDirection, mnuDesignItemSegmentTrigpoint, mnuDesignItemSegmentSplay, mnuDesignItemSegmentSetCoordinate, mnuDesignItemSegmentSetCoordinateCP})
        mnuDesignItemSegmentDirection.DropDownItems.AddRange({mnuDesignItemSegmentDirection3, mnuDesignItemSegmentDirection4})
        mnuDesignItemSegmentSplay.DropDownItems.Add(mnuDesignItemSegmentSplayCreateBorder)
        mnuDesignItemSegmentSplayCreateBorder.DropDownItems.Add(mnuDesignItemSegmentSplayCreateBorderPanel)
        mnuDesignItemClipart.DropDownItems.AddRange({mnuDesignItemClipartSaveInGallery, ToolStripMenuItem112, mnuDesignItemClipartExport})
        mnuDesignItemSign.DropDownItems.AddRange({mnuDesignItemSignSaveInGallery, ToolStripMenuItem113, mnuDesignItemSignExport})
        mnuDesignItemImage.DropDownItems.AddRange({mnuDesignItemImageChange, mnuDesignItemImageResizeMode, ToolStripSeparator6, mnuDesignItemImageRealSizeImage, mnuDesignItemImageRealSize100, mnuDesignItemImageRealSize250, mnuDesignItemImageRealSize500})
        mnuDesignItemImageResizeMode.DropDownItems.AddRange({mnuDesignItemImageResizeMode0, mnuDesignItemImageResizeMode1})
        mnuDesignItemGeneric.DropDownItems.AddRange({mnuDesignItemGenericCombine, mnuDesignItemGenericCombineAllSequences, mnuDesignItemGenericDivide, ToolStripMenuItem12, mnuDesignItemGenericReorderSequence, mnuDesignItemGenericCloseAllSequences, mnuDesignItemGenericWiden})
        mnuDesignItemPoint.Items.AddRange({mnuDesignItemPointAdd, mnuDesignItemPointDelete, mnuDesignItemPointSegmentBar, mnuDesignItemPointSegmentDivide, mnuDesignItemPointSegmentDivideAndJoin, mnuDesignItemPointSegmentCombine, mnuDesignItemPointDeleteSegment, mnuDesignItemPointCloseSegment, mnuDesignItemPointRevertSegment, mnuDesignItemPointConvertBar, mnuDesignItemPointConvert, mnuDesignItemAreaFromSequenceBar, mnuDesignItemAreaFromSequence, mnuDesignItemPointNewFromSequenceBar, mnuDesignItemPointNewFromSequence0, mnuDesignItemPointNewFromSequence1, mnuDesignItemPointPlotBar, mnuDesignItemPointPlot})
        Dim mnuDesignNone As New ContextMenuStrip
        mnuDesignNone.Items.AddRange({mnuDesignNonePaste, ToolStripMenuItem27, btnZoomsToFit})
        Dim mnuSegments As New ContextMenuStrip
        mnuSegments.Items.AddRange({mnuSegmentsCut, mnuSegmentsCopy, mnuSegmentsPaste, mnuSegmentsDelete, ToolStripMenuItem31, mnuSegmentsFind, mnuSegmentsTrigPoints, mnuSegmentsReplicateData})
        mnuSegmentsTrigPoints.DropDownItems.AddRange({mnuSegmentsTrigPointsFrom, mnuSegmentsTrigPointsTo})
        Dim mnuTrigPoints As New ContextMenuStrip
        mnuTrigPoints.Items.Add(mnuTrigPointsFind)
        mnuTrigpointInfo.Items.AddRange({mnuTrigpointInfoCopy, mnuTrigpointInfoCopyAll, ToolStripMenuItem108, mnuTrigpointInfoCopyValue, mnuTrigpointInfoCopyAllValue})
        Dim mnuSegmentInfo As New ContextMenuStrip
        mnuSegmentInfo.Items.AddRange({mnuSegmentInfoCopyValue, mnuSegmentInfoCopyAllValue})
        mnuDesignItemSegmentTrigpoint.DropDownItems.Add(mnuPlotInfoEntrance)
        Dim mnuAliases As New ContextMenuStrip
        mnuAliases.Items.AddRange({mnuAliasesRemove, ToolStripMenuItem109, mnuAliasesRemoveAll})
        Dim mnuLayersAndItems As New ContextMenuStrip
        mnuLayersAndItems.Items.Add(mnuLayersAndItemsSelectAllInCurrentLevel)

        ' Toolbars
        tbMain.Items.AddRange({btnUndo, ToolStripSeparator12, btnCut, btnCopy, btnPaste, btnDelete, ToolStripMenuItem115, btnProperty, btnViewer, btnExport})
        btnExport.DropDownItems.AddRange({btnExport3D, btnExportTrack})
        tbView.Items.AddRange({btnScrollMode, btnMultiSelMode1, btnMultiSelMode2, btnAltMode})
        Me.btnDesignPlan = New ToolStripButton("Plan") With {.DisplayStyle = ToolStripItemDisplayStyle.Text}
        Me.btnDesignProfile = New ToolStripButton("Profile") With {.DisplayStyle = ToolStripItemDisplayStyle.Text}
        Me.btnDesign3D = New ToolStripButton("3D") With {.DisplayStyle = ToolStripItemDisplayStyle.Text}
        tbView.Items.AddRange({New ToolStripSeparator, btnDesignPlan, btnDesignProfile, btnDesign3D})
        tbLayers.Items.AddRange({btnLayer_Base, btnLayer_Soil, btnLayer_Water, btnLayer_Rocks, btnLayer_TerrainLevel, btnLayer_Borders, btnLayer_Signs, New ToolStripSeparator, btnFilterWhiteboard, btnFilterInvertFilter})
        tbDesign.Items.AddRange({btnEndEdit, btnPenSmooting, cboPensSmooting})
        tbDesign.Items.Add(btnEditDelete)
        cboPensSmooting.Items.AddRange({"0.5", "1", "2", "5"})
        cboPensSmooting.DropDownStyle = ComboBoxStyle.DropDownList
        tbWorkspaces.Items.AddRange({btnWorkspaceSep1, btnWorkspacesManage, btnWorkspaceSep2})
        tbPens.Items.Add(New ToolStripSeparator) ' pPenToolbarFill inserts its buttons after the first item
        For Each oToolbar As ToolStrip In {tbMain, tbView, tbLayers, tbDesign, tbPens, tbWorkspaces}
            oToolbar.Dock = DockStyle.None
            oToolbar.Width = oToolbar.PreferredSize.Width
            tsMain.TopToolStripPanel.Controls.Add(oToolbar)
        Next
        ' Mono sizes an auto-sized toolbar panel as a flow of its bars, which in a wider window puts two rows in one and cuts off the
        ' last row. Not auto-sized, the panel takes the height of its rows.
        tsMain.TopToolStripPanel.AutoSize = False
        For Each oItem As ToolStripItem In tbMain.Items
            oItem.DisplayStyle = ToolStripItemDisplayStyle.Text
        Next
        For Each oButton As ToolStripButton In {btnScrollMode, btnMultiSelMode1, btnMultiSelMode2, btnAltMode, btnLayer_Base, btnLayer_Soil, btnLayer_Water, btnLayer_Rocks, btnLayer_TerrainLevel, btnLayer_Borders, btnLayer_Signs, btnFilterWhiteboard, btnFilterInvertFilter}
            oButton.CheckOnClick = True
        Next
        tsMain.Dock = DockStyle.Fill

        ' Status bar
        sbMain.Items.AddRange({pnlStatusText, pnlStatusDesignSnapToGrid, pnlStatusDesignWarpingState, ToolStripStatusLabel2, pnlStatusProgress})
        pnlStatusText.Spring = True
        pnlStatusText.TextAlign = ContentAlignment.MiddleLeft

        ' Data: shots grid, shot editor, stations, information lists
        grdSegments.Columns.AddRange({colFrom, colTo, colDist, colDirezione, colInclinazione, colSinistra, colDestra, colAlto, colBasso, colInverted, colExclude, colSegmentNote, colSegmentImage, colSegmentSession, colCaveBranchColor})
        grdSegments.Dock = DockStyle.Fill
        grdSegments.ContextMenuStrip = mnuSegments
        grdTrigPointAliases.Columns.Add("colAlias", "Alias")
        grdTrigPointAliases.ContextMenuStrip = mnuAliases
        lvTrigPoints.Columns.AddRange({colTrigpointsStation, colTrigpointsX, colTrigpointsY, colTrigpointsZ, colTrigpointsCoordinate, colTrigpointsNote, colTrigpointsLatitude, colTrigpointsLongitude, colTrigpointsAltitude, colTrigpointsEntrance, colTrigpointInExploration, colTrigpointsSpecial, colTrigpointsConnections, colTrigpointsCustomConnections, colTrigpointsConnectionsCount})
        lvTrigPoints.ContextMenuStrip = mnuTrigPoints
        lvTrigPoints.Dock = DockStyle.Bottom
        lvTrigPoints.Height = 160
        For Each oList As ListView In {lvSegmentInfo, lvTrigpointInfo}
            oList.View = View.Details
            oList.Columns.Add("Name", 100)
            oList.Columns.Add("Value", 100)
        Next
        lvSegmentInfo.ContextMenuStrip = mnuSegmentInfo
        lvTrigpointInfo.ContextMenuStrip = mnuTrigpointInfo
        cboSessionList.DrawMode = DrawMode.OwnerDrawFixed
        cboSessionList.DropDownStyle = ComboBoxStyle.DropDownList
        Dim pnlSegmentEdit As New FlowLayoutPanel With {.Dock = DockStyle.Top, .AutoSize = True}
        pnlSegmentEdit.Controls.AddRange({lblSegmentCave, cboSegmentCaveList, cboSessionList, chkSegmentZSurvey, chkSegmentCutSplay, chkTrigpointZTurn})
        Dim pnlDataInfo As New FlowLayoutPanel With {.Dock = DockStyle.Right, .Width = 220, .FlowDirection = FlowDirection.TopDown}
        pnlDataInfo.Controls.AddRange({lvSegmentInfo, lvTrigpointInfo, grdTrigPointAliases})
        pnlDockData.Controls.AddRange({grdSegments, pnlDataInfo, lvTrigPoints, pnlSegmentEdit})

        ' Layers
        tvLayers2.Dock = DockStyle.Fill
        tvLayers2.ContextMenuStrip = mnuLayersAndItems
        Dim pnlLayersFilter As New FlowLayoutPanel With {.Dock = DockStyle.Top, .AutoSize = True}
        pnlLayersFilter.Controls.AddRange({chkLayerWhiteboard, chkLayerInvertFilter})
        pnlDockLayers.Controls.AddRange({tvLayers2, pnlLayersFilter})

        ' Map
        picMap.Dock = DockStyle.Fill
        picMap.ContextMenuStrip = mnuDesignNone

        ' Properties: the object page and the design page
        Dim pnlPropObject As New FlowLayoutPanel With {.Dock = DockStyle.Fill, .AutoScroll = True, .FlowDirection = FlowDirection.TopDown, .WrapContents = False}
        pnlPropObject.Controls.AddRange({pnlPropPopup, pnlPropInfo, pnlPropPosition, pnlPropSize, pnlPropPen, pnlPropBrush, pnlPropSign, pnlPropTextFont, pnlPropSegmentsBinding, pnlTrigpointName, pnlPropCaveBranches})
        tabObjectPropMain.Controls.Add(pnlPropObject)
        Dim tabObjectPropDesign As New TabPage("Design")
        Dim pnlPropDesign As New FlowLayoutPanel With {.Dock = DockStyle.Fill, .AutoScroll = True, .FlowDirection = FlowDirection.TopDown, .WrapContents = False}
        pnlPropDesign.Controls.AddRange({pnlDesignPlot, pnlDesignSurface, pnl3DPlot, pnl3DSurface})
        tabObjectPropDesign.Controls.Add(pnlPropDesign)
        tabObjectProp.TabPages.AddRange({tabObjectPropMain, tabObjectPropDesign})
        tabObjectProp.Dock = DockStyle.Fill
        pPlace(pnlPropPopup, picPropPopupWarning, lblPropPopupWarning, btnPropWarningClose)
        pnlPropPopup.Visible = False
        pPlace(pnlPropInfo, cPropName, chkPropLock, optPropObjectSequence, cmdPropBringAhead, cmdPropBringOnTop, cmdPropSendBehind, cmdPropSendToBottom, cmdPropFlipH, cmdPropFlipV, txtPropRotate, cmdPropRotateLeft, cmdPropRotateRight, chkPropRotateCenterOnOrigin, txtPropScaleWidth, txtPropScaleHeight, cmdPropItemsHAlignLeft, cmdPropItemsHAlignCenter, cmdPropItemsHAlignRight, cmdPropItemsHSpace, cmdPropItemsVAlignTop, cmdPropItemsVAlignMiddle, cmdPropItemsVAlignBottom, cmdPropItemsVSpace, cmdPropPointsSequencesCombine, cmdPropPointsSequencesDelete, cmdPropPointsSequencesClose, cmdPropPointsSequencesRevert, cmdPropImageBrowse, cboPropImageResizeMode, cmdPropImageScale100, cmdPropImageScale250, cmdPropImageScale500, txtPropImageScaleFree, lblPropImageRotateAngle, txtPropImageRotateAngle, chkPropCrossSectionMarkerArrowSizeEnabled, lblPropCrossSectionMarkerArrowSize, cboPropCrossSectionMarkerArrowSize)
        pPlace(pnlPropPosition, lblPropPosition, txtPropLeft, lblPropLeftUM, txtPropTop, lblPropTopUM, cmdPropMoveLeft, cmdPropMoveTop, cmdPropMoveBottom, cmdPropMoveRight)
        pPlace(pnlPropSize, Label14, txtPropWidth, lblPropWidthUM, txtPropHeight, lblPropHeightUM)
        pPlace(pnlPropPenGeneric, lblPropPenPattern, cboPropPenPattern, Label18, picPropPenColor, cmdPropPenColorBrowse)
        pPlace(pnlPropPenCustom, Label20, txtPropPenWidth, cboPropPenStyle, cboPropPenDecoration, cboPropPenDecorationAlignment, txtPropPenDecorationSpacePercentage)
        tblPropPen.Controls.AddRange({pnlPropPenGeneric, pnlPropPenCustom})
        pPlace(pnlPropPen, tblPropPen)
        pPlace(pnlPropBrushGeneric, Label22, cboPropBrushPattern, lblpropbrushcolor, picPropBrushColor, cmdPropBrushColor)
        pPlace(pnlPropBrushCustom, cboPropBrushHatch, cboPropBrushPatternType, cboPropBrushPatternPen, lblPropBrushClipartImage, picPropBrushClipartImage, cmdPropBrushBrowseClipart, cmdPropBrushReseed, lblPropBrushClipartDensity, txtPropBrushClipartDensity, lblPropBrushClipartZoomFactor, txtPropBrushClipartZoomFactor, lblPropBrushClipartAngle, txtPropBrushClipartAngle, lblPropBrushClipartAngleMode, cboPropBrushClipartAngleMode)
        tblPropBrush.Controls.AddRange({pnlPropBrushGeneric, pnlPropBrushCustom})
        pPlace(pnlPropBrush, tblPropBrush)
        pPlace(pnlPropSign, cboPropSign, lblPropSignSize, cboPropSignSize, lblPropSignRotateMode, cboPropSignRotateMode, lblPropSignFlip, cboPropSignFlip)
        ' The vertical options get a panel of their own, so checking one does not uncheck a horizontal one.
        Dim pnlPropTextVAlign As New Panel
        pPlace(pnlPropTextVAlign, optPropTextVAlignTop, optPropTextVAlignCenter, optPropTextVAlignBottom)
        pPlace(pnlPropTextFont, cboPropTextStyle, cboPropTextFontChar, optPropTextAlignLeft, optPropTextAlignCenter, optPropTextAlignRight, pnlPropTextVAlign)
        pPlace(pnlPropSegmentsBinding, Label41, lvPropSegmentsBinded, cmdPropSegmentsRebind, chkPropSegmentsLocked)
        pPlace(pnlTrigpointName, cmdPropTrigpointGoto, cmdPropSegmentGoto)
        pPlace(pnlPropCaveBranches, pnlPropCaveBranchesColor, txtPropPlanSplayInclinationRangeMin)
        pPlace(pnlDesignCombineColorMode, chkDesignUnselectedLevelDrawingMode0, chkDesignUnselectedLevelDrawingMode1, chkDesignUnselectedLevelDrawingMode2)
        pPlace(pnlDesignPlot, chkDesignStyle0, chkDesignStyle1, chkDesignStyle2, pnlDesignCombineColorMode)
        pPlace(pnlDesignSurface, chkDesignSnapToGrid, lblDesignSnapToGrid0, txtDesignSnapToGrid, lblDesignSnapToGridUM, txtDesignLeft, txtDesignTop, txtDesignRotate, cmdDesignRotateRightByDegree, chkDesignRotateCenterOnOrigin, txtDesignScaleWidth, txtDesignScaleHeight)
        pPlace(pnl3dPlotModel, lbl3dPlotModelMode, cbo3dPlotModelMode, lbl3dPlotModelColoringMode, cbo3dPlotModelColoringMode, chk3dModelColorGray)
        pPlace(pnl3DPlot, chk3DPlotShowModel, pnl3dPlotModel)
        ' Combos whose index is stored as an enum list that enum's values in order.
        pFillEnum(cboPropPenStyle, GetType(cSurvey.Design.cPen.PenStylesEnum))
        pFillEnum(cboPropPenDecoration, GetType(cSurvey.Design.cPen.DecorationStylesEnum))
        pFillEnum(cboPropPenDecorationAlignment, GetType(cSurvey.Design.cPen.DecorationAlignmentEnum))
        pFillEnum(cboPropBrushHatch, GetType(cSurvey.Design.cBrush.HatchTypeEnum))
        pFillEnum(cboPropBrushPatternType, GetType(cSurvey.Design.cBrush.PatternTypeEnum))
        pFillEnum(cboPropBrushPatternPen, GetType(cSurvey.Design.cPen.PenStylesEnum))
        pFillEnum(cboPropBrushClipartAngleMode, GetType(cSurvey.Design.cBrush.ClipartAngleModeEnum))
        pFillEnum(cboPropImageResizeMode, GetType(cSurvey.Design.Items.cIItemImage.ImageResizeModeEnum))
        pFillEnum(cboPropSignFlip, GetType(cSurvey.Design.Items.cIItemSign.SignFlipEnum))
        pFillEnum(cboPropSignSize, GetType(cSurvey.Design.Items.cIItemSign.SignSizeEnum))
        pFillEnum(cboPropSignRotateMode, GetType(cSurvey.Design.Items.cIItemSign.SignRotateModeEnum))
        txtPropBrushClipartAngle.Maximum = 360
        txtPropBrushClipartDensity.DecimalPlaces = 1 : txtPropBrushClipartDensity.Minimum = 0.1D : txtPropBrushClipartDensity.Increment = 0.5D
        txtPropBrushClipartZoomFactor.DecimalPlaces = 1 : txtPropBrushClipartZoomFactor.Minimum = 0.1D : txtPropBrushClipartZoomFactor.Maximum = 10 : txtPropBrushClipartZoomFactor.Increment = 0.1D
        txtDesignSnapToGrid.DecimalPlaces = 1 : txtDesignSnapToGrid.Minimum = 0.1D : txtDesignSnapToGrid.Increment = 0.5D : txtDesignSnapToGrid.Value = 1
        txtPropPlanSplayInclinationRangeMin.Minimum = -90 : txtPropPlanSplayInclinationRangeMin.Maximum = 90 : txtPropPlanSplayInclinationRangeMin.Value = -90
        pFillEnum(cboPropCrossSectionMarkerArrowSize, GetType(cSurvey.Design.Items.cItemMarker.ArrowSizeEnum))
        pFillEnum(cbo3dPlotModelMode, GetType(cSurvey.Design.cOptions.DrawModelModeEnum))
        pFillEnum(cbo3dPlotModelColoringMode, GetType(cSurvey.Design.cOptions.DrawModelColoringModeEnum))
        lvPropSegmentsBinded.View = View.Details
        lvPropSegmentsBinded.Columns.Add(colPropSegmentsBindedSegment)
        imlPopup.Images.Add("error", My.Resources.[error])
        imlPopup.Images.Add("warning", My.Resources.warning)

        ' Form
        Me.Controls.AddRange({tsMain, mnuMain, sbMain})
        Me.MainMenuStrip = mnuMain
        Me.KeyPreview = True
        Me.ClientSize = New Size(1024, 700)
        Me.Text = "Survey"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Private Shared Sub pFillEnum(Combo As ComboBox, EnumType As Type)
        Combo.DropDownStyle = ComboBoxStyle.DropDownList
        Combo.Items.AddRange([Enum].GetNames(EnumType))
    End Sub

    ''' <summary>
    ''' Places the controls left to right in rows across the panel and fits the panel's height to them.
    ''' </summary>
    Private Shared Sub pPlace(Parent As Control, ParamArray Controls() As Control)
        Dim iX As Integer = 3
        Dim iY As Integer = 3
        Dim iRowHeight As Integer = 0
        Parent.Width = 250
        For Each oControl As Control In Controls
            If TypeOf oControl Is Label OrElse TypeOf oControl Is ButtonBase OrElse TypeOf oControl Is TableLayoutPanel OrElse TypeOf oControl Is UserControl Then oControl.AutoSize = True
            If iX > 3 AndAlso iX + oControl.Width > Parent.Width Then
                iX = 3
                iY += iRowHeight + 3
                iRowHeight = 0
            End If
            oControl.Location = New Point(iX, iY)
            Parent.Controls.Add(oControl)
            iX += oControl.Width + 3
            iRowHeight = Math.Max(iRowHeight, oControl.Height)
        Next
        Parent.Height = iY + iRowHeight + 3
    End Sub
End Class
End Namespace
