' Runs the main form's context menu for the selected design item and the 3D model options panel.
' Most item handlers follow one path: fetch the active design's editor with
' pGetCurrentDesignTools, change its CurrentItem, take an undo snapshot, reload the property panel
' with pObjectPropertyLoad, then repaint with pMapInvalidate. mnuDesignItem_Opening decides which
' entries show and which are enabled, working from the item's capability flags each time the menu
' opens. The 3D handlers write into oCurrentOptions and pass it to the viewer through
' p3DModelRedraw, but do nothing while bDisabledObjectPropertyEvent is set.
' pObjectPropertyInitialize fills the property combo boxes, and two owner-draw handlers paint
' session and brush entries.
Imports cSurveyPC.cSurvey.Design.Items

Namespace cSurveyPC
Partial Public Class frmMain
    Inherits cForm

    '  edit item
    Private Sub mnuDesignItemImageChange_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuDesignItemImageChange.Click
        ' The dialog edits the image item directly. Only an OK result records an undo step and
        ' refreshes the panel and map, so a cancelled edit adds no snapshot.
        Dim tool As cSurveyPC.cSurvey.Helper.Editor.cEditDesignTools = pGetCurrentDesignTools()
        ' The assignment narrows CurrentItem to cIItemImage. The image submenu is shown only for
        ' items whose HaveImage is true.
        Dim item As cSurveyPC.cSurvey.Design.Items.cIItemImage = tool.CurrentItem
        Using f As New frmImageEdit(oSurvey, item)
            If f.ShowDialog(Me) = DialogResult.OK Then
                tool.TakeUndoSnapshot()
                pObjectPropertyLoad()
                pMapInvalidate()
            End If
        End Using
        tool = Nothing
    End Sub

    Private Sub mnuDesignItemImageResizeMode_DropDownOpening(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuDesignItemImageResizeMode.DropDownOpening
        ' Any failure, such as a current item that is not an image, is swallowed. The drop-down
        ' still opens and the check marks keep their old state.
        Try
            Dim o As cSurveyPC.cSurvey.Design.Items.cIItemImage = pGetCurrentDesignTools().CurrentItem
            ' At most one entry is checked: entry 0 for Scaled and entry 1 for Stretched. Any
            ' other mode value leaves both unchecked.
            mnuDesignItemImageResizeMode0.Checked = (o.ImageResizeMode = cSurveyPC.cSurvey.Design.Items.cIItemImage.ImageResizeModeEnum.Scaled)
            mnuDesignItemImageResizeMode1.Checked = (o.ImageResizeMode = cSurveyPC.cSurvey.Design.Items.cIItemImage.ImageResizeModeEnum.Stretched)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub mnuDesignItemGeneric_DropDownOpening(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuDesignItemGeneric.DropDownOpening
        ' These values are recomputed every time the submenu opens, matching what
        ' mnuDesignItem_Opening sets for the same entries. Errors are swallowed so the submenu
        ' still opens.
        Try
            Dim oItem As cSurveyPC.cSurvey.Design.cItem = pGetCurrentDesignTools().CurrentItem
            mnuDesignItemGenericDivide.Enabled = oItem.CanBeDivided
            mnuDesignItemGenericCombine.Enabled = oItem.CanBeCombined
            ' Combining, closing and reordering sequences all depend on the item having editable
            ' points.
            mnuDesignItemGenericCombineAllSequences.Enabled = oItem.HaveEditablePoints
            mnuDesignItemGenericCloseAllSequences.Enabled = oItem.HaveEditablePoints
            mnuDesignItemGenericReorderSequence.Enabled = oItem.HaveEditablePoints
        Catch ex As Exception
        End Try
    End Sub

    Private Sub mnuDesignItemLock_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuDesignItemLock.Click
        ' The menu check is flipped first and the item follows it. The pen toolbar lock button and
        ' the property lock checkbox are then copied from the item, so all three controls agree.
        mnuDesignItemLock.Checked = Not mnuDesignItemLock.Checked
        Dim o As cSurveyPC.cSurvey.Design.cItem = pGetCurrentDesignTools().CurrentItem
        o.Locked = mnuDesignItemLock.Checked
        frmMFT.btnPenLock.Checked = o.Locked
        chkPropLock.Checked = o.Locked
        pMapInvalidate()
    End Sub

    Private Sub mnuDesignItemHiddenInDesign_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuDesignItemHiddenInDesign.Click
        Dim tool As cSurveyPC.cSurvey.Helper.Editor.cEditDesignTools = pGetCurrentDesignTools()
        ' This uses the same toggle pattern as the lock entry, but the new hidden state is also
        ' recorded as an undo step before the refresh.
        mnuDesignItemHiddenInDesign.Checked = Not mnuDesignItemHiddenInDesign.Checked
        tool.CurrentItem.HiddenInDesign = mnuDesignItemHiddenInDesign.Checked
        tool.TakeUndoSnapshot()
        pObjectPropertyLoad()
        pMapInvalidate()
    End Sub

    Private Sub mnuDesignItemImageResizeMode_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuDesignItemImageResizeMode0.Click, mnuDesignItemImageResizeMode1.Click
        Dim tool As cSurveyPC.cSurvey.Helper.Editor.cEditDesignTools = pGetCurrentDesignTools()
        Dim item As cSurveyPC.cSurvey.Design.Items.cIItemImage = tool.CurrentItem
        ' Both entries share this handler, and the sender picks the mode. Entry 0 gives Scaled;
        ' any other sender gives Stretched.
        item.ImageResizeMode = If(sender Is mnuDesignItemImageResizeMode0, cIItemImage.ImageResizeModeEnum.Scaled, cIItemImage.ImageResizeModeEnum.Stretched)
        tool.TakeUndoSnapshot()
        pObjectPropertyLoad()
        pMapInvalidate()
    End Sub

    ' The item (a group: its members) is copied into the same layer of the other design, as an undo step of that design.
    Private Sub mnuDesignItemSendCopyTo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuDesignItemSendCopyTo.Click
        Dim item As cSurveyPC.cSurvey.Design.cItem = pGetCurrentDesignTools().CurrentItem
        ' The target is always the other design. From Plan the copy goes to Profile; from any
        ' other current design it goes to Plan.
        Dim design As cSurveyPC.cSurvey.Design.cDesign = If(oCurrentDesign Is oSurvey.Plan, oSurvey.Profile, oSurvey.Plan)
        ' A group is expanded to its members, and any other item is wrapped in a one-element list,
        ' so one loop handles both cases.
        For Each item1 As cSurveyPC.cSurvey.Design.cItem In If(TypeOf item Is cItemItems, DirectCast(item, cItemItems).ToList, New List(Of cSurveyPC.cSurvey.Design.cItem) From {item})
            ' Each copy lands in the target design's layer of the same type as the source item's
            ' layer, not in the target's current layer.
            Dim layer As cSurveyPC.cSurvey.Design.cLayer = design.Layers(item1.Layer.Type)
            ' The copy is made by saving the source into a throwaway XML element.
            ' cLayer.CreateItem builds an item of the matching kind from that element, and
            ' LoadFrom fills in its content. The source item itself is only read.
            Dim element As Xml.XmlElement = New Xml.XmlDocument().CreateElement("item")
            item1.SaveTo(element)
            Dim copy As cSurveyPC.cSurvey.Design.cItem = cSurveyPC.cSurvey.Design.cLayer.CreateItem(oSurvey, design, layer, element)
            copy.LoadFrom(element)
            layer.Items.Add(copy)
        Next
        ' The undo snapshot goes to the tools of the design that received the copies. The current
        ' design's history is not touched.
        If design Is oSurvey.Plan Then oPlanTools.TakeUndoSnapshot() Else oProfileTools.TakeUndoSnapshot()
    End Sub

    ' The item's lines take the pen picked in the pens bar.
    Private Sub mnuDesignItemChangeTo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuDesignItemChangeTo.Click
        Dim tool As cSurveyPC.cSurvey.Helper.Editor.cEditDesignTools = pGetCurrentDesignTools()
        ' Only the Type of the item's existing Pen is changed; the pen object is not replaced.
        tool.CurrentItem.Pen.Type = iDrawPenType
        tool.TakeUndoSnapshot()
        pObjectPropertyLoad()
        pMapInvalidate()
    End Sub

    ''' <summary>
    ''' Rebuilds the item context menu every time it opens. Segment items get only the segment
    ''' entries, and every other item gets entries chosen from its capability flags. Errors are
    ''' swallowed so the menu still opens, and the info entry is refreshed from the menu location in
    ''' every case.
    ''' </summary>
    Private Sub mnuDesignItem_Opening(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles mnuDesignItem.Opening
        '  0. leggi stato
        Try
            Dim item As cSurveyPC.cSurvey.Design.cItem = pGetCurrentDesignTools().CurrentItem

            If item.Type = cSurveyPC.cSurvey.Design.Items.cIItem.cItemTypeEnum.Segment Then
                '  ****  SEGMENT

                Dim segment As cSurveyPC.cSurvey.Design.Items.cItemSegment = item
                '  visible and enabled
                If oCurrentDesign.Type = cSurveyPC.cSurvey.Design.cDesign.DesignTypeEnum.Plan Then
                    ' In the plan design the invert and direction entries are hidden. Elsewhere
                    ' they are shown, but enabled only when the segment is neither bound to the
                    ' profile nor vertical. The direction entry always copies the invert entry's
                    ' enabled state.
                    mnuDesignItemSegmentInvert.Visible = False
                    mnuDesignItemSegmentDirection.Visible = False
                Else
                    mnuDesignItemSegmentInvert.Visible = True
                    mnuDesignItemSegmentDirection.Visible = True
                    mnuDesignItemSegmentInvert.Enabled = Not segment.Segment.IsProfileBinded() AndAlso Not segment.Segment.Direction = cSurveyPC.cSurvey.cSurvey.DirectionEnum.Vertical
                    mnuDesignItemSegmentDirection.Enabled = mnuDesignItemSegmentInvert.Enabled
                End If
                mnuDesignItemSegment.Visible = True
                mnuDesignItemSegmentTrigpoint.Visible = True
                mnuDesignItemSegmentSplay.Visible = True
                ' The coordinate entry needs GPS enabled in the survey properties and a current
                ' trigpoint. Its second variant also needs a marked desktop point. Both captions
                ' put the trigpoint name into a localized format string.
                If oSurvey.Properties.GPS.Enabled AndAlso oTools.CurrentTrigpoint IsNot Nothing Then
                    mnuDesignItemSegmentSetCoordinate.Visible = True
                    mnuDesignItemSegmentSetCoordinate.Text = String.Format(GetLocalizedString("main.textpart80"), oTools.CurrentTrigpoint.Name)
                    If pGetCurrentDesignTools().CurrentMarkedDesktopPoint.IsSet Then
                        mnuDesignItemSegmentSetCoordinateCP.Visible = True
                        mnuDesignItemSegmentSetCoordinateCP.Text = String.Format(GetLocalizedString("main.textpart81"), oTools.CurrentTrigpoint.Name)
                    Else
                        mnuDesignItemSegmentSetCoordinateCP.Visible = False
                    End If
                Else
                    mnuDesignItemSegmentSetCoordinate.Visible = False
                    mnuDesignItemSegmentSetCoordinateCP.Visible = False
                End If

                '  visible
                mnuDesignItemClipart.Visible = False
                mnuDesignItemSign.Visible = False
                mnuDesignItemImage.Visible = False
                mnuDesignItemGeneric.Visible = False
                mnuDesignItemSketch.Visible = False
                mnuDesignItemLegend.Visible = False
                mnuDesignItemBar0.Visible = True
                mnuDesignItemCut.Visible = False
                mnuDesignItemCopy.Visible = False
                mnuDesignItemDelete.Visible = False
                mnuDesignItemBar2.Visible = False
                mnuDesignItemBringAhead.Visible = False
                mnuDesignItemBringOnTop.Visible = False
                mnuDesignItemSendBehind.Visible = False
                mnuDesignItemSendToBottom.Visible = False
                mnuDesignItemBar3.Visible = False
                mnuDesignItemSendCopyTo.Visible = True
                mnuDesignItemFlip.Visible = False
                mnuDesignItemChangeTo.Visible = False
                mnuDesignItemRotate.Visible = False
                mnuDesignItemBar4.Visible = False
                mnuDesignItemPlot.Visible = False
                mnuDesignItemBar5.Visible = False
                mnuDesignItemLock.Visible = False
                mnuDesignItemHiddenInDesign.Visible = False
                mnuDesignItemBar6.Visible = False
                mnuDesignItemItems.Visible = False
                mnuDesignItemSendCopyTo.Visible = False
                mnuDesignItemBar8.Visible = False

            Else
                '  ****  NOT SEGMENT

                mnuDesignItemSegment.Visible = False
                mnuDesignItemSegmentInvert.Visible = False
                mnuDesignItemSegmentDirection.Visible = False
                mnuDesignItemSegmentTrigpoint.Visible = False
                mnuDesignItemSegmentSplay.Visible = False
                mnuDesignItemSegmentSetCoordinate.Visible = False
                mnuDesignItemSegmentSetCoordinateCP.Visible = False

                '  visible
                mnuDesignItemClipart.Visible = (item.Type = cSurveyPC.cSurvey.Design.Items.cIItem.cItemTypeEnum.Clipart)
                mnuDesignItemSign.Visible = (item.Type = cSurveyPC.cSurvey.Design.Items.cIItem.cItemTypeEnum.Sign)
                mnuDesignItemImage.Visible = item.HaveImage
                mnuDesignItemGeneric.Visible = item.HaveEditablePoints
                mnuDesignItemSketch.Visible = item.HaveSketch
                ' The legend entry shows only for an item that is not itself a legend, and only
                ' when the current design's Signs layer already holds at least one legend.
                ' Example: with one legend in Signs, a selected clipart shows the entry, but
                ' selecting the legend itself hides it.
                Dim bLegendVisible As Boolean = (Not item.Type = cSurveyPC.cSurvey.Design.Items.cIItem.cItemTypeEnum.Legend _
                                   AndAlso oCurrentDesign.Layers(cSurveyPC.cSurvey.Design.cLayers.LayerTypeEnum.Signs).Items.Where(Function(item1 As cSurveyPC.cSurvey.Design.cItem) item1.Type = cSurveyPC.cSurvey.Design.Items.cIItem.cItemTypeEnum.Legend).Count() > 0)
                mnuDesignItemLegend.Visible = bLegendVisible
                ' These enabled states are also set here, so the generic submenu is correct even
                ' before its own DropDownOpening runs.
                mnuDesignItemGenericDivide.Enabled = item.CanBeDivided
                mnuDesignItemGenericCombine.Enabled = item.CanBeCombined
                mnuDesignItemGenericCombineAllSequences.Enabled = item.HaveEditablePoints
                mnuDesignItemGenericCloseAllSequences.Enabled = item.HaveEditablePoints
                mnuDesignItemGenericReorderSequence.Enabled = item.HaveEditablePoints
                Dim bItemsMenuVisible As Boolean
                ' For a group, the items submenu and its combine entry appear only when every
                ' member can be combined; a single member that cannot be combined hides both. An
                ' empty group keeps bAllCombinable True.
                If item.Type = cSurveyPC.cSurvey.Design.Items.cIItem.cItemTypeEnum.Items Then
                    Dim list As cSurveyPC.cSurvey.Design.Items.cItemItems = item
                    Dim bAllCombinable As Boolean = True
                    For Each item1 As cSurveyPC.cSurvey.Design.cItem In list
                        bAllCombinable = bAllCombinable And item1.CanBeCombined
                    Next
                    mnuDesignItemItemsCombine.Visible = bAllCombinable
                    bItemsMenuVisible = bAllCombinable
                    mnuDesignItemItems.Visible = bItemsMenuVisible
                Else
                    mnuDesignItemItems.Visible = False
                    bItemsMenuVisible = False
                End If
                ' Separator 0 is shown only when at least one of the entries it separates is
                ' visible.
                mnuDesignItemBar0.Visible = item.HaveImage OrElse item.HaveEditablePoints OrElse item.HaveSketch OrElse bItemsMenuVisible OrElse item.Type = cSurveyPC.cSurvey.Design.Items.cIItem.cItemTypeEnum.Clipart OrElse item.Type = cSurveyPC.cSurvey.Design.Items.cIItem.cItemTypeEnum.Sign OrElse bLegendVisible
                mnuDesignItemCut.Visible = True
                mnuDesignItemCopy.Visible = True
                mnuDesignItemDelete.Visible = True
                mnuDesignItemBar2.Visible = True
                ' The ordering entries act within the current layer, so they appear only when the
                ' item is in that layer's item list.
                Dim bInCurrentLayer As Boolean = pGetCurrentDesignTools().CurrentLayer.Items.Contains(item)
                mnuDesignItemBringAhead.Visible = bInCurrentLayer
                mnuDesignItemBringOnTop.Visible = bInCurrentLayer
                mnuDesignItemSendToBottom.Visible = bInCurrentLayer
                mnuDesignItemSendBehind.Visible = bInCurrentLayer
                mnuDesignItemBar3.Visible = bInCurrentLayer
                ' Flip depends on CanBeResized, and rotate on CanBeRotated. Bar 4 shows when any
                ' of flip, rotate or change-to is visible.
                mnuDesignItemFlip.Visible = item.CanBeResized
                mnuDesignItemRotate.Visible = item.CanBeRotated
                mnuDesignItemChangeTo.Visible = pGetCurrentDesignTools().CurrentItem.HaveEditablePoints
                mnuDesignItemBar4.Visible = item.CanBeResized Or item.CanBeRotated Or pGetCurrentDesignTools().CurrentItem.HaveEditablePoints
                mnuDesignItemPlot.Visible = item.CanBeBinded
                mnuDesignItemBar5.Visible = item.CanBeBinded
                ' The lock entry needs the item to be both movable and lockable. Its check mark
                ' shows the item's current lock state.
                mnuDesignItemLock.Visible = item.CanBeMoved And item.CanBeLocked
                mnuDesignItemLock.Checked = item.Locked
                mnuDesignItemHiddenInDesign.Visible = item.CanBeHiddenInDesign
                mnuDesignItemHiddenInDesign.Checked = item.HiddenInDesign
                mnuDesignItemBar6.Visible = item.CanBeHiddenInDesign
                mnuDesignItemSendCopyTo.Visible = item.CanBeSendedToOtherDesign
                mnuDesignItemBar8.Visible = item.CanBeSendedToOtherDesign

            End If

        Catch ex As Exception
        End Try

        ' This runs after the Try block, so the info entry is refreshed even when reading the item
        ' state failed.
        pMapInfoMenu(mnuDesignItem.Location, mnuDesignItemInfo)
    End Sub

    Private Sub mnuDesignItemImageRealSizeImage_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuDesignItemImageRealSizeImage.Click
        ' Scale 1 gives the image its plain physical size; the other entries pass 100, 250 and 500
        ' as multipliers.
        pItemImageRealSize(1)
    End Sub

    Private Sub mnuDesignItemImageRealSize100_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuDesignItemImageRealSize100.Click
        pItemImageRealSize(100)
    End Sub

    Private Sub mnuDesignItemImageRealSize250_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuDesignItemImageRealSize250.Click
        pItemImageRealSize(250)
    End Sub

    Private Sub mnuDesignItemImageRealSize500_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuDesignItemImageRealSize500.Click
        pItemImageRealSize(500)
    End Sub

    ''' <summary>
    ''' Resizes an image item to its pixel size divided by its resolution, multiplied by 0.0254
    ''' (metres per inch) and then by Scale. Example: a 2000 px wide image at 200 dpi is 10 in,
    ''' which becomes 0.254 at Scale 1 and 25.4 at Scale 100. Any failure, such as a non-image
    ''' current item, is swallowed and nothing changes.
    ''' </summary>
    Private Sub pItemImageRealSize(ByVal Scale As Integer)
        Try
            Dim tool As cSurveyPC.cSurvey.Helper.Editor.cEditDesignTools = pGetCurrentDesignTools()
            Dim item As cSurveyPC.cSurvey.Design.Items.cItemImage = tool.CurrentItem
            Dim sz As SizeF = item.ImageSize
            Dim res As PointF = item.ImageResolution
            ' Width and height use their own resolution axes, X and Y, so images with non-square
            ' pixels keep their physical proportions.
            sz.Width = sz.Width / res.X * 0.0254 * Scale
            sz.Height = sz.Height / res.Y * 0.0254 * Scale
            item.ResizeTo(sz)
            tool.TakeUndoSnapshot()
            pObjectPropertyLoad()
            pMapInvalidate()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub mnuViewPlotSegments_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuViewPlotSegments.Click
        ' The menu check drives DrawSegments. The survey is then fully redrawn with pSurveyRedraw
        ' instead of only invalidating the map.
        mnuViewPlotSegments.Checked = Not mnuViewPlotSegments.Checked
        oCurrentOptions.DrawSegments = mnuViewPlotSegments.Checked
        pObjectPropertyLoad()
        pSurveyRedraw()
    End Sub

    Private Sub chk3DPlotShowModel_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chk3DPlotShowModel.CheckedChanged
        ' The panel's enabled state follows the checkbox even while events are suppressed. That
        ' way, loading options into the controls still greys out the model settings; only the
        ' option write and the redraw are skipped.
        pnl3dPlotModel.Enabled = chk3DPlotShowModel.Checked
        If bDisabledObjectPropertyEvent Then Exit Sub
        oCurrentOptions.DrawModel = chk3DPlotShowModel.Checked
        p3DModelRedraw()
    End Sub

    Private Sub cbo3dPlotModelMode_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbo3dPlotModelMode.SelectedIndexChanged
        ' While bDisabledObjectPropertyEvent is set, the control changes without touching the
        ' options or redrawing.
        If bDisabledObjectPropertyEvent Then Exit Sub
        ' The selected index is stored directly as the mode, so the combo entries must stay in the
        ' same order as the mode values.
        oCurrentOptions.DrawModelMode = cbo3dPlotModelMode.SelectedIndex
        p3DModelRedraw()
    End Sub

    Private Sub cbo3dPlotModelColoringMode_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbo3dPlotModelColoringMode.SelectedIndexChanged
        If bDisabledObjectPropertyEvent Then Exit Sub
        ' The coloring mode is also stored as a raw index, so the same rule about combo order
        ' applies here.
        oCurrentOptions.DrawModelColoringMode = cbo3dPlotModelColoringMode.SelectedIndex
        p3DModelRedraw()
    End Sub

    Private Sub chk3dModelColorGray_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chk3dModelColorGray.CheckedChanged
        If bDisabledObjectPropertyEvent Then Exit Sub
        oCurrentOptions.DrawModelColorGray = chk3dModelColorGray.Checked
        p3DModelRedraw()
    End Sub

    Private Sub p3DModelRedraw()
        ' The viewer gets the current options object and is then invalidated completely, not
        ' partially.
        oHolos.Options = oCurrentOptions
        pSurvey3DRedraw(cHolosViewer.InvalidateType.All)
    End Sub

    ''' <summary>
    ''' This handler also serves the "new from sequence" point entry. Items that cannot be divided
    ''' are ignored.
    ''' </summary>
    Private Sub mnuDesignItemGenericDivide_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuDesignItemGenericDivide.Click, mnuDesignItemPointNewFromSequence1.Click
        Try
            Dim item As cSurveyPC.cSurvey.Design.cItem = pGetCurrentDesignTools().CurrentItem
            If item.CanBeDivided Then
                ' The wait cursor is pushed before the divide and popped in Finally, so the
                ' pointer is restored even if Divide throws.
                oMousePointer.Push(Cursors.WaitCursor)
                Try
                    pGetCurrentDesignTools().CurrentLayer.Items.Divide(item)
                Finally
                    oMousePointer.Pop()
                End Try
                ' Editing of the current item is ended after the divide, and then the whole survey
                ' is redrawn.
                pGetCurrentDesignTools().EndItem(True)
                pSurveyRedraw()
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub mnuDesignItemGenericCombine_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuDesignItemGenericCombine.Click
        Try
            ' Only the combine call is made here; no undo snapshot or redraw follows in this
            ' handler. The map cursor then switches to Help.
            pGetCurrentDesignTools().CombineItem(pGetCurrentDesignTools().CurrentItem)
            picMap.Cursor = Cursors.Help
        Catch ex As Exception
        End Try
    End Sub

    Private Sub mnuDesignItemItemsCombineGroup_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuDesignItemItemsCombineGroup.Click
        ' Passing Nothing keeps the combined item in the layer it already belongs to.
        pItemsCombine(Nothing)
    End Sub

    Private Sub mnuDesignItemItemsCombineRockClipart_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuDesignItemItemsCombineRockClipart.Click, mnuDesignItemItemsCombineConcretionClipart.Click
        ' The rock and concretion entries both send the result to the same RocksAndConcretion
        ' layer.
        pItemsCombine(oCurrentDesign.Layers(cSurveyPC.cSurvey.Design.cLayers.LayerTypeEnum.RocksAndConcretion))
    End Sub

    Private Sub mnuDesignItemItemsCombineSignClipart_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuDesignItemItemsCombineSignClipart.Click
        pItemsCombine(oCurrentDesign.Layers(cSurveyPC.cSurvey.Design.cLayers.LayerTypeEnum.Signs))
    End Sub

    ' The selected items become one item (the first, holding the lines of all); Layer, if given, takes it.
    Private Sub pItemsCombine(ByVal Layer As cSurveyPC.cSurvey.Design.cLayer)
        Try
            Dim tool As cSurveyPC.cSurvey.Helper.Editor.cEditDesignTools = pGetCurrentDesignTools()
            ' Members that cannot be combined are filtered out. If none remain, the method exits
            ' before any change or cursor push.
            Dim oItems As List(Of cSurveyPC.cSurvey.Design.cItem) = DirectCast(tool.CurrentItem, cItemItems).Where(Function(oItem) oItem.CanBeCombined).ToList
            If oItems.Count = 0 Then Exit Sub
            Dim oFirst As cSurveyPC.cSurvey.Design.cItem = oItems(0)
            oMousePointer.Push(Cursors.WaitCursor)
            ' The first remaining member is the target. Every other member is merged into it in
            ' list order, through the item list of the first member's layer.
            For Each oOther As cSurveyPC.cSurvey.Design.cItem In oItems.Skip(1)
                oFirst.Layer.Items.Combine(oFirst, oOther)
            Next
            If Layer IsNot Nothing Then Layer.Items.Add(oFirst)
            oMousePointer.Pop()
            ' The combined item becomes the current selection before the undo snapshot is taken.
            ' The layer tree is reloaded so it shows the new layer content.
            tool.SelectItem(oFirst)
            tool.TakeUndoSnapshot()
            pSurveyLoadTreeLayers()
            pMapInvalidate()
        Catch ex As Exception
            ' Unlike the other item handlers, a failure here is logged instead of silently
            ' dropped.
            pLogAdd(ex)
        End Try
    End Sub

    Private Sub mnuDesignItemGenericReorderSequence_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuDesignItemGenericReorderSequence.Click
        Try
            Dim tool As cSurveyPC.cSurvey.Helper.Editor.cEditDesignTools = pGetCurrentDesignTools()
            ' Sequences are reordered on the item's point list, then recorded as an undo step and
            ' repainted. The property panel is not reloaded.
            tool.CurrentItem.Points.ReorderSequences()
            tool.TakeUndoSnapshot()
            pMapInvalidate()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub mnuDesignItemRotate15_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuDesignItemRotate15.Click
        Try
            Dim tool As cSurveyPC.cSurvey.Helper.Editor.cEditDesignTools = pGetCurrentDesignTools()
            ' The 15 and 45 entries share the same steps: rotate by the fixed amount, take an undo
            ' snapshot, repaint.
            tool.CurrentItem.Rotate(15)
            tool.TakeUndoSnapshot()
            pMapInvalidate()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub mnuDesignItemRotate45_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuDesignItemRotate45.Click
        Try
            Dim tool As cSurveyPC.cSurvey.Helper.Editor.cEditDesignTools = pGetCurrentDesignTools()
            tool.CurrentItem.Rotate(45)
            tool.TakeUndoSnapshot()
            pMapInvalidate()
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' The order of the Add calls sets each entry's index in its combo box, and the custom entry
    ''' comes last in each list. Lists are cleared first, so calling this again does not duplicate
    ''' entries.
    ''' </summary>
    Public Sub pObjectPropertyInitialize()
        '  paint objects
        cboPropPenPattern.Items.Clear()
        cboPropPenPattern.Items.Add(oSurvey.EditPaintObjects.GenericPens.None)
        cboPropPenPattern.Items.Add(oSurvey.EditPaintObjects.GenericPens.CavePen)
        cboPropPenPattern.Items.Add(oSurvey.EditPaintObjects.GenericPens.PresumedCavePen)
        cboPropPenPattern.Items.Add(oSurvey.EditPaintObjects.GenericPens.TooNarrowCavePen)
        cboPropPenPattern.Items.Add(oSurvey.EditPaintObjects.GenericPens.UnderlyingCavePen)
        cboPropPenPattern.Items.Add(oSurvey.EditPaintObjects.GenericPens.Pen)
        cboPropPenPattern.Items.Add(oSurvey.EditPaintObjects.GenericPens.PresumedPen)
        cboPropPenPattern.Items.Add(oSurvey.EditPaintObjects.GenericPens.CliffUpPen)
        cboPropPenPattern.Items.Add(oSurvey.EditPaintObjects.GenericPens.PresumedCliffUpPen)
        cboPropPenPattern.Items.Add(oSurvey.EditPaintObjects.GenericPens.CliffDownPen)
        cboPropPenPattern.Items.Add(oSurvey.EditPaintObjects.GenericPens.PresumedCliffDownPen)
        cboPropPenPattern.Items.Add(oSurvey.EditPaintObjects.GenericPens.GradientUpPen)
        cboPropPenPattern.Items.Add(oSurvey.EditPaintObjects.GenericPens.PresumedGradientUpPen)
        cboPropPenPattern.Items.Add(oSurvey.EditPaintObjects.GenericPens.GradientDownPen)
        cboPropPenPattern.Items.Add(oSurvey.EditPaintObjects.GenericPens.PresumedGradientDownPen)
        cboPropPenPattern.Items.Add(oSurvey.EditPaintObjects.GenericPens.GenericPen)
        cboPropPenPattern.Items.Add(oSurvey.EditPaintObjects.GenericPens.PresumedGenericPen)
        cboPropPenPattern.Items.Add(oSurvey.EditPaintObjects.GenericPens.TightPen)
        cboPropPenPattern.Items.Add(oSurvey.EditPaintObjects.GenericPens.PresumedTightPen)
        cboPropPenPattern.Items.Add(oSurvey.EditPaintObjects.GenericPens.OverhangUpPen)
        cboPropPenPattern.Items.Add(oSurvey.EditPaintObjects.GenericPens.PresumedOverhangUpPen)
        cboPropPenPattern.Items.Add(oSurvey.EditPaintObjects.GenericPens.OverhangDownPen)
        cboPropPenPattern.Items.Add(oSurvey.EditPaintObjects.GenericPens.PresumedOverhangDownPen)
        cboPropPenPattern.Items.Add(oSurvey.EditPaintObjects.GenericPens.MeanderPen)
        cboPropPenPattern.Items.Add(oSurvey.EditPaintObjects.GenericPens.PresumedMeanderPen)
        cboPropPenPattern.Items.Add(oSurvey.EditPaintObjects.GenericPens.IcePen)
        cboPropPenPattern.Items.Add(oSurvey.EditPaintObjects.GenericPens.PresumedIcePen)
        cboPropPenPattern.Items.Add(oSurvey.EditPaintObjects.GenericPens.FromCustom(Color.Black, GetLocalizedString("main.textpart41"), 1, cSurveyPC.cSurvey.Design.cPen.PenStylesEnum.Solid, Nothing, cSurveyPC.cSurvey.Design.cPen.DecorationStylesEnum.None, 0, cSurveyPC.cSurvey.Design.cPen.DecorationAlignmentEnum.Outer))
        ' Every listed pen gets local line width 0.05 and zoom 1, while brushes below get zoom 2.
        ' This gives the previews a uniform look in the combo boxes.
        For Each p As cSurveyPC.cSurvey.Design.cPen In cboPropPenPattern.Items
            p.LocalLineWidth = 0.05
            p.LocalZoomFactor = 1
        Next

        cboPropBrushPattern.Items.Clear()
        cboPropBrushPattern.Items.Add(oSurvey.EditPaintObjects.GenericBrushes.None)
        cboPropBrushPattern.Items.Add(oSurvey.EditPaintObjects.GenericBrushes.Solid)
        cboPropBrushPattern.Items.Add(oSurvey.EditPaintObjects.GenericBrushes.Sand)
        cboPropBrushPattern.Items.Add(oSurvey.EditPaintObjects.GenericBrushes.Pebbles)
        cboPropBrushPattern.Items.Add(oSurvey.EditPaintObjects.GenericBrushes.Flow)
        cboPropBrushPattern.Items.Add(oSurvey.EditPaintObjects.GenericBrushes.Water)
        cboPropBrushPattern.Items.Add(oSurvey.EditPaintObjects.GenericBrushes.NotStandardWater)
        cboPropBrushPattern.Items.Add(oSurvey.EditPaintObjects.GenericBrushes.SignSolid)
        cboPropBrushPattern.Items.Add(oSurvey.EditPaintObjects.GenericBrushes.SmallDebrits)
        cboPropBrushPattern.Items.Add(oSurvey.EditPaintObjects.GenericBrushes.BigDebrits)
        cboPropBrushPattern.Items.Add(oSurvey.EditPaintObjects.GenericBrushes.SnowOrIce)
        cboPropBrushPattern.Items.Add(oSurvey.EditPaintObjects.GenericBrushes.FromCustom(Color.Black, GetLocalizedString("main.textpart41"), cSurveyPC.cSurvey.Design.cBrush.HatchTypeEnum.None))
        For Each b As cSurveyPC.cSurvey.Design.cBrush In cboPropBrushPattern.Items
            b.LocalLineWidth = 0.05
            b.LocalZoomFactor = 2
        Next

        cboPropTextStyle.Items.Clear()
        cboPropTextStyle.Items.Add(oSurvey.EditPaintObjects.GenericFonts.Generic)
        cboPropTextStyle.Items.Add(oSurvey.EditPaintObjects.GenericFonts.Title)
        cboPropTextStyle.Items.Add(oSurvey.EditPaintObjects.GenericFonts.CaveName)
        cboPropTextStyle.Items.Add(oSurvey.EditPaintObjects.GenericFonts.CaveComplexName)
        cboPropTextStyle.Items.Add(oSurvey.EditPaintObjects.GenericFonts.TrigPoint)
        cboPropTextStyle.Items.Add(oSurvey.EditPaintObjects.GenericFonts.Note)
        ' The custom font entry is built with an empty name, size 0 and black color.
        cboPropTextStyle.Items.Add(oSurvey.EditPaintObjects.GenericFonts.FromCustom("", 0, Color.Black, False, False, False))

        cboPropTextFontChar.Items.Clear()
        Dim fList As New System.Drawing.Text.InstalledFontCollection()
        ' Index 0 of the font list is a localized placeholder, followed by the installed families
        ' in collection order. Index 0 is therefore not a font name.
        cboPropTextFontChar.Items.Add(GetLocalizedString("main.textpart40"))
        For Each fl As FontFamily In fList.Families
            cboPropTextFontChar.Items.Add(fl.Name)
        Next

        '  elements
        cboPropSign.Items.Clear()
        ' There is one sign entry per enum value, in GetValues order. The caption key adds the
        ' numeric value of the sign ("D" format) to "main.sign"; for example, value 3 reads key
        ' main.sign3.
        For Each st As cSurveyPC.cSurvey.Design.Items.cIItemSign.SignEnum In [Enum].GetValues(GetType(cSurveyPC.cSurvey.Design.Items.cIItemSign.SignEnum))
            cboPropSign.Items.Add(GetLocalizedString("main.sign" & st.ToString("D")))
        Next

        '  riempi toolbar colori
        pPenToolbarFill()

        ' The property panel is loaded last, after every list is filled, so its selections can
        ' find their entries.
        pObjectPropertyLoad()
    End Sub

    Private Sub cboSessionList_DrawItem(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles cboSessionList.DrawItem
        Try
            ' Index is negative when there is no item to draw, and then nothing is painted.
            If e.Index >= 0 Then
                Dim g As Graphics = e.Graphics
                Dim oSession As cSurveyPC.cSurvey.cSession = cboSessionList.Items(e.Index)
                Dim bSelected As Boolean = ((e.State And DrawItemState.Selected) = DrawItemState.Selected)
                Dim rc As Rectangle = e.Bounds
                If bSelected Then
                    g.FillRectangle(System.Drawing.SystemBrushes.Highlight, rc)
                Else
                    g.FillRectangle(System.Drawing.SystemBrushes.Window, rc)
                End If
                Dim sf As New StringFormat
                sf.LineAlignment = StringAlignment.Center
                sf.Trimming = StringTrimming.EllipsisCharacter
                If bSelected Then
                    ' Each entry shows the date and the description on two lines, vertically
                    ' centred and trimmed with an ellipsis. A date whose OLE Automation value is 0
                    ' is shown as empty text.
                    g.DrawString(CStr(IIf(oSession.Date.ToOADate = 0, "", oSession.Date) & vbCrLf & oSession.Description), cboSessionList.Font, System.Drawing.SystemBrushes.HighlightText, rc, sf)
                Else
                    g.DrawString(CStr(IIf(oSession.Date.ToOADate = 0, "", oSession.Date) & vbCrLf & oSession.Description), cboSessionList.Font, System.Drawing.SystemBrushes.WindowText, rc, sf)
                End If
                sf.Dispose()
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub cboPropBrushPattern_DrawItem(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles cboPropBrushPattern.DrawItem
        Try
            Dim g As Graphics = e.Graphics
            g.CompositingQuality = Drawing2D.CompositingQuality.HighQuality
            g.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
            g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            g.TextRenderingHint = System.Drawing.Text.TextRenderingHint.ClearTypeGridFit
            Dim bSelected As Boolean = ((e.State And DrawItemState.Selected) = DrawItemState.Selected)
            If bSelected Then
                g.FillRectangle(System.Drawing.SystemBrushes.Highlight, e.Bounds)
            Else
                g.FillRectangle(System.Drawing.SystemBrushes.Window, e.Bounds)
            End If
            ' The thumbnail is a square whose side is the row height minus 4, inset by 2 px and
            ' framed in dark gray. The name starts just past it. Example: with bounds left 0 and
            ' height 20, the thumbnail is 16 by 16 at x 2, and the text runs from x 22 to the
            ' right edge.
            Dim brush As cSurveyPC.cSurvey.Design.cBrush = cboPropBrushPattern.Items(e.Index)
            Dim img As Image = brush.GetThumbnailImage(oDefaultOptions,
                                                       cSurveyPC.cSurvey.Design.cItem.PaintOptionsEnum.None,
                                                       cSurveyPC.cSurvey.Design.cItem.SelectionModeEnum.None,
                                                       e.Bounds.Height - 4, e.Bounds.Height - 4)
            g.DrawImageUnscaled(img, e.Bounds.Left + 2, e.Bounds.Top + 2)
            Dim p As New Pen(Brushes.DarkGray)
            g.DrawRectangle(p, e.Bounds.Left + 2, e.Bounds.Top + 2, e.Bounds.Height - 4, e.Bounds.Height - 4)
            p.Dispose()
            Dim r As New RectangleF(e.Bounds.Left + e.Bounds.Height + 2, e.Bounds.Top, e.Bounds.Right - (e.Bounds.Left + e.Bounds.Height + 2), e.Bounds.Height)
            Dim sf As New StringFormat()
            sf.LineAlignment = StringAlignment.Center
            sf.Trimming = StringTrimming.EllipsisCharacter
            If bSelected Then
                g.DrawString(brush.Name, cboPropBrushPattern.Font, System.Drawing.SystemBrushes.HighlightText, r, sf)
            Else
                g.DrawString(brush.Name, cboPropBrushPattern.Font, System.Drawing.SystemBrushes.WindowText, r, sf)
            End If
            sf.Dispose()
        Catch ex As Exception
        End Try
    End Sub
End Class
End Namespace
