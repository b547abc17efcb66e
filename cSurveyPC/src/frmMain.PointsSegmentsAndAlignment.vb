' Handlers on the main form for editing the current design item and the shots behind it. They
' cover the point context menu, which adds, divides and rejoins point sequences and copies them
' out into new items, plus shot direction, building a border from splays, and the text, brush,
' lock, snap-to-grid, alignment, popup and select-all controls. Sequence edits share one path:
' pSequencesGet gives the item's sequences as lists of cPoint, with iIndex marking the one that
' holds the current point, and the edited lists go back through pSequencesSet. Most item edits
' then run TakeUndoSnapshot, reload the property panel with pObjectPropertyLoad and redraw with
' pMapInvalidate, in that order. Property handlers return at once while
' bDisabledObjectPropertyEvent is set, and bulk shot edits raise bDisableSegmentsChangeEvent
' around their loops.
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports BrightIdeasSoftware
Imports cSurveyPC.cSurvey
Imports cSurveyPC.cSurvey.Design
Imports cSurveyPC.cSurvey.Design.Items
Imports cSurveyPC.cSurvey.Helper
Imports cSurveyPC.cSurvey.Helper.Editor
Imports FTTLib

Namespace cSurveyPC
Partial Public Class frmMain
    Inherits cForm

    ''' <summary>
    ''' The property panel button and the point menu's Combine entry run the same routine.
    ''' </summary>
    Private Sub cmdPropPointsSequencesCombine_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPropPointsSequencesCombine.Click, mnuDesignItemPointSegmentCombine.Click
        pSequenceCombine()
    End Sub

    ''' <summary>
    ''' The property panel button and the point menu's Delete Segment entry both run
    ''' pSequenceDelete.
    ''' </summary>
    Private Sub cmdPropPointsSequencesDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPropPointsSequencesDelete.Click, mnuDesignItemPointDeleteSegment.Click
        pSequenceDelete()
    End Sub

    Private Sub cmdPropPointsSequencesClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPropPointsSequencesClose.Click
        pSequenceClose()
    End Sub

    ''' <summary>
    ''' The Revert button and the point menu's Revert entry share this handler.
    ''' </summary>
    Private Sub cmdPropPointsSequencesInvert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPropPointsSequencesRevert.Click, mnuDesignItemPointRevertSegment.Click
        pSequenceRevert()
    End Sub

    Private Sub mnuDesignItemPoint_Opening(sender As Object, e As CancelEventArgs) Handles mnuDesignItemPoint.Opening
        ' The Convert entries can only appear when bIsInDebug is set and the current item has a
        ' line type. A new point never shows them.
        Dim bAdvancedLineTypeEnabled As Boolean = bIsInDebug AndAlso pGetCurrentDesignTools().CurrentItem.HaveLineType

        ' A point that is not yet part of the item has no sequence to act on, so every entry about
        ' deleting it, its sequence, conversion, areas, new items and plotting is hidden.
        If pGetCurrentDesignTools().IsNewPoint Then
            mnuDesignItemPointDelete.Visible = False

            mnuDesignItemPointSegmentBar.Visible = False
            mnuDesignItemPointSegmentDivide.Visible = False
            mnuDesignItemPointSegmentDivideAndJoin.Visible = False
            mnuDesignItemPointSegmentCombine.Visible = False
            mnuDesignItemPointDeleteSegment.Visible = False
            mnuDesignItemPointCloseSegment.Visible = False
            mnuDesignItemPointRevertSegment.Visible = False

            mnuDesignItemPointConvertBar.Visible = False
            mnuDesignItemPointConvert.Visible = False

            mnuDesignItemAreaFromSequenceBar.Visible = False
            mnuDesignItemAreaFromSequence.Visible = False

            mnuDesignItemPointNewFromSequenceBar.Visible = False
            mnuDesignItemPointNewFromSequence0.Visible = False
            mnuDesignItemPointNewFromSequence1.Visible = False

            mnuDesignItemPointPlotBar.Visible = False
            mnuDesignItemPointPlot.Visible = False
        Else
            mnuDesignItemPointDelete.Visible = True

            ' Control points can't be deleted, and Add can't place a point after one, so both
            ' entries follow the point's type.
            Dim pType As cPoint.PointTypeEnum = pGetCurrentDesignTools().CurrentItemPoint.Type
            mnuDesignItemPointAdd.Enabled = Not cPoint.IsControlPoint(pType)
            mnuDesignItemPointDelete.Enabled = Not cPoint.IsControlPoint(pType)

            mnuDesignItemPointSegmentBar.Visible = True
            mnuDesignItemPointSegmentDivide.Visible = True
            mnuDesignItemPointSegmentDivideAndJoin.Visible = True
            mnuDesignItemPointSegmentCombine.Visible = True
            ' Combine needs an end of a sequence that is not an end of the whole item. Example: in
            ' an item with sequences A and B, the last point of A is IsLast but not IsLastOfAll,
            ' so Combine is enabled there. The last point of B is IsLastOfAll, so it is disabled.
            ' An inner point is neither first nor last, so it is disabled too.
            mnuDesignItemPointSegmentCombine.Enabled = Not (cPoint.IsFirstOfAll(pType) Or cPoint.IsLastOfAll(pType)) And (cPoint.IsFirst(pType) Or cPoint.IsLast(pType))
            mnuDesignItemPointDeleteSegment.Visible = True
            mnuDesignItemPointCloseSegment.Visible = True
            mnuDesignItemPointRevertSegment.Visible = True
            ' Dividing needs an inner point of its sequence. Any kind of end, or a control point,
            ' disables both divide entries. This matches the index checks in their handlers.
            mnuDesignItemPointSegmentDivide.Enabled = Not cPoint.IsControlPoint(pType) And Not cPoint.IsFirstOfAll(pType) And Not cPoint.IsLastOfAll(pType) And Not cPoint.IsFirst(pType) And Not cPoint.IsLast(pType)
            mnuDesignItemPointSegmentDivideAndJoin.Enabled = Not cPoint.IsControlPoint(pType) And Not cPoint.IsFirstOfAll(pType) And Not cPoint.IsLastOfAll(pType) And Not cPoint.IsFirst(pType) And Not cPoint.IsLast(pType)

            mnuDesignItemPointConvertBar.Visible = bAdvancedLineTypeEnabled
            mnuDesignItemPointConvert.Visible = bAdvancedLineTypeEnabled


            ' Area From Sequence needs an item with a line type and editable points, on a layer
            ' whose type comes after Auxiliary in the layer type enum.
            Dim bShowBar = pGetCurrentDesignTools().CurrentItem.HaveLineType And pGetCurrentDesignTools().CurrentItem.HaveEditablePoints And pGetCurrentDesignTools().CurrentItem.Layer.Type > cSurvey.Design.cLayer.LayerTypeEnum.Auxiliary
            mnuDesignItemAreaFromSequenceBar.Visible = bShowBar
            mnuDesignItemAreaFromSequence.Visible = bShowBar

            'NewFromSequence
            mnuDesignItemPointNewFromSequenceBar.Visible = True
            ' Both entries are shown for any existing point. mnuDesignItemPointNewFromSequence0
            ' still does nothing when the item has a single sequence.
            mnuDesignItemPointNewFromSequence0.Visible = True
            mnuDesignItemPointNewFromSequence1.Visible = True

            ' Plot runs the same Rebind handler as the property panel's Rebind button.
            mnuDesignItemPointPlotBar.Visible = True
            mnuDesignItemPointPlot.Visible = True
        End If
    End Sub

    ' A point not yet added is added; else a new point goes halfway to the next point of the
    ' sequence (at its end, halfway from the previous one) and becomes the current point.
    Private Sub mnuDesignItemPointAdd_Click(sender As Object, e As EventArgs) Handles mnuDesignItemPointAdd.Click
        Dim oDesignTools As cEditDesignTools = pGetCurrentDesignTools()
        ' A point still being placed is only committed with EndItemPoint, and the map is redrawn.
        ' Nothing is inserted.
        If oDesignTools.IsNewPoint Then
            oDesignTools.EndItemPoint()
            pMapInvalidate()
            Exit Sub
        End If
        Dim iIndex As Integer
        Dim oLists As List(Of List(Of cPoint)) = pSequencesGet(iIndex)
        If oLists Is Nothing Then Exit Sub
        Dim oList As List(Of cPoint) = oLists(iIndex)
        ' Clamping to Count - 2 keeps iPoint + 1 inside the list. Example: with 4 points and the
        ' current point at index 3 (the last), Min(3, 2) gives 2. The new point then goes between
        ' indexes 2 and 3, halfway from the previous point. A point not found (IndexOf -1) or a
        ' one-point sequence (Count - 2 = -1) gives a negative index and nothing happens.
        Dim iPoint As Integer = Math.Min(oList.IndexOf(oDesignTools.CurrentItemPoint), oList.Count - 2)
        If iPoint < 0 Then Exit Sub
        ' Midpoint of the two neighbours. Example: (0, 0) and (10, 4) give (5, 2).
        Dim oPoint As New cPoint((oList(iPoint).X + oList(iPoint + 1).X) / 2, (oList(iPoint).Y + oList(iPoint + 1).Y) / 2)
        oList.Insert(iPoint + 1, oPoint)
        ' The sequences are written back before EditItemPoint, so the point made current is
        ' already among the item's points.
        pSequencesSet(oLists)
        oDesignTools.EditItemPoint(oPoint)
    End Sub

    Private Sub mnuDesignItemPointDelete_Click(sender As Object, e As EventArgs) Handles mnuDesignItemPointDelete.Click
        pDesignItemDelete()
    End Sub

    ' The sequence ends at the point; a copy of the point, with the sequence's pen, starts the rest.
    Private Sub mnuDesignItemPointSegmentDivide_Click(sender As Object, e As EventArgs) Handles mnuDesignItemPointSegmentDivide.Click
        Dim iIndex As Integer
        Dim oLists As List(Of List(Of cPoint)) = pSequencesGet(iIndex)
        If oLists Is Nothing Then Exit Sub
        Dim oList As List(Of cPoint) = oLists(iIndex)
        Dim iPoint As Integer = oList.IndexOf(pGetCurrentDesignTools().CurrentItemPoint)
        ' The first and last points are refused, since dividing there would leave one part with
        ' only the divide point.
        If iPoint <= 0 OrElse iPoint >= oList.Count - 1 Then Exit Sub
        ' Both parts share the divide point's position, so they still meet. The new part gets its
        ' own cPen built from the pen on the sequence's first point.
        Dim oRest As New List(Of cPoint) From {pPointCopy(oList(iPoint), oList(0).Pen)}
        oRest.AddRange(oList.Skip(iPoint + 1))
        ' Worked example: 5 points divided at index 2. oRest is a copy of point 2 plus points 3
        ' and 4. RemoveRange(3, 2) leaves points 0 to 2 in oList.
        oList.RemoveRange(iPoint + 1, oList.Count - iPoint - 1)
        ' The new part goes right after the divided one, so the other sequences keep their order.
        oLists.Insert(iIndex + 1, oRest)
        pSequencesSet(oLists)
    End Sub

    ' The sequence is divided at the point and its two parts joined the other way round, so that it
    ' starts and ends at the point (a closed sequence stays closed, now opened at the point).
    Private Sub mnuDesignItemPointSegmentDivideAndJoin_Click(sender As Object, e As EventArgs) Handles mnuDesignItemPointSegmentDivideAndJoin.Click
        Dim iIndex As Integer
        Dim oLists As List(Of List(Of cPoint)) = pSequencesGet(iIndex)
        If oLists Is Nothing Then Exit Sub
        Dim oList As List(Of cPoint) = oLists(iIndex)
        Dim iPoint As Integer = oList.IndexOf(pGetCurrentDesignTools().CurrentItemPoint)
        If iPoint <= 0 OrElse iPoint >= oList.Count - 1 Then Exit Sub
        ' The pen stays with whichever point starts the sequence. It is taken off the old first
        ' point, which ends up inside the joined list, and is put back on the new first point
        ' below.
        Dim oPen As cPen = oList(0).Pen
        oList(0).Pen = Nothing
        ' The joined sequence starts with the divide point itself and runs to the old end.
        Dim oJoined As List(Of cPoint) = oList.Skip(iPoint).ToList
        ' Then come the old start and the points before the divide point. When the sequence is
        ' closed (last equals first), the old first point is skipped because its twin, the old
        ' last point, is already in place. Example: closed A,B,C,D,A divided at C gives C,D,A then
        ' B. Open A,B,C,D divided at C gives C,D,A,B.
        oJoined.AddRange(oList.Take(iPoint).Skip(If(oList.Last.Point = oList.First.Point, 1, 0)))
        ' A pen-less copy of the divide point closes the result. The examples above become
        ' C,D,A,B,C.
        oJoined.Add(pPointCopy(oList(iPoint), Nothing))
        ' oJoined(0) is the original divide point object, not a copy, so the current point keeps
        ' its identity and now carries the pen.
        oJoined(0).Pen = oPen
        oLists(iIndex) = oJoined
        pSequencesSet(oLists)
    End Sub

    ''' <summary>
    ''' Only the position carries over, plus the pen when one is given. The pen is a new cPen for
    ''' oSurvey filled by CopyFrom, so the copy and the source hold separate pen objects. Nothing
    ''' passed means no pen is set.
    ''' </summary>
    Private Function pPointCopy(Point As cPoint, Pen As cPen) As cPoint
        Dim oPoint As New cPoint(Point.X, Point.Y)
        If Pen IsNot Nothing Then
            oPoint.Pen = New cPen(oSurvey)
            oPoint.Pen.CopyFrom(Pen)
        End If
        Return oPoint
    End Function

    ' A closed copy of the point's sequence (of three points at least) becomes a new item of the same kind, just above the item.
    Private Sub mnuDesignItemAreaFromSequence_Click(sender As Object, e As EventArgs) Handles mnuDesignItemAreaFromSequence.Click
        Dim iIndex As Integer
        Dim oLists As List(Of List(Of cPoint)) = pSequencesGet(iIndex)
        ' Fewer than three points can't enclose an area.
        If oLists Is Nothing OrElse oLists(iIndex).Count < 3 Then Exit Sub
        ' Every point is copied, each with its own pen copy, so the new item shares no cPoint with
        ' the original.
        Dim oList As List(Of cPoint) = oLists(iIndex).Select(Function(oPoint) pPointCopy(oPoint, oPoint.Pen)).ToList
        ' The first point is repeated only when the copy is not already closed. Example: A,B,C
        ' becomes A,B,C,A, while A,B,C,A stays as it is.
        If oList.Last.Point <> oList.First.Point Then oList.Add(pPointCopy(oList(0), Nothing))
        pItemNewFromSequences(oList)
    End Sub

    ' The point's sequence leaves the item for a new item of the same kind, just above the item.
    Private Sub mnuDesignItemPointNewFromSequence0_Click(sender As Object, e As EventArgs) Handles mnuDesignItemPointNewFromSequence0.Click
        Dim iIndex As Integer
        Dim oLists As List(Of List(Of cPoint)) = pSequencesGet(iIndex)
        ' An item with a single sequence is left alone, so the original always keeps at least one
        ' sequence.
        If oLists Is Nothing OrElse oLists.Count < 2 Then Exit Sub
        Dim oList As List(Of cPoint) = oLists(iIndex)
        ' The sequence is taken out and the rest written back before the new item is built. The
        ' clone therefore comes from the reduced item, and its points are replaced anyway. The
        ' removed list is reused as it is, because no item holds it any more.
        oLists.RemoveAt(iIndex)
        pGetCurrentDesignTools().CurrentItem.Points.SetSequences(oLists)
        pItemNewFromSequences(oList)
    End Sub

    ''' <summary>
    ''' The new item is a clone of the current item, so it keeps that item's kind, layer and
    ''' properties, with its points replaced by the given sequences. Inserting at IndexOf + 1 puts
    ''' it right after the original in the layer's item list. It then becomes the selection, one
    ''' undo snapshot records the change, and the layer tree and map are refreshed.
    ''' </summary>
    Private Sub pItemNewFromSequences(ParamArray Lists() As List(Of cPoint))
        Dim oDesignTools As cEditDesignTools = pGetCurrentDesignTools()
        Dim oItem As cItem = oDesignTools.CurrentItem
        Dim oNewItem As cItem = oItem.Clone()
        oNewItem.Points.SetSequences(Lists)
        oItem.Layer.Items.Insert(oItem.Layer.Items.IndexOf(oItem) + 1, oNewItem)
        oDesignTools.SelectItem(oNewItem)
        oDesignTools.TakeUndoSnapshot()
        pSurveyLoadTreeLayers()
        pMapInvalidate()
    End Sub

    Private Sub mnuDesignItemGenericWiden_Click(sender As System.Object, e As System.EventArgs) Handles mnuDesignItemGenericWiden.Click
    End Sub

    Private Sub mnuViewPlotShowAlso_DropDownOpening(sender As Object, e As EventArgs) Handles mnuViewPlotShowAlso.DropDownOpening
        ' The checks are read from the DrawSegmentsOptions flags each time the menu opens, so they
        ' follow changes made elsewhere. Example: with Surface set and Duplicate clear, only the
        ' first entry is checked.
        mnuViewPlotShowAlso1.Checked = (oCurrentOptions.DrawSegmentsOptions And cOptions.DrawSegmentsOptionsEnum.Surface) = cOptions.DrawSegmentsOptionsEnum.Surface
        mnuViewPlotShowAlso2.Checked = (oCurrentOptions.DrawSegmentsOptions And cOptions.DrawSegmentsOptionsEnum.Duplicate) = cOptions.DrawSegmentsOptionsEnum.Duplicate
    End Sub

    Private Sub mnuViewPlotShowAlso1_Click(sender As System.Object, e As System.EventArgs) Handles mnuViewPlotShowAlso1.Click
        ' The entry's check is flipped here, and its new state decides whether the Surface bit is
        ' set with Or or cleared with And Not. Other bits are kept. A redraw follows.
        mnuViewPlotShowAlso1.Checked = Not mnuViewPlotShowAlso1.Checked
        If mnuViewPlotShowAlso1.Checked Then
            oCurrentOptions.DrawSegmentsOptions = oCurrentOptions.DrawSegmentsOptions Or cOptions.DrawSegmentsOptionsEnum.Surface
        Else
            oCurrentOptions.DrawSegmentsOptions = oCurrentOptions.DrawSegmentsOptions And Not cOptions.DrawSegmentsOptionsEnum.Surface
        End If
        pSurveyRedraw()
    End Sub

    Private Sub mnuViewPlotShowAlso2_Click(sender As System.Object, e As System.EventArgs) Handles mnuViewPlotShowAlso2.Click
        ' Same toggle as above, for the Duplicate bit.
        mnuViewPlotShowAlso2.Checked = Not mnuViewPlotShowAlso2.Checked
        If mnuViewPlotShowAlso2.Checked Then
            oCurrentOptions.DrawSegmentsOptions = oCurrentOptions.DrawSegmentsOptions Or cOptions.DrawSegmentsOptionsEnum.Duplicate
        Else
            oCurrentOptions.DrawSegmentsOptions = oCurrentOptions.DrawSegmentsOptions And Not cOptions.DrawSegmentsOptionsEnum.Duplicate
        End If
        pSurveyRedraw()
    End Sub

    Private Sub cboPropBrushPatternType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboPropBrushPatternType.SelectedIndexChanged
        Try
            If bDisabledObjectPropertyEvent Then Exit Sub
            Dim oDesignTools As cEditDesignTools = pGetCurrentDesignTools()
            ' SelectedIndex is stored directly as the pattern type, so the combo's entries must
            ' stay in the order of the values they stand for.
            oDesignTools.CurrentItem.Brush.PatternType = cboPropBrushPatternType.SelectedIndex
            oDesignTools.TakeUndoSnapshot()
            pObjectPropertyLoad()
            pMapInvalidate()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub cboPropBrushPatternPen_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboPropBrushPatternPen.SelectedIndexChanged
        Try
            If bDisabledObjectPropertyEvent Then Exit Sub
            Dim oDesignTools As cEditDesignTools = pGetCurrentDesignTools()
            ' As with the pattern type, the list position becomes the pen style value.
            oDesignTools.CurrentItem.Brush.PatternPenStyle = cboPropBrushPatternPen.SelectedIndex
            oDesignTools.TakeUndoSnapshot()
            pObjectPropertyLoad()
            pMapInvalidate()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub chkDesignUnselectedLevelDrawingMode0_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDesignUnselectedLevelDrawingMode0.CheckedChanged
        ' The three boxes act as one choice. Checking one sets the mode and unchecks the others.
        ' Each unchecked box's own handler then finds itself unchecked and does nothing. The mode
        ' comparison skips the work when the mode is already the one chosen.
        If oCurrentOptions.UnselectedLevelDrawingMode <> cSurvey.Design.cOptionsDesign.UnselectedLevelDrawingModeEnum.Wireframe And chkDesignUnselectedLevelDrawingMode0.Checked Then
            oCurrentOptions.UnselectedLevelDrawingMode = cSurvey.Design.cOptionsDesign.UnselectedLevelDrawingModeEnum.Wireframe
            chkDesignUnselectedLevelDrawingMode0.Checked = True
            chkDesignUnselectedLevelDrawingMode1.Checked = False
            chkDesignUnselectedLevelDrawingMode2.Checked = False
            pMapInvalidate()
        End If
    End Sub

    Private Sub chkDesignUnselectedLevelDrawingMode1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDesignUnselectedLevelDrawingMode1.CheckedChanged
        If oCurrentOptions.UnselectedLevelDrawingMode <> cSurvey.Design.cOptionsDesign.UnselectedLevelDrawingModeEnum.OnlyCaveBorders And chkDesignUnselectedLevelDrawingMode1.Checked Then
            oCurrentOptions.UnselectedLevelDrawingMode = cSurvey.Design.cOptionsDesign.UnselectedLevelDrawingModeEnum.OnlyCaveBorders
            chkDesignUnselectedLevelDrawingMode0.Checked = False
            chkDesignUnselectedLevelDrawingMode1.Checked = True
            chkDesignUnselectedLevelDrawingMode2.Checked = False
            pMapInvalidate()
        End If
    End Sub

    Private Sub chkDesignUnselectedLevelDrawingMode2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDesignUnselectedLevelDrawingMode2.CheckedChanged
        If oCurrentOptions.UnselectedLevelDrawingMode <> cSurvey.Design.cOptionsDesign.UnselectedLevelDrawingModeEnum.None And chkDesignUnselectedLevelDrawingMode2.Checked Then
            oCurrentOptions.UnselectedLevelDrawingMode = cSurvey.Design.cOptionsDesign.UnselectedLevelDrawingModeEnum.None
            chkDesignUnselectedLevelDrawingMode0.Checked = False
            chkDesignUnselectedLevelDrawingMode1.Checked = False
            chkDesignUnselectedLevelDrawingMode2.Checked = True
            pMapInvalidate()
        End If
    End Sub

    Private Sub mnuSegmentsTrigPoints_DropDownOpening(sender As Object, e As EventArgs) Handles mnuSegmentsTrigPoints.DropDownOpening
        ' From and To are enabled only when the shot's station name is among the survey's
        ' stations. A missing name is turned into an empty string before the lookup.
        If pGetCurrentTools().CurrentSegment Is Nothing Then
            mnuSegmentsTrigPointsFrom.Enabled = False
            mnuSegmentsTrigPointsTo.Enabled = False
        Else
            Dim sFrom = If(pGetCurrentTools().CurrentSegment.From, "")
            mnuSegmentsTrigPointsFrom.Enabled = oSurvey.TrigPoints.Contains(sFrom)

            Dim sTo = If(pGetCurrentTools().CurrentSegment.To, "")
            mnuSegmentsTrigPointsTo.Enabled = oSurvey.TrigPoints.Contains(sTo)
        End If

    End Sub

    ' The current shot's from / to station becomes the selected one in the stations list.
    Private Sub mnuSegmentsTrigPointsFrom_Click(sender As Object, e As EventArgs) Handles mnuSegmentsTrigPointsFrom.Click, mnuSegmentsTrigPointsTo.Click
        ' One handler serves both entries, and the sender decides whether the From or To station
        ' is looked up. The stations list is shown before its selection is set.
        Dim oSegment As cSurvey.cSegment = pGetCurrentTools().CurrentSegment
        pTrigpointsShow(True)
        lvTrigPoints.SelectedObject = oSurvey.TrigPoints(If(sender Is mnuSegmentsTrigPointsFrom, oSegment.From, oSegment.To))
    End Sub

    ' The data fields of the current shot go to the other selected shots.
    Private Sub mnuSegmentsReplicateData_Click(sender As Object, e As EventArgs) Handles mnuSegmentsReplicateData.Click
        Dim oSource As cSurvey.cSegment = pGetCurrentTools().CurrentSegment
        If oSource Is Nothing Then Exit Sub
        oMousePointer.Push(Cursors.WaitCursor)
        ' Change events are held off while the data fields are copied shot by shot. A single undo
        ' snapshot and one grid refresh follow, and the wait cursor is pushed and popped around
        ' all of it.
        bDisableSegmentsChangeEvent = True
        For Each oSegment As cSurvey.cSegment In pSegmentsFromGridSelection(True)
            ' The source can be part of the grid selection, so it is skipped rather than copied
            ' onto itself.
            If oSegment IsNot oSource Then oSegment.DataProperties.CopyFrom(oSource.DataProperties)
        Next
        bDisableSegmentsChangeEvent = False
        pGetCurrentTools().TakeUndoSnapshot()
        pSurveySegmentsRefresh(True)
        oMousePointer.Pop()
    End Sub

    ''' <summary>
    ''' True as soon as one shot is bound to the profile. An empty collection gives False.
    ''' </summary>
    Private Function pSegmentsIsProfileBinded(ByVal Segments As cSegmentCollection) As Boolean
        For Each oSegment As cSurvey.cSegment In Segments
            If oSegment.IsProfileBinded Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Same search as above, for the plan binding.
    ''' </summary>
    Private Function pSegmentsIsPlanBinded(ByVal Segments As cSegmentCollection) As Boolean
        For Each oSegment As cSurvey.cSegment In Segments
            If oSegment.IsPlanBinded Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Unlike Direction3, each unbound shot of the cave and branch is flipped on its own. Left
    ''' becomes Right and any other value becomes Left. Example: L,R,L becomes R,L,R. Nothing
    ''' happens when the clicked shot is bound to the profile.
    ''' </summary>
    Private Sub mnuDesignItemSegmentDirection4_Click(sender As System.Object, e As System.EventArgs) Handles mnuDesignItemSegmentDirection4.Click
        Dim oCurrentItem As cItemSegment = CType(pGetCurrentDesignTools().CurrentItem, cItemSegment)
        Dim oSegment As cSurvey.cSegment = oCurrentItem.Segment

        If oSegment.IsProfileBinded() Then Return

        oMousePointer.Push(Cursors.WaitCursor)
        bDisableSegmentsChangeEvent = True

        ' The loop reuses oSegment as its control variable, so afterwards oSegment no longer holds
        ' the clicked shot. Later steps read oCurrentItem.Segment for that reason.
        For Each oSegment In oSurvey.Segments.GetCaveSegments(oSegment.Cave, oSegment.Branch)
            With oSegment
                If Not .IsProfileBinded() Then
                    If .Direction = cSurvey.cSurvey.DirectionEnum.Left Then
                        .Direction = cSurvey.cSurvey.DirectionEnum.Right
                    Else
                        .Direction = cSurvey.cSurvey.DirectionEnum.Left
                    End If
                    .Save(False, cSurvey.cSegment.SaveOptionsEnum.None)
                End If
            End With
        Next

        ' Events come back on before the single undo snapshot, the survey recalculation and the
        ' property panel reload that cover the whole batch.
        bDisableSegmentsChangeEvent = False
        oTools.TakeUndoSnapshot()
        pSurveyCalculate(True)
        pPropertyItemSegment()

        oMousePointer.Pop()

        'SELECT CORRECTLY SEGMENTS 
        If oCurrentItem.Segment Is oTools.CurrentSegment Then
            oTools.SelectSegment(oCurrentItem.Segment)
        End If
    End Sub

    ' The shot's direction in the profile turns between left and right, as the shots grid's Inverted cell does.
    Private Sub mnuDesignItemSegmentInvert_Click(sender As System.Object, e As System.EventArgs) Handles mnuDesignItemSegmentInvert.Click
        Dim oSegment As cSurvey.cSegment = CType(pGetCurrentDesignTools().CurrentItem, cItemSegment).Segment
        If oSegment.IsProfileBinded() Then Return
        ' Left turns to Right, and any other direction turns to Left.
        pSegmentsDirectionSet({oSegment}, If(oSegment.Direction = cSurvey.cSurvey.DirectionEnum.Left, cSurvey.cSurvey.DirectionEnum.Right, cSurvey.cSurvey.DirectionEnum.Left))
    End Sub

    ' The shots of the branch that are not bound to the profile take the direction of the clicked one.
    Private Sub mnuDesignItemSegmentDirection3_Click(sender As System.Object, e As System.EventArgs) Handles mnuDesignItemSegmentDirection3.Click
        Dim oSegment As cSurvey.cSegment = CType(pGetCurrentDesignTools().CurrentItem, cItemSegment).Segment
        If oSegment.IsProfileBinded() Then Return
        pSegmentsDirectionSet(oSurvey.Segments.GetCaveSegments(oSegment.Cave, oSegment.Branch).Where(Function(oItem) Not oItem.IsProfileBinded()), oSegment.Direction)
    End Sub

    ''' <summary>
    ''' Shared by Invert and Direction3. Change events are held off while each shot is saved, then
    ''' one undo snapshot, one recalculation and one property reload follow.
    ''' </summary>
    Private Sub pSegmentsDirectionSet(Segments As IEnumerable(Of cSurvey.cSegment), Direction As cSurvey.cSurvey.DirectionEnum)
        oMousePointer.Push(Cursors.WaitCursor)
        bDisableSegmentsChangeEvent = True
        ' ToList runs the caller's query once, before any direction changes. A lazy filter such as
        ' Direction3's therefore picks its shots from the state before the edit.
        For Each oSegment As cSurvey.cSegment In Segments.ToList
            oSegment.Direction = Direction
            oSegment.Save(False, cSurvey.cSegment.SaveOptionsEnum.None)
        Next
        bDisableSegmentsChangeEvent = False
        oTools.TakeUndoSnapshot()
        pSurveyCalculate(True)
        pPropertyItemSegment()
        oMousePointer.Pop()
    End Sub

    Private Sub mnuDesignItemSegmentDirection_DropDownOpening(sender As Object, e As EventArgs) Handles mnuDesignItemSegmentDirection.DropDownOpening
        oMousePointer.Push(Cursors.WaitCursor)
        ' These shot menus expect the current item to be a cItemSegment; the cast throws for any
        ' other item.
        Dim oSegment As cSurvey.cSegment = CType(pGetCurrentDesignTools().CurrentItem, cItemSegment).Segment
        Dim Segments As cSegmentCollection = oSurvey.Segments.GetCaveSegments(oSegment.Cave, oSegment.Branch)

        ' Direction items 3 and 4 are disabled when any segment of this cave and branch is
        ' profile-bound.
        Dim bHasProfileBinded = pSegmentsIsProfileBinded(Segments)
        mnuDesignItemSegmentDirection3.Enabled = Not bHasProfileBinded
        mnuDesignItemSegmentDirection4.Enabled = Not bHasProfileBinded

        oMousePointer.Pop()
    End Sub

    Private Sub mnuDesignItemSegmentSplayCreateBorder_DropDownOpening(sender As Object, e As EventArgs) Handles mnuDesignItemSegmentSplayCreateBorder.DropDownOpening
        oMousePointer.Push(Cursors.WaitCursor)
        ' Any error while looking up the shots is dropped, and the entry keeps its last Enabled
        ' state. The cursor is popped after the Try, so it is restored either way.
        Try
            Dim oSegment As cSurvey.cSegment = CType(pGetCurrentDesignTools().CurrentItem, cItemSegment).Segment
            Dim Segments As cSegmentCollection = oSurvey.Segments.GetCaveSegments(oSegment.Cave, oSegment.Branch)
            ' A border can be made from splays only where the cave and branch have some.
            mnuDesignItemSegmentSplayCreateBorderPanel.Enabled = Segments.Any(Function(oItem) oItem.Splay)
        Catch
        End Try
        oMousePointer.Pop()
    End Sub

    ' A closed border of the cave and branch through the ends of their splays, taken in turn around their centre.
    Private Sub mnuDesignItemSegmentSplayCreateBorderPanel_Click(sender As Object, e As EventArgs) Handles mnuDesignItemSegmentSplayCreateBorderPanel.Click
        Dim oDesignTools As cEditDesignTools = pGetCurrentDesignTools()
        Dim oSegment As cSurvey.cSegment = CType(oDesignTools.CurrentItem, cItemSegment).Segment
        ' The ends of the valid splays of the clicked shot's cave and branch, in the coordinates
        ' of the current design type.
        Dim oEnds As List(Of PointF) = oSurvey.Segments.GetCaveSegments(oSegment.Cave, oSegment.Branch).Where(Function(oItem) oItem.Splay AndAlso oItem.IsValid).Select(Function(oItem) oItem.GetToPoint(oCurrentDesign.Type)).ToList
        ' With fewer than two ends no border is made.
        If oEnds.Count < 2 Then Exit Sub
        ' The centre is the plain average of the ends.
        Dim oCenter As New PointF(oEnds.Average(Function(oPoint) oPoint.X), oEnds.Average(Function(oPoint) oPoint.Y))
        ' Sorting by the Atan2 angle, from -π to π, walks around the centre. Example: around (0,
        ' 0) the ends (1, 0), (0, 1), (-1, 0) and (0, -1) have angles 0, π/2, π and -π/2. They
        ' come out as (0, -1), (1, 0), (0, 1), (-1, 0).
        oEnds = oEnds.OrderBy(Function(oPoint) Math.Atan2(oPoint.Y - oCenter.Y, oPoint.X - oCenter.X)).ToList
        ' Two ends make a line: a closed line needs three.
        If oEnds.Count > 2 Then oEnds.Add(oEnds(0))
        ' The border is created by the Borders layer for the shot's cave and branch. Its points
        ' are added from the paint coordinates collected above, then it becomes the selection, and
        ' the undo snapshot, layer tree reload and redraw follow.
        Dim oBorder As cItemFreeHandLine = CType(oCurrentDesign.Layers(cLayers.LayerTypeEnum.Borders), Layers.cLayerBorders).CreateBorder(oSegment.Cave, oSegment.Branch)
        For Each oPoint As PointF In oEnds
            oBorder.Points.AddFromPaintPoint(oPoint)
        Next
        oDesignTools.SelectItem(oBorder)
        oDesignTools.TakeUndoSnapshot()
        pSurveyLoadTreeLayers()
        pMapInvalidate()
    End Sub

    Private Sub chkPropSegmentsLocked_CheckedChanged(sender As Object, e As EventArgs) Handles chkPropSegmentsLocked.CheckedChanged
        If bDisabledObjectPropertyEvent Then Exit Sub
        Dim oDt As cEditDesignTools = pGetCurrentDesignTools()
        ' The flag is stored on the item, and the property panel is reloaded so the other controls
        ' reflect it.
        oDt.CurrentItem.SegmentsLocked = chkPropSegmentsLocked.Checked
        oDt.TakeUndoSnapshot()
        pObjectPropertyLoad()
        pMapInvalidate()
    End Sub

    ' Locks the item as the item menu's Lock does.
    Private Sub chkPropLock_CheckedChanged(sender As Object, e As EventArgs) Handles chkPropLock.CheckedChanged
        If bDisabledObjectPropertyEvent Then Exit Sub
        Dim oDt As cEditDesignTools = pGetCurrentDesignTools()
        oDt.CurrentItem.Locked = chkPropLock.Checked
        ' The lock button on frmMFT is kept in step with this box.
        frmMFT.btnPenLock.Checked = chkPropLock.Checked
        oDt.TakeUndoSnapshot()
        pMapInvalidate()
    End Sub

    Private Sub cmdPropSegmentsRebind_Click(sender As Object, e As EventArgs) Handles cmdPropSegmentsRebind.Click, mnuDesignItemPlot.Click, mnuDesignItemPointPlot.Click
        Dim oDt As cEditDesignTools = pGetCurrentDesignTools()
        oMousePointer.Push(Cursors.WaitCursor)
        ' The Finally pops the wait cursor even if Rebind throws. In that case the exception goes
        ' on, and no snapshot or reload happens.
        Try
            oDt.CurrentItem.Rebind()
        Finally
            oMousePointer.Pop()
        End Try
        oDt.TakeUndoSnapshot()
        pObjectPropertyLoad()
        pMapInvalidate()
    End Sub

    ' A bound shot picked in the list is shown in the shots grid; the map keeps its selection.
    Private Sub lvPropSegmentsBinded_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lvPropSegmentsBinded.SelectedIndexChanged
        ' Nothing happens while properties are loading or when nothing is picked. Only the first
        ' picked shot counts.
        If bDisabledObjectPropertyEvent OrElse lvPropSegmentsBinded.SelectedIndices.Count = 0 Then Exit Sub
        Dim oSegment As cSurvey.cSegment = pGetCurrentDesignTools().CurrentItem.BindedSegments(lvPropSegmentsBinded.SelectedIndices(0))
        ' The row index is the shot's position in oSurvey.Segments, so the grid rows must follow
        ' that order. The range check skips shots with no matching row.
        Dim iIndex As Integer = oSurvey.Segments.ToList.IndexOf(oSegment)
        If iIndex < 0 OrElse iIndex >= grdSegments.Rows.Count Then Exit Sub
        grdSegments.ClearSelection()
        grdSegments.Rows(iIndex).Selected = True
        ' The row is scrolled to the top of the grid.
        grdSegments.FirstDisplayedScrollingRowIndex = iIndex
    End Sub

