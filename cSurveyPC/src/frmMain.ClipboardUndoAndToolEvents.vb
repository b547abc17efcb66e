' Runs the main window's editing commands for the map and the shot grid: item transforms,
' clipboard cut, copy, paste and delete, undo, toolbar visibility, and the events raised by the
' plan and profile design tools. Most design edits follow one order: fetch the active design
' tools, change the current item, take an undo snapshot, reload the property panel where needed,
' then repaint the map. Clipboard commands pick their target by focus, acting on grid shots when
' grdSegments has it and on design items when picMap has it. A desktop bitmap frozen when an item
' edit starts is disposed when that item ends. The undo buttons always follow the history that
' pGetCurrentUndo picks.
Imports System.Math
Imports System.Drawing.Printing
Imports System.Drawing.Imaging
Imports cSurveyPC.cSurvey
Imports cSurveyPC.cSurvey.Design
Imports cSurveyPC.cSurvey.Design.Items
Imports cSurveyPC.cSurvey.File
Imports cSurveyPC.cSurvey.Helper
Imports BrightIdeasSoftware

Namespace cSurveyPC
Partial Public Class frmMain
    Inherits cForm

#Region "Item Operations"
    ''' <summary>
    ''' Closes the point sequence that holds the current item point, so both an item and a point
    ''' must be current; the snapshot is taken after the change, as in the other edits here.
    ''' </summary>
    Private Sub pSequenceClose()
        Dim oDesignTools As Editor.cEditDesignTools = pGetCurrentDesignTools()

        Dim oItem As Design.cItem = oDesignTools.CurrentItem
        Dim oItemPoint As Design.cPoint = oDesignTools.CurrentItemPoint

        'Close the sequence
        oItem.Points.CloseSequence(oItemPoint)

        oDesignTools.TakeUndoSnapshot()
        pMapInvalidate()
    End Sub
    Private Sub mnuDesignItemPointCloseSegment_Click(sender As Object, e As EventArgs) Handles mnuDesignItemPointCloseSegment.Click
        pSequenceClose()
    End Sub
    ''' <summary>
    ''' Closes every sequence of the current item at once, while pSequenceClose works from one
    ''' selected point.
    ''' </summary>
    Private Sub mnuDesignItemGenericCloseAllSequences_Click(sender As Object, e As EventArgs) Handles mnuDesignItemGenericCloseAllSequences.Click
        Dim oDesignTools As Editor.cEditDesignTools = pGetCurrentDesignTools()

        oDesignTools.CurrentItem.Points.CloseSequences()

        oDesignTools.TakeUndoSnapshot()
        pMapInvalidate()
    End Sub
    ''' <summary>
    ''' Merges all sequences of the current item; unlike the close commands, this also reloads the
    ''' property panel after the change.
    ''' </summary>
    Private Sub mnuDesignItemGenericCombineAllSequences_Click(sender As Object, e As EventArgs) Handles mnuDesignItemGenericCombineAllSequences.Click
        Dim oDesignTools As Editor.cEditDesignTools = pGetCurrentDesignTools()

        oDesignTools.CurrentItem.Points.CombineSequences()

        oDesignTools.TakeUndoSnapshot()
        pObjectPropertyLoad()
        pMapInvalidate()
    End Sub
    ''' <summary>
    ''' Opens the image editor on the current item, which must implement cIItemImage; the snapshot
    ''' and refresh run only when the dialog returns OK, so a cancelled dialog adds no undo step.
    ''' </summary>
    Private Sub cmdPropImageBrowse_Click(sender As Object, e As EventArgs) Handles cmdPropImageBrowse.Click
        Dim oDesignTools As Editor.cEditDesignTools = pGetCurrentDesignTools()
        Dim oItem As Items.cIItemImage = oDesignTools.CurrentItem

        Using oForm As New frmImageEdit(oSurvey, oItem)
            If oForm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                oDesignTools.TakeUndoSnapshot()
                pObjectPropertyLoad()
                pMapInvalidate()
            End If
        End Using
        oDesignTools = Nothing
    End Sub
    Private Sub cboPropImageResizeMode_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboPropImageResizeMode.SelectedIndexChanged
        ' While bDisabledObjectPropertyEvent is set the handler returns at once, so control
        ' changes made while the flag is on neither touch the item nor add undo steps; the other
        ' property handlers here use the same guard.
        If bDisabledObjectPropertyEvent Then Exit Sub

        Dim oDesignTools As Editor.cEditDesignTools = pGetCurrentDesignTools()
        Dim oItem As Items.cIItemImage = oDesignTools.CurrentItem
        ' The combo's selected index is stored directly as the resize mode, so the order of the
        ' combo entries must match the mode values.
        oItem.ImageResizeMode = cboPropImageResizeMode.SelectedIndex

        oDesignTools.TakeUndoSnapshot()
        pObjectPropertyLoad()
        pMapInvalidate()
    End Sub
    Private Sub cboPropCrossSectionMarkerArrowSize_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboPropCrossSectionMarkerArrowSize.SelectedIndexChanged
        If bDisabledObjectPropertyEvent Then Exit Sub

        Dim oDesignTools As Editor.cEditDesignTools = pGetCurrentDesignTools()
        Dim oItem As Items.cItemMarker = oDesignTools.CurrentItem
        ' As with the resize mode, the selected index is stored as the arrow size value.
        oItem.ArrowSize = cboPropCrossSectionMarkerArrowSize.SelectedIndex

        oDesignTools.TakeUndoSnapshot()
        pMapInvalidate()
    End Sub
    Private Sub chkPropCrossSectionMarkerArrowSizeEnabled_CheckedChanged(sender As Object, e As EventArgs) Handles chkPropCrossSectionMarkerArrowSizeEnabled.CheckedChanged
        ' The size controls are enabled or disabled before the guard, so they follow the checkbox
        ' even while the panel is being filled.
        cboPropCrossSectionMarkerArrowSize.Enabled = chkPropCrossSectionMarkerArrowSizeEnabled.Checked
        lblPropCrossSectionMarkerArrowSize.Enabled = chkPropCrossSectionMarkerArrowSizeEnabled.Checked
        If bDisabledObjectPropertyEvent Then Exit Sub

        Dim oDesignTools As Editor.cEditDesignTools = pGetCurrentDesignTools()
        Dim oItem As Items.cItemMarker = oDesignTools.CurrentItem
        oItem.ArrowSizeEnabled = chkPropCrossSectionMarkerArrowSizeEnabled.Checked

        oDesignTools.TakeUndoSnapshot()
        pMapInvalidate()
    End Sub
    Private Sub cmdPropImageScale100_Click(sender As Object, e As EventArgs) Handles cmdPropImageScale100.Click
        ' The three preset buttons and the free field all go through pItemImageRealSize with an
        ' integer scale.
        pItemImageRealSize(100)
    End Sub
    Private Sub cmdPropImageScale250_Click(sender As Object, e As EventArgs) Handles cmdPropImageScale250.Click
        pItemImageRealSize(250)
    End Sub
    Private Sub cmdPropImageScale500_Click(sender As Object, e As EventArgs) Handles cmdPropImageScale500.Click
        pItemImageRealSize(500)
    End Sub
    Private Sub txtPropImageScaleFree_ValueChanged(sender As Object, e As EventArgs) Handles txtPropImageScaleFree.ValueChanged
        If bDisabledObjectPropertyEvent Then Exit Sub

        ' Any failure, including the conversion of the field value to Integer, is swallowed, so
        ' editing the field never raises.
        Try
            pItemImageRealSize(CInt(txtPropImageScaleFree.Value))
        Catch
        End Try
    End Sub
