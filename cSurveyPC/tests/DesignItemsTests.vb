Imports cSurveyPC.cSurvey
Imports cSurveyPC.cSurvey.Design
Imports cSurveyPC.cSurvey.Design.Items
Imports cSurveyPC.cSurvey.Design.Layers

Namespace cSurveyPC.Tests
    ' Editing design items: transforms, z-order, groups, sequences.
    Public Class DesignItemsTests
        Private ReadOnly oSurvey As New cSurvey.cSurvey
        ''' <summary>
        ''' This is the plan design the helpers draw into; like the survey, it is fresh for each
        ''' test.
        ''' </summary>
        Private ReadOnly oDesign As New cDesign(oSurvey, cIDesign.cDesignTypeEnum.Plan)

        ''' <summary>
        ''' Coordinates come in x, y pairs, and an odd count makes the last Coords(i + 1) go out of
        ''' range. CreateBorder has already placed the item at the end of the Borders layer.
        ''' </summary>
        Private Function pLine(ParamArray Coords As Single()) As cItemFreeHandLine
            Dim oItem As cItemFreeHandLine = CType(oDesign.Layers(cLayers.LayerTypeEnum.Borders), cLayerBorders).CreateBorder("", "")
            For i As Integer = 0 To Coords.Length - 1 Step 2
                oItem.Points.AddFromPaintPoint(New PointF(Coords(i), Coords(i + 1)))
            Next
            Return oItem
        End Function

        ''' <summary>
        ''' Rounds each point to three decimals and joins "x,y" pairs with spaces. The numbers
        ''' follow the current culture, but the expected strings hold only whole numbers, so no
        ''' decimal separator appears.
        ''' </summary>
        Private Shared Function pCoords(Item As cItem) As String
            Return String.Join(" ", Item.Points.Select(Function(p) Math.Round(p.X, 3) & "," & Math.Round(p.Y, 3)))
        End Function

        <Fact>
        Public Sub BorderIsDrawnPointByPointIntoItsLayer()
            Dim oItem As cItemFreeHandLine = pLine(0, 0, 4, 0, 4, 2)
            Assert.Same(oItem, oDesign.Layers(cLayers.LayerTypeEnum.Borders).Items.Last)
            Assert.Equal(cPen.PenTypeEnum.CavePen, oItem.Pen.Type)
            ' Size is the bounding box of (0, 0), (4, 0) and (4, 2).
            Assert.Equal(New SizeF(4, 2), oItem.Size)
            Assert.Contains(oItem, oDesign.GetAllItems)
        End Sub

        <Fact>
        Public Sub MovesChangeThePoints()
            Dim oItem As cItemFreeHandLine = pLine(0, 0, 4, 0, 4, 2)
            oItem.MoveBy(1, 2)
            Assert.Equal("1,2 5,2 5,4", pCoords(oItem))
            ' MoveTo places the top-left corner. From (1, 2) that is a shift of (9, −3), applied
            ' to every point.
            oItem.MoveTo(10, -1)
            Assert.Equal("10,-1 14,-1 14,1", pCoords(oItem))
            ' Moving one point changes the bounds but not the other points. Moving (14, −1) to
            ' (15, −1) keeps Location and widens the item from 4 to 5.
            oItem.Points(1).MoveBy(1, 0)
            Assert.Equal(New PointF(10, -1), oItem.Location)
            Assert.Equal(5, oItem.Size.Width)
        End Sub

        <Fact>
        Public Sub ResizesKeepTheCornerAndMirrorInPlace()
            Dim oItem As cItemFreeHandLine = pLine(0, 0, 4, 0, 4, 2)
            ' Resize factors scale from the top-left corner: ×2 in X turns 4 into 8. ResizeTo(4,
            ' 1) then halves Y, so 2 becomes 1.
            oItem.ResizeBy(2, 1)
            Assert.Equal("0,0 8,0 8,2", pCoords(oItem))
            oItem.ResizeTo(4, 1)
            Assert.Equal("0,0 4,0 4,1", pCoords(oItem))
            ' A negative factor mirrors the item inside its own bounds instead of moving it. Here
            ' X values 0 and 4 swap, and in the next call Y values 0 and 1 swap.
            oItem.ResizeBy(-1, 1)
            Assert.Equal("4,0 0,0 0,1", pCoords(oItem))
            oItem.ResizeBy(1, -1)
            Assert.Equal("4,1 0,1 0,0", pCoords(oItem))
        End Sub

        <Fact>
        Public Sub RotationsTurnAboutTheCentreOrAPoint()
            Dim oItem As cItemFreeHandLine = pLine(0, 0, 4, 0, 4, 2)
            ' Rotation is about the bounds centre (2, 1) with Y pointing down. (0, 0) lies at (−2,
            ' −1) from the centre, turns to (1, −2) and lands at (3, −1).
            oItem.Rotate(90)
            Assert.Equal("3,-1 3,3 1,3", pCoords(oItem))
            Dim oOther As cItemFreeHandLine = pLine(0, 0, 4, 0, 4, 2)
            ' About the origin the same turn maps (x, y) to (−y, x), so (4, 2) becomes (−2, 4).
            oOther.RotateAt(New PointF(0, 0), 90)
            Assert.Equal("0,0 0,4 -2,4", pCoords(oOther))
        End Sub

        <Fact>
        Public Sub ZOrderMovesOneStepOrToTheEnds()
            Dim a As cItem = pLine(0, 0, 1, 1), b As cItem = pLine(0, 0, 1, 1), c As cItem = pLine(0, 0, 1, 1)
            Dim oItems As cLayerItems = oDesign.Layers(cLayers.LayerTypeEnum.Borders).Items
            ' The order starts as a, b, c. Sending c to the bottom gives c, a, b, and one step
            ' ahead gives a, c, b. Bringing a to the top gives c, b, a, and sending a one step
            ' behind gives c, a, b. c is already first, so SendBehind leaves the order unchanged.
            oItems.SendToBottom(c)
            Assert.Equal({c, a, b}, oItems.ToArray)
            oItems.BringAhead(c)
            Assert.Equal({a, c, b}, oItems.ToArray)
            oItems.BringToTop(a)
            Assert.Equal({c, b, a}, oItems.ToArray)
            oItems.SendBehind(a)
            oItems.SendBehind(c)
            Assert.Equal({c, a, b}, oItems.ToArray)
        End Sub

        <Fact>
        Public Sub GroupAlignsAndSpacesItsMembers()
            Dim a As cItem = pLine(0, 0, 1, 1), b As cItem = pLine(3, 0, 4, 2), c As cItem = pLine(10, 5, 12, 6)
            Dim oGroup As New cItemItems(oSurvey, oDesign, a.Layer)
            oGroup.AddRange({a, b, c})
            ' In X the bounds are a 0–1, b 3–4 and c 10–12, leaving gaps of 2 and 6. ToMinimum
            ' sets every gap to the smallest, 2, giving lefts of 0, 3 and 6. ToMaximum then finds
            ' both gaps equal and changes nothing.
            oGroup.HorizontalSpace(cItemItems.SpaceEnum.ToMinimum)
            Assert.Equal({0.0F, 3, 6}, {a.Location.X, b.Location.X, c.Location.X})
            oGroup.HorizontalSpace(cItemItems.SpaceEnum.ToMaximum)
            Assert.Equal({0.0F, 3, 6}, {a.Location.X, b.Location.X, c.Location.X})
            ' Moving c to 10 restores gaps of 2 and 6. ToMaximum widens both gaps to 6, so b
            ' starts at 1 + 6 = 7 and c at 8 + 6 = 14.
            c.MoveBy(4, 0)
            oGroup.HorizontalSpace(cItemItems.SpaceEnum.ToMaximum)
            Assert.Equal({0.0F, 7, 14}, {a.Location.X, b.Location.X, c.Location.X})
            ' Right edges move to the group's rightmost edge, 14 + 2 = 16. Then vertical middles
            ' move to 3, the centre of the group's 0–6 height.
            oGroup.HorizontalAlign(cItemItems.HorizontalAlignmentEnum.Right)
            Assert.Equal({16.0F, 16, 16}, {a.GetBounds.Right, b.GetBounds.Right, c.GetBounds.Right})
            oGroup.VerticalAlign(cItemItems.VerticalAlignmentEnum.Middle)
            Assert.Equal({3.0F, 3, 3}, {a.Center.Y, b.Center.Y, c.Center.Y})
            ' Mirroring in X flips the group within its bounds of 14–16. a and b move from 15–16
            ' to 14–15, while c spans the whole width and stays, so every left edge is 14.
            oGroup.ResizeBy(-1, 1)
            Assert.Equal({14.0F, 14, 14}, {a.GetBounds.Left, b.GetBounds.Left, c.GetBounds.Left})
        End Sub

        <Fact>
        Public Sub DivideMakesAnItemASequenceAndCombineJoinsThem()
            Dim oItem As cItemFreeHandLine = pLine(0, 0, 1, 0)
            Dim oRed As New cPen(oSurvey) With {.Color = Color.Red}
            ' The red pen goes on the first point of a second sequence. oTop is created
            ' afterwards, so it sits above oItem in the layer.
            oItem.Points.AddFromPaintPoint(New PointF(5, 5), True).Pen = oRed
            oItem.Points.AddFromPaintPoint(New PointF(6, 5))
            Dim oTop As cItem = pLine(9, 9, 8, 8)
            Dim oItems As cLayerItems = oItem.Layer.Items
            Assert.True(oItem.CanBeDivided)
            ' Divide moves the second sequence into a new item placed right after the original and
            ' ahead of oTop. The moved sequence keeps its red start pen, while the new item's own
            ' pen is the default cave pen. With one sequence left, the original can no longer be
            ' divided.
            oItems.Divide(oItem)
            Dim oSecond As cItem = oItems(oItems.IndexOf(oItem) + 1)
            Assert.Equal({oItem, oSecond, oTop}, oItems.ToArray)
            Assert.Equal("0,0 1,0", pCoords(oItem))
            Assert.Equal("5,5 6,5", pCoords(oSecond))
            Assert.Equal(Color.Red, oSecond.Points.First.Pen.Color)
            Assert.Equal(cPen.PenTypeEnum.CavePen, oSecond.Pen.Type)
            Assert.False(oItem.CanBeDivided)

            oTop.Pen.Color = Color.Blue
            ' Combine appends oTop's points to oItem as a new sequence and marks oTop deleted.
            ' oTop's blue item pen moves onto that sequence's first point, so the joined part
            ' keeps its colour.
            oItems.Combine(oItem, oTop)
            Assert.Equal("0,0 1,0 9,9 8,8", pCoords(oItem))
            Assert.True(oTop.Deleted)
            Assert.Equal(Color.Blue, oItem.Points.GetSequence(oItem.Points.Last).First.Pen.Color)
            Assert.Equal(2, oItem.Points.GetSequences.Count)
        End Sub

        <Fact>
        Public Sub SequencesCloseReorderAndTypeTheirPoints()
            Dim oItem As cItemFreeHandLine = pLine(0, 0, 1, 0)
            Dim oPen As New cPen(oSurvey)
            ' This builds three sequences: (0,0)-(1,0), (10,0)-(20,0) and (5,0)-(2,0), the last
            ' starting with oPen.
            oItem.Points.AddFromPaintPoint(New PointF(10, 0), True)
            oItem.Points.AddFromPaintPoint(New PointF(20, 0))
            oItem.Points.AddFromPaintPoint(New PointF(5, 0), True).Pen = oPen
            oItem.Points.AddFromPaintPoint(New PointF(2, 0))

            ' Points(2), which is (10, 0), starts the second sequence. It is neither the very
            ' first point nor the last point of a sequence.
            Dim oMiddle As cPoint = oItem.Points(2)
            Assert.True(cPoint.IsFirst(oMiddle.Type))
            Assert.False(cPoint.IsFirstOfAll(oMiddle.Type) Or cPoint.IsLast(oMiddle.Type))
            Assert.True(cPoint.IsLastOfAll(oItem.Points.Last.Type))

            ' The third sequence is reversed to (2, 0)-(5, 0) and moved between the other two, so
            ' the points run in X order. Its pen moves with it to its new first point, (2, 0).
            oItem.Points.ReorderSequences()
            Assert.Equal("0,0 1,0 2,0 5,0 10,0 20,0", pCoords(oItem))
            Assert.Same(oPen, oItem.Points.GetSequence(oItem.Points(3)).First.Pen)
            Assert.Equal(3, oItem.Points.GetSequences.Count)

            ' Points(4) is (10, 0). Closing appends a copy of the sequence's first point, and the
            ' second call on the already closed sequence adds nothing, as the single extra (10, 0)
            ' shows.
            oItem.Points.CloseSequence(oItem.Points(4))
            oItem.Points.CloseSequence(oItem.Points(4))
            Assert.Equal("0,0 1,0 2,0 5,0 10,0 20,0 10,0", pCoords(oItem))
            Assert.True(oItem.Points.GetSequence(oItem.Points.Last).IsClosed)

            oItem.Points.CombineSequences()
            Assert.Equal(1, oItem.Points.GetSequences.Count)
        End Sub

        <Fact>
        Public Sub BezierHandlesAreControlPoints()
            Dim oItem As cItemFreeHandLine = pLine(0, 0, 1, 1, 2, 1, 3, 0)
            Assert.False(cPoint.IsControlPoint(oItem.Points(1).Type))
            ' With Beziers the four points form one cubic curve: indexes 0 and 3 are the ends, and
            ' 1 and 2 are the control handles.
            oItem.LineType = cIItemLine.LineTypeEnum.Beziers
            Assert.Equal({False, True, True, False}, oItem.Points.Select(Function(p) cPoint.IsControlPoint(p.Type)).ToArray)
        End Sub

        <Fact>
        Public Sub ReducePointsDropsOnlyPointsNearTheLine()
            Dim oItem As cItemFreeHandLine = pLine(0, 0, 1, 0.01, 2, 0, 3, 1, 4, 0)
            ' (1, 0.01) is 0.01 off the line from (0, 0) to (2, 0), under the 0.1 tolerance, so it
            ' is dropped. (3, 1) is a whole unit off that line and stays.
            oItem.ReducePoints(0.1)
            Assert.Equal("0,0 2,0 3,1 4,0", pCoords(oItem))
        End Sub

        <Fact>
        Public Sub SignTurnsAndFlipsWithItsTransforms()
            Dim oSign As New cItemSign(oSurvey, oDesign, oDesign.Layers(cLayers.LayerTypeEnum.Signs))
            oSign.Points.AddFromPaintPoint(New PointF(2, 3))
            ' With a single point, turning about the item's own centre changes only the angle, to
            ' 30. RotateAt the origin then moves (2, 3) to (−3, 2) and adds 90, giving 120.
            oSign.Rotate(30)
            oSign.RotateAt(PointF.Empty, 90)
            Assert.Equal(120, oSign.Angle, 3)
            Assert.Equal("-3,2", pCoords(oSign))
            ' A negative X factor sets the horizontal flip, and a negative Y factor then adds the
            ' vertical one, giving Both. Mirroring both axes at once is recorded as a half turn
            ' instead: the flip stays Both and the angle goes from 120 to 300.
            oSign.ResizeBy(-1, 1)
            Assert.Equal(cIItemSign.SignFlipEnum.Horizontal, oSign.SignFlip)
            oSign.ResizeBy(1, -1)
            Assert.Equal(cIItemSign.SignFlipEnum.Both, oSign.SignFlip)
            oSign.ResizeBy(-1, -1)
            Assert.Equal(cIItemSign.SignFlipEnum.Both, oSign.SignFlip)
            Assert.Equal(300, oSign.Angle, 3)
        End Sub

        <Fact>
        Public Sub ImageFrameResizesAndTurnsWithItsPoints()
            Dim oImage As New cItemImage(oSurvey, oDesign, oDesign.Layers(cLayers.LayerTypeEnum.Base))
            ' The frame starts at (0, 0) and is 4 × 2. Its three points are the top-left,
            ' top-right and bottom-left corners, turned 90° about the centre (2, 1); for example,
            ' (0, 2) becomes (1, −1).
            oImage.SetFrame(New PointF(0, 0), New SizeF(4, 2))
            oImage.RotateBy = 90
            Assert.Equal("3,-1 3,3 1,-1", pCoords(oImage))
            Dim oBounds As RectangleF = oImage.GetBounds
            ' The turned frame spans X 1–3 and Y −1–3, so its bounds are 2 wide and 4 tall.
            Assert.Equal({1.0, -1, 2, 4}, {Math.Round(oBounds.X, 3), Math.Round(oBounds.Y, 3), Math.Round(oBounds.Width, 3), Math.Round(oBounds.Height, 3)})
            ' Resizing to 2 × 1 keeps the first corner at (3, −1) and the 90° turn. The other
            ' corners move to half their former distance from it.
            oImage.ResizeTo(New SizeF(2, 1))
            Assert.Equal("3,-1 3,1 2,-1", pCoords(oImage))
            Assert.Equal(90, oImage.RotateBy, 3)
        End Sub

        <Fact>
        Public Sub RebindTakesTheNearestShotOfEachPointUnlessLocked()
            Dim oEast As cSegment = oSurvey.Segments.Append()
            ' A-B runs 10 m east and B-C 10 m south. The border's first two points lie beside the
            ' eastward shot, and the later point (11, 8) lies beside the southward one.
            oEast.From = "A" : oEast.To = "B" : oEast.Bearing = 90 : oEast.Distance = 10
            Dim oSouth As cSegment = oSurvey.Segments.Append()
            oSouth.From = "B" : oSouth.To = "C" : oSouth.Bearing = 180 : oSouth.Distance = 10
            oSurvey.Calculate()
            Dim oItem As cItem = CType(oSurvey.Plan.Layers(cLayers.LayerTypeEnum.Borders), cLayerBorders).CreateBorder("", "")
            oItem.Points.AddFromPaintPoint(New PointF(2, -1))
            oItem.Points.AddFromPaintPoint(New PointF(6, 1))
            oItem.Rebind()
            Assert.Equal({oEast}, oItem.BindedSegments)
            oItem.Points.AddFromPaintPoint(New PointF(11, 8))
            ' While the item is locked, Rebind keeps the existing list even though the new point
            ' is near B-C. After unlocking, the same call picks up oSouth.
            oItem.SegmentsLocked = True
            oItem.Rebind()
            Assert.Equal({oEast}, oItem.BindedSegments)
            oItem.SegmentsLocked = False
            oItem.Rebind()
            Assert.Equal({oEast, oSouth}, oItem.BindedSegments)
        End Sub

        <Fact>
        Public Sub BindingMakesTheShotBoundAndLocked()
            Dim oSegment As cSegment = oSurvey.Segments.Append()
            Dim oItem As cItem = CType(oSurvey.Plan.Layers(cLayers.LayerTypeEnum.Borders), cLayerBorders).CreateBorder("", "")
            Assert.False(oSegment.IsBinded)
            ' Binding to an item of the plan marks the shot as bound in plan only. Locking the
            ' item then locks the shot as well.
            oItem.BindedSegments.Add(oSegment)
            Assert.True(oSegment.IsPlanBinded)
            Assert.False(oSegment.IsProfileBinded)
            Assert.False(oSegment.GetLocked)
            oItem.SegmentsLocked = True
            Assert.True(oSegment.GetLocked)
        End Sub
    End Class
End Namespace
