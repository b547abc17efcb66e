Imports System.Drawing.Drawing2D
Imports System.Media
Imports cSurveyPC.cSurvey.Base
Imports cSurveyPC.cSurvey.Parts
Imports DevExpress.XtraBars.Docking2010.Customization
Imports DevExpress.XtraTreeList

Namespace cSurveyPC
Partial Public Class frmMain
    Inherits cForm

#Region "Delegates"


#End Region
#Region "Constants"
    ''' <summary>
    ''' Step between zoom levels.
    ''' </summary>
    Private Const sZoomStep As Single = 1.5

#End Region
#Region "Private variables"
    ''' <summary>
    ''' WithEvents lets Handles clauses follow whichever survey is assigned; assigning a new one
    ''' detaches handlers from the previous one.
    ''' </summary>
    Private WithEvents oSurvey As cSurvey.cSurvey
    ''' <summary>
    ''' Survey-data editor that pSurveySet makes anew for each survey. The grid, the station list
    ''' and the segment fields route selection and undo snapshots of shot data through it, whatever
    ''' design is shown.
    ''' </summary>
    Private WithEvents oTools As cSurvey.Helper.Editor.cEditTools
    ''' <summary>
    ''' Plan, profile and 3D share one type, so separate fields let each bind its own handlers.
    ''' </summary>
    Private WithEvents oPlanTools As cSurvey.Helper.Editor.cEditDesignTools
    Private WithEvents oProfileTools As cSurvey.Helper.Editor.cEditDesignTools
    Private WithEvents o3DTools As cSurvey.Helper.Editor.cEditDesignTools
    ''' <summary>
    ''' Each bar is docked inside picMap and created in the constructor. Its value is the negated
    ''' paint translation in design units, so scrolling right moves the view east.
    ''' </summary>
    Private WithEvents oVSB As VScrollBar
    Private WithEvents oHSB As HScrollBar
    ''' <summary>
    ''' Created once in the constructor and never replaced. pDesignSet hands it the undo stack of
    ''' whichever design becomes current.
    ''' </summary>
    Private WithEvents frmU As frmUndoManager
    Private WithEvents frmD As frmDisto
    Private WithEvents frmF As frmFind
    Private WithEvents frmV As frmPreview
    Private WithEvents frmS As frmScriptEditor
    Private WithEvents frmThP As frmTherionPad
    ''' <summary>
    ''' Made only when a progress run begins with the percentage option set; pSurveyProgress mirrors
    ''' the status bar into it.
    ''' </summary>
    Private WithEvents frmProg As frmProgress
    ''' <summary>
    ''' Created in the constructor, so pObjectPropertyLoad can set its lock button before the
    ''' toolbar has ever been shown.
    ''' </summary>
    Private WithEvents frmMFT As frmMainFloatingToolbar
#End Region

#Region "Start"
    ''' <summary>
    ''' Passed to every Calculate-driven Redraw, GetBounds and Paint call here, so the bounds used
    ''' for scrolling and centering match what is painted.
    ''' </summary>
    Private oCurrentOptions As New cSurvey.Design.cOptionsDesign
    Private oDefaultOptions As New cSurvey.Design.cOptionsDesign
    ''' <summary>
    ''' Pixels per design unit. pMapZoom sets it to the requested zoom times sZoomRatio.
    ''' FromPaintPoint, the scroll bars and both Paint handlers divide or multiply by it.
    ''' </summary>
    Private sPaintZoom As Single
    ''' <summary>
    ''' Offset in design units added before scaling. With zoom 10 and translation (-5, 2), the
    ''' design point (5, -2) lands on pixel (0, 0).
    ''' </summary>
    Private oPaintTranslation As PointF
    ''' <summary>
    ''' When set, picMap_Paint blits this image instead of repainting the design, and
    ''' picMap_PaintEditItem draws the live item and selection over it. pDesignSet clears it because
    ''' the image belongs to the design it was taken from.
    ''' </summary>
    Private oFrozenDesktop As Image
    Private sPointPrecision As Single = 1
    Private sGridSnap As Single
    ''' <summary>
    ''' Base turns antialiasing off in both map paint paths; any other level paints with AntiAlias.
    ''' </summary>
    Private iDesignQuality As DesignQualityLevelEnum = DesignQualityLevelEnum.HighQuality
    Private bPicMapPreventChangeFocus As Boolean
    ''' <summary>
    ''' Read-only console hosted by the Log dock; pLogAdd appends to it and nothing else writes it.
    ''' </summary>
    Private txtLog As New TextBox With {.Multiline = True, .ReadOnly = True, .ScrollBars = ScrollBars.Both, .WordWrap = False}

    Public Sub New(CommandLine As cCommandLineParameters)
        InitializeComponent()
        ' Kept before pFirstRun and the rest of the setup run, so they can read the start-up
        ' parameters.
        oCommandLine = CommandLine
        pFirstRun()
        ' With a ratio of 1 the paint zoom starts at the default: 10 pixels a metre, so a 50 m
        ' passage spans 500 pixels.
        sZoomDefault = 10
        sZoomRatio = 1
        sPaintZoom = sZoomDefault
        ' Beside, not inside, the folder named after the build's version, so templates outlive an update.
        sTemplatesPath = IO.Path.Combine(IO.Path.GetDirectoryName(Application.UserAppDataPath), "templates")
        ' The wait cursor is pushed and popped through this helper, as pSurveyCleanUp does around
        ' its work.
        oMousePointer = New cMousePointer(Me)

        ' The bars live inside picMap, docked right and bottom, so they cover the map's edges
        ' rather than shrinking it.
        oVSB = New VScrollBar With {.Dock = DockStyle.Right}
        oHSB = New HScrollBar With {.Dock = DockStyle.Bottom}
        picMap.Controls.AddRange({oVSB, oHSB})
        ' The 3D viewer shares the designer panel with picMap. pDesignSet shows exactly one of the
        ' two, by the current design's type.
        oHolos = New cHolosViewer With {.Dock = DockStyle.Fill, .Visible = False}
        Dim pnlDesigner As New Panel
        pnlDesigner.Controls.AddRange({picMap, oHolos})

        ' The dock panel fills the toolstrip container's content area, so the toolbars stay around
        ' it and every docked window sits inside it.
        oDockPanel = New WeifenLuo.WinFormsUI.Docking.DockPanel With {.Dock = DockStyle.Fill, .Theme = New WeifenLuo.WinFormsUI.Docking.PlainTheme, .DocumentStyle = WeifenLuo.WinFormsUI.Docking.DocumentStyle.DockingWindow}
        tsMain.ContentPanel.Controls.Add(oDockPanel)
        ' Each dock content wraps a control built by the designer. pSegmentsShow and
        ' pTrigpointsShow activate the Data dock, and pObjectPropShow activates the Properties
        ' dock.
        oDockData = New cDockContent("data", "Data", pnlDockData)
        oDockDesigner = New cDockContent("designer", "Designer", pnlDesigner)
        oDockLayers = New cDockContent("layers", "Layers", pnlDockLayers)
        oDockProperties = New cDockContent("properties", "Properties", tabObjectProp)
        oDockConsole = New cDockContent("console", "Log", txtLog)
        oDockClipart = New frmClipartPopup
        oDockText = New frmTextPopup
        oDockJoinPoints = New frmJoinPointsPopup
        oDockAV = New frmAudioViewer
        oDockIV = New frmImageViewer
        oDockLS = New frmLinkedSurveys
        ' Must exist before any survey is set, because pDesignSet assigns its Undo on the first
        ' pDesignSet call.
        frmU = New frmUndoManager
        frmMFT = New frmMainFloatingToolbar
        ' Runs after sTemplatesPath is set a few lines up, since it reads the templates from
        ' there.
        pTemplatesEnumerate()
        ' An error that a handler of the window leaves unhandled goes to the exception manager, and the program goes on.
        AddHandler Application.ThreadException, AddressOf pExceptionManage
    End Sub

    ''' <summary>
    ''' The dialog gets the open survey, which is Nothing until the first pSurveySet, the exception,
    ''' and an empty text. It is modal and disposed on close.
    ''' </summary>
    Private Sub pExceptionManage(sender As Object, e As Threading.ThreadExceptionEventArgs)
        Using frmEM As New frmExceptionManager(oSurvey, "", e.Exception)
            frmEM.ShowDialog(Me)
        End Using
    End Sub

    Private Sub frmMain_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        ' Application.ThreadException is application-wide. Without this, the disposed form would
        ' stay referenced and would still be offered as owner of the exception dialog.
        RemoveHandler Application.ThreadException, AddressOf pExceptionManage
    End Sub

    ' The dock and toolbar layout is stored as pWorkspaceApply stores a workspace, so the next start restores it.
    Private Sub frmMain_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' The handler that the workspace manager calls fills this empty workspace root, so closing
        ' records the same state as saving a named workspace.
        Dim oDocument As New Xml.XmlDocument
        oDocument.AppendChild(oDocument.CreateElement("workspace"))
        frmManageWorkspaces_OnGetWorkspaceState(Me, New frmManageWorkspaces.cManageWorkspacesStateEventArgs(oDocument))
        pWorkspaceApply(oDocument)
    End Sub

    Private Sub pAutoSettings()
        ' A first run has no stored layout: the toolbars take their default places.
        pToolbarStateLoad(True)
    End Sub

    Private Sub WMSDownloadFileReset()
        ' No map tiles are downloaded here, so there is nothing to reset.
    End Sub
#End Region