#End Region
#Region "Clipboard Operations"
    Private Sub mnuDesignItemCut_Click(sender As Object, e As EventArgs) Handles mnuDesignItemCut.Click
        pClipboardCut()
    End Sub
    Private Sub mnuDesignItemCopy_Click(sender As Object, e As EventArgs) Handles mnuDesignItemCopy.Click
        pClipboardCopy()
    End Sub
    Private Sub mnuDesignNonePaste_Click(sender As Object, e As EventArgs) Handles mnuDesignNonePaste.Click, mnuDesignItemPaste.Click, mnuDesignItemPasteSpecial.Click
        ' All three paste entries paste at the mouse: the screen cursor is mapped to picMap client
        ' coordinates, then through the current zoom and translation into design coordinates; the
        ' special entry shares this handler and so behaves as a plain paste.
        pClipboardPaste(String.Empty, FromPaintPoint(picMap.PointToClient(Windows.Forms.Cursor.Position), sPaintZoom, oPaintTranslation))
    End Sub
    Private Sub txtPropScaleWidth_ValueChanged(sender As Object, e As EventArgs) Handles txtPropScaleWidth.ValueChanged
        If bDisabledObjectPropertyEvent Then Exit Sub

        Dim oDesignTools As Editor.cEditDesignTools = pGetCurrentDesignTools()
        ' The spin value is a percentage, so 150 gives a width factor of 1.5 while the height
        ' factor stays 1.
        oDesignTools.CurrentItem.ResizeBy(txtPropScaleWidth.Value / 100, 1)

        'Update sizes
        txtPropWidth.Text = oDesignTools.CurrentItem.Size.Width

        oDesignTools.TakeUndoSnapshot()
        oDesignTools = Nothing
        pMapInvalidate()
    End Sub
    Private Sub txtPropScaleHeight_ValueChanged(sender As Object, e As EventArgs) Handles txtPropScaleHeight.ValueChanged
        If bDisabledObjectPropertyEvent Then Exit Sub

        Dim oDesignTools As Editor.cEditDesignTools = pGetCurrentDesignTools()
        ' Mirror of the width handler: 80 gives a height factor of 0.8 with width left at 1.
        oDesignTools.CurrentItem.ResizeBy(1, txtPropScaleHeight.Value / 100)

        'Update sizes
        txtPropHeight.Text = oDesignTools.CurrentItem.Size.Height

        oDesignTools.TakeUndoSnapshot()
        oDesignTools = Nothing
        pMapInvalidate()
    End Sub
    Private Sub txtPropRotate_PreviewKeyDown(sender As Object, e As PreviewKeyDownEventArgs) Handles txtPropRotate.PreviewKeyDown
        ' Rotation applies only on Enter; the text is converted to the angle when passed to
        ' RotateAt or Rotate, and any failure, such as text that is not a number, is swallowed
        ' with no snapshot taken.
        If e.KeyCode = Windows.Forms.Keys.Enter Then
            Try
                Dim oDesignTools As Editor.cEditDesignTools = pGetCurrentDesignTools()

                ' With the origin option checked the item turns about design point (0,0);
                ' otherwise Rotate is used.
                If chkPropRotateCenterOnOrigin.Checked Then
                    oDesignTools.CurrentItem.RotateAt(New PointF(0, 0), txtPropRotate.Text)
                Else
                    oDesignTools.CurrentItem.Rotate(txtPropRotate.Text)
                End If

                ' Called after the transform and before the snapshot, the same order used by the
                ' rotate and flip buttons.
                pPropertyItemBounds(False)

                oDesignTools.TakeUndoSnapshot()
                oDesignTools = Nothing
                pMapInvalidate()
            Catch

            End Try
        End If
    End Sub
    ''' <summary>
    ''' Quarter-turn buttons: right passes +90 and left passes -90, with the same origin choice as
    ''' the typed rotation.
    ''' </summary>
    Private Sub cmdPropRotateRight_Click(sender As Object, e As EventArgs) Handles cmdPropRotateRight.Click
        Dim oDesignTools As Editor.cEditDesignTools = pGetCurrentDesignTools()
        If chkPropRotateCenterOnOrigin.Checked Then
            oDesignTools.CurrentItem.RotateAt(New PointF(0, 0), 90)
        Else
            oDesignTools.CurrentItem.Rotate(90)
        End If

        pPropertyItemBounds(False)

        oDesignTools.TakeUndoSnapshot()
        oDesignTools = Nothing
        pMapInvalidate()
    End Sub
    Private Sub cmdPropRotateLeft_Click(sender As Object, e As EventArgs) Handles cmdPropRotateLeft.Click
        Dim oDesignTools As Editor.cEditDesignTools = pGetCurrentDesignTools()
        If chkPropRotateCenterOnOrigin.Checked Then
            oDesignTools.CurrentItem.RotateAt(New PointF(0, 0), -90)
        Else
            oDesignTools.CurrentItem.Rotate(-90)
        End If

        pPropertyItemBounds(False)

        oDesignTools.TakeUndoSnapshot()
        oDesignTools = Nothing
        pMapInvalidate()
    End Sub
    ''' <summary>
    ''' A horizontal flip is a resize with factor -1 on X and 1 on Y; pObjectFlipV does the same
    ''' with the factors swapped.
    ''' </summary>
    Private Sub pObjectFlipH()
        Dim oDesignTools As Editor.cEditDesignTools = pGetCurrentDesignTools()
        oDesignTools.CurrentItem.ResizeBy(-1, 1)

        pPropertyItemBounds(False)

        oDesignTools.TakeUndoSnapshot()

        ' The tools' stored centre point is cleared to (0,0) after the flip.
        pGetCurrentDesignTools().LastCenterPoint = New PointF(0, 0)
        pMapInvalidate()
    End Sub
    Private Sub cmdPropFlipH_Click(sender As Object, e As EventArgs) Handles cmdPropFlipH.Click, mnuDesignItemFlip.Click
        pObjectFlipH()
    End Sub
