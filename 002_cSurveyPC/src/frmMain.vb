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


#End Region
#Region "Private variables"
    ''' <summary>
    ''' WithEvents lets Handles clauses follow whichever survey is assigned; assigning a new one
    ''' detaches handlers from the previous one.
    ''' </summary>
    Private WithEvents oSurvey As cSurvey.cSurvey
    Private WithEvents oTools As cSurvey.Helper.Editor.cEditTools
    ''' <summary>
    ''' Plan, profile and 3D share one type, so separate fields let each bind its own handlers.
    ''' </summary>
    Private WithEvents oPlanTools As cSurvey.Helper.Editor.cEditDesignTools
    Private WithEvents oProfileTools As cSurvey.Helper.Editor.cEditDesignTools
    Private WithEvents o3DTools As cSurvey.Helper.Editor.cEditDesignTools
    Private WithEvents oVSB As VScrollBar
    Private WithEvents oHSB As HScrollBar
    Private WithEvents frmU As frmUndoManager
    Private WithEvents frmD As frmDisto
    Private WithEvents frmF As frmFind
    Private WithEvents frmV As frmPreview
    Private WithEvents frmS As frmScriptEditor
    Private WithEvents frmThP As frmTherionPad
    Private WithEvents frmProg As frmProgress
    Private WithEvents frmMFT As frmMainFloatingToolbar
#End Region

#Region "Start"
    Private oCurrentOptions As New cSurvey.Design.cOptionsDesign
    Private oDefaultOptions As New cSurvey.Design.cOptionsDesign
    Private sPaintZoom As Single
    Private oPaintTranslation As PointF
    Private oFrozenDesktop As Image
    Private sPointPrecision As Single = 1
    Private sGridSnap As Single
    Private iDesignQuality As DesignQualityLevelEnum = DesignQualityLevelEnum.HighQuality
    Private bPicMapPreventChangeFocus As Boolean
    Private txtLog As New TextBox With {.Multiline = True, .ReadOnly = True, .ScrollBars = ScrollBars.Both, .WordWrap = False}

    Public Sub New(CommandLine As cCommandLineParameters)
        InitializeComponent()
        oCommandLine = CommandLine
        pFirstRun()
        sZoomDefault = 10
        sZoomRatio = 1
        sPaintZoom = sZoomDefault
        sTemplatesPath = IO.Path.Combine(Application.UserAppDataPath, "templates")
        oMousePointer = New cMousePointer(Me)

        oVSB = New VScrollBar With {.Dock = DockStyle.Right}
        oHSB = New HScrollBar With {.Dock = DockStyle.Bottom}
        picMap.Controls.AddRange({oVSB, oHSB})
        oHolos = New cHolosViewer With {.Dock = DockStyle.Fill, .Visible = False}
        Dim pnlDesigner As New Panel
        pnlDesigner.Controls.AddRange({picMap, oHolos})

        oDockPanel = New WeifenLuo.WinFormsUI.Docking.DockPanel With {.Dock = DockStyle.Fill, .Theme = New WeifenLuo.WinFormsUI.Docking.PlainTheme, .DocumentStyle = WeifenLuo.WinFormsUI.Docking.DocumentStyle.DockingWindow}
        tsMain.ContentPanel.Controls.Add(oDockPanel)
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
        frmU = New frmUndoManager
        frmMFT = New frmMainFloatingToolbar
        pTemplatesEnumerate()
    End Sub

    ' The dock and toolbar layout is stored as pWorkspaceApply stores a workspace, so the next start restores it.
    Private Sub frmMain_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Dim oDocument As New Xml.XmlDocument
        oDocument.AppendChild(oDocument.CreateElement("workspace"))
        frmManagekWorkspaces_OnGetWorkspaceState(Me, New frmManageWorkspaces.cManageWorkspacesStateEventArgs(oDocument))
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
    Private Function pGetCurrentTools() As cSurvey.Helper.Editor.cEditTools
        Return oTools
    End Function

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
        oSurvey = Survey
        sFilename = Filename
        oTools = New cSurvey.Helper.Editor.cEditTools(oSurvey)
        oPlanTools = New cSurvey.Helper.Editor.cEditDesignTools(oSurvey, oSurvey.Plan)
        oProfileTools = New cSurvey.Helper.Editor.cEditDesignTools(oSurvey, oSurvey.Profile)
        o3DTools = New cSurvey.Helper.Editor.cEditDesignTools(oSurvey, oSurvey.ThreeDModel)
        oHolos.Survey = oSurvey
        oGalleryIndex = Nothing
        pObjectPropertyInitialize()
        pSurveyFillCaveList(False)
        pSurveyFillSessionList(False)
        pDesignSet(oSurvey.Plan)
        pSurveyCalculate(True)
        pZoomReset()
        pSurveyCaption()
    End Sub

    ' Only ever called with Nothing: starts an empty survey.
    Private Sub pSurveyNew(Template As String)
        pSurveySet(New cSurvey.cSurvey With {.Name = "New survey"}, "")
    End Sub

    Private Sub pSurveyLoad(Filename As String, Append As Boolean)
        Try
            pSurveySet(cSurvey.cSurvey.Load(Filename), Filename)
            pSurveyRecentsAdd(Filename)
        Catch ex As Exception
            pLogAdd(ex)
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
            If oSurvey Is Nothing Then pSurveyNew(Nothing)
        End Try
    End Sub

    Private Sub pSurveySave(Filename As String, Overwrite As Boolean, Options As cSurvey.cSurvey.SaveOptionsEnum)
        Try
            If Not Overwrite AndAlso IO.File.Exists(Filename) Then Exit Sub
            IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(Filename))
            oSurvey.Save(Filename, Options)
            If (Options And cSurvey.cSurvey.SaveOptionsEnum.KeepCurrentFilename) = 0 Then
                sFilename = Filename
                pSurveyRecentsAdd(Filename)
                pSurveyCaption()
            End If
            If (Options And cSurvey.cSurvey.SaveOptionsEnum.ShowResultPanel) <> 0 Then pStatusSet("Saved " & Filename)
        Catch ex As Exception
            pLogAdd(ex)
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        End Try
    End Sub

    ' The recent surveys, newest first, as the registry keeps them (one path a line).
    Private Function pSurveyRecentsLoad() As List(Of String)
        Using oRegistry As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Tordebex\cSurvey")
            Return CStr(oRegistry.GetValue("user.recents", "")).Split({vbLf}, StringSplitOptions.RemoveEmptyEntries).ToList
        End Using
    End Function

    Private Sub pSurveyRecentsAdd(Filename As String)
        Dim oRecents As List(Of String) = pSurveyRecentsLoad()
        oRecents.Remove(Filename)
        oRecents.Insert(0, Filename)
        Using oRegistry As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Tordebex\cSurvey")
            oRegistry.SetValue("user.recents", String.Join(vbLf, oRecents.Take(10)))
        End Using
        pJumplistCreate()
    End Sub

    Private Sub pSurveyCalculate(Refresh As Boolean)
        oSurvey.Calculate()
        oSurvey.Plan.Plot.Redraw(oCurrentOptions)
        oSurvey.Profile.Plot.Redraw(oCurrentOptions)
        If Refresh Then
            pSurveySegmentsRefresh(False)
            pSurveyTrigpointsRefresh(False)
        End If
        pSurveyRedraw()
    End Sub

    Private Sub pStatusSet(Text As String)
        pnlStatusText.Text = Text
    End Sub

    Private Sub pLogAdd(Ex As Exception)
        pLogAdd(Ex.ToString)
    End Sub

    Private Sub pLogAdd(Text As String)
        txtLog.AppendText(Date.Now.ToString("T") & " " & Text & vbCrLf)
    End Sub

    Private Sub pSurveyProgress(Key As String, Action As cSurvey.cSurvey.OnProgressEventArgs.ProgressActionEnum, Progress As Double, Text As String, Options As cSurvey.cSurvey.OnProgressEventArgs.ProgressOptionsEnum)
        Select Case Action
            Case cSurvey.cSurvey.OnProgressEventArgs.ProgressActionEnum.Begin
                pnlStatusProgress.Visible = True
                pnlStatusProgress.Value = 0
            Case cSurvey.cSurvey.OnProgressEventArgs.ProgressActionEnum.Progress
                pnlStatusProgress.Value = Math.Max(0, Math.Min(100, CInt(Progress * 100)))
            Case cSurvey.cSurvey.OnProgressEventArgs.ProgressActionEnum.End
                pnlStatusProgress.Visible = False
        End Select
        pStatusSet(Text)
        Application.DoEvents()
    End Sub
#End Region

#Region "Map"
    ' Shows Design in the designer dock: the map for plan and profile, the 3D view for the 3D model.
    Private Sub pDesignSet(Design As cSurvey.Design.cDesign)
        oCurrentDesign = Design
        Dim b3D As Boolean = Design.Type = cSurvey.Design.cIDesign.cDesignTypeEnum.ThreeDModel
        oHolos.Visible = b3D
        picMap.Visible = Not b3D
        frmU.Undo = pGetCurrentDesignTools.Undo
        pSurveyLoadTreeLayers()
        pObjectPropertyLoad()
        pMapInvalidate()
    End Sub

    Private Sub pMapInvalidate()
        If oCurrentDesign IsNot Nothing AndAlso oCurrentDesign.Type = cSurvey.Design.cIDesign.cDesignTypeEnum.ThreeDModel Then
            oHolos.Invalidate()
        Else
            picMap.Invalidate()
        End If
    End Sub

    Private Sub pSurveyRedraw()
        oCurrentDesign.Plot.Redraw(oCurrentOptions)
        pMapScrollBarsRefresh()
        pMapInvalidate()
    End Sub

    Private Sub pSurvey3DRedraw(Type As cHolosViewer.InvalidateType)
        oHolos.Invalidate(Type)
    End Sub

    ' Zoom is in pixels a metre; the map paints at (design + translation) * zoom.
    Private Sub pMapZoom(Zoom As Single)
        sPaintZoom = Zoom * sZoomRatio
        pMapScrollBarsRefresh()
        pMapInvalidate()
    End Sub

    ' The scroll bars span the design's bounds with half a window to spare on each side.
    Private Sub pMapScrollBarsRefresh()
        If oCurrentDesign Is Nothing Then Exit Sub
        Dim oBounds As RectangleF = oCurrentDesign.GetBounds(oCurrentOptions)
        Dim sHalfWidth As Single = picMap.Width / sPaintZoom / 2
        Dim sHalfHeight As Single = picMap.Height / sPaintZoom / 2
        oHSB.Minimum = CInt(Math.Floor(oBounds.Left - sHalfWidth))
        oHSB.Maximum = CInt(Math.Ceiling(oBounds.Right + sHalfWidth))
        oVSB.Minimum = CInt(Math.Floor(oBounds.Top - sHalfHeight))
        oVSB.Maximum = CInt(Math.Ceiling(oBounds.Bottom + sHalfHeight))
        oHSB.Value = Math.Max(oHSB.Minimum, Math.Min(oHSB.Maximum, CInt(-oPaintTranslation.X)))
        oVSB.Value = Math.Max(oVSB.Minimum, Math.Min(oVSB.Maximum, CInt(-oPaintTranslation.Y)))
    End Sub

    Private Sub oScrollBar_Scroll(sender As Object, e As ScrollEventArgs) Handles oHSB.Scroll, oVSB.Scroll
        oPaintTranslation = New PointF(-oHSB.Value, -oVSB.Value)
        pMapInvalidate()
    End Sub

    ' Draws the current design as the map shows it (Frozen: without the selection).
    Private Sub pSurveyDraw(Graphics As Graphics, Frozen As Boolean)
        Graphics.Clear(Color.White)
        Graphics.SmoothingMode = If(iDesignQuality = DesignQualityLevelEnum.Base, Drawing2D.SmoothingMode.None, Drawing2D.SmoothingMode.AntiAlias)
        Graphics.ScaleTransform(sPaintZoom, sPaintZoom)
        Graphics.TranslateTransform(oPaintTranslation.X, oPaintTranslation.Y)
        With pGetCurrentDesignTools()
            oCurrentDesign.Paint(Graphics, oCurrentOptions, .CurrentCave, .CurrentBranch, If(Frozen, Nothing, .CurrentItem), If(Frozen, Nothing, .CurrentItemPoint), AddressOf .Filter.IsVisible, .FilterWhiteBoard)
        End With
    End Sub

    Private Sub picMap_Paint(sender As Object, e As PaintEventArgs) Handles picMap.Paint
        If oCurrentDesign Is Nothing Then Exit Sub
        If oFrozenDesktop IsNot Nothing Then
            e.Graphics.DrawImage(oFrozenDesktop, 0, 0)
        Else
            pSurveyDraw(e.Graphics, False)
        End If
    End Sub

    Private Sub pMapSetCursor(Ctrl As Boolean, Shift As Boolean, Alt As Boolean, Buttons As MouseButtons)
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
        If Refresh Then pMapInvalidate()
    End Sub

    Private Sub pItemZOrder(Move As Action(Of cSurvey.Design.cLayerItems, cSurvey.Design.cItem))
        Dim oDesignTools As cSurvey.Helper.Editor.cEditDesignTools = pGetCurrentDesignTools()
        If oDesignTools.CurrentItem Is Nothing OrElse oDesignTools.CurrentItem.Layer Is Nothing Then Exit Sub
        Move(oDesignTools.CurrentItem.Layer.Items, oDesignTools.CurrentItem)
        oDesignTools.TakeUndoSnapshot()
        pMapInvalidate()
    End Sub

    Private Sub pItemBringAhead()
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
    Private Sub pSurveySegmentsRefresh(Flag As Boolean)
    End Sub

    Private Sub pSurveyTrigpointsRefresh(Flag As Boolean)
    End Sub

    Private Sub pSurveyFillSessionList(Flag As Boolean)
    End Sub

    Private Sub pSurveyFillCaveList(Flag As Boolean)
    End Sub

    Private Sub pSurveyLoadTreeLayers(Optional Layer As cSurvey.Design.cLayer = Nothing, Optional Item As cSurvey.Design.cItem = Nothing)
    End Sub

    Private Sub pSurveyLayerSelectAllInCurrentLayer()
    End Sub

    Private Sub pSegmentSave(Segment As cSurvey.cSegment)
    End Sub

    Private Sub pSegmentLoad(Segment As cSurvey.cSegment)
    End Sub

    Private Sub pSegmentSelect(Segment As cSurvey.cSegment, Flag1 As Boolean, Flag2 As Boolean)
    End Sub

    Private Sub pSegmentDelete()
    End Sub

    Private Sub pSegmentsShow(Show As Boolean)
    End Sub

    Private Sub pTrigpointsShow(Show As Boolean)
    End Sub

    Private Sub pTrigPointSave(Trigpoint As cSurvey.cTrigPoint)
    End Sub

    Private Sub pTrigpointLoad(Trigpoint As cSurvey.cTrigPoint)
    End Sub
#End Region

#Region "Object properties"
    Private Sub pObjectPropertyLoad()
    End Sub

    Private Sub pObjectPropertyDelayedLoad()
    End Sub

    Private Sub pObjectPropShow(Show As Boolean)
    End Sub

    Private Sub pPropertyItemBounds(Optional Flag As Boolean = False)
    End Sub

    Private Sub pPropertyItemPointBounds()
    End Sub

    Private Sub pPropertyItemSegment()
    End Sub

    Private Sub pFloatingToolbarHide()
    End Sub

    Private Sub pMapInfoMenu(Location As Point, InfoItem As ToolStripMenuItem)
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
            If CurrentSequenceOnly AndAlso Not oList.Contains(oDesignTools.CurrentItemPoint) Then Continue For
            If LineType = cSurvey.Design.Items.cIItemLine.LineTypeEnum.Beziers AndAlso (Force OrElse (oList.Count - 1) Mod 3 <> 0) Then
                Dim oBezier As New List(Of cSurvey.Design.cPoint) From {oList(0)}
                For j As Integer = 1 To oList.Count - 1
                    Dim oA As PointF = oList(j - 1).Point
                    Dim oB As PointF = oList(j).Point
                    oBezier.Add(New cSurvey.Design.cPoint(oA.X + (oB.X - oA.X) / 3, oA.Y + (oB.Y - oA.Y) / 3))
                    oBezier.Add(New cSurvey.Design.cPoint(oA.X + (oB.X - oA.X) * 2 / 3, oA.Y + (oB.Y - oA.Y) * 2 / 3))
                    oBezier.Add(oList(j))
                Next
                oLists(i) = oBezier
            End If
        Next
        oPoints.SetSequences(oLists)
        oLine.LineType = LineType
    End Sub

    ' The sequences of the current item with the one holding the selected point; Nothing when no point is selected.
    Private Function pSequencesGet(ByRef Index As Integer) As List(Of List(Of cSurvey.Design.cPoint))
        Dim oDesignTools As cSurvey.Helper.Editor.cEditDesignTools = pGetCurrentDesignTools()
        If oDesignTools.CurrentItem Is Nothing OrElse oDesignTools.CurrentItemPoint Is Nothing Then Return Nothing
        Dim oLists As List(Of List(Of cSurvey.Design.cPoint)) = oDesignTools.CurrentItem.Points.SplitSequences()
        Index = oLists.FindIndex(Function(oList) oList.Contains(oDesignTools.CurrentItemPoint))
        If Index < 0 Then Return Nothing
        Return oLists
    End Function

    Private Sub pSequencesSet(Lists As List(Of List(Of cSurvey.Design.cPoint)))
        Dim oDesignTools As cSurvey.Helper.Editor.cEditDesignTools = pGetCurrentDesignTools()
        oDesignTools.CurrentItem.Points.SetSequences(Lists)
        oDesignTools.TakeUndoSnapshot()
        pMapInvalidate()
    End Sub

    ' A point that starts its sequence joins it to the previous one; any other point joins the next one to it.
    Private Sub pSequenceCombine()
        Dim iIndex As Integer
        Dim oLists As List(Of List(Of cSurvey.Design.cPoint)) = pSequencesGet(iIndex)
        If oLists Is Nothing Then Exit Sub
        If oLists(iIndex)(0) Is pGetCurrentDesignTools().CurrentItemPoint Then iIndex -= 1
        If iIndex < 0 OrElse iIndex + 1 >= oLists.Count Then Exit Sub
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
        oList(0).Pen = oPen
        pSequencesSet(oLists)
    End Sub

    ' Only Nothing is passed: the dialog has one page.
    Private Sub pSurveyProperty(Arg As Object)
        Using oForm As New frmSurveyProperty(oSurvey)
            If oForm.ShowDialog(Me) = DialogResult.OK Then
                pSurveyCaption()
                pSurveyCalculate(True)
            End If
        End Using
    End Sub

    ' The 3D view of the survey in a window of its own.
    Private Sub pSurveyViewer()
        Dim oForm As New cForm With {.Text = oSurvey.Name, .ClientSize = New Size(640, 480)}
        oForm.Controls.Add(New cHolosViewer With {.Dock = DockStyle.Fill, .Survey = oSurvey})
        oForm.Show(Me)
    End Sub

    Private Sub pSurveyPrint()
        Using oForm As New frmPreview(oSurvey, oCurrentDesign, oCurrentOptions)
            oForm.ShowDialog(Me)
        End Using
    End Sub

    ' Drops the items that need points and have none (as an unfinished drawing leaves them), and
    ' the sessions and caves that no shot uses.
    Private Sub pSurveyCleanUp()
        oMousePointer.Push(Cursors.WaitCursor)
        Dim iCount As Integer
        For Each oDesign As cSurvey.Design.cDesign In {oSurvey.Plan, oSurvey.Profile}
            For Each oItem As cSurvey.Design.cItem In oDesign.GetAllItems
                If oItem.Points.Count = 0 AndAlso oItem.Layer IsNot Nothing AndAlso oItem.Layer.Items.Contains(oItem) AndAlso Not {cSurvey.Design.Items.cIItem.cItemTypeEnum.Group, cSurvey.Design.Items.cIItem.cItemTypeEnum.None, cSurvey.Design.Items.cIItem.cItemTypeEnum.Sketch, cSurvey.Design.Items.cIItem.cItemTypeEnum.CrossSectionMarker, cSurvey.Design.Items.cIItem.cItemTypeEnum.Trigpoint, cSurvey.Design.Items.cIItem.cItemTypeEnum.Segment}.Contains(oItem.Type) Then
                    oItem.Layer.Items.Remove(oItem)
                    iCount += 1
                End If
            Next
        Next
        For Each oSession As cSurvey.cSession In oSurvey.Properties.Sessions.ToList
            If Not oSurvey.Segments.Any(Function(oSegment) oSegment.Session Is oSession) Then
                oSurvey.Properties.Sessions.Remove(oSession)
                iCount += 1
            End If
        Next
        For Each oCave As cSurvey.cCaveInfo In oSurvey.Properties.CaveInfos.ToList
            If Not oSurvey.Segments.Any(Function(oSegment) oSegment.Cave = oCave.Name) Then
                oSurvey.Properties.CaveInfos.Remove(oCave)
                iCount += 1
            End If
        Next
        pGetCurrentDesignTools().Reset()
        pGetCurrentDesignTools().TakeUndoSnapshot()
        pSurveyFillSessionList(False)
        pSurveyFillCaveList(False)
        pSurveyLoadTreeLayers()
        pMapInvalidate()
        pStatusSet("Clean up: " & iCount & " removed")
        oMousePointer.Pop()
    End Sub

    ' Writes the shots as a Therion survey (survey.th) and a thconfig that runs Command on it in a
    ' new temporary folder, then runs the Therion program named by the global setting
    ' therion.path (or the THERION environment variable). Output gets its log (or its console output).
    Private Function pSurveyExportToTherion(Command As String, ByRef Output As String) As Boolean
        Try
            Dim sTherion As String = oSurvey.GetGlobalSetting("therion.path", Environment.GetEnvironmentVariable("THERION"))
            If String.IsNullOrEmpty(sTherion) Then
                Output = "No Therion program set (setting therion.path or THERION)."
                Return False
            End If
            Dim sFolder As String = IO.Path.Combine(IO.Path.GetTempPath, IO.Path.GetRandomFileName)
            IO.Directory.CreateDirectory(sFolder)
            Dim oTh As New Text.StringBuilder
            oTh.AppendLine("encoding utf-8")
            oTh.AppendLine("survey survey -title " & Chr(34) & oSurvey.Name.Replace(Chr(34), "'") & Chr(34))
            oTh.AppendLine("  centreline")
            oTh.AppendLine("    data normal from to length compass clino")
            For Each oSegment As cSurvey.cSegment In oSurvey.Segments
                If oSegment.From <> "" AndAlso (oSegment.To <> "" OrElse oSegment.Splay) Then
                    oTh.AppendLine("    extend " & If(oSegment.Direction = cSurvey.cSurvey.DirectionEnum.Left, "left", "right"))
                    oTh.AppendLine(String.Join(" ", {"   ", pTherionName(oSegment.From), If(oSegment.To = "", "-", pTherionName(oSegment.To)),
                        oSegment.Distance.ToString(Globalization.CultureInfo.InvariantCulture), oSegment.Bearing.ToString(Globalization.CultureInfo.InvariantCulture), oSegment.Inclination.ToString(Globalization.CultureInfo.InvariantCulture)}))
                End If
            Next
            oTh.AppendLine("  endcentreline")
            oTh.AppendLine("endsurvey")
            IO.File.WriteAllText(IO.Path.Combine(sFolder, "survey.th"), oTh.ToString)
            IO.File.WriteAllText(IO.Path.Combine(sFolder, "thconfig"), "source survey.th" & vbLf & Command & vbLf)

            Dim oInfo As New ProcessStartInfo(sTherion, "thconfig") With {.WorkingDirectory = sFolder, .UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True, .CreateNoWindow = True}
            Using oProcess As Process = Process.Start(oInfo)
                Dim sOut As String = oProcess.StandardOutput.ReadToEnd & oProcess.StandardError.ReadToEnd
                oProcess.WaitForExit()
                Dim sLog As String = IO.Path.Combine(sFolder, "therion.log")
                Output = If(IO.File.Exists(sLog), IO.File.ReadAllText(sLog), sOut)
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
        Return Name.Replace(" ", "_")
    End Function

    ' Shots of ours (plain text is the extra format the grid takes).
    Private Function pClipboardCheckDataFormat() As Boolean
        Return Clipboard.ContainsData(GetType(cSurvey.cSegment).FullName)
    End Function

    Private Function pClipboardCheckDesignExtraFormats() As Boolean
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
