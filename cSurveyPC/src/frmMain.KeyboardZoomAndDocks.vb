' Handles the main window's keyboard shortcuts and zoom commands, and keeps its dock and toolbar
' layout and startup state in the current user's registry key. At load, the dock layout is
' restored first, then the toolbars, and then a survey is opened from the command line or a new
' one is created. The zoom commands share the paint zoom and translation with the map code. Each
' zoom command sets bDisableZoomEvent for as long as it works and then puts back the value it
' found. pFirstRun reads and seeds the same registry key that the layout loaders read.
Imports System.IO
Imports System.Runtime.InteropServices
Imports Ionic.Zip
Imports cSurveyPC.cSurvey
Imports cSurveyPC.cSurvey.Design.Items
Imports cSurveyPC.cSurvey.Design
Imports GeoUtility
Imports Microsoft.WindowsAPICodePack.Taskbar
Imports WeifenLuo.WinFormsUI.Docking
Imports System.Media
Imports cSurveyPC.cSurvey.DAO

Namespace cSurveyPC
Partial Public Class frmMain
  Inherits cSurveyPC.cForm


  ''' <summary>
  ''' Default zoom; pZoomReset divides it by sZoomRatio before passing it to pMapZoom, the same
  ''' scaling the other zoom paths apply.
  ''' </summary>
  Private sZoomDefault As Single
  Private sZoomRatio As Single

  Private sFilename As String
  Private bSnapToGrid As Boolean
  Private oCurrentDesign As cSurvey.Design.cDesign
  ''' <summary>
  ''' Saved and restored around each zoom change rather than cleared, so a caller that already had
  ''' it set keeps it set after a nested zoom call returns.
  ''' </summary>
  Private bDisableZoomEvent As Boolean