#End Region
#Region "Info"
    ''' <summary>
    ''' Adds a name and value row to the trigpoint info list; the value is also the tooltip so long
    ''' text can be read in full, and Color, when given, is converted to the row's text colour at
    ''' run time.
    ''' </summary>
    Private Function pTrigpointAddDetailInfo(Name As String, Value As String, Optional ByVal Color As Object = Nothing) As ListViewItem
        Dim oItemX As ListViewItem = lvTrigpointInfo.Items.Add(Name)
        oItemX.SubItems.Add(Value)
        oItemX.ToolTipText = Value
        If Not Color Is Nothing Then
            oItemX.ForeColor = Color
        End If
        Return oItemX
    End Function
    ''' <summary>
    ''' Same as pTrigpointAddDetailInfo, but fills the shot info list.
    ''' </summary>
    Private Function pSegmentAddDetailInfo(Name As String, Value As String, Optional ByVal Color As Object = Nothing) As ListViewItem
        Dim oItemX As ListViewItem = lvSegmentInfo.Items.Add(Name)
        oItemX.SubItems.Add(Value)
        oItemX.ToolTipText = Value
        If Not Color Is Nothing Then
            oItemX.ForeColor = Color
        End If
        Return oItemX
    End Function
    Private Sub mnuHelpInfo_Click(sender As Object, e As EventArgs) Handles mnuHelpInfo.Click
        Using oForm As New frmAbout()
            oForm.ShowDialog(Me)
        End Using
    End Sub