#Region "Survey"
    ''' <summary>
    ''' Design-independent: the shot grid and segment fields use this one tool, while item editing
    ''' goes through pGetCurrentDesignTools.
    ''' </summary>
    Private Function pGetCurrentTools() As cSurvey.Helper.Editor.cEditTools
        Return oTools
    End Function

    ''' <summary>
    ''' Needs oCurrentDesign set. Any type other than profile or 3D model falls back to the plan
    ''' tools, so the plan is the default.
    ''' </summary>
    Private Function pGetCurrentDesignTools() As cSurvey.Helper.Editor.cEditDesignTools
        Select Case oCurrentDesign.Type
            Case cSurvey.Design.cIDesign.cDesignTypeEnum.Profile
                Return oProfileTools
            Case cSurvey.Design.cIDesign.cDesignTypeEnum.ThreeDModel
                Return o3DTools
            Case Else
                Return oPlanTools
        End Select
    End Function

    ' Makes Survey the open one: new tools for it, the plan as current design, lists and map refreshed.
    Private Sub pSurveySet(Survey As cSurvey.cSurvey, Filename As String)
        ' The order below matters. All four tool objects must exist before pDesignSet, which ends
        ' any edit and reads the undo stack through pGetCurrentDesignTools.
        oSurvey = Survey
        sFilename = Filename
        oTools = New cSurvey.Helper.Editor.cEditTools(oSurvey)
        oPlanTools = New cSurvey.Helper.Editor.cEditDesignTools(oSurvey, oSurvey.Plan)
        oProfileTools = New cSurvey.Helper.Editor.cEditDesignTools(oSurvey, oSurvey.Profile)
        o3DTools = New cSurvey.Helper.Editor.cEditDesignTools(oSurvey, oSurvey.ThreeDModel)
        ' The 3D viewer is handed the survey now, so switching to the 3D design later shows it
        ' without further setup.
        oHolos.Survey = oSurvey
        oGalleryIndex = Nothing
        pObjectPropertyInitialize()
        pSurveyFillCaveList(False)
        pSurveyFillSessionList(False)
        ' Every opened survey starts on its plan.
        pDesignSet(oSurvey.Plan)
        ' Calculation comes before pZoomReset and pMapCenter, because centering and the scroll
        ' range come from the bounds of the freshly redrawn plot.
        pSurveyCalculate(True)
        ' Zoom is reset first because pMapCenter divides the window size by sPaintZoom.
        pZoomReset()
        pMapCenter()
        pSurveyCaption()
    End Sub

    ' Only ever called with Nothing: starts an empty survey.
    Private Sub pSurveyNew(Template As String)
        ' The file name stays empty, so the new survey is not tied to any file until it is saved
        ' under a name.
        pSurveySet(New cSurvey.cSurvey With {.Name = "New survey"}, "")
    End Sub

    Private Sub pSurveyLoad(Filename As String, Append As Boolean)
        Try
            ' A PocketTopo text export is imported, into a new survey unless appended.
            If IO.Path.GetExtension(Filename).ToLower = ".txt" Then
                ' Without Append, the import goes into a fresh survey; with it, the shots join the
                ' open one.
                If Not Append Then pSurveyNew(Nothing)
                pSurveyImportPocketTopo(Filename, Append)
                Exit Sub
            End If
            pSurveySet(cSurvey.cSurvey.Load(Filename), Filename)
            pSurveyRecentsAdd(Filename)
        Catch ex As Exception
            pLogAdd(ex)
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
            ' A failed load at start-up would leave no survey at all; an empty one is made, so the
            ' rest of the form always has a survey to work on.
            If oSurvey Is Nothing Then pSurveyNew(Nothing)
        End Try
    End Sub

    Private Sub pSurveySave(Filename As String, Overwrite As Boolean, Options As cSurvey.cSurvey.SaveOptionsEnum)
        Try
            ' Saving without Overwrite onto an existing file does nothing and says nothing; the
            ' caller's choice decides.
            If Not Overwrite AndAlso IO.File.Exists(Filename) Then Exit Sub
            ' Creates the whole folder chain when missing and does nothing when it exists.
            IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(Filename))
            oSurvey.Save(Filename, Options)
            ' KeepCurrentFilename saves a copy. The open file name, the recent list and the
            ' caption stay as they were. Without the flag, the saved path becomes the survey's
            ' file.
            If (Options And cSurvey.cSurvey.SaveOptionsEnum.KeepCurrentFilename) = 0 Then
                sFilename = Filename
                pSurveyRecentsAdd(Filename)
                pSurveyCaption()
            End If
            ' The status text reports the save only when the result panel option is asked for.
            If (Options And cSurvey.cSurvey.SaveOptionsEnum.ShowResultPanel) <> 0 Then pStatusSet("Saved " & Filename)
        Catch ex As Exception
            pLogAdd(ex)
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        End Try
    End Sub

    ' The recent surveys, newest first, as the registry keeps them (one path a line).
    Private Function pSurveyRecentsLoad() As List(Of String)
        ' CreateSubKey opens the key or makes it, so the first run reads an empty value instead of
        ' failing. A missing value gives "", and RemoveEmptyEntries turns it into an empty list.
        Using oRegistry As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Tordebex\cSurvey")
            Return CStr(oRegistry.GetValue("user.recents", "")).Split({vbLf}, StringSplitOptions.RemoveEmptyEntries).ToList
        End Using
    End Function

    ''' <summary>
    ''' Remove then Insert moves an existing path to the top instead of listing it twice. Adding B
    ''' to A, B, C gives B, A, C. The comparison is exact, so a path that differs only in letter
    ''' case counts as another entry.
    ''' </summary>
    Private Sub pSurveyRecentsAdd(Filename As String)
        Dim oRecents As List(Of String) = pSurveyRecentsLoad()
        oRecents.Remove(Filename)
        oRecents.Insert(0, Filename)
        Using oRegistry As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Tordebex\cSurvey")
            ' Only the ten newest are written, so the list never grows past ten however many files
            ' are opened.
            oRegistry.SetValue("user.recents", String.Join(vbLf, oRecents.Take(10)))
        End Using
        ' The jump list is rebuilt after every change, so it shows the same order as the registry
        ' value.
        pJumplistCreate()
    End Sub

    Private Sub pSurveyCalculate(Refresh As Boolean)
        ' Coordinates are recalculated before both plots redraw. Plan and profile are redrawn
        ' whatever design is shown, so switching designs later shows up-to-date legs.
        oSurvey.Calculate()
        oSurvey.Plan.Plot.Redraw(oCurrentOptions)
        oSurvey.Profile.Plot.Redraw(oCurrentOptions)
        ' Grid edits pass False: rebuilding the grid while a cell is being edited would drop the
        ' user's current cell. The grid handler refreshes the stations itself instead.
        If Refresh Then
            pSurveySegmentsRefresh(False)
            pSurveyTrigpointsRefresh(False)
        End If
        ' Redraws the current design again and updates the scroll range, since the bounds may have
        ' changed with the new coordinates.
        pSurveyRedraw()
    End Sub

    Private Sub pStatusSet(Text As String)
        pnlStatusText.Text = Text
    End Sub

    Private Sub pLogAdd(Ex As Exception)
        ' The full exception text, with its stack, goes to the console dock.
        pLogAdd(Ex.ToString)
    End Sub

    Private Sub pLogAdd(Text As String)
        ' Each entry is one line stamped with the current culture's long time pattern.
        txtLog.AppendText(Date.Now.ToString("T") & " " & Text & vbCrLf)
    End Sub

    ''' <summary>
    ''' Runs on the UI thread during long operations. Begin resets and shows the bar, Progress
    ''' updates it, End hides it, and the text goes to the status bar on every action.
    ''' </summary>
    Private Sub pSurveyProgress(Key As String, Action As cSurvey.cSurvey.OnProgressEventArgs.ProgressActionEnum, Progress As Double, Text As String, Options As cSurvey.cSurvey.OnProgressEventArgs.ProgressOptionsEnum)
        Select Case Action
            Case cSurvey.cSurvey.OnProgressEventArgs.ProgressActionEnum.Begin
                pnlStatusProgress.Visible = True
                pnlStatusProgress.Value = 0
                If (Options And cSurvey.cSurvey.OnProgressEventArgs.ProgressOptionsEnum.PercentageVisible) <> 0 Then
                    frmProg = New frmProgress
                    frmProg.Show()
                End If
            Case cSurvey.cSurvey.OnProgressEventArgs.ProgressActionEnum.Progress
                ' Progress is a fraction. 0.427 becomes CInt(42.7) = 43 percent, 1.2 is held at
                ' 100, and a negative value at 0, so the bar's range is never exceeded.
                pnlStatusProgress.Value = Math.Max(0, Math.Min(100, CInt(Progress * 100)))
            Case cSurvey.cSurvey.OnProgressEventArgs.ProgressActionEnum.End
                pnlStatusProgress.Visible = False
                If frmProg IsNot Nothing Then frmProg.Close()
        End Select
        pStatusSet(Text)
        If frmProg IsNot Nothing Then
            frmProg.lblText.Text = Text
            frmProg.pbProgress.Value = pnlStatusProgress.Value
            frmProg.lblPercentage.Text = pnlStatusProgress.Value & "%"
        End If
        ' Pumps pending messages so the status bar and the progress window repaint while the
        ' calculation keeps the thread busy.
        Application.DoEvents()
    End Sub
#End Region

#Region "Map"
    ' Shows Design in the designer dock: the map for plan and profile, the 3D view for the 3D model.
    Private Sub pDesignSet(Design As cSurvey.Design.cDesign)
        ' The design left ends its edit; its frozen picture is not the new design's.
        If oCurrentDesign IsNot Nothing AndAlso pGetCurrentDesignTools.IsInEdit Then pGetCurrentDesignTools.EndItem(False)
        oFrozenDesktop = Nothing
        oCurrentDesign = Design
        ' The 3D model is shown by the viewer and the other two designs by picMap. Exactly one of
        ' the two controls is visible afterwards.
        Dim b3D As Boolean = Design.Type = cSurvey.Design.cIDesign.cDesignTypeEnum.ThreeDModel
        oHolos.Visible = b3D
        picMap.Visible = Not b3D
        btnDesignPlan.Checked = Design.Type = cSurvey.Design.cIDesign.cDesignTypeEnum.Plan
        btnDesignProfile.Checked = Design.Type = cSurvey.Design.cIDesign.cDesignTypeEnum.Profile
        btnDesign3D.Checked = b3D
        ' The menu check follows the options of the design just set.
        mnuViewPlotSegments.Checked = oCurrentOptions.DrawSegments
        ' Each design keeps its own undo stack, so the undo manager is pointed at the one that now
        ' receives edits.
        frmU.Undo = pGetCurrentDesignTools.Undo
        pUndoRefresh()
        pSurveyLoadTreeLayers()
        pObjectPropertyLoad()
        pMapInvalidate()
    End Sub

    Private Sub btnDesign_Click(sender As Object, e As EventArgs) Handles btnDesignPlan.Click, btnDesignProfile.Click, btnDesign3D.Click
        ' The nested If maps the sender: the profile button gives the profile, the 3D button the
        ' 3D model, and anything else the plan.
        pDesignSet(If(sender Is btnDesignProfile, oSurvey.Profile, If(sender Is btnDesign3D, oSurvey.ThreeDModel, oSurvey.Plan)))
        ' Centering uses picMap's size and the 2D bounds, so it is skipped for the 3D view.
        If sender IsNot btnDesign3D Then pMapCenter()
    End Sub

    Private Sub pMapInvalidate()
        ' With no design yet, the map is invalidated; its paint handler then returns at once.
        If oCurrentDesign IsNot Nothing AndAlso oCurrentDesign.Type = cSurvey.Design.cIDesign.cDesignTypeEnum.ThreeDModel Then
            oHolos.Invalidate()
        Else
            picMap.Invalidate()
        End If
    End Sub

    Private Sub pSurveyRedraw()
        ' Needs oCurrentDesign set.
        oCurrentDesign.Plot.Redraw(oCurrentOptions)
        ' A selected shot or station takes its new place.
        If pGetCurrentDesignTools.CurrentItem IsNot Nothing Then pGetCurrentDesignTools.CurrentItem.Invalidate(oCurrentOptions)
        ' The scroll range is recomputed after the redraw, because the new plot may have new
        ' bounds.
        pMapScrollBarsRefresh()
        pZoomFrozenDesktopRefresh()
    End Sub

    Private Sub frmU_OnUndo(Sender As Object, e As EventArgs) Handles frmU.OnUndo
        pMapInvalidate()
        pUndoRefresh()
    End Sub

    Private Sub pSurvey3DRedraw(Type As cHolosViewer.InvalidateType)
        oHolos.Invalidate(Type)
    End Sub

    ' Zoom is in pixels a metre; the map paints at (design + translation) * zoom.
    Private Sub pMapZoom(Zoom As Single)
        ' Zoom 10 with ratio 1 gives 10 pixels a metre. The scroll range is recomputed because
        ' half a window in design units shrinks as zoom grows.
        sPaintZoom = Zoom * sZoomRatio
        pMapScrollBarsRefresh()
        pMapInvalidate()
    End Sub

    ' Puts the middle of the design in the middle of the map.
    Private Sub pMapCenter()
        Dim oBounds As RectangleF = oCurrentDesign.GetBounds(oCurrentOptions)
        ' Half the window, in design units, minus the bounds' middle. An 800x600 window at zoom 10
        ' is 80x60 units. Bounds centred on (20, -5) give a translation of (20, 35), and that
        ' middle then paints at pixel ((20+20)*10, (-5+35)*10) = (400, 300).
        oPaintTranslation = New PointF(picMap.Width / sPaintZoom / 2 - (oBounds.Left + oBounds.Width / 2), picMap.Height / sPaintZoom / 2 - (oBounds.Top + oBounds.Height / 2))
        pMapScrollBarsRefresh()
        pMapInvalidate()
    End Sub

    ' The scroll bars span the design's bounds with half a window to spare on each side.
    Private Sub pMapScrollBarsRefresh()
        ' Resize can arrive before the first survey is set, so an empty designer leaves the bars
        ' alone.
        If oCurrentDesign Is Nothing Then Exit Sub
        Dim oBounds As RectangleF = oCurrentDesign.GetBounds(oCurrentOptions)
        Dim sHalfWidth As Single = picMap.Width / sPaintZoom / 2
        Dim sHalfHeight As Single = picMap.Height / sPaintZoom / 2
        ' Design bounds from 0 to 100 with a window 80 units wide give a half-width of 40, so the
        ' bar runs from -40 to 140.
        oHSB.Minimum = CInt(Math.Floor(oBounds.Left - sHalfWidth))
        oHSB.Maximum = CInt(Math.Ceiling(oBounds.Right + sHalfWidth))
        oVSB.Minimum = CInt(Math.Floor(oBounds.Top - sHalfHeight))
        oVSB.Maximum = CInt(Math.Ceiling(oBounds.Bottom + sHalfHeight))
        ' The value is the negated translation, clamped into the new range. Setting a scroll bar's
        ' Value outside Minimum..Maximum would throw.
        oHSB.Value = Math.Max(oHSB.Minimum, Math.Min(oHSB.Maximum, CInt(-oPaintTranslation.X)))
        oVSB.Value = Math.Max(oVSB.Minimum, Math.Min(oVSB.Maximum, CInt(-oPaintTranslation.Y)))
    End Sub

    Private Sub picMap_Resize(sender As Object, e As EventArgs) Handles picMap.Resize
        pMapScrollBarsRefresh()
    End Sub

    Private Sub oScrollBar_Scroll(sender As Object, e As ScrollEventArgs) Handles oHSB.Scroll, oVSB.Scroll
        ' Reverses the mapping of pMapScrollBarsRefresh. The bars hold integers, so after a scroll
        ' the translation falls on whole design units even if centering had made it fractional.
        oPaintTranslation = New PointF(-oHSB.Value, -oVSB.Value)
        pMapInvalidate()
    End Sub

    ' Draws the current design as the map shows it (Frozen: without the selection).
    Private Sub pSurveyDraw(Graphics As Graphics, Frozen As Boolean)
        ' Scale is set before translate. GDI+ prepends each new transform, so a point is first
        ' shifted by the translation and then scaled: pixel = (design + translation) * zoom.
        Graphics.Clear(Color.White)
        Graphics.SmoothingMode = If(iDesignQuality = DesignQualityLevelEnum.Base, Drawing2D.SmoothingMode.None, Drawing2D.SmoothingMode.AntiAlias)
        Graphics.ScaleTransform(sPaintZoom, sPaintZoom)
        Graphics.TranslateTransform(oPaintTranslation.X, oPaintTranslation.Y)
        With pGetCurrentDesignTools()
            ' Frozen passes Nothing for the item and its point, so the selection is left out of
            ' the image; picMap_PaintEditItem paints it over the frozen copy. Visibility is
            ' decided per item through the filter's IsVisible delegate.
            oCurrentDesign.Paint(Graphics, oCurrentOptions, .CurrentCave, .CurrentBranch, If(Frozen, Nothing, .CurrentItem), If(Frozen, Nothing, .CurrentItemPoint), AddressOf .Filter.IsVisible, .FilterWhiteBoard)
        End With
    End Sub

    Private Sub picMap_Paint(sender As Object, e As PaintEventArgs) Handles picMap.Paint
        ' picMap_PaintEditItem handles the same Paint event and draws the edited item and
        ' selection on top of whichever of the two is painted here.
        If oCurrentDesign Is Nothing Then Exit Sub
        If oFrozenDesktop IsNot Nothing Then
            ' The image is drawn untransformed at pixel 0,0, since it was captured in window
            ' pixels.
            e.Graphics.DrawImage(oFrozenDesktop, 0, 0)
        Else
            pSurveyDraw(e.Graphics, False)
        End If
    End Sub

    Private Sub pMapSetCursor(Ctrl As Boolean, Shift As Boolean, Alt As Boolean, Buttons As MouseButtons)
        ' Ctrl wins over Shift, and Shift over Alt: Ctrl+Shift shows the hand.
        If Ctrl Then
            picMap.Cursor = Cursors.Hand
        ElseIf Shift Then
            picMap.Cursor = Cursors.Cross
        ElseIf Alt Then
            picMap.Cursor = Cursors.SizeAll
        Else
            picMap.Cursor = Cursors.Default
        End If
    End Sub

    Private Sub pSurveyLayersFilterApply(Apply As Boolean, Refresh As Boolean)
        ' Only a Refresh request repaints the map.
        If Refresh Then pMapInvalidate()
    End Sub

    Private Sub pItemZOrder(Move As Action(Of cSurvey.Design.cLayerItems, cSurvey.Design.cItem))
        Dim oDesignTools As cSurvey.Helper.Editor.cEditDesignTools = pGetCurrentDesignTools()
        ' Items without a layer cannot change order, so they and an empty selection leave the
        ' layer untouched and take no undo step.
        If oDesignTools.CurrentItem Is Nothing OrElse oDesignTools.CurrentItem.Layer Is Nothing Then Exit Sub
        Move(oDesignTools.CurrentItem.Layer.Items, oDesignTools.CurrentItem)
        ' The snapshot is taken after the move, so one undo returns the item to its previous place
        ' in the layer.
        oDesignTools.TakeUndoSnapshot()
        pMapInvalidate()
    End Sub

    Private Sub pItemBringAhead()
        ' The four z-order commands differ only in the layer-list method passed to pItemZOrder.
        pItemZOrder(Sub(oItems, oItem) oItems.BringAhead(oItem))
    End Sub

    Private Sub pItemBringToTop()
        pItemZOrder(Sub(oItems, oItem) oItems.BringToTop(oItem))
    End Sub

    Private Sub pItemSendBehind()
        pItemZOrder(Sub(oItems, oItem) oItems.SendBehind(oItem))
    End Sub

    Private Sub pItemSendToBottom()
        pItemZOrder(Sub(oItems, oItem) oItems.SendToBottom(oItem))
    End Sub
#End Region

#Region "Lists"
    ' Row n of the grid is oSurvey.Segments(n); filling it raises no change of the shots.
    Private Sub pSurveySegmentsRefresh(Flag As Boolean)
        ' The previous flag is restored at the end instead of cleared, so a caller that had
        ' already disabled the change events keeps them off.
        Dim bDisabled As Boolean = bDisableSegmentsChangeEvent
        bDisableSegmentsChangeEvent = True
        grdSegments.Rows.Clear()
        For Each oSegment As cSurvey.cSegment In oSurvey.Segments
            ' Rows.Add returns the index of the new row, so row n is filled from the n-th shot in
            ' survey order.
            pSegmentRowSet(grdSegments.Rows(grdSegments.Rows.Add()), oSegment)
        Next
        ' The current shot keeps its row current.
        If oTools.CurrentSegment IsNot Nothing Then pSegmentSelect(oTools.CurrentSegment, False, False)
        bDisableSegmentsChangeEvent = bDisabled
    End Sub

    Private Sub pSegmentRowSet(Row As DataGridViewRow, Segment As cSurvey.cSegment)
        With Segment
            ' Numbers are written with the current culture's ToString and read back by
            ' pGridDecimal, which tries that culture first, so a value survives the round trip.
            Row.Cells(colFrom.Index).Value = .From
            Row.Cells(colTo.Index).Value = .To
            Row.Cells(colDist.Index).Value = .Distance.ToString
            Row.Cells(colDirezione.Index).Value = .Bearing.ToString
            Row.Cells(colInclinazione.Index).Value = .Inclination.ToString
            Row.Cells(colSinistra.Index).Value = .Left.ToString
            Row.Cells(colDestra.Index).Value = .Right.ToString
            Row.Cells(colAlto.Index).Value = .Up.ToString
            Row.Cells(colBasso.Index).Value = .Down.ToString
            ' The inverted box is checked when the shot's direction is Left; the grid handler
            ' turns it back into Left or Right.
            Row.Cells(colInverted.Index).Value = (.Direction = cSurvey.cSurvey.DirectionEnum.Left)
            ' A shot with no "exclude" property shows unchecked.
            Row.Cells(colExclude.Index).Value = CBool(.DataProperties.GetValue("exclude", False))
            ' The note shows only as the cell's tooltip; the cell's value is not set from it.
            Row.Cells(colSegmentNote.Index).ToolTipText = .Note
            Row.Cells(colSegmentSession.Index).Value = If(.Session Is Nothing, "", .Session.Description)
            ' A shot with a branch shows "cave \ branch"; without one, just the cave name.
            Row.Cells(colCaveBranchColor.Index).Value = If(.Branch = "", .Cave, .Cave & " \ " & .Branch)
        End With
    End Sub

    Private Function pGridDecimal(Value As Object) As Decimal
        Dim dValue As Decimal
        ' In a culture whose decimal sign is a comma, "12,5" parses here as 12.5. "12.5" fails
        ' there because Float allows no group separators, and the invariant retry reads it as
        ' 12.5. If both fail, dValue is left at 0, so empty or unreadable text stores 0.
        If Decimal.TryParse(CStr(If(Value, "")), Globalization.NumberStyles.Float, Globalization.CultureInfo.CurrentCulture, dValue) Then Return dValue
        Decimal.TryParse(CStr(If(Value, "")), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, dValue)
        Return dValue
    End Function

    ' A typed row goes into its shot (the new-row line appends one) and the survey is recalculated.
    ' The whole row is read: the grid may report a new row's first cell before it holds the value.
    Private Sub grdSegments_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles grdSegments.CellValueChanged, grdSegments.RowValidated
        ' A RowIndex of -1 comes from the header row. Edits raised while the grid is being filled
        ' by code are ignored through the flag.
        If bDisableSegmentsChangeEvent OrElse oSurvey Is Nothing OrElse e.RowIndex < 0 OrElse e.RowIndex >= grdSegments.Rows.Count Then Exit Sub
        Dim oRow As DataGridViewRow = grdSegments.Rows(e.RowIndex)
        ' The grid's placeholder row is skipped, and so is a row past the last shot with every
        ' cell empty, so passing through a new row without typing appends no empty shot.
        If oRow.IsNewRow OrElse (e.RowIndex >= oSurvey.Segments.Count AndAlso oRow.Cells.Cast(Of DataGridViewCell).All(Function(oCell) oCell.Value Is Nothing)) Then Exit Sub
        ' A row past the last shot appends a new shot; earlier rows edit the shot at the same
        ' index.
        Dim oSegment As cSurvey.cSegment = If(e.RowIndex < oSurvey.Segments.Count, oSurvey.Segments(e.RowIndex), oSurvey.Segments.Append)
        ' The row text before and after writing is compared. RowValidated fires again for a row
        ' already stored through CellValueChanged, and that second pass then saves nothing, takes
        ' no undo step and starts no recalculation.
        Dim sBefore As String = pSegmentRowText(oSegment)
        With oSegment
            .From = Trim(CStr(If(oRow.Cells(colFrom.Index).Value, "")))
            .To = Trim(CStr(If(oRow.Cells(colTo.Index).Value, "")))
            .Distance = pGridDecimal(oRow.Cells(colDist.Index).Value)
            .Bearing = pGridDecimal(oRow.Cells(colDirezione.Index).Value)
            .Inclination = pGridDecimal(oRow.Cells(colInclinazione.Index).Value)
            .Left = pGridDecimal(oRow.Cells(colSinistra.Index).Value)
            .Right = pGridDecimal(oRow.Cells(colDestra.Index).Value)
            .Up = pGridDecimal(oRow.Cells(colAlto.Index).Value)
            .Down = pGridDecimal(oRow.Cells(colBasso.Index).Value)
            ' A checked inverted box means Left; unchecked or empty means Right.
            .Direction = If(CBool(If(oRow.Cells(colInverted.Index).Value, False)), cSurvey.cSurvey.DirectionEnum.Left, cSurvey.cSurvey.DirectionEnum.Right)
            .DataProperties.SetValue("exclude", CBool(If(oRow.Cells(colExclude.Index).Value, False)))
        End With
        If pSegmentRowText(oSegment) = sBefore Then Exit Sub
        oSegment.Save(False, cSurvey.cSegment.SaveOptionsEnum.None)
        oTools.TakeUndoSnapshot()
        ' False keeps the grid as it is; rebuilding it here would move the user's current cell.
        pSurveyCalculate(False)
        pSurveyTrigpointsRefresh(False)
    End Sub

    Private Function pSegmentRowText(Segment As cSurvey.cSegment) As String
        With Segment
            ' Any stored field that changes changes this tab-joined string, direction and exclude
            ' flag included.
            Return String.Join(vbTab, .From, .To, .Distance, .Bearing, .Inclination, .Left, .Right, .Up, .Down, .Direction, .DataProperties.GetValue("exclude", False))
        End With
    End Function

    ' A check box cell is stored at once, not when the cell is left.
    Private Sub grdSegments_CurrentCellDirtyStateChanged(sender As Object, e As EventArgs) Handles grdSegments.CurrentCellDirtyStateChanged
        ' A check box edit raises CellValueChanged only when committed. Committing on the first
        ' click hands it to the grid handler, which saves the shot.
        If TypeOf grdSegments.CurrentCell Is DataGridViewCheckBoxCell AndAlso grdSegments.IsCurrentCellDirty Then grdSegments.CommitEdit(DataGridViewDataErrorContexts.Commit)
    End Sub

    Private Sub grdSegments_CurrentCellChanged(sender As Object, e As EventArgs) Handles grdSegments.CurrentCellChanged, grdSegments.SelectionChanged
        If bDisableSegmentsChangeEvent OrElse oSurvey Is Nothing OrElse grdSegments.CurrentCell Is Nothing Then Exit Sub
        Dim iRow As Integer = grdSegments.CurrentCell.RowIndex
        ' Only a different shot is passed on, so a selection coming back from oTools does not
        ' start another round. The new-row line, past the last shot, selects nothing.
        If iRow >= 0 AndAlso iRow < oSurvey.Segments.Count AndAlso oSurvey.Segments(iRow) IsNot oTools.CurrentSegment Then oTools.SelectSegment(oSurvey.Segments(iRow))
    End Sub

    ' A row picked by its header becomes the current row, as on Windows, before the grid selects it.
    Private Sub grdSegments_MouseDown(sender As Object, e As MouseEventArgs) Handles grdSegments.MouseDown
        Dim oHit As DataGridView.HitTestInfo = grdSegments.HitTest(e.X, e.Y)
        ' Setting the current cell raises CurrentCellChanged, which selects the row's shot in
        ' oTools.
        If oHit.Type = DataGridViewHitTestType.RowHeader Then grdSegments.CurrentCell = grdSegments.Rows(oHit.RowIndex).Cells(colFrom.Index)
    End Sub

    ' The calculated stations, with their plan and profile coordinates (X east, Y north, Z up).
    Private Sub pSurveyTrigpointsRefresh(Flag As Boolean)
        ' Sorted by name as plain strings, so "10" comes before "2".
        Dim oTrigPoints As List(Of cSurvey.cTrigPoint) = oSurvey.TrigPoints.OrderBy(Function(oTrigPoint) oTrigPoint.Name).ToList
        Dim bDisabled As Boolean = bDisableTrigpointsChangeEvent
        bDisableTrigpointsChangeEvent = True
        ' The objects are set first and each row's texts are then written by hand. A station that
        ' is not calculated leaves its three coordinate columns blank.
        lvTrigPoints.SetObjects(oTrigPoints)
        For Each oItem As BrightIdeasSoftware.OLVListItem In lvTrigPoints.Items
            Dim oTrigPoint As cSurvey.cTrigPoint = oItem.RowObject
            ' Connections scan every shot for each station. 500 stations and 600 shots mean
            ' 300,000 comparisons per refresh.
            Dim oConnections As List(Of String) = pTrigpointConnections(oTrigPoint)
            For Each oColumn As ColumnHeader In lvTrigPoints.Columns
                Dim sText As String = ""
                If oColumn Is colTrigpointsStation Then
                    sText = oTrigPoint.Name
                ElseIf oColumn Is colTrigpointsX AndAlso oTrigPoint.IsCalculated Then
                    sText = oTrigPoint.East.ToString("0.00")
                ElseIf oColumn Is colTrigpointsY AndAlso oTrigPoint.IsCalculated Then
                    sText = oTrigPoint.North.ToString("0.00")
                ElseIf oColumn Is colTrigpointsZ AndAlso oTrigPoint.IsCalculated Then
                    sText = oTrigPoint.Elevation.ToString("0.00")
                ElseIf oColumn Is colTrigpointsConnections Then
                    sText = String.Join(", ", oConnections)
                ElseIf oColumn Is colTrigpointsConnectionsCount Then
                    sText = oConnections.Count.ToString
                End If
                ' Column 0 is the list item's own text; the others are its subitems at the same
                ' index.
                If oColumn.Index = 0 Then oItem.Text = sText Else oItem.SubItems(oColumn.Index).Text = sText
            Next
        Next
        If oTools.CurrentTrigpoint IsNot Nothing Then lvTrigPoints.SelectedObject = oTools.CurrentTrigpoint
        ' The info list shows the current station as recalculated.
        pTrigpointLoad(oTools.CurrentTrigpoint)
        bDisableTrigpointsChangeEvent = bDisabled
    End Sub

    Private Function pTrigpointConnections(Trigpoint As cSurvey.cTrigPoint) As List(Of String)
        Dim oConnections As New List(Of String)
        For Each oSegment As cSurvey.cSegment In oSurvey.Segments
            ' A shot counts from either end. A splay with an empty end adds nothing, and Distinct
            ' drops repeated shots. For station 2 with shots 1-2, 2-3 and 2-3 the result is "1,
            ' 3", in shot order.
            If oSegment.From = Trigpoint.Name AndAlso oSegment.To <> "" Then oConnections.Add(oSegment.To)
            If oSegment.To = Trigpoint.Name AndAlso oSegment.From <> "" Then oConnections.Add(oSegment.From)
        Next
        Return oConnections.Distinct.ToList
    End Function

    Private Sub lvTrigPoints_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lvTrigPoints.SelectedIndexChanged
        If bDisableTrigpointsChangeEvent OrElse lvTrigPoints.SelectedObject Is Nothing Then Exit Sub
        ' Passed on only when it differs from the tools' station, so selections set by code do not
        ' loop back.
        If lvTrigPoints.SelectedObject IsNot oTools.CurrentTrigpoint Then oTools.SelectTrigPoint(lvTrigPoints.SelectedObject)
    End Sub

    ' Sessions are drawn by cboSessionList_DrawItem: date and description on two lines.
    Private Sub pSurveyFillSessionList(Flag As Boolean)
        ' The height of two measured lines of "0" gives each item room for its two-line drawing.
        cboSessionList.ItemHeight = TextRenderer.MeasureText("0" & vbCrLf & "0", cboSessionList.Font).Height
        cboSessionList.Items.Clear()
        For Each oSession As cSurvey.cSession In oSurvey.Properties.Sessions
            cboSessionList.Items.Add(oSession)
        Next
    End Sub

    Private Sub pSurveyFillCaveList(Flag As Boolean)
        cboSegmentCaveList.Items.Clear()
        ' The empty first entry lets a shot have no cave.
        cboSegmentCaveList.Items.Add("")
        For Each oCave As cSurvey.cCaveInfo In oSurvey.Properties.CaveInfos
            cboSegmentCaveList.Items.Add(oCave.Name)
        Next
    End Sub

    ' With Layer and Item, adds the new item under its layer; otherwise rebuilds the current design's tree.
    Private Sub pSurveyLoadTreeLayers(Optional Layer As cSurvey.Design.cLayer = Nothing, Optional Item As cSurvey.Design.cItem = Nothing)
        ' The quick path searches only the top-level layer nodes. When the layer has no node, it
        ' falls through to a full rebuild.
        If Layer IsNot Nothing AndAlso Item IsNot Nothing Then
            For Each oNode As TreeNode In tvLayers2.Nodes
                If oNode.Tag Is Layer Then
                    oNode.Nodes.Add(New TreeNode(pItemCaption(Item)) With {.Tag = Item})
                    Exit Sub
                End If
            Next
        End If
        tvLayers2.BeginUpdate()
        tvLayers2.Nodes.Clear()
        If oCurrentDesign IsNot Nothing Then
            For Each oLayer As cSurvey.Design.cLayer In oCurrentDesign.Layers
                ' Layer nodes show the layer type; each node's Tag holds its layer or item, and
                ' tvLayers2_AfterSelect reads it back.
                Dim oNode As TreeNode = tvLayers2.Nodes.Add(oLayer.Type.ToString)
                oNode.Tag = oLayer
                For Each oItem As cSurvey.Design.cItem In oLayer.Items
                    oNode.Nodes.Add(New TreeNode(pItemCaption(oItem)) With {.Tag = oItem})
                Next
            Next
        End If
        tvLayers2.EndUpdate()
    End Sub

    Private Function pItemCaption(Item As cSurvey.Design.cItem) As String
        ' An item without a name shows its type instead.
        Return If(Item.Name = "", Item.Type.ToString, Item.Name)
    End Function

    Private Sub tvLayers2_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles tvLayers2.AfterSelect
        ' Unknown is the action of a selection made by code, so only a user's pick reaches the
        ' design tools.
        If e.Action = TreeViewAction.Unknown OrElse oCurrentDesign Is Nothing Then Exit Sub
        If TypeOf e.Node.Tag Is cSurvey.Design.cItem Then
            pGetCurrentDesignTools.SelectItem(e.Node.Tag)
        ElseIf TypeOf e.Node.Tag Is cSurvey.Design.cLayer Then
            pGetCurrentDesignTools.SelectLayer(e.Node.Tag)
        End If
    End Sub

    Private Sub pSurveyLayerSelectAllInCurrentLayer()
        With pGetCurrentDesignTools()
            ' An empty layer changes nothing. Otherwise every item of the layer is wrapped in one
            ' group item and selected as a whole.
            If .CurrentLayer.Items.Count = 0 Then Exit Sub
            Dim oItems As New cSurvey.Design.Items.cItemItems(oSurvey, oCurrentDesign, .CurrentLayer)
            oItems.AddRange(.CurrentLayer.Items)
            .SelectItem(oItems)
        End With
        pMapInvalidate()
    End Sub

    ' The layer buttons act as one choice: the pressed one selects its layer, the others go up.
    Private Sub btnLayer_Click(sender As Object, e As EventArgs) Handles btnLayer_Base.Click, btnLayer_Borders.Click, btnLayer_Rocks.Click, btnLayer_Signs.Click, btnLayer_Soil.Click, btnLayer_TerrainLevel.Click, btnLayer_Water.Click
        ' The terrain level button maps to the ceiling morphologies layer, as listed here.
        Dim oButtons As New Dictionary(Of ToolStripButton, cSurvey.Design.cLayers.LayerTypeEnum) From {
            {btnLayer_Base, cSurvey.Design.cLayers.LayerTypeEnum.Base}, {btnLayer_Borders, cSurvey.Design.cLayers.LayerTypeEnum.Borders},
            {btnLayer_Rocks, cSurvey.Design.cLayers.LayerTypeEnum.RocksAndConcretion}, {btnLayer_Signs, cSurvey.Design.cLayers.LayerTypeEnum.Signs},
            {btnLayer_Soil, cSurvey.Design.cLayers.LayerTypeEnum.Soil}, {btnLayer_TerrainLevel, cSurvey.Design.cLayers.LayerTypeEnum.CeilingMorphologies},
            {btnLayer_Water, cSurvey.Design.cLayers.LayerTypeEnum.WaterAndFloorMorphologies}}
        For Each oButton As ToolStripButton In oButtons.Keys
            ' Only the pressed button stays checked, so the buttons behave as one choice.
            oButton.Checked = oButton Is sender
        Next
        ' The lookup cannot miss: the sender is always one of the buttons in the Handles list, and
        ' each is a key.
        If oCurrentDesign IsNot Nothing Then pGetCurrentDesignTools.SelectLayer(oCurrentDesign.Layers(oButtons(sender)))
    End Sub

    ' The editor fields (cave, session, Z survey, cut splay) go into the shot that was current.
    Private Sub pSegmentSave(Segment As cSurvey.cSegment)
        ' A shot no longer in the survey, such as one just deleted, is not written.
        If Segment Is Nothing OrElse Not oSurvey.Segments.Contains(Segment) Then Exit Sub
        ' Only a changed cave is written, and writing it resets the shot's branch to empty.
        If Segment.Cave <> cboSegmentCaveList.Text Then Segment.SetCave(cboSegmentCaveList.Text, "")
        Segment.SetSession(TryCast(cboSessionList.SelectedItem, cSurvey.cSession))
        Segment.DataProperties.SetValue("zsurvey", chkSegmentZSurvey.Checked)
        Segment.DataProperties.SetValue("cutsplay", chkSegmentCutSplay.Checked)
        ' The row is found by the shot's index in the survey and rewritten with the change events
        ' off, so the grid does not write it back.
        Dim iIndex As Integer = oSurvey.Segments.ToList.IndexOf(Segment)
        If iIndex < grdSegments.Rows.Count AndAlso Not grdSegments.Rows(iIndex).IsNewRow Then
            Dim bDisabled As Boolean = bDisableSegmentsChangeEvent
            bDisableSegmentsChangeEvent = True
            pSegmentRowSet(grdSegments.Rows(iIndex), Segment)
            bDisableSegmentsChangeEvent = bDisabled
        End If
    End Sub

    Private Sub pSegmentLoad(Segment As cSurvey.cSegment)
        ' The info list is cleared first, so Nothing leaves it empty. The editor fields keep the
        ' previous shot's values in that case.
        lvSegmentInfo.Items.Clear()
        If Segment Is Nothing Then Exit Sub
        cboSegmentCaveList.Text = Segment.Cave
        cboSessionList.SelectedItem = Segment.Session
        chkSegmentZSurvey.Checked = CBool(Segment.DataProperties.GetValue("zsurvey", False))
        chkSegmentCutSplay.Checked = CBool(Segment.DataProperties.GetValue("cutsplay", False))
        pSegmentAddDetailInfo("Shot", Segment.From & " - " & Segment.To)
        pSegmentAddDetailInfo("Distance", Segment.Distance.ToString)
        pSegmentAddDetailInfo("Bearing", Segment.Bearing.ToString)
        pSegmentAddDetailInfo("Inclination", Segment.Inclination.ToString)
        If Segment.Splay Then pSegmentAddDetailInfo("Splay", "Yes")
        If Segment.IsValid Then
            Dim oFrom As PointF = Segment.GetFromPoint(cSurvey.Design.cIDesign.cDesignTypeEnum.Plan)
            Dim oTo As PointF = Segment.GetToPoint(cSurvey.Design.cIDesign.cDesignTypeEnum.Plan)
            ' Horizontal length between the plan ends: from (0, 0) to (3, 4) it shows 5.00.
            pSegmentAddDetailInfo("Plan length", Math.Sqrt((oTo.X - oFrom.X) ^ 2 + (oTo.Y - oFrom.Y) ^ 2).ToString("0.00"))
        Else
            pSegmentAddDetailInfo("Calculated", "No", Color.Red)
        End If
    End Sub

    ' The editor's fields are written to the current shot as soon as they change.
    Private Sub cboSegmentCaveList_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboSegmentCaveList.SelectedIndexChanged
        Dim oSegment As cSurvey.cSegment = pGetCurrentTools().CurrentSegment
        ' Loading a shot sets this combo with the events off, and an unchanged cave is skipped, so
        ' only a real change takes an undo step.
        If bDisableSegmentsChangeEvent OrElse oSegment Is Nothing OrElse oSegment.Cave = cboSegmentCaveList.Text Then Exit Sub
        oSegment.SetCave(cboSegmentCaveList.Text, "")
        pGetCurrentTools().TakeUndoSnapshot()
        ' The grid is rebuilt so the cave column shows the new value.
        pSurveySegmentsRefresh(True)
        pMapInvalidate()
    End Sub

    Private Sub chkSegmentZSurvey_CheckedChanged(sender As Object, e As EventArgs) Handles chkSegmentZSurvey.CheckedChanged, chkSegmentCutSplay.CheckedChanged
        Dim oSegment As cSurvey.cSegment = pGetCurrentTools().CurrentSegment
        If bDisableSegmentsChangeEvent OrElse oSegment Is Nothing Then Exit Sub
        ' One handler serves both boxes; the sender picks the property name.
        Dim sName As String = If(sender Is chkSegmentZSurvey, "zsurvey", "cutsplay")
        ' A value equal to the stored one takes no undo step.
        If CBool(oSegment.DataProperties.GetValue(sName, False)) = sender.Checked Then Exit Sub
        oSegment.DataProperties.SetValue(sName, sender.Checked)
        pGetCurrentTools().TakeUndoSnapshot()
    End Sub

    ' Copies the info list's rows (or the selected ones): values only, or name and value a line.
    Private Sub pInfoCopy(List As ListView, All As Boolean, ValueOnly As Boolean)
        Dim oText As New System.Text.StringBuilder
        For Each oItem As ListViewItem In List.Items.Cast(Of ListViewItem).Where(Function(o) All OrElse o.Selected)
            ' Each line is the value alone, or name TAB value, such as "X" TAB "12.30", taken from
            ' the list's second column.
            oText.AppendLine(If(ValueOnly, "", oItem.Text & vbTab) & oItem.SubItems(1).Text)
        Next
        ' With no rows to copy, the clipboard keeps its old content.
        If oText.Length > 0 Then Clipboard.SetText(oText.ToString)
    End Sub

    Private Sub mnuSegmentInfoCopyValue_Click(sender As Object, e As EventArgs) Handles mnuSegmentInfoCopyValue.Click
        pInfoCopy(lvSegmentInfo, False, True)
    End Sub

    Private Sub mnuSegmentInfoCopyAllValue_Click(sender As Object, e As EventArgs) Handles mnuSegmentInfoCopyAllValue.Click
        pInfoCopy(lvSegmentInfo, True, True)
    End Sub

    Private Sub mnuTrigpointInfoCopy_Click(sender As Object, e As EventArgs) Handles mnuTrigpointInfoCopy.Click
        pInfoCopy(lvTrigpointInfo, False, False)
    End Sub

    Private Sub mnuTrigpointInfoCopyAll_Click(sender As Object, e As EventArgs) Handles mnuTrigpointInfoCopyAll.Click
        pInfoCopy(lvTrigpointInfo, True, False)
    End Sub

    Private Sub mnuTrigpointInfoCopyValue_Click(sender As Object, e As EventArgs) Handles mnuTrigpointInfoCopyValue.Click
        pInfoCopy(lvTrigpointInfo, False, True)
    End Sub

    Private Sub mnuTrigpointInfoCopyAllValue_Click(sender As Object, e As EventArgs) Handles mnuTrigpointInfoCopyAllValue.Click
        pInfoCopy(lvTrigpointInfo, True, True)
    End Sub

    Private Sub pSegmentSelect(Segment As cSurvey.cSegment, Flag1 As Boolean, Flag2 As Boolean)
        ' A shot with no grid row yet, such as one past the rows shown, changes nothing.
        Dim iIndex As Integer = oSurvey.Segments.ToList.IndexOf(Segment)
        If iIndex < 0 OrElse iIndex >= grdSegments.Rows.Count Then Exit Sub
        ' Setting the current cell already selects the shot through CurrentCellChanged unless the
        ' events are off; the next line covers that case.
        grdSegments.CurrentCell = grdSegments.Rows(iIndex).Cells(colFrom.Index)
        If Segment IsNot oTools.CurrentSegment Then oTools.SelectSegment(Segment)
    End Sub

    Private Sub pSegmentDelete()
        Dim oSegment As cSurvey.cSegment = oTools.CurrentSegment
        If oSegment Is Nothing OrElse Not oSurvey.Segments.Contains(oSegment) Then Exit Sub
        ' Nothing is removed unless the user answers Yes.
        If MsgBox("Delete the shot " & oSegment.From & " - " & oSegment.To & "?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question) <> MsgBoxResult.Yes Then Exit Sub
        ' The selection is cleared before removal, so the tools never hold a shot that has left
        ' the survey.
        oTools.SelectSegment(Nothing)
        oSurvey.Segments.Remove(oSegment)
        oTools.TakeUndoSnapshot()
        ' A full recalculation with refresh rebuilds the grid, so the removed shot's row goes
        ' away.
        pSurveyCalculate(True)
    End Sub

    Private Sub pSegmentsShow(Show As Boolean)
        ' False does nothing; the dock is never hidden from here.
        If Show Then
            oDockData.Activate()
            grdSegments.Focus()
        End If
    End Sub

    Private Sub pTrigpointsShow(Show As Boolean)
        If Show Then
            oDockData.Activate()
            lvTrigPoints.Focus()
        End If
    End Sub

    Private Sub cmdPropSegmentGoto_Click(sender As Object, e As EventArgs) Handles cmdPropSegmentGoto.Click
        Try
            ' When the current item is not a shot item, the cast or the member access throws, and
            ' the empty Catch turns the button into a no-op.
            Dim oSegment As cSurvey.cSegment = CType(pGetCurrentDesignTools().CurrentItem, cSurvey.Design.Items.cItemSegment).Segment
            pSegmentsShow(True)
            pSegmentSelect(oSegment, False, False)
        Catch
        End Try
    End Sub

    Private Sub cmdPropTrigpointGoto_Click(sender As Object, e As EventArgs) Handles cmdPropTrigpointGoto.Click
        Try
            ' Same as the shot button: a selection that is not a station item leaves the button
            ' without effect.
            Dim oTrigpoint As cSurvey.cTrigPoint = CType(pGetCurrentDesignTools().CurrentItem, cSurvey.Design.Items.cItemTrigpoint).Trigpoint
            pTrigpointsShow(True)
            lvTrigPoints.SelectedObject = oTrigpoint
        Catch
        End Try
    End Sub

    ' Marks the current station as an entrance of the cave (or not), kept in the survey's design properties.
    Private Sub mnuPlotInfoEntrance_Click(sender As Object, e As EventArgs) Handles mnuPlotInfoEntrance.Click
        Dim oTrigpoint As cSurvey.cTrigPoint = oTools.CurrentTrigpoint
        If oTrigpoint Is Nothing Then Exit Sub
        ' The flag is keyed by station name, such as "entrance.A1", so it stays with the name
        ' across recalculations.
        Dim sName As String = "entrance." & oTrigpoint.Name
        ' The menu check is flipped from the stored value, not from its own state, and then
        ' stored, so the two always agree.
        mnuPlotInfoEntrance.Checked = Not CBool(oSurvey.Properties.DesignProperties.GetValue(sName, False))
        oSurvey.Properties.DesignProperties.SetValue(sName, mnuPlotInfoEntrance.Checked)
        pSurveyTrigpointsRefresh(False)
    End Sub

    ' A GPS coordinate typed for the current station; a wrong value changes nothing.
    Private Sub mnuDesignItemSegmentSetCoordinate_Click(sender As Object, e As EventArgs) Handles mnuDesignItemSegmentSetCoordinate.Click
        Dim oTrigpoint As cSurvey.cTrigPoint = oTools.CurrentTrigpoint
        Dim sText As String = InputBox("Latitude; longitude; altitude", mnuDesignItemSegmentSetCoordinate.Text, If(oTrigpoint.Coordinate(False), "", String.Join("; ", oTrigpoint.GPSCoordinate)))
        Try
            ' Parsed in the invariant culture, so the decimal sign is a point. "45.5; 9.2; 300" is
            ' accepted. Exactly three numbers are needed, with latitude within ±90 and longitude
            ' within ±180; altitude is not checked. An empty or cancelled entry fails to parse and
            ' the Catch leaves the station unchanged.
            Dim dValues() As Double = sText.Split(";"c).Select(Function(sPart) Double.Parse(sPart, Globalization.CultureInfo.InvariantCulture)).ToArray
            If dValues.Length = 3 AndAlso Math.Abs(dValues(0)) <= 90 AndAlso Math.Abs(dValues(1)) <= 180 Then oTrigpoint.GPSCoordinate = dValues
        Catch
        End Try
    End Sub

    ' The marked point of the plan, placed from the base station's coordinate as Track... places the stations.
    Private Sub mnuDesignItemSegmentSetCoordinateCP_Click(sender As Object, e As EventArgs) Handles mnuDesignItemSegmentSetCoordinateCP.Click
        Dim oPoint As PointF = pGetCurrentDesignTools().CurrentMarkedDesktopPoint.Point
        Try
            ' The marked point's Y is negated before conversion, since design Y grows downwards.
            ' The station's own elevation is kept. Any failure, such as no station or no marked
            ' point, is swallowed.
            oTools.CurrentTrigpoint.GPSCoordinate = pGPSCoordinate(oPoint.X, -oPoint.Y, oTools.CurrentTrigpoint.Elevation)
        Catch
        End Try
    End Sub

    ' A station is rebuilt by every calculation and keeps no edits of its own: nothing to store.
    Private Sub pTrigPointSave(Trigpoint As cSurvey.cTrigPoint)
    End Sub

    Private Sub pTrigpointLoad(Trigpoint As cSurvey.cTrigPoint)
        ' Both lists are cleared first, so Nothing leaves them empty.
        lvTrigpointInfo.Items.Clear()
        grdTrigPointAliases.Rows.Clear()
        If Trigpoint Is Nothing Then Exit Sub
        ' The list is brought in line with the station with its events off, so the selection does
        ' not call SelectTrigPoint again. The flag is reset to False because this branch is
        ' entered only when it was False.
        If Not bDisableTrigpointsChangeEvent AndAlso lvTrigPoints.SelectedObject IsNot Trigpoint Then
            bDisableTrigpointsChangeEvent = True
            lvTrigPoints.SelectedObject = Trigpoint
            bDisableTrigpointsChangeEvent = False
        End If
        pTrigpointAddDetailInfo("Station", Trigpoint.Name)
        If Trigpoint.IsCalculated Then
            pTrigpointAddDetailInfo("X", Trigpoint.East.ToString("0.00"))
            pTrigpointAddDetailInfo("Y", Trigpoint.North.ToString("0.00"))
            pTrigpointAddDetailInfo("Z", Trigpoint.Elevation.ToString("0.00"))
        Else
            pTrigpointAddDetailInfo("Calculated", "No", Color.Red)
        End If
        pTrigpointAddDetailInfo("Connections", String.Join(", ", pTrigpointConnections(Trigpoint)))
    End Sub
#End Region

#Region "Object properties"
    ''' <summary>
    ''' 100 ms of quiet before the property panel reloads; pObjectPropertyDelayedLoad restarts it.
    ''' </summary>
    Private WithEvents tmrObjectPropertyLoad As New Timer With {.Interval = 100}
    ''' <summary>
    ''' Set once the floating toolbar's buttons have their handlers, so showing it again does not
    ''' attach them twice.
    ''' </summary>
    Private bFloatingToolbarWired As Boolean

    ' Shows the current item's properties in the panels that fit its kind; with nothing selected
    ' only the design-wide ones. The change handlers write nothing back while it runs.
    Private Sub pObjectPropertyLoad()
        If oSurvey Is Nothing OrElse oCurrentDesign Is Nothing Then Exit Sub
        ' A pending delayed load is dropped, since this load covers it.
        tmrObjectPropertyLoad.Stop()
        Dim bDisabled As Boolean = bDisabledObjectPropertyEvent
        ' The previous flag is restored in Finally, so an exception or the early Exit Sub still
        ' re-enables the change handlers.
        bDisabledObjectPropertyEvent = True
        Try
            Dim oDesignTools As cSurvey.Helper.Editor.cEditDesignTools = pGetCurrentDesignTools()
            Dim oItem As cSurvey.Design.cItem = oDesignTools.CurrentItem
            Dim bItem As Boolean = oItem IsNot Nothing
            ' Pen and brush panels apply only to items with editable points.
            Dim bLine As Boolean = bItem AndAlso oItem.HaveEditablePoints
            pnlPropInfo.Visible = bItem
            pnlPropPosition.Visible = bItem AndAlso oItem.CanBeMoved
            pnlPropSize.Visible = bItem AndAlso oItem.CanBeResized
            pnlPropPen.Visible = bLine
            pnlPropBrush.Visible = bLine
            pnlPropSign.Visible = TypeOf oItem Is cSurvey.Design.Items.cItemSign
            pnlPropTextFont.Visible = TypeOf oItem Is cSurvey.Design.Items.cItemText
            pnlPropSegmentsBinding.Visible = bItem AndAlso oItem.CanBeBinded
            pnlTrigpointName.Visible = TypeOf oItem Is cSurvey.Design.Items.cItemSegment OrElse TypeOf oItem Is cSurvey.Design.Items.cItemTrigpoint
            ' The cave and branch panel is the design-wide view, shown only with nothing selected.
            pnlPropCaveBranches.Visible = Not bItem
            Dim oBounds As RectangleF = oCurrentDesign.GetBounds(oCurrentOptions)
            txtDesignLeft.Text = oBounds.Left.ToString("0.00")
            txtDesignTop.Text = oBounds.Top.ToString("0.00")
            ' NumericUpDown.Value throws outside Minimum..Maximum; pUpDownValue clamps first.
            txtPropPlanSplayInclinationRangeMin.Value = pUpDownValue(txtPropPlanSplayInclinationRangeMin, oSurvey.Properties.PlanSplayInclinationRangeMin)
            ' The Exit Sub runs the Finally too.
            If Not bItem Then Exit Sub
            chkPropLock.Checked = oItem.Locked
            frmMFT.btnPenLock.Checked = oItem.Locked
            optPropObjectSequence.Enabled = bLine AndAlso oDesignTools.CurrentItemPoint IsNot Nothing
            If Not optPropObjectSequence.Enabled Then optPropObjectSequence.Checked = False
            ' While a point is being edited, the position fields show that point; otherwise they
            ' show the item's bounds.
            If oDesignTools.IsInPointEdit AndAlso oDesignTools.CurrentItemPoint IsNot Nothing Then pPropertyItemPointBounds() Else pPropertyItemBounds()
            If bLine Then
                Dim oPen As cSurvey.Design.cPen = oItem.Pen
                ' With the sequence option checked, the pen of the sequence holding the selected
                ' point is shown, if it has one; otherwise the item's pen.
                If optPropObjectSequence.Checked Then
                    Dim oSequencePen As cSurvey.Design.cPen = oItem.Points.GetSequence(oDesignTools.CurrentItemPoint).First.Pen
                    If oSequencePen IsNot Nothing Then oPen = oSequencePen
                End If
                cboPropPenPattern.SelectedIndex = pComboIndexOfType(cboPropPenPattern, oPen.Type)
                picPropPenColor.BackColor = oPen.Color
                txtPropPenWidth.Value = pUpDownValue(txtPropPenWidth, oPen.Width)
                ' These enum values are used as list indexes directly, so each combo's item order
                ' must follow its enum.
                cboPropPenStyle.SelectedIndex = oPen.Style
                cboPropPenDecoration.SelectedIndex = oPen.DecorationStyle
                cboPropPenDecorationAlignment.SelectedIndex = oPen.DecorationAlignment
                txtPropPenDecorationSpacePercentage.Value = pUpDownValue(txtPropPenDecorationSpacePercentage, oPen.DecorationSpacePercentage)
                cboPropBrushPattern.SelectedIndex = pComboIndexOfType(cboPropBrushPattern, oItem.Brush.Type)
                picPropBrushColor.BackColor = oItem.Brush.Color
                cboPropBrushHatch.SelectedIndex = oItem.Brush.HatchType
                cboPropBrushClipartAngleMode.SelectedIndex = oItem.Brush.ClipartAngleMode
                txtPropBrushClipartAngle.Value = pUpDownValue(txtPropBrushClipartAngle, oItem.Brush.ClipartAngle)
                txtPropBrushClipartDensity.Value = pUpDownValue(txtPropBrushClipartDensity, oItem.Brush.ClipartDensity)
                txtPropBrushClipartZoomFactor.Value = pUpDownValue(txtPropBrushClipartZoomFactor, oItem.Brush.ClipartZoomFactor)
                picPropBrushClipartImage.Image = oItem.Brush.ClipartImage
            End If
            If TypeOf oItem Is cSurvey.Design.Items.cItemSign Then
                With DirectCast(oItem, cSurvey.Design.Items.cItemSign)
                    ' The sign is located in the enum's value array, so the combo index stays
                    ' right even if the sign values are not 0 to n.
                    cboPropSign.SelectedIndex = Array.IndexOf([Enum].GetValues(GetType(cSurvey.Design.Items.cIItemSign.SignEnum)), .Sign)
                    cboPropSignSize.SelectedIndex = .SignSize
                    cboPropSignRotateMode.SelectedIndex = .SignRotateMode
                    cboPropSignFlip.SelectedIndex = .SignFlip
                End With
            End If
            If TypeOf oItem Is cSurvey.Design.Items.cItemText Then
                Dim oFont As cSurvey.Design.cFont = DirectCast(oItem, cSurvey.Design.Items.cItemText).Font
                cboPropTextStyle.SelectedIndex = pComboIndexOfType(cboPropTextStyle, oFont.Type)
                ' A font name not in the list selects the first entry.
                cboPropTextFontChar.SelectedIndex = Math.Max(0, cboPropTextFontChar.Items.IndexOf(oFont.FontName))
            End If
            If TypeOf oItem Is cSurvey.Design.Items.cItemMarker Then
                chkPropCrossSectionMarkerArrowSizeEnabled.Checked = DirectCast(oItem, cSurvey.Design.Items.cItemMarker).ArrowSizeEnabled
                cboPropCrossSectionMarkerArrowSize.SelectedIndex = DirectCast(oItem, cSurvey.Design.Items.cItemMarker).ArrowSize
            End If
            If TypeOf oItem Is cSurvey.Design.Items.cIItemImage Then cboPropImageResizeMode.SelectedIndex = DirectCast(oItem, cSurvey.Design.Items.cIItemImage).ImageResizeMode
            If oItem.CanBeBinded Then
                lvPropSegmentsBinded.Items.Clear()
                For Each oSegment As cSurvey.cSegment In oItem.BindedSegments
                    lvPropSegmentsBinded.Items.Add(oSegment.From & " - " & oSegment.To)
                Next
                chkPropSegmentsLocked.Checked = oItem.SegmentsLocked
            End If
        Catch ex As Exception
            ' The error is logged and the panel is left as filled so far; the form goes on.
            pLogAdd(ex)
        Finally
            bDisabledObjectPropertyEvent = bDisabled
        End Try
    End Sub

    ''' <summary>
    ''' Each combo item exposes a Type that is compared as an integer with the given value. -1, when
    ''' nothing matches, leaves the combo with no selection.
    ''' </summary>
    Private Function pComboIndexOfType(Combo As ComboBox, Type As Object) As Integer
        For i As Integer = 0 To Combo.Items.Count - 1
            If CInt(Combo.Items(i).Type) = CInt(Type) Then Return i
        Next
        Return -1
    End Function

    Private Function pUpDownValue(UpDown As NumericUpDown, Value As Single) As Decimal
        ' A range of 0 to 100 turns 150 into 100 and -3 into 0.
        Return Math.Max(UpDown.Minimum, Math.Min(UpDown.Maximum, CDec(Value)))
    End Function

    ' A selection can change many times in a row (a click, a drag): the panel loads once it settles.
    Private Sub pObjectPropertyDelayedLoad()
        ' Each call pushes the load another 100 ms out. Calls at 0, 50 and 120 ms give one load at
        ' about 220 ms.
        tmrObjectPropertyLoad.Stop()
        tmrObjectPropertyLoad.Start()
    End Sub

    Private Sub tmrObjectPropertyLoad_Tick(sender As Object, e As EventArgs) Handles tmrObjectPropertyLoad.Tick
        pObjectPropertyLoad()
    End Sub

    Private Sub pObjectPropShow(Show As Boolean)
        If Show Then oDockProperties.Activate()
    End Sub

    ' Top is shown as the negated design Y (north up), as txtPropTop reads it back.
    Private Sub pPropertyItemBounds(Optional Flag As Boolean = False)
        Dim oItem As cSurvey.Design.cItem = pGetCurrentDesignTools().CurrentItem
        If oItem Is Nothing Then Exit Sub
        Dim bDisabled As Boolean = bDisabledObjectPropertyEvent
        ' The flag is raised so that filling the text boxes writes nothing back to the item.
        bDisabledObjectPropertyEvent = True
        txtPropLeft.Text = oItem.Location.X.ToString("0.00")
        txtPropTop.Text = (-oItem.Location.Y).ToString("0.00")
        txtPropWidth.Text = oItem.Size.Width.ToString("0.00")
        txtPropHeight.Text = oItem.Size.Height.ToString("0.00")
        bDisabledObjectPropertyEvent = bDisabled
    End Sub

    Private Sub pPropertyItemPointBounds()
        Dim oPoint As cSurvey.Design.cPoint = pGetCurrentDesignTools().CurrentItemPoint
        If oPoint Is Nothing Then Exit Sub
        ' Only the position fields are set; the size fields keep what was last shown.
        txtPropLeft.Text = oPoint.X.ToString("0.00")
        txtPropTop.Text = (-oPoint.Y).ToString("0.00")
    End Sub

    Private Sub pPropertyItemSegment()
        pObjectPropertyLoad()
    End Sub

    Private Sub txtPropPlanSplayInclinationRangeMin_ValueChanged(sender As Object, e As EventArgs) Handles txtPropPlanSplayInclinationRangeMin.ValueChanged
        If bDisabledObjectPropertyEvent OrElse oSurvey Is Nothing Then Exit Sub
        ' The value is stored on the survey, and only the plan plot is redrawn.
        oSurvey.Properties.PlanSplayInclinationRangeMin = CType(txtPropPlanSplayInclinationRangeMin.Value, Single)
        oSurvey.Plan.Plot.Redraw(oCurrentOptions)
        pMapInvalidate()
    End Sub

    Private Sub pFloatingToolbarHide()
        frmMFT.Hide()
    End Sub

    ' The floating toolbar follows a selected item that can be edited, over the map's top-left corner, while View > Bars > Pen is on.
    Private Sub pFloatingToolbarShow()
        Dim oItem As cSurvey.Design.cItem = pGetCurrentDesignTools().CurrentItem
        ' The toolbar hides with no selection, with the pen bar off, in the 3D view, or while the
        ' main form is hidden.
        If oItem Is Nothing OrElse Not bShowPenBar OrElse Not picMap.Visible OrElse Not Visible Then
            pFloatingToolbarHide()
            Exit Sub
        End If
        frmMFT.btnPenLock.Checked = oItem.Locked
        frmMFT.btnPenEndEdit.Enabled = pGetCurrentDesignTools().IsInEdit
        frmMFT.btnPenDelete.Enabled = oItem.CanBeDeleted
        frmMFT.btnPenCut.Enabled = oItem.CanBeDeleted
        ' Screen coordinates 8 pixels inside the map's top-left corner, recomputed on every show
        ' so the toolbar follows the window.
        frmMFT.Location = picMap.PointToScreen(New Point(8, 8))
        If Not bFloatingToolbarWired Then
            ' The toolbar's buttons are made with it at run time.
            AddHandler frmMFT.btnPenLock.Click, AddressOf frmMFT_btnPenLock_Click
            AddHandler frmMFT.btnPenEndEdit.Click, AddressOf btnEndEdit_Click
            For Each oButton As ToolStripButton In {frmMFT.btnPenCut, frmMFT.btnPenCopy, frmMFT.btnPenPaste, frmMFT.btnPenDelete}
                AddHandler oButton.Click, AddressOf frmMFT_btnPenEdit_Click
            Next
            bFloatingToolbarWired = True
        End If
        ' Shown with the main form as owner, so it stays above it and minimizes with it.
        If Not frmMFT.Visible Then frmMFT.Show(Me)
        picMap.Focus()
    End Sub

    ' Mono gives the keyboard focus to the toolbar when it shows or activates it: the map takes it back.
    Private Sub frmMFT_Activated(sender As Object, e As EventArgs) Handles frmMFT.Activated
        picMap.Focus()
    End Sub

    Private Sub frmMFT_btnPenLock_Click(sender As Object, e As EventArgs)
        Dim oItem As cSurvey.Design.cItem = pGetCurrentDesignTools().CurrentItem
        If oItem Is Nothing Then Exit Sub
        ' The lock is kept in step on the item, the property panel and the toolbar, and one undo
        ' step is taken.
        oItem.Locked = frmMFT.btnPenLock.Checked
        chkPropLock.Checked = oItem.Locked
        pGetCurrentDesignTools().TakeUndoSnapshot()
        pMapInvalidate()
    End Sub

    Private Sub frmMFT_btnPenEdit_Click(sender As Object, e As EventArgs)
        ' The map takes the focus first, so the command acts on the map's selection.
        picMap.Focus()
        If sender Is frmMFT.btnPenCut Then
            pClipboardCut()
        ElseIf sender Is frmMFT.btnPenCopy Then
            pClipboardCopy()
        ElseIf sender Is frmMFT.btnPenPaste Then
            ' Pastes at the design point under the map's middle: an 800x600 map gives pixel (400,
            ' 300), turned into design units by FromPaintPoint.
            pClipboardPaste(String.Empty, FromPaintPoint(New Point(picMap.Width \ 2, picMap.Height \ 2), sPaintZoom, oPaintTranslation))
        Else
            pDesignItemDelete()
        End If
    End Sub

    ' The info entry names what the menu was opened on and where the map was clicked (Location
    ' when it was not: design coordinates, Y north).
    Private Sub pMapInfoMenu(Location As Point, InfoItem As ToolStripMenuItem)
        ' The last mouse-down point, when there is one, wins over the menu's location.
        Dim oPoint As PointF = If(oMapMousePoint, FromPaintPoint(picMap.PointToClient(Location), sPaintZoom, oPaintTranslation))
        Dim oItem As cSurvey.Design.cItem = pGetCurrentDesignTools().CurrentItem
        Dim sText As String = ""
        If TypeOf oItem Is cSurvey.Design.Items.cItemSegment Then
            With DirectCast(oItem, cSurvey.Design.Items.cItemSegment).Segment
                sText = "Shot " & .From & " - " & .To
            End With
        ElseIf oItem IsNot Nothing Then
            sText = pItemCaption(oItem) & If(oItem.Layer Is Nothing, "", " (" & oItem.Layer.Type.ToString & ")")
        End If
        ' Y is negated so that north is up, as the property panel shows it.
        InfoItem.Text = sText & "  X " & oPoint.X.ToString("0.00") & "  Y " & (-oPoint.Y).ToString("0.00")
        ' Disabled, the entry serves only as a label.
        InfoItem.Enabled = False
    End Sub
#End Region

#Region "Map mouse"
    ''' <summary>
    ''' The map's own context menu, captured at the first mouse down, before the map swaps in the
    ''' item menus.
    ''' </summary>
    Private oMapMenuNone As ContextMenuStrip
    ''' <summary>
    ''' New lines start with the cave pen until a pen button picks another.
    ''' </summary>
    Private iDrawPenType As cSurvey.Design.cPen.PenTypeEnum = cSurvey.Design.cPen.PenTypeEnum.CavePen
    ''' <summary>
    ''' Stays set after the edit ends; pMapIsDrawing checks the tools' state before trusting it.
    ''' </summary>
    Private oDrawItem As cSurvey.Design.cItem
    ' Set when the user picks a pen or a layer button: the next click on empty map starts a line.
    Private bDrawArmed As Boolean
    ''' <summary>
    ''' Design point of the last mouse down; pMapInfoMenu prefers it to the menu's screen location.
    ''' </summary>
    Private oMapMousePoint As PointF?

    ' True while a line started on the map is being drawn.
    Private Function pMapIsDrawing() As Boolean
        With pGetCurrentDesignTools()
            ' All four must hold: the line exists, the tools are in edit on a new item, and that
            ' item is this line.
            Return oDrawItem IsNot Nothing AndAlso .IsInEdit AndAlso .IsNewItem AndAlso .CurrentItem Is oDrawItem
        End With
    End Function

    ' Distance from P to the stretch A-B.
    Private Function pDistance(P As PointF, A As PointF, B As PointF) As Single
        Dim dX As Single = B.X - A.X
        Dim dY As Single = B.Y - A.Y
        Dim sLength As Single = dX * dX + dY * dY
        ' t is where P projects onto A-B, clamped to 0..1; equal ends give t = 0 and the plain
        ' distance to A. With A (0, 0) and B (10, 0), P (5, 3) gives t = 0.5 and distance 3, and P
        ' (15, 4) gives t = 1 and a distance from (10, 0) of √41 ≈ 6.40.
        Dim sT As Single = If(sLength = 0, 0, Math.Max(0, Math.Min(1, ((P.X - A.X) * dX + (P.Y - A.Y) * dY) / sLength)))
        Return Math.Sqrt((P.X - A.X - sT * dX) ^ 2 + (P.Y - A.Y - sT * dY) ^ 2)
    End Function

    ' The point of the current item at Point (design coordinates), within Tolerance.
    Private Function pMapHitPoint(Point As PointF, Tolerance As Single) As cSurvey.Design.cPoint
        Dim oItem As cSurvey.Design.cItem = pGetCurrentDesignTools().CurrentItem
        If oItem Is Nothing OrElse Not oItem.HaveEditablePoints Then Return Nothing
        ' Passing the point twice makes pDistance a plain point distance. The nearest point within
        ' tolerance wins, and OrderBy is stable, so a tie goes to the earlier point.
        Return oItem.Points.Where(Function(oPoint) pDistance(Point, oPoint.Point, oPoint.Point) <= Tolerance).OrderBy(Function(oPoint) pDistance(Point, oPoint.Point, oPoint.Point)).FirstOrDefault
    End Function

    ' The topmost shown item at Point: a line within Tolerance of its drawn strokes (or inside a
    ' filled sequence), any other item within its bounds; else a shot's leg, when the legs are drawn.
    Private Function pMapHitItem(Point As PointF, Tolerance As Single) As cSurvey.Design.cItem
        Dim oDesignTools As cSurvey.Helper.Editor.cEditDesignTools = pGetCurrentDesignTools()
        ' Walking the list backwards makes the item later in it win where items overlap.
        For Each oItem As cSurvey.Design.cItem In Enumerable.Reverse(oCurrentDesign.GetAllItems)
            ' Hidden items, items the filter hides and items without points cannot be hit.
            If oItem.HiddenInDesign OrElse Not oDesignTools.Filter.IsVisible(oItem) OrElse oItem.Points.Count = 0 Then Continue For
            If oItem.HaveEditablePoints Then
                For Each oSequence As cSurvey.Design.cSequence In oItem.Points.GetSequences
                    ' Tested in units of the tolerance: libgdiplus misses outlines thinner than about one unit.
                    Using oPath As Drawing2D.GraphicsPath = cSurvey.Design.cPen.GetPath(oSequence.ToPoints.Select(Function(oPoint) New PointF(oPoint.X / Tolerance, oPoint.Y / Tolerance)).ToArray, oItem.PaintLineType, oSequence.IsClosed), oPen As New Pen(Color.Black, 2)
                        Dim oScaled As New PointF(Point.X / Tolerance, Point.Y / Tolerance)
                        ' Inside a closed, filled sequence counts as a hit; an unfilled shape is
                        ' hit only on its outline.
                        If oSequence.IsClosed AndAlso oItem.Brush.Type <> cSurvey.Design.cBrush.BrushTypeEnum.None AndAlso oPath.IsVisible(oScaled) Then Return oItem
                        If oPath.IsOutlineVisible(oScaled, oPen) Then Return oItem
                    End Using
                Next
            Else
                Dim oBounds As RectangleF = oItem.GetBounds
                ' Other items are hit anywhere inside their bounds grown by the tolerance.
                oBounds.Inflate(Tolerance, Tolerance)
                If oBounds.Contains(Point) Then Return oItem
            End If
        Next
        If oCurrentOptions.DrawSegments Then
            For Each oSegment As cSurvey.cSegment In oSurvey.Segments
                If oSegment.IsValid AndAlso pDistance(Point, oSegment.GetFromPoint(oCurrentDesign.Type), oSegment.GetToPoint(oCurrentDesign.Type)) <= Tolerance Then
                    ' Legs are tested only after every item and only when drawn. Each hit makes a
                    ' fresh wrapper, so callers compare the shot, not the item.
                    Return New cSurvey.Design.Items.cItemSegment(oSurvey, oCurrentDesign, oSegment)
                End If
            Next
        End If
        Return Nothing
    End Function

    Private Function pMapDrawingLayerChecked() As Boolean
        Return {btnLayer_Base, btnLayer_Borders, btnLayer_Rocks, btnLayer_Signs, btnLayer_Soil, btnLayer_TerrainLevel, btnLayer_Water}.Any(Function(oButton) oButton.Checked)
    End Function

    ' Adds a point at Point to the line being drawn; its last point is the one that follows the mouse.
    Private Sub pMapDrawPoint(Point As PointF)
        With pGetCurrentDesignTools()
            ' Each call adds one point. Starting a line calls it twice: a fixed first point plus a
            ' trailing one that follows the mouse.
            .EditItemPoint(New cSurvey.Design.cPoint(Point.X, Point.Y))
            .EndItemPoint()
        End With
    End Sub

    ' Left click: while drawing, fixes the point under the mouse; else selects the point of the
    ' selected item or the item under the mouse (a leg selects its shot); on empty map, once the user
    ' has picked a pen or a layer button, starts a new line in that layer with the current pen.
    ' Right click: selects likewise and picks the context menu.
    Private Sub picMap_MouseDown(sender As Object, e As MouseEventArgs) Handles picMap.MouseDown
        If oCurrentDesign Is Nothing Then Exit Sub
        ' The map takes the focus so keyboard commands act on it.
        picMap.Focus()
        If oMapMenuNone Is Nothing Then oMapMenuNone = picMap.ContextMenuStrip
        Dim oDesignTools As cSurvey.Helper.Editor.cEditDesignTools = pGetCurrentDesignTools()
        Dim oPoint As PointF = FromPaintPoint(e.Location, sPaintZoom, oPaintTranslation)
        ' Five pixels in design units: 0.5 at zoom 10, 0.05 at zoom 100.
        Dim sTolerance As Single = 5 / sPaintZoom
        oMapMousePoint = oPoint
        If pMapIsDrawing() Then
            If e.Button = MouseButtons.Left Then
                ' A left click fixes the trailing point where the mouse is and adds a new trailing
                ' one. A right click while drawing only switches the menu.
                oPoint = pMapSnapToGrid(oPoint)
                oDesignTools.CurrentItem.Points.Last.MoveTo(oPoint.X, oPoint.Y)
                pMapDrawPoint(oPoint)
            End If
            picMap.ContextMenuStrip = mnuDesignItem
            Exit Sub
        End If
        ' Middle and extra buttons do nothing outside drawing.
        If e.Button <> MouseButtons.Left AndAlso e.Button <> MouseButtons.Right Then Exit Sub
        Dim oHitPoint As cSurvey.Design.cPoint = pMapHitPoint(oPoint, sTolerance)
        ' A point of the selected item beats any item under it; hitting either disarms drawing, so
        ' it takes another pen or layer pick to draw again.
        If oHitPoint IsNot Nothing Then
            bDrawArmed = False
            oDesignTools.EditItemPoint(oHitPoint)
            picMap.ContextMenuStrip = mnuDesignItemPoint
        Else
            Dim oItem As cSurvey.Design.cItem = pMapHitItem(oPoint, sTolerance)
            If oItem IsNot Nothing Then bDrawArmed = False
            If TypeOf oItem Is cSurvey.Design.Items.cItemSegment Then
                Dim oSegment As cSurvey.cSegment = DirectCast(oItem, cSurvey.Design.Items.cItemSegment).Segment
                ' Clicking the shot that is already selected keeps its current item, instead of
                ' the fresh wrapper from pMapHitItem.
                If oSegment Is oTools.CurrentSegment AndAlso TypeOf oDesignTools.CurrentItem Is cSurvey.Design.Items.cItemSegment Then
                    oItem = oDesignTools.CurrentItem
                Else
                    pSegmentSelect(oSegment, False, False)
                    If oTools.CurrentSegment IsNot oSegment Then oTools.SelectSegment(oSegment)
                    ' After the shot is selected, the item is whatever the design tools now hold.
                    oItem = oDesignTools.CurrentItem
                End If
            ElseIf oItem IsNot Nothing Then
                If oItem IsNot oDesignTools.CurrentItem Then oDesignTools.SelectItem(oItem)
            ElseIf e.Button = MouseButtons.Left AndAlso bDrawArmed AndAlso pMapDrawingLayerChecked() Then
                ' A line in the borders layer gets the border category; in any other layer, none.
                Dim oLine As New cSurvey.Design.Items.cItemFreeHandLine(oSurvey, oCurrentDesign, oDesignTools.CurrentLayer, If(oDesignTools.CurrentLayer.Type = cSurvey.Design.cLayers.LayerTypeEnum.Borders, cSurvey.Design.Items.cIItem.cItemCategoryEnum.Border, cSurvey.Design.Items.cIItem.cItemCategoryEnum.None))
                oLine.Pen.Type = iDrawPenType
                oDrawItem = oLine
                oDesignTools.SelectItem(oLine)
                oPoint = pMapSnapToGrid(oPoint)
                pMapDrawPoint(oPoint)
                pMapDrawPoint(oPoint)
                ' The three end-edit controls are enabled together here and disabled together by
                ' btnEndEdit_Click.
                frmMFT.btnPenEndEdit.Enabled = True
                btnEndEdit.Enabled = True
                mnuDesignEndEdit.Enabled = True
            Else
                ' A click on empty map ends an edit in progress, or otherwise clears the
                ' selection.
                If oDesignTools.IsInEdit Then oDesignTools.EndItem(True) Else oDesignTools.Reset()
            End If
            picMap.ContextMenuStrip = If(oDesignTools.CurrentItem Is Nothing, oMapMenuNone, mnuDesignItem)
        End If
        If e.Button = MouseButtons.Left Then
            ' Only left clicks move or hide the floating toolbar, so a right click for the menu
            ' leaves it as it was.
            If oDesignTools.CurrentItem Is Nothing Then pFloatingToolbarHide() Else pFloatingToolbarShow()
        End If
        pMapInvalidate()
    End Sub

    ' While drawing, the line's last point follows the mouse.
    Private Sub picMap_MouseMove(sender As Object, e As MouseEventArgs) Handles picMap.MouseMove
        If oCurrentDesign Is Nothing Then Exit Sub
        With pGetCurrentDesignTools()
            ' Needs at least two points, so the fixed first point never moves. Nothing is
            ' snapshotted or stored here; only a click fixes a point.
            If pMapIsDrawing() AndAlso .CurrentItem.Points.Count > 1 Then
                Dim oPoint As PointF = pMapSnapToGrid(FromPaintPoint(e.Location, sPaintZoom, oPaintTranslation))
                .CurrentItem.Points.Last.MoveTo(oPoint.X, oPoint.Y)
                picMap.Invalidate()
            End If
        End With
    End Sub

    ' While an item is in edit the map shows a frozen image: the line being drawn and the selection
    ' are painted over it.
    Private Sub picMap_PaintEditItem(sender As Object, e As PaintEventArgs) Handles picMap.Paint
        If oFrozenDesktop Is Nothing OrElse oCurrentDesign Is Nothing Then Exit Sub
        Dim oDesignTools As cSurvey.Helper.Editor.cEditDesignTools = pGetCurrentDesignTools()
        If oDesignTools.CurrentItem Is Nothing Then Exit Sub
        ' The same transform as pSurveyDraw, reset at the end so nothing painted later in this
        ' Paint event inherits it.
        e.Graphics.ScaleTransform(sPaintZoom, sPaintZoom)
        e.Graphics.TranslateTransform(oPaintTranslation.X, oPaintTranslation.Y)
        e.Graphics.SmoothingMode = If(iDesignQuality = DesignQualityLevelEnum.Base, Drawing2D.SmoothingMode.None, Drawing2D.SmoothingMode.AntiAlias)
        ' The line being drawn is painted here because the frozen image does not hold it.
        If pMapIsDrawing() AndAlso oDrawItem.Points.Count > 1 Then oDrawItem.Paint(e.Graphics, oCurrentOptions, Nothing)
        oDesignTools.CurrentItem.PaintSelection(e.Graphics, oCurrentOptions, oDesignTools.CurrentItemPoint)
        e.Graphics.ResetTransform()
    End Sub

    Private Sub picMap_VisibleChanged(sender As Object, e As EventArgs) Handles picMap.VisibleChanged
        ' Switching to the 3D view hides the map, and with it the toolbar.
        If Not picMap.Visible Then pFloatingToolbarHide()
    End Sub

    ' End edit drops the point that follows the mouse, as Escape does, and keeps the line selected.
    Private Sub btnEndEdit_Click(sender As Object, e As EventArgs) Handles btnEndEdit.Click
        With pGetCurrentDesignTools()
            If Not .IsInEdit Then Exit Sub
            ' The trailing point is dropped only while drawing and only if another point remains.
            If pMapIsDrawing() AndAlso .CurrentItem.Points.Count > 1 Then .CurrentItem.Points.Remove(.CurrentItem.Points.Last)
            .EndAndSelectItem()
        End With
        frmMFT.btnPenEndEdit.Enabled = False
        btnEndEdit.Enabled = False
        mnuDesignEndEdit.Enabled = False
        pMapInvalidate()
    End Sub

    ' A pen button also sets the pen of the lines drawn next.
    Private Sub tbPens_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles tbPens.ItemClicked
        ' Pen buttons are told apart by the name prefix; their Tag holds the pen type as an
        ' integer.
        If e.ClickedItem.Tag IsNot Nothing AndAlso e.ClickedItem.Name.StartsWith("btnPens_") Then
            iDrawPenType = CInt(e.ClickedItem.Tag)
            bDrawArmed = True
        End If
    End Sub

    Private Sub tbLayers_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles tbLayers.ItemClicked
        ' A layer button also arms drawing; btnLayer_Click selects its layer.
        If {btnLayer_Base, btnLayer_Borders, btnLayer_Rocks, btnLayer_Signs, btnLayer_Soil, btnLayer_TerrainLevel, btnLayer_Water}.Contains(e.ClickedItem) Then bDrawArmed = True
    End Sub
#End Region

#Region "Commands"
    ' With Force every sequence of the current item is rebuilt from its points as anchors; otherwise
    ' only sequences whose point count does not fit the line type are. Beziers take two control
    ' points on the straight line between each pair of anchors.
    Private Sub pSequencesTo(LineType As cSurvey.Design.Items.cIItemLine.LineTypeEnum, Force As Boolean, CurrentSequenceOnly As Boolean)
        Dim oDesignTools As cSurvey.Helper.Editor.cEditDesignTools = pGetCurrentDesignTools()
        Dim oLine As cSurvey.Design.Items.cIItemLine = TryCast(oDesignTools.CurrentItem, cSurvey.Design.Items.cIItemLine)
        If oLine Is Nothing Then Exit Sub
        Dim oPoints As cSurvey.Design.cPoints = oDesignTools.CurrentItem.Points
        Dim oLists As List(Of List(Of cSurvey.Design.cPoint)) = oPoints.SplitSequences()
        For i As Integer = 0 To oLists.Count - 1
            Dim oList As List(Of cSurvey.Design.cPoint) = oLists(i)
            ' With CurrentSequenceOnly set, only the sequence holding the selected point is
            ' rebuilt; with no point selected, none is.
            If CurrentSequenceOnly AndAlso Not oList.Contains(oDesignTools.CurrentItemPoint) Then Continue For
            ' A Bezier run needs 1 + 3k points: 4 or 7 fit, 5 does not and is rebuilt.
            If LineType = cSurvey.Design.Items.cIItemLine.LineTypeEnum.Beziers AndAlso (Force OrElse (oList.Count - 1) Mod 3 <> 0) Then
                Dim oBezier As New List(Of cSurvey.Design.cPoint) From {oList(0)}
                For j As Integer = 1 To oList.Count - 1
                    Dim oA As PointF = oList(j - 1).Point
                    Dim oB As PointF = oList(j).Point
                    ' A and B get control points at a third and two thirds of the way. From (0, 0)
                    ' to (3, 6) they are (1, 2) and (2, 4). n anchors become 3(n - 1) + 1 points.
                    oBezier.Add(New cSurvey.Design.cPoint(oA.X + (oB.X - oA.X) / 3, oA.Y + (oB.Y - oA.Y) / 3))
                    oBezier.Add(New cSurvey.Design.cPoint(oA.X + (oB.X - oA.X) * 2 / 3, oA.Y + (oB.Y - oA.Y) * 2 / 3))
                    oBezier.Add(oList(j))
                Next
                oLists(i) = oBezier
            End If
        Next
        oPoints.SetSequences(oLists)
        ' The line type is set even when no sequence needed rebuilding.
        oLine.LineType = LineType
    End Sub

    ' The sequences of the current item with the one holding the selected point; Nothing when no point is selected.
    Private Function pSequencesGet(ByRef Index As Integer) As List(Of List(Of cSurvey.Design.cPoint))
        Dim oDesignTools As cSurvey.Helper.Editor.cEditDesignTools = pGetCurrentDesignTools()
        If oDesignTools.CurrentItem Is Nothing OrElse oDesignTools.CurrentItemPoint Is Nothing Then Return Nothing
        Dim oLists As List(Of List(Of cSurvey.Design.cPoint)) = oDesignTools.CurrentItem.Points.SplitSequences()
        ' The index of the sequence holding the selected point, returned through the ByRef
        ' argument.
        Index = oLists.FindIndex(Function(oList) oList.Contains(oDesignTools.CurrentItemPoint))
        If Index < 0 Then Return Nothing
        Return oLists
    End Function

    Private Sub pSequencesSet(Lists As List(Of List(Of cSurvey.Design.cPoint)))
        Dim oDesignTools As cSurvey.Helper.Editor.cEditDesignTools = pGetCurrentDesignTools()
        oDesignTools.CurrentItem.Points.SetSequences(Lists)
        ' Combine, delete and reverse all end here, so each takes exactly one undo step after its
        ' change.
        oDesignTools.TakeUndoSnapshot()
        pMapInvalidate()
    End Sub

    ' A point that starts its sequence joins it to the previous one; any other point joins the next one to it.
    Private Sub pSequenceCombine()
        Dim iIndex As Integer
        Dim oLists As List(Of List(Of cSurvey.Design.cPoint)) = pSequencesGet(iIndex)
        If oLists Is Nothing Then Exit Sub
        ' For [A, B] [C, D]: C gives index 0 and joins them into [A, B, C, D]. A gives -1, and D
        ' gives an index with no next sequence; both change nothing.
        If oLists(iIndex)(0) Is pGetCurrentDesignTools().CurrentItemPoint Then iIndex -= 1
        If iIndex < 0 OrElse iIndex + 1 >= oLists.Count Then Exit Sub
        ' The joined part loses the pen of its first point, so the merged sequence keeps the pen
        ' of its own first point.
        oLists(iIndex + 1)(0).Pen = Nothing
        oLists(iIndex).AddRange(oLists(iIndex + 1))
        oLists.RemoveAt(iIndex + 1)
        pSequencesSet(oLists)
    End Sub

    Private Sub pSequenceDelete()
        Dim iIndex As Integer
        Dim oLists As List(Of List(Of cSurvey.Design.cPoint)) = pSequencesGet(iIndex)
        If oLists Is Nothing Then Exit Sub
        oLists.RemoveAt(iIndex)
        ' The selected point's sequence is gone, so point editing ends before the points are
        ' replaced.
        pGetCurrentDesignTools().EndAndSelectItem()
        pSequencesSet(oLists)
    End Sub

    ' The sequence's pen stays with its first point.
    Private Sub pSequenceRevert()
        Dim iIndex As Integer
        Dim oLists As List(Of List(Of cSurvey.Design.cPoint)) = pSequencesGet(iIndex)
        If oLists Is Nothing Then Exit Sub
        Dim oList As List(Of cSurvey.Design.cPoint) = oLists(iIndex)
        Dim oPen As cSurvey.Design.cPen = oList(0).Pen
        oList(0).Pen = Nothing
        oList.Reverse()
        ' [P(pen), Q, R] becomes [R(pen), Q, P].
        oList(0).Pen = oPen
        pSequencesSet(oLists)
    End Sub

    ' Only Nothing is passed: the dialog has one page.
    Private Sub pSurveyProperty(Arg As Object)
        Using oForm As New frmSurveyProperty(oSurvey)
            ' Caption and recalculation follow only a confirmed dialog.
            If oForm.ShowDialog(Me) = DialogResult.OK Then
                pSurveyCaption()
                pSurveyCalculate(True)
            End If
        End Using
    End Sub

    ' The 3D view of the survey in a window of its own.
    Private Sub pSurveyViewer()
        ' Not modal and not disposed here; it is owned by the main form and closes with it.
        Dim oForm As New cForm With {.Text = oSurvey.Name, .ClientSize = New Size(640, 480)}
        oForm.Controls.Add(New cHolosViewer With {.Dock = DockStyle.Fill, .Survey = oSurvey})
        oForm.Show(Me)
    End Sub

    Private Sub pSurveyPrint()
        ' Modal; disposed when closed.
        Using oForm As New frmPreview(oSurvey, oCurrentDesign, oCurrentOptions)
            oForm.ShowDialog(Me)
        End Using
    End Sub

    ' Drops the items that need points and have none (as an unfinished drawing leaves them), and
    ' the sessions and caves that no shot uses.
    Private Sub pSurveyCleanUp()
        oMousePointer.Push(Cursors.WaitCursor)
        Dim iCount As Integer
        ' Only plan and profile items are checked.
        For Each oDesign As cSurvey.Design.cDesign In {oSurvey.Plan, oSurvey.Profile}
            For Each oItem As cSurvey.Design.cItem In oDesign.GetAllItems
                ' Groups, untyped items, sketches, cross-section markers, stations and shots are
                ' kept even without points.
                If oItem.Points.Count = 0 AndAlso oItem.Layer IsNot Nothing AndAlso oItem.Layer.Items.Contains(oItem) AndAlso Not {cSurvey.Design.Items.cIItem.cItemTypeEnum.Group, cSurvey.Design.Items.cIItem.cItemTypeEnum.None, cSurvey.Design.Items.cIItem.cItemTypeEnum.Sketch, cSurvey.Design.Items.cIItem.cItemTypeEnum.CrossSectionMarker, cSurvey.Design.Items.cIItem.cItemTypeEnum.Trigpoint, cSurvey.Design.Items.cIItem.cItemTypeEnum.Segment}.Contains(oItem.Type) Then
                    oItem.Layer.Items.Remove(oItem)
                    iCount += 1
                End If
            Next
        Next
        ' ToList copies the sessions, so removing from the survey inside the loop is allowed. A
        ' session is kept only when a shot refers to that same object.
        For Each oSession As cSurvey.cSession In oSurvey.Properties.Sessions.ToList
            If Not oSurvey.Segments.Any(Function(oSegment) oSegment.Session Is oSession) Then
                oSurvey.Properties.Sessions.Remove(oSession)
                iCount += 1
            End If
        Next
        For Each oCave As cSurvey.cCaveInfo In oSurvey.Properties.CaveInfos.ToList
            ' A cave is kept when any shot's cave has its name.
            If Not oSurvey.Segments.Any(Function(oSegment) oSegment.Cave = oCave.Name) Then
                oSurvey.Properties.CaveInfos.Remove(oCave)
                iCount += 1
            End If
        Next
        ' The selection is reset, since a removed item may have been selected, and one undo step
        ' covers the whole clean-up.
        pGetCurrentDesignTools().Reset()
        pGetCurrentDesignTools().TakeUndoSnapshot()
        pSurveyFillSessionList(False)
        pSurveyFillCaveList(False)
        pSurveyLoadTreeLayers()
        pMapInvalidate()
        ' The count adds removed items, sessions and caves together.
        pStatusSet("Clean up: " & iCount & " removed")
        oMousePointer.Pop()
    End Sub

    ' Writes the shots as a Therion survey (survey.th) and a thconfig that runs Command on it in a
    ' new temporary folder, then runs the Therion program named by the global setting
    ' therion.path (or the THERION environment variable). Output gets its log (or its console output).
    Private Function pSurveyExportToTherion(Command As String, ByRef Output As String) As Boolean
        Try
            ' The global setting wins; the THERION variable is only its default.
            Dim sTherion As String = oSurvey.GetGlobalSetting("therion.path", Environment.GetEnvironmentVariable("THERION"))
            If String.IsNullOrEmpty(sTherion) Then
                Output = "No Therion program set (setting therion.path or THERION)."
                Return False
            End If
            ' Each run writes to a new, randomly named folder, so runs never share files.
            Dim sFolder As String = IO.Path.Combine(IO.Path.GetTempPath, IO.Path.GetRandomFileName)
            IO.Directory.CreateDirectory(sFolder)
            Dim oTh As New Text.StringBuilder
            oTh.AppendLine("encoding utf-8")
            ' Double quotes in the survey name become single quotes, so the title stays one quoted
            ' value.
            oTh.AppendLine("survey survey -title " & Chr(34) & oSurvey.Name.Replace(Chr(34), "'") & Chr(34))
            oTh.AppendLine("  centreline")
            oTh.AppendLine("    data normal from to length compass clino")
            For Each oSegment As cSurvey.cSegment In oSurvey.Segments
                ' A shot needs a from station, and either a to station or the splay flag. A splay
                ' is written with "-" as its to station.
                If oSegment.From <> "" AndAlso (oSegment.To <> "" OrElse oSegment.Splay) Then
                    oTh.AppendLine("    extend " & If(oSegment.Direction = cSurvey.cSurvey.DirectionEnum.Left, "left", "right"))
                    ' Numbers use the invariant culture, so the decimal sign is a point. A shot
                    ' gives "    1 2 12.5 270 -5".
                    oTh.AppendLine(String.Join(" ", {"   ", pTherionName(oSegment.From), If(oSegment.To = "", "-", pTherionName(oSegment.To)),
                        oSegment.Distance.ToString(Globalization.CultureInfo.InvariantCulture), oSegment.Bearing.ToString(Globalization.CultureInfo.InvariantCulture), oSegment.Inclination.ToString(Globalization.CultureInfo.InvariantCulture)}))
                End If
            Next
            oTh.AppendLine("  endcentreline")
            oTh.AppendLine("endsurvey")
            IO.File.WriteAllText(IO.Path.Combine(sFolder, "survey.th"), oTh.ToString)
            ' The config sources the written survey and then runs Command on it.
            IO.File.WriteAllText(IO.Path.Combine(sFolder, "thconfig"), "source survey.th" & vbLf & Command & vbLf)

            ' Run without the shell, with both streams redirected and no window, in the temporary
            ' folder.
            Dim oInfo As New ProcessStartInfo(sTherion, "thconfig") With {.WorkingDirectory = sFolder, .UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True, .CreateNoWindow = True}
            Using oProcess As Process = Process.Start(oInfo)
                Dim sOut As String = oProcess.StandardOutput.ReadToEnd & oProcess.StandardError.ReadToEnd
                oProcess.WaitForExit()
                Dim sLog As String = IO.Path.Combine(sFolder, "therion.log")
                ' The log file is preferred; when it is absent, the captured standard output and
                ' error stand in for it.
                Output = If(IO.File.Exists(sLog), IO.File.ReadAllText(sLog), sOut)
                ' Success means exit code 0; any exception returns False with its message.
                Return oProcess.ExitCode = 0
            End Using
        Catch ex As Exception
            pLogAdd(ex)
            Output = ex.Message
            Return False
        End Try
    End Function

    ' Therion station names take no spaces.
    Private Function pTherionName(Name As String) As String
        ' "A 1" becomes "A_1".
        Return Name.Replace(" ", "_")
    End Function

    ' Shots of ours (plain text is the extra format the grid takes).
    Private Function pClipboardCheckDataFormat() As Boolean
        Return Clipboard.ContainsData(GetType(cSurvey.cSegment).FullName)
    End Function

    Private Function pClipboardCheckDesignExtraFormats() As Boolean
        ' Any text on the clipboard counts as an extra format for the design.
        Return Clipboard.ContainsText
    End Function

    Private Function pClipboardCheckDesignFormat() As Boolean
        Return Clipboard.ContainsData(GetType(cSurvey.Design.cItem).FullName)
    End Function

    ' Where the focus moves the clipboard commands are aligned, once the move is over.
    Private Sub tmrClipboard_Restart(sender As Object, e As EventArgs) Handles grdSegments.Enter, lvTrigPoints.Enter, picMap.Enter, picMap.Leave, grdSegments.SelectionChanged
        tmrClipboard.Stop()
        tmrClipboard.Start()
    End Sub
#End Region

End Class
End Namespace