#Region "Controlli proprietà"

    ''' <summary>
    ''' The three horizontal options act as one choice. Checking one sets the item's alignment and
    ''' unchecks the other two, and their handlers then do nothing. Example: checking Center while
    ''' Left is on sets Center, and Left's handler sees Center checked and does nothing. The current
    ''' item must support cIItemLineableText.
    ''' </summary>
    Private Sub optPropTextAlignLeft_CheckedChanged(sender As Object, e As System.EventArgs) Handles optPropTextAlignLeft.CheckedChanged
        If bDisabledObjectPropertyEvent Then Return

        If optPropTextAlignLeft.Checked Then
            Dim oDesignTools As cEditDesignTools = pGetCurrentDesignTools()
            CType(oDesignTools.CurrentItem, cIItemLineableText).TextAlignment = cIItemLineableText.TextAlignmentEnum.Left

            optPropTextAlignCenter.Checked = False
            optPropTextAlignRight.Checked = False

            Debug.Print(oDesignTools.CurrentItem.Name & ">SETLEFT")

            oDesignTools.TakeUndoSnapshot()
            pMapInvalidate()
        ElseIf Not optPropTextAlignCenter.Checked AndAlso Not optPropTextAlignRight.Checked Then
            optPropTextAlignLeft.Checked = True
        End If
    End Sub

    Private Sub optPropTextAlignCenter_CheckedChanged(sender As Object, e As System.EventArgs) Handles optPropTextAlignCenter.CheckedChanged
        If bDisabledObjectPropertyEvent Then Return

        If optPropTextAlignCenter.Checked Then
            Dim oDesignTools As cEditDesignTools = pGetCurrentDesignTools()
            CType(oDesignTools.CurrentItem, cIItemLineableText).TextAlignment = cIItemLineableText.TextAlignmentEnum.Center

            optPropTextAlignLeft.Checked = False
            optPropTextAlignRight.Checked = False

            Debug.Print(oDesignTools.CurrentItem.Name & ">SETCENTER")

            oDesignTools.TakeUndoSnapshot()
            pMapInvalidate()
        ElseIf Not optPropTextAlignLeft.Checked AndAlso Not optPropTextAlignRight.Checked Then
            optPropTextAlignCenter.Checked = True
        End If
    End Sub

    Private Sub optPropTextAlignRight_CheckedChanged(sender As Object, e As System.EventArgs) Handles optPropTextAlignRight.CheckedChanged
        If bDisabledObjectPropertyEvent Then Return

        If optPropTextAlignRight.Checked Then
            Dim oDesignTools As cEditDesignTools = pGetCurrentDesignTools()
            CType(oDesignTools.CurrentItem, cIItemLineableText).TextAlignment = cIItemLineableText.TextAlignmentEnum.Right

            optPropTextAlignLeft.Checked = False
            optPropTextAlignCenter.Checked = False

            Debug.Print(oDesignTools.CurrentItem.Name & ">SETRIGHT")

            oDesignTools.TakeUndoSnapshot()
            pMapInvalidate()
        ElseIf Not optPropTextAlignLeft.Checked AndAlso Not optPropTextAlignCenter.Checked Then
            optPropTextAlignRight.Checked = True
        End If
    End Sub

    ''' <summary>
    ''' Vertical alignment follows the same pattern with Top, Middle and Bottom. The item must
    ''' support cIItemVerticalLineableText.
    ''' </summary>
    Private Sub optPropTextVAlignTop_CheckedChanged(sender As Object, e As EventArgs) Handles optPropTextVAlignTop.CheckedChanged
        If bDisabledObjectPropertyEvent Then Return

        If optPropTextVAlignTop.Checked Then
            Dim oDesignTools As cEditDesignTools = pGetCurrentDesignTools()
            CType(oDesignTools.CurrentItem, cIItemVerticalLineableText).TextVerticalAlignment = cIItemVerticalLineableText.TextVerticalAlignmentEnum.Top

            optPropTextVAlignCenter.Checked = False
            optPropTextVAlignBottom.Checked = False

            Debug.Print(oDesignTools.CurrentItem.Name & ">SETTOP")

            oDesignTools.TakeUndoSnapshot()
            pMapInvalidate()
        ElseIf Not optPropTextVAlignCenter.Checked AndAlso Not optPropTextVAlignBottom.Checked Then
            optPropTextVAlignTop.Checked = True
        End If
    End Sub

    Private Sub optPropTextVAlignCenter_CheckedChanged(sender As Object, e As EventArgs) Handles optPropTextVAlignCenter.CheckedChanged
        If bDisabledObjectPropertyEvent Then Return

        If optPropTextVAlignCenter.Checked Then
            Dim oDesignTools As cEditDesignTools = pGetCurrentDesignTools()
            CType(oDesignTools.CurrentItem, cIItemVerticalLineableText).TextVerticalAlignment = cIItemVerticalLineableText.TextVerticalAlignmentEnum.Middle

            optPropTextVAlignTop.Checked = False
            optPropTextVAlignBottom.Checked = False

            Debug.Print(oDesignTools.CurrentItem.Name & ">SETCENTER")

            oDesignTools.TakeUndoSnapshot()
            pMapInvalidate()
        ElseIf Not optPropTextVAlignTop.Checked AndAlso Not optPropTextVAlignBottom.Checked Then
            optPropTextVAlignCenter.Checked = True
        End If
    End Sub

    Private Sub optPropTextVAlignBottom_CheckedChanged(sender As Object, e As EventArgs) Handles optPropTextVAlignBottom.CheckedChanged
        If bDisabledObjectPropertyEvent Then Return

        If optPropTextVAlignBottom.Checked Then
            Dim oDesignTools As cEditDesignTools = pGetCurrentDesignTools()
            CType(oDesignTools.CurrentItem, cIItemVerticalLineableText).TextVerticalAlignment = cIItemVerticalLineableText.TextVerticalAlignmentEnum.Bottom

            optPropTextVAlignTop.Checked = False
            optPropTextVAlignCenter.Checked = False

            Debug.Print(oDesignTools.CurrentItem.Name & ">SETBOTTOM")

            oDesignTools.TakeUndoSnapshot()
            pMapInvalidate()
        ElseIf Not optPropTextVAlignTop.Checked AndAlso Not optPropTextVAlignCenter.Checked Then
            optPropTextVAlignBottom.Checked = True
        End If
    End Sub

    ' The last style, Custom, keeps the text's own font.
    Private Sub cboPropTextStyle_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboPropTextStyle.SelectedIndexChanged
        If bDisabledObjectPropertyEvent Then Return
        Dim oDesignTools As cEditDesignTools = pGetCurrentDesignTools()
        Dim oFont As cFont = CType(oDesignTools.CurrentItem, cItemText).Font
        ' Any other style copies the whole chosen font into the item's font. The property panel is
        ' then reloaded, so the font controls show the copied values.
        If cboPropTextStyle.SelectedItem.Type = cFont.FontTypeEnum.Custom Then oFont.Type = cFont.FontTypeEnum.Custom Else oFont.CopyFrom(cboPropTextStyle.SelectedItem)
        oDesignTools.TakeUndoSnapshot()
        pObjectPropertyLoad()
        pMapInvalidate()
    End Sub

    ' The first entry, "(Default font)", is no font name.
    Private Sub cboPropTextFontChar_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboPropTextFontChar.SelectedIndexChanged
        If bDisabledObjectPropertyEvent Then Return
        Dim oDesignTools As cEditDesignTools = pGetCurrentDesignTools()
        ' Any later entry is used as the font name itself.
        CType(oDesignTools.CurrentItem, cItemText).Font.FontName = If(cboPropTextFontChar.SelectedIndex > 0, cboPropTextFontChar.SelectedItem, "")
        oDesignTools.TakeUndoSnapshot()
        pMapInvalidate()
    End Sub