#End Region
#Region "Actions"
    ''' <summary>
    ''' Both undo controls are enabled from the same history that pUndo will step, so the buttons
    ''' never offer a step that pUndo would not take.
    ''' </summary>
    Private Sub pUndoRefresh()
        Dim bUndo As Boolean = pGetCurrentUndo().IsUndoable
        btnUndo.Enabled = bUndo
        mnuEditUndo.Enabled = bUndo
    End Sub
    ' The data's history while the data dock has the focus or a shot is selected on the map, the current design's otherwise.
    Private Function pGetCurrentUndo() As Editor.cUndo
        ' oCurrentDesign is tested before pGetCurrentDesignTools is called, and OrElse stops
        ' there, so with no design open the data history is used.
        If pnlDockData.ContainsFocus OrElse oCurrentDesign Is Nothing OrElse TypeOf pGetCurrentDesignTools.CurrentItem Is cSurvey.Design.Items.cItemSegment Then Return pGetCurrentTools().Undo
        Return pGetCurrentDesignTools().Undo
    End Function
    ''' <summary>
    ''' A history change in any of the four tool sets refreshes the buttons, whichever history is
    ''' current.
    ''' </summary>
    Private Sub oTools_OnUndoChange(Sender As Object, e As EventArgs) Handles oTools.OnUndoChange, oPlanTools.OnUndoChange, oProfileTools.OnUndoChange, o3DTools.OnUndoChange
        pUndoRefresh()
    End Sub
    ' The focus going into or out of the data dock changes which history the undo commands follow.
    Private Sub oDockData_EnterLeave(sender As Object, e As EventArgs) Handles oDockData.Enter, oDockData.Leave
        ' Skipped while no survey is loaded.
        If oSurvey IsNot Nothing Then pUndoRefresh()
    End Sub
    Private Sub mnuEditUndo_Click(sender As Object, e As EventArgs) Handles mnuEditUndo.Click, btnUndo.Click
        pUndo()
    End Sub
    ' One step back; after a data step the current shot is reloaded; a design step brings back new item objects, so the layers tree and panel are refilled.
    Private Sub pUndo()
        ' The wait cursor is popped outside the Try, so an exception from Undo, which is only
        ' logged, still restores it.
        Dim oUndo As Editor.cUndo = pGetCurrentUndo()
        If oUndo.IsUndoable Then
            oMousePointer.Push(Cursors.WaitCursor)
            Try
                oUndo.Undo()
            Catch ex As Exception
                pLogAdd(ex)
            End Try
            oMousePointer.Pop()
            ' The identity test against the data tools' history tells which of the two refresh
            ' paths to run.
            If oUndo Is pGetCurrentTools().Undo Then
                pSurveyCalculate(True)
                pSegmentLoad(pGetCurrentTools().CurrentSegment)
            Else
                pSurveyLoadTreeLayers()
                pObjectPropertyLoad()
                pMapInvalidate()
            End If
            pClipboardAlign()
        End If
        ' Runs even when nothing was undoable, so the buttons are brought back in line if they
        ' were stale.
        pUndoRefresh()
    End Sub
    ''' <summary>
    ''' Renders the whole survey once into a bitmap the size of picMap and keeps it in
    ''' oFrozenDesktop; any previous bitmap is disposed first, so at most one is held, and
    ''' oPlanTools_OnItemEnd releases it.
    ''' </summary>
    Private Sub pFrozeDesktopImage()
        If Not IsNothing(oFrozenDesktop) Then
            oFrozenDesktop.Dispose()
            oFrozenDesktop = Nothing
        End If
        Dim oImage As Image = New Bitmap(picMap.Width, picMap.Height)
        Using oGraphics As Graphics = Graphics.FromImage(oImage)
            pSurveyDraw(oGraphics, True)
        End Using
        oFrozenDesktop = oImage
    End Sub

    ''' <summary>
    ''' Both filter events reapply the layer filters, passing on whether the tools asked for a
    ''' refresh.
    ''' </summary>
    Private Sub oPlanTools_OnFilterApplied(ByVal Sender As Object, ByVal ToolEventArgs As Editor.cEditDesignTools.cFilterEventArgs) Handles oPlanTools.OnFilterApplied
        pSurveyLayersFilterApply(True, ToolEventArgs.Refresh)
    End Sub
    Private Sub oProfileTools_OnFilterApplied(ByVal Sender As Object, ByVal ToolEventArgs As Editor.cEditDesignTools.cFilterEventArgs) Handles oProfileTools.OnFilterApplied
        pSurveyLayersFilterApply(True, ToolEventArgs.Refresh)
    End Sub
    Private Sub oPlanTools_OnItemDelete(ByVal Sender As Object, ByVal ToolEventArgs As Editor.cEditDesignTools.cEditDesignToolsEventArgs) Handles oProfileTools.OnItemDelete, oPlanTools.OnItemDelete
        ' The layers tree node is removed only when the item is marked deleted; the panel and map
        ' are refreshed in either case.
        If ToolEventArgs.CurrentItem.Deleted Then
            tvLayers2.RemoveObject(ToolEventArgs.CurrentItem)
        End If
        pObjectPropertyLoad()
        pMapInvalidate()
    End Sub
    Private Sub oPlanTools_OnItemPointDelete(ByVal Sender As Object, ByVal ToolEventArgs As Editor.cEditDesignTools.cEditDesignToolsEventArgs) Handles oProfileTools.OnItemPointDelete, oPlanTools.OnItemPointDelete
        pObjectPropertyLoad()
        pMapInvalidate()
    End Sub
    ''' <summary>
    ''' Starting an item edit sets the cross cursor and freezes the desktop image; OnItemEnd runs
    ''' line smoothing only while that bitmap exists.
    ''' </summary>
    Private Sub oPlanTools_OnItemEdit(ByVal Sender As Object, ByVal ToolEventArgs As Editor.cEditDesignTools.cEditDesignToolsEventArgs) Handles oProfileTools.OnItemEdit, oPlanTools.OnItemEdit
        'Init new mouse engine
        picMap.Cursor = Windows.Forms.Cursors.Cross

        'Take current image of the desktop
        pFrozeDesktopImage()

        'Update toolbar property
        pObjectPropertyLoad()
    End Sub
    ''' <summary>
    ''' Unlike OnItemEdit, no desktop image is frozen here.
    ''' </summary>
    Private Sub oPlanTools_OnItemPointEdit(ByVal Sender As Object, ByVal ToolEventArgs As Editor.cEditDesignTools.cEditDesignToolsEventArgs) Handles oProfileTools.OnItemPointEdit, oPlanTools.OnItemPointEdit
        'Init new mouse engine
        picMap.Cursor = Windows.Forms.Cursors.Cross

        'Update toolbar property
        pObjectPropertyLoad()
    End Sub
    Private Sub oPlanTools_OnItemEnd(ByVal Sender As Object, ByVal ToolEventArgs As Editor.cEditDesignTools.cEditDesignToolsEventArgs) Handles oProfileTools.OnItemEnd, oPlanTools.OnItemEnd
        ' bItemOk guards every use of CurrentItem below, since the end event can arrive with no
        ' item.
        Dim bItemOk As Boolean = (ToolEventArgs.CurrentItem IsNot Nothing)

        'Smooth a line
        If oFrozenDesktop IsNot Nothing Then
            ' Smoothing applies only to newly drawn items that can be reduced, and only while a
            ' frozen desktop exists.
            If bItemOk AndAlso ToolEventArgs.IsNewItem Then
                Dim oNewItem As Design.cItem = ToolEventArgs.CurrentItem
                If oNewItem.CanBeReduced Then
                    ' Point reduction runs only when the smoothing pen button is checked, passing
                    ' sPointPrecision.
                    If btnPenSmooting.Checked Then
                        DirectCast(oNewItem, cIItemLine).ReducePoints(sPointPrecision)
                    End If

                    ' The line type is read from the survey's LineType design property, with the
                    ' global design.linetype setting, itself defaulting to Splines, as the
                    ' fallback; a Beziers type makes the new line's sequences convert
                    ' automatically.
                    Dim eLineType As cIItemLine.LineTypeEnum = CInt(oSurvey.Properties.DesignProperties.GetValue("LineType", oSurvey.GetGlobalSetting("design.linetype", cIItemLine.LineTypeEnum.Splines)))
                    If eLineType = cIItemLine.LineTypeEnum.Beziers Then
                        'Automatic sequence check for Beziers
                        pSequencesTo(cIItemLine.LineTypeEnum.Beziers, True, False)
                    End If
                End If
            End If
        End If

        'Reset freezed desktop
        If oFrozenDesktop IsNot Nothing Then oFrozenDesktop.Dispose()
        ' Cleared whether or not it was used, so the next item end starts from no frozen image.
        oFrozenDesktop = Nothing

        'Check if the command can continue
        If bItemOk Then
            ' An item left with no points is removed from its layer and the tools reset, unless
            ' its type (group, none, sketch, cross-section marker, trigpoint, shot) can exist
            ' without points; otherwise it is invalidated with the current options and, if new,
            ' the layers tree is reloaded around it.
            Dim oItem As Design.cItem = ToolEventArgs.CurrentItem

            'Check if the perimeter is completed
            If oItem.Points.Count = 0 AndAlso oItem.Type <> cIItem.cItemTypeEnum.Group AndAlso oItem.Type <> cIItem.cItemTypeEnum.None AndAlso
                    oItem.Type <> cIItem.cItemTypeEnum.Sketch AndAlso oItem.Type <> cIItem.cItemTypeEnum.CrossSectionMarker AndAlso oItem.Type <> cIItem.cItemTypeEnum.Trigpoint AndAlso oItem.Type <> cIItem.cItemTypeEnum.Segment Then

                'Delete the rude point or item
                oItem.Layer.Items.Remove(ToolEventArgs.CurrentItem)
                pGetCurrentDesignTools().Reset()
            Else
                oItem.Invalidate(oCurrentOptions)
                If ToolEventArgs.IsNewItem Then pSurveyLoadTreeLayers(oItem.Layer, ToolEventArgs.CurrentItem)
            End If
            oItem = Nothing
        End If

        'Ready for a new command
        Sender.LastAngle = 0
        Sender.LastAnchor = AnchorRectangleTypeEnum.None
        picMap.Cursor = Cursors.Default
        pFloatingToolbarHide()
        frmMFT.btnPenEndEdit.Enabled = False
        btnEndEdit.Enabled = False
        mnuDesignEndEdit.Enabled = False

        'Refresh undo state - 2.7.16
        pUndoRefresh()

        'Update toolbar property
        If ToolEventArgs.IsNewItem Then
            ' The property panel is reloaded only for newly created items.
            pObjectPropertyLoad()
        End If

        pMapInvalidate()

        ' Runs last, after the repaint, as in the other handlers that change the selection.
        pClipboardAlign()
    End Sub
    Private Sub oPlanTools_OnItemCombine(ByVal Sender As Object, ByVal ToolEventArgs As Editor.cEditDesignTools.cEditDesignToolsEventArgs) Handles oProfileTools.OnItemCombine, oPlanTools.OnItemCombine
        pMapInvalidate()
        pObjectPropertyLoad()
    End Sub
    Private Sub oPlanTools_OnRefreshDesign(ByVal Sender As Object, ByVal ToolEventArgs As Editor.cEditDesignTools.cEditDesignToolsEventArgs) Handles oProfileTools.OnRefreshDesign, oPlanTools.OnRefreshDesign
        pMapInvalidate()
        pClipboardAlign()
    End Sub
    ''' <summary>
    ''' Select events also come from the 3D tools; here the panel load is delayed, while the other
    ''' handlers load it at once.
    ''' </summary>
    Private Sub oPlanTools_OnItemSelect(ByVal Sender As Object, ByVal ToolEventArgs As Editor.cEditDesignTools.cEditDesignToolsEventArgs) Handles oProfileTools.OnItemSelect, oPlanTools.OnItemSelect, o3DTools.OnItemSelect
        'Refresh the map 
        pMapInvalidate()

        'Starts the property loading - 27.4.16
        pObjectPropertyDelayedLoad()

        pClipboardAlign()
        pUndoRefresh()
    End Sub
    Private Sub oPlanTools_OnLayerSelect(ByVal Sender As Object, ByVal ToolEventArgs As Editor.cEditDesignTools.cEditDesignToolsEventArgs) Handles oProfileTools.OnLayerSelect, oPlanTools.OnLayerSelect
        ' Brings the layer toolbar in line with the layer chosen on the map; a button is clicked
        ' only when not already checked, so its own handler does not run again, and layer types
        ' with no case here leave the toolbar as it is.
        Select Case ToolEventArgs.CurrentLayer.Type
            Case Design.cLayers.LayerTypeEnum.Base
                If Not btnLayer_Base.Checked Then btnLayer_Base.PerformClick()
            Case Design.cLayers.LayerTypeEnum.Borders
                If Not btnLayer_Borders.Checked Then btnLayer_Borders.PerformClick()
            Case Design.cLayers.LayerTypeEnum.RocksAndConcretion
                If Not btnLayer_Rocks.Checked Then btnLayer_Rocks.PerformClick()
            Case Design.cLayers.LayerTypeEnum.Signs
                If Not btnLayer_Signs.Checked Then btnLayer_Signs.PerformClick()
            Case Design.cLayers.LayerTypeEnum.Soil
                If Not btnLayer_Soil.Checked Then btnLayer_Soil.PerformClick()
            Case Design.cLayers.LayerTypeEnum.CeilingMorphologies
                If Not btnLayer_TerrainLevel.Checked Then btnLayer_TerrainLevel.PerformClick()
            Case Design.cLayers.LayerTypeEnum.WaterAndFloorMorphologies
                If Not btnLayer_Water.Checked Then btnLayer_Water.PerformClick()
        End Select

        'Starts the property loading - 27.4.16
        pObjectPropertyLoad()

        'Collect the garbage
        If Is32Bit() Then GC.Collect()
    End Sub
    ''' <summary>
    ''' After a point edit ends, the undo state is refreshed before the map and panel so the buttons
    ''' include the new step.
    ''' </summary>
    Private Sub oPlanTools_OnItemPointEnd(ByVal Sender As Object, ByVal ToolEventArgs As Editor.cEditDesignTools.cEditDesignToolsEventArgs) Handles oProfileTools.OnItemPointEnd, oPlanTools.OnItemPointEnd
        'Refresh undo state - 2.7.16
        pUndoRefresh()
        pMapInvalidate()

        'Update toolbar property
        pObjectPropertyLoad()
    End Sub
    Private Sub cmdPropFlipV_Click(sender As Object, e As EventArgs) Handles cmdPropFlipV.Click
        pObjectFlipV()
    End Sub
    ''' <summary>
    ''' Vertical flip: factor 1 on X and -1 on Y, then the same bounds, snapshot and centre-reset
    ''' steps as pObjectFlipH.
    ''' </summary>
    Private Sub pObjectFlipV()
        Dim oDesignTools As Editor.cEditDesignTools = pGetCurrentDesignTools()
        oDesignTools.CurrentItem.ResizeBy(1, -1)

        pPropertyItemBounds(False)

        oDesignTools.TakeUndoSnapshot()

        pGetCurrentDesignTools().LastCenterPoint = New PointF(0, 0)
        pMapInvalidate()
    End Sub
    Private Sub mnuFilePrint_Click(sender As Object, e As EventArgs) Handles mnuFilePrint.Click
        pSurveyPrint()
    End Sub

    ''' <summary>
    ''' Links the design to the trigpoint chosen in the data: a current trigpoint item is retargeted
    ''' in place, otherwise a new cItemTrigpoint is built and selected in the design tools.
    ''' </summary>
    Private Sub pTrigpointItemSelect()
        'Check for a valid trigpoint
        If oTools.CurrentTrigpoint Is Nothing OrElse oTools.CurrentTrigpoint.IsSystem Then Exit Sub

        'Check if the command allow this operation
        If TypeOf pGetCurrentDesignTools().CurrentItem Is cItemTrigpoint Then
            DirectCast(pGetCurrentDesignTools().CurrentItem, cItemTrigpoint).Trigpoint = oTools.CurrentTrigpoint
        Else
            'Add a new trigpoint
            Dim oItem As New cItemTrigpoint(oSurvey, oCurrentDesign, oTools.CurrentTrigpoint)
            pGetCurrentDesignTools.SelectItem(oItem)
        End If
    End Sub
    ''' <summary>
    ''' Same pattern as pTrigpointItemSelect for shots: a current shot item is retargeted, otherwise
    ''' a new cItemSegment is created and selected.
    ''' </summary>
    Private Sub pSegmentItemSelect()
        'Check for a valid segment
        If oTools.CurrentSegment Is Nothing OrElse oTools.CurrentSegment.IsValid = False Then Exit Sub

        'Check if the command allow this operation
        If TypeOf pGetCurrentDesignTools().CurrentItem Is cItemSegment Then
            DirectCast(pGetCurrentDesignTools().CurrentItem, cItemSegment).Segment = oTools.CurrentSegment
        Else
            'Add a new segment
            Dim oItem As New cItemSegment(oSurvey, oCurrentDesign, oTools.CurrentSegment)
            pGetCurrentDesignTools.SelectItem(oItem)
        End If
    End Sub
    ''' <summary>
    ''' The previous shot is saved before the new one is loaded into the editor, then plan and
    ''' profile plots are redrawn with the current options, and only then does the design's shot
    ''' item follow the selection.
    ''' </summary>
    Private Sub oTools_OnSegmentSelect(ByVal Sender As Object, ByVal ToolEventArgs As Editor.cEditTools.cEditBaseToolsEventArgs) Handles oTools.OnSegmentSelect
        'Hide floating toolbar and rude movimentation
        pFloatingToolbarHide()

        pSegmentSave(ToolEventArgs.PreviousSegment)
        pSegmentLoad(ToolEventArgs.CurrentSegment)

        oSurvey.Plan.Plot.Redraw(oCurrentOptions)
        oSurvey.Profile.Plot.Redraw(oCurrentOptions)

        pClipboardAlign()

        'Check if the command allow this operation
        pSegmentItemSelect()
    End Sub
#End Region
#Region "Clipboard"
    Private Sub btnCut_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCut.Click
        pClipboardCut()
    End Sub
    ''' <summary>
    ''' Failures in either branch are logged rather than raised, so the wait cursor is always
    ''' popped; with neither the grid nor the map focused, nothing is cut.
    ''' </summary>
    Private Sub pClipboardCut()
        'Check there is a active control in focus
        oMousePointer.Push(Cursors.WaitCursor)
        pStatusSet(GetLocalizedString("main.textpart10")) 'Cutting...

        'Save to clipboard
        If grdSegments.Focused Then
            'Cut the selected segments
            Try
                ' The survey is recalculated even when no cells are selected.
                If grdSegments.SelectedCells.Count > 0 Then pGetCurrentTools().CutSegments(pSegmentsFromGridSelection)
                pSurveyCalculate(True)
            Catch ex As Exception
                pLogAdd(ex)
            End Try
        ElseIf picMap.Focused Then
            'Graphical design
            Try
                pGetCurrentDesignTools().CutItem()
            Catch ex As Exception
                pLogAdd(ex)
            End Try

            'Refresh graphics
            pMapInvalidate()
        End If

        'Close operations
        pStatusSet(GetLocalizedString("main.textpart9")) 'Ready
        oMousePointer.Pop()
    End Sub
    ''' <summary>
    ''' Location defaults to Nothing, which for a PointF structure is (0,0), so the toolbar and menu
    ''' paste commands reach the design tools with the origin as location.
    ''' </summary>
    Private Sub pClipboardPaste(Optional ByVal Format As String = "", Optional Location As PointF = Nothing)
        'Check there is a active control in focus
        oMousePointer.Push(Cursors.WaitCursor)

        'Clipboard paste for segments importation
        If grdSegments.Focused Then
            Try

                'Check where to paste
                Dim iPasteIndex As Integer = grdSegments.SelectedCells.Item(0).RowIndex

                'Insert the segment
                bDisableSegmentsChangeEvent = True
                ' Change events stay off while the tools insert the shots at the first selected
                ' cell's row, and are turned back on in both paths; with no selected cell Item(0)
                ' throws and the error is logged. The shot selected afterwards is the last one
                ' pasted: 3 shots pasted at row 5 select index 7.
                Dim oSegments As Collections.Generic.List(Of cSegment) = pGetCurrentTools().PasteSegments(Format, iPasteIndex)
                bDisableSegmentsChangeEvent = False

                'Refresh
                pSurveySegmentsRefresh(True)
                pSurveyTrigpointsRefresh(False)

                'Select the row
                pSegmentSelect(oSurvey.Segments(iPasteIndex + oSegments.Count - 1), False, False)
            Catch ex As Exception
                bDisableSegmentsChangeEvent = False
                pLogAdd(ex)
            End Try
            'Graphical design
        ElseIf picMap.Focused Then
            'Paste the element
            pGetCurrentDesignTools.PasteItem(Format, Location, Editor.cEditDesignTools.PasteSpecialEnum.None)
        End If

        'Close operations
        oMousePointer.Pop()
    End Sub
    ''' <summary>
    ''' Several selected cells of one row collapse into one entry; hidden rows and the new-row
    ''' placeholder are skipped, and the result is sorted by grid index.
    ''' </summary>
    Private Function pGridRowsFromGridSelection() As List(Of DataGridViewRow)
        Dim oRows As New List(Of DataGridViewRow)
        For Each oCell As DataGridViewCell In grdSegments.SelectedCells
            Dim iRow As Integer = oCell.RowIndex
            Dim oRow As DataGridViewRow = grdSegments.Rows(iRow)
            If oRow.Visible AndAlso Not oRow.IsNewRow AndAlso Not oRows.Contains(oRow) Then oRows.Add(oRow)
        Next
        oRows.Sort(Function(x, y) x.Index.CompareTo(y.Index))
        Return oRows
    End Function
    ''' <summary>
    ''' Uses the same row filter, but a SortedList keyed by row index drops duplicate rows and
    ''' yields shots in grid order; the row index is used directly to index oSurvey.Segments, so
    ''' grid rows must line up with the survey's shot order.
    ''' </summary>
    Private Function pSegmentsFromGridSelection(Optional ByVal OnlyEditable As Boolean = False) As cSegmentCollection
        Dim oSegments As New cSegmentCollection(oSurvey)
        Dim oSortedList As New SortedList(Of Integer, cSegment)
        Dim bCanAdd As Boolean
        For Each oCell As DataGridViewCell In grdSegments.SelectedCells
            Dim iRow As Integer = oCell.RowIndex
            Dim oRow As DataGridViewRow = grdSegments.Rows(iRow)
            If oRow.Visible AndAlso Not oRow.IsNewRow AndAlso Not oSortedList.ContainsKey(iRow) Then
                Dim oSegment As cSegment = oSurvey.Segments(iRow)
                If oSegment IsNot Nothing Then
                    If OnlyEditable Then
                        ' With OnlyEditable a shot is kept when any one of these holds: it is a
                        ' splay, unbound, the origin, or not locked.
                        bCanAdd = oSegment.Splay OrElse Not oSegment.IsBinded OrElse oSegment.IsOrigin OrElse Not oSegment.GetLocked
                    Else
                        bCanAdd = True
                    End If
                    If bCanAdd Then oSortedList.Add(iRow, oSegment)
                End If
            End If
        Next
        For Each oSegment As cSegment In oSortedList.Values
            oSegments.Append(oSegment)
        Next
        Return oSegments
    End Function
    ''' <summary>
    ''' The status text and wait cursor bracket the copy; pClipboardAlign runs whichever control had
    ''' focus, even when nothing was copied.
    ''' </summary>
    Private Sub pClipboardCopy()
        'Check there is a active control in focus
        oMousePointer.Push(Cursors.WaitCursor)
        pStatusSet(GetLocalizedString("main.textpart8")) 'Copying

        If grdSegments.Focused Then
            'Copy the selected segments
            If grdSegments.SelectedCells.Count > 0 Then pGetCurrentTools().CopySegments(pSegmentsFromGridSelection)
        ElseIf picMap.Focused Then
            'Copy the selected item in map
            Dim oDesignTools As Editor.cEditDesignTools = pGetCurrentDesignTools()
            If oDesignTools.CurrentItem IsNot Nothing Then
                ' EndAndSelectItem is called before CopyItem, so an item still being edited is
                ' ended first.
                oDesignTools.EndAndSelectItem()
                oDesignTools.CopyItem()
            End If
            oDesignTools = Nothing
        End If
        pClipboardAlign()

        pStatusSet(GetLocalizedString("main.textpart9")) 'Ready
        oMousePointer.Pop()
    End Sub
    Private Sub pClipboardDelete()
        'Check there is a active control in focus
        oMousePointer.Push(Cursors.WaitCursor)
        pStatusSet(GetLocalizedString("main.textpart7")) 'Deleting...

        If grdSegments.Focused Then
            'Delete current segment after query
            Try
                Dim oSegment As cSegment = pGetCurrentTools().CurrentSegment
                If oSegment IsNot Nothing Then
                    ' From the grid, only a splay, or a shot that is neither bound nor the origin,
                    ' is deleted; errors here are swallowed without logging, while cut and paste
                    ' log them.
                    If oSegment.Splay OrElse Not (oSegment.IsBinded Or oSegment.IsOrigin) Then
                        pSegmentDelete()
                    End If
                End If
            Catch
            End Try
            'Graph Operation?
        ElseIf picMap.Focused Then
            pDesignItemDelete()
        End If

        'Close operations
        pStatusSet(GetLocalizedString("main.textpart6"))
        oMousePointer.Pop()
    End Sub
    ''' <summary>
    ''' With a point selected only that point is deleted; otherwise the edit is ended and the whole
    ''' item removed. The wait cursor is pushed on top of the one from pClipboardDelete, and each
    ''' Pop matches one Push.
    ''' </summary>
    Private Sub pDesignItemDelete()
        oMousePointer.Push(Cursors.WaitCursor)
        Dim oDesignTools As Editor.cEditDesignTools = pGetCurrentDesignTools()
        If oDesignTools.CurrentItemPoint Is Nothing Then
            oDesignTools.EndAndSelectItem()
            oDesignTools.DeleteItem()
        Else
            oDesignTools.DeleteItemPoint()
        End If
        oDesignTools = Nothing
        oMousePointer.Pop()
    End Sub
    Private Sub mnuEditCut_Click(sender As Object, e As EventArgs) Handles mnuEditCut.Click
        pClipboardCut()
    End Sub
    Private Sub mnuEditCopy_Click(sender As Object, e As EventArgs) Handles mnuEditCopy.Click
        pClipboardCopy()
    End Sub
    Private Sub mnuEditPaste_Click(sender As Object, e As EventArgs) Handles mnuEditPaste.Click
        pClipboardPaste()
    End Sub
    Private Sub btnPaste_Click(sender As Object, e As EventArgs) Handles btnPaste.Click
        pClipboardPaste()
    End Sub
    Private Sub btnCopy_Click(sender As Object, e As EventArgs) Handles btnCopy.Click
        pClipboardCopy()
    End Sub
    Private Sub btnEditDelete_Click(sender As Object, e As EventArgs) Handles btnEditDelete.Click, mnuEditDelete.Click, mnuDesignItemDelete.Click
        pClipboardDelete()
    End Sub
    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
        pClipboardDelete()
    End Sub
    ''' <summary>
    ''' The shot menu's delete calls pSegmentDelete directly, without the splay and bound test made
    ''' in pClipboardDelete.
    ''' </summary>
    Private Sub mnuSegmentsDelete_Click(sender As Object, e As EventArgs) Handles mnuSegmentsDelete.Click
        pSegmentDelete()
    End Sub
    Private Sub mnuSegmentsCut_Click(sender As Object, e As EventArgs) Handles mnuSegmentsCut.Click
        pClipboardCut()
    End Sub
    Private Sub mnuSegmentsCopy_Click(sender As Object, e As EventArgs) Handles mnuSegmentsCopy.Click
        pClipboardCopy()
    End Sub
    Private Sub mnuSegmentsPaste_Click(sender As Object, e As EventArgs) Handles mnuSegmentsPaste.Click
        pClipboardPaste()
    End Sub
#End Region
#Region "Settings"
    Private Sub mnuViewGraphics1_Click(sender As Object, e As EventArgs) Handles mnuViewGraphics1.Click
        pSettingsSetDesignQuality(DesignQualityLevelEnum.MediumQuality)
    End Sub
    Private Sub mnuViewGraphics0_Click(sender As Object, e As EventArgs) Handles mnuViewGraphics0.Click
        pSettingsSetDesignQuality(DesignQualityLevelEnum.Base)
    End Sub
    Private Sub mnuViewGraphics2_Click(sender As Object, e As EventArgs) Handles mnuViewGraphics2.Click
        pSettingsSetDesignQuality(DesignQualityLevelEnum.HighQuality)
    End Sub
    ''' <summary>
    ''' Repaints only when the level actually changes, unless ForceSetting asks for it anyway.
    ''' </summary>
    Private Sub pSettingsSetDesignQuality(ByVal Quality As DesignQualityLevelEnum, Optional ByVal ForceSetting As Boolean = False)
        If Quality <> iDesignQuality Or ForceSetting Then
            'Set the new quality
            iDesignQuality = Quality

            'Refresh design images
            pMapInvalidate()
        End If
    End Sub