#Region "Keyboard Handling.."

  Private WithEvents oHolos As cHolosViewer

  Private Sub frmMain_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
    Select Case e.KeyCode
      Case Keys.G
        ' Ctrl+G toggles snapping by passing the negation of the current bSnapToGrid.
        If e.Control Then pDesignSnapToGrid(Not bSnapToGrid)
      Case Keys.I
        If e.Control And e.Alt Then
          oHolos.Import("")
        End If
      Case Keys.E
        If e.Control And e.Alt Then
          Using f As New frmExceptionManager(Me.oSurvey, "", New Exception("PROVA"))
            f.ShowDialog(Me)
          End Using
        End If
      Case Keys.F
        If e.Control And e.Alt Then
          Using f As New frmCaveRegister(Me.oSurvey, Me.oSurvey.CaveRegister)
            f.ShowDialog(Me)
          End Using
        End If
      Case Keys.D
        If e.Control And e.Alt Then
          If frmD Is Nothing Then frmD = New frmDisto
          frmD.Show(Me)
        End If
      Case Keys.T
        If e.Control And e.Alt Then
          Dim f As New frmMasterSlaveManager(oSurvey)
          f.Show(Me)
        End If
      ' Plain F5 only redraws (the 3D view or the map, by design type); Ctrl+F5 recalculates, and
      ' skips the redraw because the first test needs Ctrl to be up.
      Case Keys.F5
        If Not e.Control And Not e.Alt And Not e.Shift Then
          If oCurrentDesign.Type = cSurvey.Design.cIDesign.cDesignTypeEnum.ThreeDModel Then
            pSurvey3DRedraw(cHolosViewer.InvalidateType.All)
          Else
            pSurveyRedraw()
          End If
        End If
        If e.Control Then pSurveyCalculate(True)
      Case Keys.F3
        ' F3 repeats the search by pressing Ok on the find window, only if that window has been
        ' created.
        If Not frmF Is Nothing Then
          frmF.cmdOk.PerformClick()
        End If
      Case Keys.PageUp
        ' Page keys reorder items only while the map has focus, so other controls keep their own
        ' paging; Exit Sub also skips the later handling below.
        If Not picMap.Focused Then Exit Sub
        If e.Control Then
          pItemBringAhead()
        ElseIf e.Shift Then
          pItemBringToTop()
        End If
      Case Keys.PageDown
        If Not picMap.Focused Then Exit Sub
        If e.Control Then
          pItemSendBehind()
        ElseIf e.Shift Then
          pItemSendToBottom()
        End If
      Case Keys.Escape
        ' Escape ends an item being drawn, dropping its last point first, and closes a pending
        ' combine by selecting the result; both may apply in one press.
        With pGetCurrentDesignTools()
          If .IsInEdit Then
            ' Any failure while dropping the last point is ignored so EndItem and the repaint
            ' still run.
            Try
              .CurrentItem.Points.Remove(.CurrentItem.Points.Last)
            Catch
            End Try
            .EndItem(True)
            pMapInvalidate()
          End If
          If .IsInCombine Then
            .EndAndSelectItem()
            pMapInvalidate()
          End If
        End With
        WMSDownloadFileReset()
      Case Keys.ControlKey, Keys.Menu, Keys.ShiftKey, Keys.Alt
        If picMap.Focused Then
          ' Toolbar toggles act as held modifiers: scroll mode counts as Ctrl, either multi-select
          ' mode as Shift, and the second multi-select mode also as Alt. The cursor is recomputed
          ' whenever a modifier key goes down and again when it comes up.
          Dim c As Boolean = My.Computer.Keyboard.CtrlKeyDown Or btnScrollMode.Checked
          Dim s As Boolean = My.Computer.Keyboard.ShiftKeyDown Or btnMultiSelMode1.Checked Or btnMultiSelMode2.Checked
          Dim a As Boolean = My.Computer.Keyboard.AltKeyDown Or btnAltMode.Checked Or btnMultiSelMode2.Checked

          pMapSetCursor(c, s, a, MouseButtons)
        End If
    End Select
  End Sub

  Private Sub pSurveyCaption()
    Me.Text = "cSurvey - " & Me.oSurvey.Name & " [" & Me.sFilename & "]" & IIf(bIsInDebug, " DEBUG - " & GetReleaseVersion(), "") & IIf(Environment.Is64BitProcess, " - 64bit", " - 32bit")
    My.Application.SetCurrent(oSurvey, sFilename)
  End Sub

  ''' <summary>
  ''' Returns the map to the default zoom without letting zoom events fire.
  ''' </summary>
  Private Sub pZoomReset()
    Dim bZoomEventDisabled As Boolean = Me.bDisableZoomEvent
    Me.bDisableZoomEvent = True

    pMapZoom(Me.sZoomDefault / Me.sZoomRatio)

    Me.bDisableZoomEvent = bZoomEventDisabled
  End Sub

  Private Sub mnuZoomZoomIn_Click(sender As Object, e As EventArgs) Handles mnuZoomZoomIn.Click
    pZoomBy(sZoomStep)
  End Sub

  Private Sub mnuZoomZoomOut_Click(sender As Object, e As EventArgs) Handles mnuZoomZoomOut.Click
    pZoomBy(1 / sZoomStep)
  End Sub

  Private Sub mnuZoomZoomToFit_Click(sender As Object, e As EventArgs) Handles mnuZoomZoomToFit.Click, btnZoomsToFit.Click
    pZoomToFit()
  End Sub

  ' Zoom center: the design's middle in the map's middle, at the same zoom.
  Private Sub mnuZoomZoomCenter_Click(sender As Object, e As EventArgs) Handles mnuZoomZoomCenter.Click
    If oCurrentDesign IsNot Nothing Then
      pMapCenter()
      pZoomFrozenDesktopRefresh()
    End If
  End Sub

  Private Sub mnuZoom_DropDownOpening(sender As Object, e As EventArgs) Handles mnuZoom.DropDownOpening
    ' Zoom items are enabled only when a design is open and it is not a 3D model, the same cases
    ' that pZoomBy and pZoomToFit reject.
    Dim bCanZoom As Boolean = oCurrentDesign IsNot Nothing AndAlso oCurrentDesign.Type <> cSurvey.Design.cIDesign.cDesignTypeEnum.ThreeDModel
    mnuZoomZoomCenter.Enabled = bCanZoom
    mnuZoomZoomToFit.Enabled = bCanZoom
    mnuZoomZoomIn.Enabled = bCanZoom
    mnuZoomZoomOut.Enabled = bCanZoom
  End Sub

  ' Zooms by Factor keeping the point in the map's middle where it is.
  Private Sub pZoomBy(Factor As Single)
    If oCurrentDesign Is Nothing Then Exit Sub
    ' The design point at the map's middle, found by solving (p + translation) * zoom = size / 2.
    ' With an 800x600 map, zoom 2 and translation (100,50), that point is (100,100).
    Dim oCenter As New PointF(picMap.Width / sPaintZoom / 2 - oPaintTranslation.X, picMap.Height / sPaintZoom / 2 - oPaintTranslation.Y)
    Dim bZoomEventDisabled As Boolean = Me.bDisableZoomEvent
    Me.bDisableZoomEvent = True
    pMapZoom(sPaintZoom / Me.sZoomRatio * Factor)
    ' New translation that brings the same point back to the middle. If the zoom is now 4, the
    ' translation becomes (800/4/2-100, 600/4/2-100) = (0,-25), and (100+0)*4 = 400 is still the
    ' middle.
    oPaintTranslation = New PointF(picMap.Width / sPaintZoom / 2 - oCenter.X, picMap.Height / sPaintZoom / 2 - oCenter.Y)
    pMapScrollBarsRefresh()
    pZoomFrozenDesktopRefresh()
    Me.bDisableZoomEvent = bZoomEventDisabled
  End Sub

  ' An item in edit shows the map as a frozen image: it is taken again at the new zoom or after a redraw.
  Private Sub pZoomFrozenDesktopRefresh()
    If oFrozenDesktop IsNot Nothing Then pFrozeDesktopImage()
    pMapInvalidate()
  End Sub

  ' The whole design in the map, with a tenth to spare.
  Private Sub pZoomToFit()
    If oCurrentDesign Is Nothing OrElse oCurrentDesign.Type = cSurvey.Design.cIDesign.cDesignTypeEnum.ThreeDModel Then Exit Sub
    Dim oBounds As RectangleF = oCurrentDesign.GetBounds(oCurrentOptions)
    ' Leaves only when both sides are empty, as with a single point; a line with zero width still
    ' fits by its height.
    If oBounds.Width <= 0 AndAlso oBounds.Height <= 0 Then Exit Sub
    ' Each side is floored at 0.001 so a zero side cannot divide by zero. A 1000x500 map with
    ' 200x50 bounds gives min(5, 10) * 0.9 = 4.5; with bounds of 0x100 the width ratio is huge, so
    ' the height ratio 5 wins, again giving 4.5.
    Dim sFit As Single = Math.Min(picMap.Width / Math.Max(oBounds.Width, 0.001F), picMap.Height / Math.Max(oBounds.Height, 0.001F)) * 0.9F
    Dim bZoomEventDisabled As Boolean = Me.bDisableZoomEvent
    Me.bDisableZoomEvent = True
    pMapZoom(sFit / Me.sZoomRatio)
    pMapCenter()
    pZoomFrozenDesktopRefresh()
    Me.bDisableZoomEvent = bZoomEventDisabled
  End Sub

  Private Sub frmMain_KeyUp(sender As Object, e As KeyEventArgs) Handles Me.KeyUp
    ' Mono's grid starts editing its cell when a letter is released: after a shortcut (a typed
    ' letter has already started the edit) the release is kept from it.
    If grdSegments.Focused AndAlso e.KeyCode >= Keys.A AndAlso e.KeyCode <= Keys.Z Then e.Handled = True
    Select Case e.KeyCode
      Case Keys.ControlKey, Keys.Menu, Keys.ShiftKey, Keys.Alt
        If picMap.Focused Then
          ' Same modifier mapping as on key down, so releasing Ctrl, Shift or Alt restores the
          ' cursor that the toggle buttons still imply.
          Dim c As Boolean = My.Computer.Keyboard.CtrlKeyDown Or btnScrollMode.Checked
          Dim s As Boolean = My.Computer.Keyboard.ShiftKeyDown Or btnMultiSelMode1.Checked Or btnMultiSelMode2.Checked
          Dim a As Boolean = My.Computer.Keyboard.AltKeyDown Or btnAltMode.Checked Or btnMultiSelMode2.Checked

          pMapSetCursor(c, s, a, MouseButtons)
        End If
      Case Keys.Z
        ' Ctrl+Shift+Z opens the undo window, only if it is not already visible.
        If e.Control And e.Shift Then
          pUndoManager()
        End If
      Case Keys.Zoom
        If pGetCurrentDesignTools().IsNewItem Then
        End If
    End Select
  End Sub

  Private Sub pUndoManager()
    If Not frmU.Visible Then frmU.Show(Me)
  End Sub

#End Region

#Region "Docks"
  Private WithEvents oDockPanel As DockPanel
  Private WithEvents oDockData As cDockContent
  Private WithEvents oDockDesigner As cDockContent
  Private WithEvents oDockLayers As cDockContent
  Private WithEvents oDockProperties As cDockContent
  Private WithEvents oDockConsole As cDockContent
  Private WithEvents oDockClipart As frmClipartPopup
  Private WithEvents oDockText As frmTextPopup
  Private WithEvents oDockJoinPoints As frmJoinPointsPopup
  Private WithEvents oDockAV As frmAudioViewer
  Private WithEvents oDockIV As frmImageViewer
  Private WithEvents oDockLS As frmLinkedSurveys
#End Region

  ' Maps the persist strings of a saved dock layout back to the dock windows.
  Private Function GetContentFromPersistString(PersistString As String) As IDockContent
    ' All eleven dock windows are checked in a fixed order, matching on the type's full name or
    ' the window's Name. The first match is returned, and Nothing is returned for a string that
    ' none of them matches.
    For Each oContent As DockContent In {oDockData, oDockDesigner, oDockLayers, oDockProperties, oDockConsole, oDockClipart, oDockText, oDockJoinPoints, oDockAV, oDockIV, oDockLS}
      If oContent.GetType.ToString = PersistString OrElse oContent.Name = PersistString Then Return oContent
    Next
    Return Nothing
  End Function

  ''' <summary>
  ''' Read by frmMain_Load to decide whether the toolbars start from their default layout; pFirstRun
  ''' sets it.
  ''' </summary>
  Private bFirstRun As Boolean
  Dim oCommandLine As cCommandLineParameters

  Private Sub frmMain_Load(sender As Object, e As EventArgs) Handles Me.Load
    pDockStateLoad()
    ' Toolbars get their defaults only when bFirstRun is already True at this point; otherwise
    ' their saved positions are read.
    pToolbarStateLoad(bFirstRun)

    pWorkspacesMenuAndToolbarUpdate()

    ' Only a single parameter opens a file. A key without a value is taken as the path itself,
    ' otherwise a "filename" value is used. Any other parameter count, or a single parameter that
    ' matches neither form, starts a new survey.
    If oCommandLine.Count = 1 Then
      If oCommandLine(0).Key <> "" Then
        If oCommandLine(0).Value = "" Then
          pSurveyLoad(oCommandLine(0).Key, False)
          Exit Sub
        End If
      End If

      Dim sFilename As String = oCommandLine.GetValue("filename", "")
      If sFilename <> "" Then
        pSurveyLoad(sFilename, False)
        Exit Sub
      End If

      pSurveyNew(Nothing)
    Else
      pSurveyNew(Nothing)
    End If
  End Sub

  Private Sub pToolbarStateLoad(Optional RestoreToDefault As Boolean = False)
    ' Layout is suspended on the form, the container, its five panels and every toolbar, so all
    ' bars are placed in one pass; the matching resumes follow the moves.
    Me.SuspendLayout()
    tsMain.SuspendLayout()
    tsMain.TopToolStripPanel.SuspendLayout()
    tsMain.LeftToolStripPanel.SuspendLayout()
    tsMain.RightToolStripPanel.SuspendLayout()
    tsMain.BottomToolStripPanel.SuspendLayout()
    tsMain.ContentPanel.SuspendLayout()
    tbMain.SuspendLayout()
    tbView.SuspendLayout()
    tbLayers.SuspendLayout()
    tbDesign.SuspendLayout()
    tbPens.SuspendLayout()
    tbWorkspaces.SuspendLayout()

    If RestoreToDefault Then
      Me.tbMain.Visible = True
      Me.tbView.Visible = True
      Me.tbLayers.Visible = True
      Me.tbDesign.Visible = True
      Me.tbPens.Visible = False
      Me.tbWorkspaces.Visible = True

      LoadToolbarPosition(tsMain, tbMain, "1,3,0")
      LoadToolbarPosition(tsMain, tbView, "1,3,26")
      LoadToolbarPosition(tsMain, tbLayers, "1,3,50")
      LoadToolbarPosition(tsMain, tbDesign, "1,3,75")
      LoadToolbarPosition(tsMain, tbPens, "1,3,100")
      LoadToolbarPosition(tsMain, tbWorkspaces, "1,590,0")
    Else
      ' CreateSubKey opens the key or creates it, so a missing profile still yields the GetValue
      ' defaults: the main, view, layer and tools bars are shown, and the pen and workspace bars
      ' are hidden.
      Using oRegistry As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Tordebex\cSurvey", Microsoft.Win32.RegistryKeyPermissionCheck.ReadSubTree)
        ' Values are stored as numbers and become Boolean on assignment, where 0 hides a bar.
        tbMain.Visible = oRegistry.GetValue("user.viewmainbar", 1)
        tbView.Visible = oRegistry.GetValue("user.viewviewbar", 1)
        tbLayers.Visible = oRegistry.GetValue("user.viewlayerbar", 1)
        tbDesign.Visible = oRegistry.GetValue("user.viewtoolsbar", 1)
        tbPens.Visible = oRegistry.GetValue("user.viewpensbar", 0)
        tbWorkspaces.Visible = oRegistry.GetValue("user.viewworkspacesbar", 0)
        bShowPenBar = oRegistry.GetValue("user.viewpenbar", 0)

        LoadToolbarPosition(tsMain, tbMain, oRegistry.GetValue("user.viewmainbar.position", ""))
        LoadToolbarPosition(tsMain, tbView, oRegistry.GetValue("user.viewviewbar.position", ""))
        LoadToolbarPosition(tsMain, tbLayers, oRegistry.GetValue("user.viewlayerbar.position", ""))
        LoadToolbarPosition(tsMain, tbDesign, oRegistry.GetValue("user.viewtoolsbar.position", ""))
        LoadToolbarPosition(tsMain, tbPens, oRegistry.GetValue("user.viewpensbar.position", ""))
        LoadToolbarPosition(tsMain, tbWorkspaces, oRegistry.GetValue("user.viewworkspacesbar.position", ""))

        oRegistry.Close()
      End Using
    End If
    tbMain.ResumeLayout()
    tbView.ResumeLayout()
    tbLayers.ResumeLayout()
    tbDesign.ResumeLayout()
    tbPens.ResumeLayout()
    tbWorkspaces.ResumeLayout()
    tsMain.ResumeLayout()
    tsMain.TopToolStripPanel.ResumeLayout()
    tsMain.LeftToolStripPanel.ResumeLayout()
    tsMain.RightToolStripPanel.ResumeLayout()
    tsMain.BottomToolStripPanel.ResumeLayout()
    tsMain.ContentPanel.ResumeLayout()
    Me.ResumeLayout()
  End Sub

  Private Sub pDockStateLoad(Optional RestoreToDefault As Boolean = False)
    If RestoreToDefault Then
      ' Marking every window Unknown sends each one through the default placement below.
      oDockData.DockState = DockState.Unknown
      oDockDesigner.DockState = DockState.Unknown
      oDockLayers.DockState = DockState.Unknown
      oDockProperties.DockState = DockState.Unknown
      oDockConsole.DockState = DockState.Unknown
      oDockClipart.DockState = DockState.Unknown
      oDockText.DockState = DockState.Unknown
      oDockJoinPoints.DockState = DockState.Unknown
      oDockAV.DockState = DockState.Unknown
      oDockIV.DockState = DockState.Unknown
      oDockLS.DockState = DockState.Unknown
    Else
      Using oRegistry As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Tordebex\cSurvey", Microsoft.Win32.RegistryKeyPermissionCheck.ReadSubTree)
        ' The saved layout is the byte value written as "user.dockstate"; a missing or empty value
        ' leaves every window Unknown, so all of them get the defaults.
        Dim buf() As Byte = oRegistry.GetValue("user.dockstate", Nothing)
        If Not IsNothing(buf) AndAlso buf.Length <> 0 Then
          Using oMemoryStream As New MemoryStream(buf)
            ' Every window is detached before LoadFromXml so that the layout is rebuilt only from
            ' the saved XML, with each persist string resolved through
            ' GetContentFromPersistString.
            oDockData.DockPanel = Nothing
            oDockDesigner.DockPanel = Nothing
            oDockLayers.DockPanel = Nothing
            oDockProperties.DockPanel = Nothing
            oDockConsole.DockPanel = Nothing
            oDockClipart.DockPanel = Nothing
            oDockText.DockPanel = Nothing
            oDockJoinPoints.DockPanel = Nothing
            oDockAV.DockPanel = Nothing
            oDockIV.DockPanel = Nothing
            oDockLS.DockPanel = Nothing

            oMemoryStream.Position = 0
            oDockPanel.LoadFromXml(oMemoryStream, New DeserializeDockContent(AddressOf GetContentFromPersistString))
          End Using
        End If
      End Using
    End If
    ' Any window still Unknown here, whether after a reset or because the saved layout did not
    ' place it, gets its default place: data and designer as documents, layers and properties
    ' docked right.
    If oDockData.DockState = DockState.Unknown Then
      oDockData.DockPanel = oDockPanel
      oDockData.Show(oDockPanel, DockState.Document)
    End If
    If oDockDesigner.DockState = DockState.Unknown Then
      oDockDesigner.DockPanel = oDockPanel
      oDockDesigner.Show(oDockPanel, DockState.Document)
    End If
    If oDockLayers.DockState = DockState.Unknown Then
      oDockLayers.DockPanel = oDockPanel
      oDockLayers.Show(oDockPanel, DockState.DockRight)
    End If
    If oDockProperties.DockState = DockState.Unknown Then
      oDockProperties.DockPanel = oDockPanel
      oDockProperties.Show(oDockPanel, DockState.DockRight)
    End If
    If oDockConsole.DockState = DockState.Unknown Then
      ' The console is attached to the panel but not shown.
      oDockConsole.DockPanel = oDockPanel
    End If
    If oDockClipart.DockState = DockState.Unknown Then
      ' The popups are shown floating and hidden at once, so they already have a floating place
      ' when they are opened later.
      oDockClipart.DockPanel = oDockPanel
      oDockClipart.Show(oDockPanel, DockState.Float)
      oDockClipart.Hide()
    End If
    If oDockText.DockState = DockState.Unknown Then
      oDockText.DockPanel = oDockPanel
      oDockText.Show(oDockPanel, DockState.Float)
      oDockText.Hide()
    End If
    If oDockJoinPoints.DockState = DockState.Unknown Then
      oDockJoinPoints.DockPanel = oDockPanel
      oDockJoinPoints.Show(oDockPanel, DockState.Float)
      oDockJoinPoints.Hide()
    End If
    If oDockAV.DockState = DockState.Unknown Then
      ' The viewers and the linked-survey list get a right-docked place but stay hidden until
      ' opened.
      oDockAV.DockPanel = oDockPanel
      oDockAV.Show(oDockPanel, DockState.DockRight)
      oDockAV.Hide()
    End If
    If oDockIV.DockState = DockState.Unknown Then
      oDockIV.DockPanel = oDockPanel
      oDockIV.Show(oDockPanel, DockState.DockRight)
      oDockIV.Hide()
    End If
    If oDockLS.DockState = DockState.Unknown Then
      oDockLS.DockPanel = oDockPanel
      oDockLS.Show(oDockPanel, DockState.DockRight)
      oDockLS.Hide()
    End If
  End Sub

  Private Sub mnuViewWorkspacesRestore_Click(sender As Object, e As EventArgs) Handles mnuViewWorkspacesRestore.Click
    ' Docks are reset before the toolbars, and the workspace menu and toolbar are refreshed after
    ' both.
    pDockStateLoad(True)
    pToolbarStateLoad(True)
    pWorkspacesMenuAndToolbarUpdate()
  End Sub

  ' The progress bar takes a fifth of the status bar; the text springs into the rest.
  Private Sub sbMain_Resize(sender As Object, e As EventArgs) Handles sbMain.Resize
    ' Integer division: a 1000-pixel bar gives 200 pixels; a 200-pixel bar gives 40, which is
    ' raised to the 50-pixel minimum.
    pnlStatusProgress.Width = Math.Max(50, sbMain.Width \ 5)
  End Sub

  Private Sub pJumplistCreate()
    Try
      Dim oJumplist As JumpList = JumpList.CreateJumpList
      oJumplist.KnownCategoryToDisplay = JumpListKnownCategoryType.Neither

      For Each s As String In pSurveyRecentsLoad()
        ' Each recent file becomes a task that runs the entry assembly, starting in that
        ' assembly's folder.
        Dim oLink As New JumpListLink(System.Reflection.Assembly.GetEntryAssembly.Location, Path.GetFileName(s))
        oLink.WorkingDirectory = Path.GetDirectoryName(oLink.Path)
        ' The path is quoted so that a path with spaces arrives as one argument, which
        ' frmMain_Load then treats as a path.
        oLink.Arguments = """" & s & """"
        oJumplist.AddUserTasks(New JumpListTask() {oLink})
      Next

      oJumplist.AddUserTasks(New JumpListSeparator())

      oJumplist.AddUserTasks(New JumpListTask() {New JumpListLink("http://www.caveapp.example", "www.caveapp.example")})

      oJumplist.Refresh()
    Catch ex As Exception
      pLogAdd(ex)
    End Try
  End Sub

  Private Sub pFirstRun()
    Using oRegistry As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Tordebex\cSurvey", Microsoft.Win32.RegistryKeyPermissionCheck.ReadWriteSubTree)
      ' A key with no values counts as a first run. The test must come before the machine ID is
      ' written below, because writing it would make the count nonzero on every later start.
      bFirstRun = (oRegistry.ValueCount = 0)
      If bFirstRun Then pAutoSettings()

      Dim sMachineID As String = oRegistry.GetValue("debug.machineid", "")
      ' A machine ID is created only once, then stored and reused on later starts;
      ' modMain.sMachineID receives it either way.
      If sMachineID = "" Then
        sMachineID = Guid.NewGuid().ToString()
        oRegistry.SetValue("debug.machineid", sMachineID)
      End If
      cSurveyPC.modMain.sMachineID = sMachineID

      oRegistry.Close()
    End Using
  End Sub

End Class
End Namespace