#End Region

#Region "GRID SNAP"
    Private Sub chkDesignSnapToGrid_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDesignSnapToGrid.CheckedChanged
        pDesignSnapToGrid(chkDesignSnapToGrid.Checked)
    End Sub

    ''' <summary>
    ''' Sets the snap state and keeps the checkbox, spacing controls and status icon in step. It can
    ''' be called from code too. Assigning Checked the value it already has raises no
    ''' CheckedChanged, so the handler and this method don't loop.
    ''' </summary>
    Private Sub pDesignSnapToGrid(ByVal SnapToGrid As Boolean)
        bSnapToGrid = SnapToGrid
        chkDesignSnapToGrid.Checked = bSnapToGrid
        lblDesignSnapToGrid0.Enabled = bSnapToGrid
        txtDesignSnapToGrid.Enabled = bSnapToGrid
        lblDesignSnapToGridUM.Enabled = bSnapToGrid
        If bSnapToGrid Then
            ' The spacing is reread from the box whenever snapping is turned on.
            sGridSnap = CType(txtDesignSnapToGrid.Value, Single)
            pnlStatusDesignSnapToGrid.Image = My.Resources.grid
        Else
            pnlStatusDesignSnapToGrid.Image = Nothing
        End If
    End Sub

    Private Sub txtDesignSnapToGrid_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDesignSnapToGrid.ValueChanged
        ' The spacing follows the box even while snapping is off. pMapSnapToGrid checks the flag
        ' itself.
        sGridSnap = CType(txtDesignSnapToGrid.Value, Single)
    End Sub

    ' With snap to grid on, a point drawn on the map goes to the nearest grid node.
    Private Function pMapSnapToGrid(Point As PointF) As PointF
        ' Snapping is off, or a zero or negative spacing would break the division, so the point is
        ' returned unchanged.
        If Not bSnapToGrid OrElse sGridSnap <= 0 Then Return Point
        ' Each coordinate is rounded to the nearest multiple of the spacing. Example: spacing 0.5
        ' and X 1.3 give 2.6, then 3, then 1.5. Math.Round rounds halves to even, so X 1.25 gives
        ' 2.5, then 2, then 1.0.
        Return New PointF(CSng(Math.Round(Point.X / sGridSnap) * sGridSnap), CSng(Math.Round(Point.Y / sGridSnap) * sGridSnap))
    End Function
#End Region

#Region "ALLINEA ITEMS"
    ''' <summary>
    ''' The alignment buttons need a multi-item selection: the current item is cast to cItemItems
    ''' and aligned as a whole. One undo snapshot follows each alignment.
    ''' </summary>
    Private Sub cmdPropItemsHAlignLeft_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPropItemsHAlignLeft.Click
        Dim oDesignTools As cEditDesignTools = pGetCurrentDesignTools()
        CType(oDesignTools.CurrentItem, cItemItems).HorizontalAlign(cItemItems.HorizontalAlignmentEnum.Left)
        oDesignTools.TakeUndoSnapshot()
        pObjectPropertyLoad()
        pMapInvalidate()
    End Sub

    Private Sub cmdPropItemsHAlignCenter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPropItemsHAlignCenter.Click
        Dim oDesignTools As cEditDesignTools = pGetCurrentDesignTools()
        CType(oDesignTools.CurrentItem, cItemItems).HorizontalAlign(cItemItems.HorizontalAlignmentEnum.Center)
        oDesignTools.TakeUndoSnapshot()
        pObjectPropertyLoad()
        pMapInvalidate()
    End Sub

    Private Sub cmdPropItemsHAlignRight_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPropItemsHAlignRight.Click
        Dim oDesignTools As cEditDesignTools = pGetCurrentDesignTools()
        CType(oDesignTools.CurrentItem, cItemItems).HorizontalAlign(cItemItems.HorizontalAlignmentEnum.Right)
        oDesignTools.TakeUndoSnapshot()
        pObjectPropertyLoad()
        pMapInvalidate()
    End Sub

    Private Sub cmdPropItemsVAlignTop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPropItemsVAlignTop.Click
        Dim oDesignTools As cEditDesignTools = pGetCurrentDesignTools()
        CType(oDesignTools.CurrentItem, cItemItems).VerticalAlign(cItemItems.VerticalAlignmentEnum.Top)
        oDesignTools.TakeUndoSnapshot()
        pObjectPropertyLoad()
        pMapInvalidate()
    End Sub

    Private Sub cmdPropItemsVAlignMiddle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPropItemsVAlignMiddle.Click
        Dim oDesignTools As cEditDesignTools = pGetCurrentDesignTools()
        CType(oDesignTools.CurrentItem, cItemItems).VerticalAlign(cItemItems.VerticalAlignmentEnum.Middle)
        oDesignTools.TakeUndoSnapshot()
        pObjectPropertyLoad()
        pMapInvalidate()
    End Sub

    Private Sub cmdPropItemsVAlignBottom_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPropItemsVAlignBottom.Click
        Dim oDesignTools As cEditDesignTools = pGetCurrentDesignTools()
        CType(oDesignTools.CurrentItem, cItemItems).VerticalAlign(cItemItems.VerticalAlignmentEnum.Bottom)
        oDesignTools.TakeUndoSnapshot()
        pObjectPropertyLoad()
        pMapInvalidate()
    End Sub

    ''' <summary>
    ''' A set bPicMapPreventChangeFocus cancels one focus change away from the map and is then
    ''' cleared, so the following attempt goes through.
    ''' </summary>
    Private Sub picMap_Validating(sender As Object, e As CancelEventArgs) Handles picMap.Validating
        e.Cancel = bPicMapPreventChangeFocus
        bPicMapPreventChangeFocus = False
    End Sub

    Private Sub cmdPropItemsHSpace_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPropItemsHSpace.Click
        Dim oDesignTools = pGetCurrentDesignTools()
        Dim oItems = CType(oDesignTools.CurrentItem, cItemItems)

        ' Shift is read at click time. Held down it spaces the items to the maximum, otherwise to
        ' the minimum.
        If My.Computer.Keyboard.ShiftKeyDown Then
            oItems.HorizontalSpace(cItemItems.SpaceEnum.ToMaximum)
        Else
            oItems.HorizontalSpace(cItemItems.SpaceEnum.ToMinimum)
        End If

        oDesignTools.TakeUndoSnapshot()
        pObjectPropertyLoad()
        pMapInvalidate()
    End Sub

    Private Sub cmdPropItemsVSpace_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPropItemsVSpace.Click
        Dim oDesignTools = pGetCurrentDesignTools()
        Dim oItems = CType(oDesignTools.CurrentItem, cItemItems)

        If My.Computer.Keyboard.ShiftKeyDown Then
            oItems.VerticalSpace(cItemItems.SpaceEnum.ToMaximum)
        Else
            oItems.VerticalSpace(cItemItems.SpaceEnum.ToMinimum)
        End If

        oDesignTools.TakeUndoSnapshot()
        pObjectPropertyLoad()
        pMapInvalidate()
    End Sub
#End Region

    Private Sub btnPropWarningClose_Click(sender As Object, e As EventArgs) Handles btnPropWarningClose.Click
        pPropPopupHide()
    End Sub

    Private Sub pPropPopupHide()
        If pnlPropPopup.Visible Then pnlPropPopup.Visible = False
    End Sub

    ''' <summary>
    ''' Type is matched without regard to case. Only "error" and "warning" set an icon and colour
    ''' and show the popup. Any other value leaves it as it was.
    ''' </summary>
    Private Sub pPropPopupShow(ByVal Type As String, ByVal Text As String)
        With pnlPropPopup
            Dim bValid As Boolean
            Select Case Type.ToLower
                Case "error"
                    picPropPopupWarning.Image = imlPopup.Images("error")
                    .BackColor = Color.PeachPuff
                    bValid = True
                Case "warning"
                    picPropPopupWarning.Image = imlPopup.Images("warning")
                    .BackColor = Color.LightYellow
                    bValid = True
            End Select
            If bValid Then
                lblPropPopupWarning.Text = Text
                ' The text also goes into the label's tooltip.
                tipDefault.SetToolTip(lblPropPopupWarning, Text)
                .Visible = True
            End If
        End With
    End Sub

    ''' <summary>
    ''' The layer comes from the selected tree node, which is either an item, giving its layer, or a
    ''' layer itself. Any other selection leaves it Nothing and nothing happens.
    ''' </summary>
    Private Sub mnuLayersAndItemsSelectAllInCurrentLevel_Click(sender As Object, e As EventArgs) Handles mnuLayersAndItemsSelectAllInCurrentLevel.Click
        Dim oParentLayer As cLayer
        If TypeOf (tvLayers2.SelectedObject) Is cItem Then
            oParentLayer = CType(tvLayers2.SelectedObject, cItem).Layer
        ElseIf TypeOf (tvLayers2.SelectedObject) Is cLayer Then
            oParentLayer = CType(tvLayers2.SelectedObject, cSurvey.Design.cLayer)
        End If
        If Not IsNothing(oParentLayer) Then
            ' The layer is made current first, then pSurveyLayerSelectAllInCurrentLayer runs.
            pGetCurrentDesignTools().SelectLayer(oParentLayer)
            pSurveyLayerSelectAllInCurrentLayer()
        End If
    End Sub

    Private Sub mnuFileCleanUp_Click(sender As Object, e As EventArgs) Handles mnuFileCleanUp.Click
        pSurveyCleanUp()
    End Sub

    Private Sub mnuEditSelectAll_Click(sender As Object, e As EventArgs) Handles mnuEditSelectAll.Click
        pClipboardSelectAll()
    End Sub

    ''' <summary>
    ''' What gets selected depends on focus. The shots grid selects all its rows. The map selects
    ''' every visible item of the current layer for the current cave and branch, grouped into one
    ''' cItemItems. With neither focused, only the first status message is shown.
    ''' </summary>
    Private Sub pClipboardSelectAll()
        oMousePointer.Push(Cursors.WaitCursor)
        pStatusSet(GetLocalizedString("main.textpart1"))
        If grdSegments.Focused Then
            grdSegments.SelectAll()
            pStatusSet(GetLocalizedString("main.textpart2"))
        ElseIf picMap.Focused Then
            ' GetAllVisibleItems filters by the current options and the design tools' current cave
            ' and branch.
            Dim oItems As List(Of cItem) = pGetCurrentDesignTools().CurrentLayer.GetAllVisibleItems(oCurrentOptions,
                                                                       pGetCurrentDesignTools.CurrentCave, pGetCurrentDesignTools.CurrentBranch)
            If oItems.Count > 0 Then
                ' The items are wrapped in one cItemItems with no category, so they are selected
                ' and moved as a single item. An empty result only shows the third status message.
                Dim oAllItems As New cItemItems(oSurvey, oCurrentDesign, pGetCurrentDesignTools().CurrentLayer, cIItem.cItemCategoryEnum.None)
                oAllItems.AddRange(oItems)
                pGetCurrentDesignTools().SelectItem(oAllItems)
                pStatusSet(GetLocalizedString("main.textpart2"))
            Else
                pStatusSet(GetLocalizedString("main.textpart3"))
            End If
        End If
        oMousePointer.Pop()
    End Sub

End Class
End Namespace