#End Region
#Region "Windows"
    Private Sub mnuViewBars_Click(sender As Object, e As EventArgs) Handles mnuViewBars.Click
    End Sub
    ''' <summary>
    ''' The menu checks are taken from the real toolbar visibility each time the menu opens, so
    ''' toggles made elsewhere show correctly; the pen bar uses the bShowPenBar flag because it is
    ''' shown through pFloatingToolbarShow.
    ''' </summary>
    Private Sub mnuViewBars_DropDownOpening(sender As Object, e As EventArgs) Handles mnuViewBars.DropDownOpening
        'Update bar state
        mnuViewBarsMain.Checked = tbMain.Visible
        mnuViewBarsView.Checked = tbView.Visible
        mnuViewBarsWorkspaces.Checked = tbWorkspaces.Visible
        mnuViewBarsLayer.Checked = tbLayers.Visible
        mnuViewBarsTools.Checked = tbDesign.Visible
        mnuViewBarsPens.Checked = tbPens.Visible
        mnuViewBarsPen.Checked = bShowPenBar

    End Sub
    Private Sub mnuViewBarsMain_Click(sender As Object, e As EventArgs) Handles mnuViewBarsMain.Click
        tbMain.Visible = Not tbMain.Visible
    End Sub
    Private Sub mnuViewBarsView_Click(sender As Object, e As EventArgs) Handles mnuViewBarsView.Click
        tbView.Visible = Not tbView.Visible
    End Sub
    Private Sub mnuViewBarsLayer_Click(sender As Object, e As EventArgs) Handles mnuViewBarsLayer.Click
        tbLayers.Visible = Not tbLayers.Visible
    End Sub
    Private Sub mnuViewBarsTools_Click(sender As Object, e As EventArgs) Handles mnuViewBarsTools.Click
        tbDesign.Visible = Not tbDesign.Visible
    End Sub
    Private Sub mnuViewBarsPens_Click(sender As Object, e As EventArgs) Handles mnuViewBarsPens.Click
        tbPens.Visible = Not tbPens.Visible
    End Sub
    Private Sub mnuViewBarsWorkspaces_Click(sender As Object, e As EventArgs) Handles mnuViewBarsWorkspaces.Click
        tbWorkspaces.Visible = Not tbWorkspaces.Visible
    End Sub
    Private Sub mnuViewBarsPen_Click(sender As Object, e As EventArgs) Handles mnuViewBarsPen.Click
        ' The flag is flipped first, then the floating toolbar is shown or hidden to match it.
        bShowPenBar = Not bShowPenBar
        If bShowPenBar Then pFloatingToolbarShow() Else pFloatingToolbarHide()
    End Sub

    Private Sub btnProperty_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnProperty.Click
        pSurveyProperty(Nothing)
    End Sub
#End Region

End Class
End Namespace
