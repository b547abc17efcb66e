Imports cSurveyPC.cSurvey
Imports cSurveyPC.cSurvey.Design
Imports cSurveyPC.cSurvey.Design.Items
Imports cSurveyPC.cSurvey.Design.Layers
Imports cSurveyPC.cSurvey.Helper.Editor

Namespace cSurveyPC.Tests
    ''' <summary>
    ''' xUnit creates a new instance for each test, so the survey, the design and the event log
    ''' start fresh every time.
    ''' </summary>
    Public Class EditDesignToolsTests
        Private ReadOnly oSurvey As New cSurvey.cSurvey
        Private ReadOnly oDesign As cDesign = oSurvey.Plan
        ''' <summary>
        ''' Every event the tools raise during a test is appended here in order, and the tests
        ''' compare the whole sequence.
        ''' </summary>
        Private ReadOnly oEvents As New List(Of String)

        ' A border of the cave, already in its layer.
        Private Function pLine(Cave As String, ParamArray Coords As Single()) As cItemFreeHandLine
            ' CreateBorder places the line in the plan's border layer, so later lookups of that
            ' layer or GetAllItems find it without an explicit Add.
            Dim oItem As cItemFreeHandLine = CType(oDesign.Layers(cLayers.LayerTypeEnum.Borders), cLayerBorders).CreateBorder(Cave, "")
            ' Coords are x,y pairs: 0,0,4,0 gives points (0,0) and (4,0).
            For i As Integer = 0 To Coords.Length - 1 Step 2
                oItem.Points.AddFromPaintPoint(New PointF(Coords(i), Coords(i + 1)))
            Next
            Return oItem
        End Function

        Private Shared Function pCoords(Item As cItem) As String
            ' Coordinates are rounded to three decimals, written as "x,y" and joined by spaces,
            ' e.g. "0,0 4,0 4,2".
            Return String.Join(" ", Item.Points.Select(Function(p) Math.Round(p.X, 3) & "," & Math.Round(p.Y, 3)))
        End Function

        ' Tools whose events are written down as "event item new".
        Private Function pTools() As cEditDesignTools
            ' Each item event goes through pLog, and a layer selection logs its layer type, e.g.
            ' "layer Borders".
            Dim oTools As New cEditDesignTools(oSurvey, oDesign)
            AddHandler oTools.OnItemSelect, Sub(s, e) pLog("select", oTools, s, e)
            AddHandler oTools.OnItemEdit, Sub(s, e) pLog("edit", oTools, s, e)
            AddHandler oTools.OnItemEnd, Sub(s, e) pLog("end", oTools, s, e)
            AddHandler oTools.OnItemCombine, Sub(s, e) pLog("combine", oTools, s, e)
            AddHandler oTools.OnItemDelete, Sub(s, e) pLog("delete", oTools, s, e)
            AddHandler oTools.OnLayerSelect, Sub(s, e) oEvents.Add("layer " & e.CurrentLayer.Type.ToString)
            Return oTools
        End Function

        Private Sub pLog(Name As String, Tools As cEditDesignTools, Sender As Object, e As cEditDesignTools.cEditDesignToolsEventArgs)
            Assert.Same(Tools, Sender)
            ' Example log lines: "select n new" for a new item named n, and "select -" when there
            ' is no current item.
            oEvents.Add(Name & " " & If(e.CurrentItem Is Nothing, "-", e.CurrentItem.Name) & If(e.IsNewItem, " new", ""))
        End Sub

        ' The clipboard wants a single-threaded apartment; exceptions come back to the test thread.
        Private Shared Sub pRunSta(Action As Action)
            Dim oError As Exception = Nothing
            ' Exceptions are caught inside the thread because one thrown there would not reach the
            ' test thread.
            Dim oThread As New Threading.Thread(Sub()
                                                    Try
                                                        Action()
                                                    Catch ex As Exception
                                                        oError = ex
                                                    End Try
                                                End Sub)
            oThread.SetApartmentState(Threading.ApartmentState.STA)
            oThread.Start()
            oThread.Join()
            ' The original exception becomes the InnerException, so the failing assert's message
            ' is kept.
            If oError IsNot Nothing Then Throw New Exception("On the STA thread", oError)
        End Sub

        ' A new item is in edit from its selection; EndItem adds it to the current layer and
        ' announces it as new, and the late-bound reset of the caller works on the sender.
        <Fact>
        Public Sub NewItemIsEditedThenEndedIntoTheCurrentLayer()
            Dim oTools As cEditDesignTools = pTools()
            ' This handler is added after the ones from pTools, so it runs after pLog writes
            ' "end"; it sets properties on the sender through late binding and logs whether the
            ' item is already in the Signs layer.
            AddHandler oTools.OnItemEnd, Sub(s As Object, e As cEditDesignTools.cEditDesignToolsEventArgs)
                                             s.LastAngle = 0
                                             s.LastAnchor = AnchorRectangleTypeEnum.None
                                             oEvents.Add("in layer " & oDesign.Layers(cLayers.LayerTypeEnum.Signs).Items.Contains(e.CurrentItem).ToString)
                                         End Sub
            ' The item has no layer; selecting the Signs layer first decides where EndItem puts
            ' it.
            Dim oItem As New cItemFreeHandLine(oSurvey, oDesign, Nothing) With {.Name = "n"}
            oTools.SelectLayer(oDesign.Layers(cLayers.LayerTypeEnum.Signs))
            oTools.SelectItem(oItem)
            Assert.True(oTools.IsInEdit AndAlso oTools.IsNewItem)
            oItem.Points.AddFromPaintPoint(New PointF(1, 1))
            oTools.EndItem(False)

            ' SelectItem on a new item starts its edit at once, which is why "edit n new" follows
            ' "select n new" with no separate edit call.
            Assert.Equal({"layer Signs", "select n new", "edit n new", "end n new", "in layer True"}, oEvents.ToArray)
            Assert.False(oTools.IsInEdit OrElse oTools.IsNewItem)
            Assert.Same(oItem, oTools.CurrentItem)
            Assert.True(oTools.Undo.IsUndoable)
        End Sub

        ' An ended item with no points is not kept (and adds no undo step); Unselect drops the
        ' selection after OnItemEnd.
        <Fact>
        Public Sub ItemWithoutPointsIsNotKept()
            Dim oTools As cEditDesignTools = pTools()
            Dim oNew As New cItemFreeHandLine(oSurvey, oDesign, Nothing) With {.Name = "n"}
            oTools.SelectItem(oNew)
            oTools.EndItem(True)
            ' A new item ended with no points adds no undo step.
            Assert.False(oTools.Undo.IsUndoable)
            ' The existing line's only point is edited and deleted, so ending it leaves it empty;
            ' it is then marked deleted and removed from the design.
            Dim oOld As cItemFreeHandLine = pLine("", 0, 0)
            oOld.Name = "o"
            oTools.SelectItem(oOld)
            oTools.EditItemPoint(oOld.Points.First)
            oTools.DeleteItemPoint()
            oTools.EndAndSelectItem()
            oTools.EndItem(True)

            Assert.Empty(oDesign.GetAllItems)
            Assert.True(oOld.Deleted)
            ' Selecting o logs "layer Borders" first, because the item's layer becomes the current
            ' one; EndItem(True) after EndAndSelectItem logs "select -".
            Assert.Equal({"select n new", "edit n new", "end n new", "select -", "layer Borders", "select o", "end o", "select -"}, oEvents.ToArray)
        End Sub

        ' A point not in the item is new until its edit ends, which appends it.
        <Fact>
        Public Sub NewPointIsAppendedWhenItsEditEnds()
            Dim oItem As cItemFreeHandLine = pLine("", 0, 0)
            Dim oTools As cEditDesignTools = pTools()
            oTools.SelectItem(oItem)
            ' (2,3) is not among the item's points, so editing it marks it as a new point, and
            ' ending the edit appends it after (0,0).
            Dim oPoint As New cPoint(2, 3)
            oTools.EditItemPoint(oPoint)
            Assert.True(oTools.IsInPointEdit AndAlso oTools.IsNewPoint)
            oTools.EndItemPoint()

            Assert.False(oTools.IsInPointEdit OrElse oTools.IsNewPoint)
            Assert.Equal("0,0 2,3", pCoords(oItem))
            Assert.True(oTools.Undo.IsUndoable)
        End Sub

        <Fact>
        Public Sub UndoAfterAMoveRestoresThePoints()
            pLine("", 0, 0, 4, 0, 4, 2)
            Dim oTools As cEditDesignTools = pTools()
            oTools.SelectItem(oDesign.GetAllItems.Single)
            ' MoveBy shifts every point by (3,1), and the snapshot records this as one undo step.
            oTools.CurrentItem.MoveBy(3, 1)
            oTools.TakeUndoSnapshot()
            Assert.Equal("3,1 7,1 7,3", pCoords(oDesign.GetAllItems.Single))

            ' Undo restores the points before the move, clears the current item and leaves nothing
            ' more to undo.
            oTools.Undo.Undo()
            Assert.Equal("0,0 4,0 4,2", pCoords(oDesign.GetAllItems.Single))
            Assert.False(oTools.Undo.IsUndoable)
            Assert.Null(oTools.CurrentItem)
        End Sub

        <Fact>
        Public Sub CutThenPasteGivesAnEqualItemAtTheNewPlace()
            Dim oItem As cItemFreeHandLine = pLine("A", 0, 0, 4, 0, 4, 2)
            oItem.Name = "wall"
            oItem.Pen.Color = Color.Blue
            Dim oTools As cEditDesignTools = pTools()
            oTools.SelectItem(oItem)
            ' Cut and paste go through the clipboard, so they run on the STA thread.
            pRunSta(Sub()
                        oTools.CutItem()
                        Assert.Empty(oDesign.GetAllItems)
                        ' The first pasted point lands at (10,20) and the others keep their
                        ' offsets (4,0) and (4,2), giving "10,20 14,20 14,22".
                        oTools.PasteItem("", New PointF(10, 20), cEditDesignTools.PasteSpecialEnum.None)
                    End Sub)

            Dim oPasted As cItemFreeHandLine = oDesign.Layers(cLayers.LayerTypeEnum.Borders).Items.Single
            Assert.NotSame(oItem, oPasted)
            Assert.True(oItem.Deleted)
            Assert.Equal("10,20 14,20 14,22", pCoords(oPasted))
            Assert.Equal({"wall", "A", Color.Blue.ToArgb.ToString, oItem.Pen.Type.ToString}, {oPasted.Name, oPasted.Cave, oPasted.Pen.Color.ToArgb.ToString, oPasted.Pen.Type.ToString})
            Assert.Same(oPasted, oTools.CurrentItem)
            ' The cut unselects the item before deleting it; the paste ends the copy as a new item
            ' and then selects it.
            Assert.Equal({"layer Borders", "select wall", "select -", "delete wall", "end wall new", "select wall"}, oEvents.ToArray)
        End Sub

        <Fact>
        Public Sub CombineOfTwoLinesGivesOneItemWithTwoSequences()
            Dim oFirst As cItemFreeHandLine = pLine("", 0, 0, 4, 0)
            oFirst.Name = "a"
            Dim oSecond As cItemFreeHandLine = pLine("", 0, 5, 4, 5, 4, 8)
            oSecond.Name = "b"
            Dim oTools As cEditDesignTools = pTools()
            oTools.SelectItem(oFirst)
            ' CombineItem starts combine mode; the next item selected and ended is merged into a
            ' as a second sequence, and b leaves the design.
            oTools.CombineItem(oFirst)
            Assert.True(oTools.IsInCombine)
            oTools.SelectItem(oSecond)
            oTools.EndAndSelectItem()

            Assert.False(oTools.IsInCombine)
            Assert.Equal({oFirst}, oDesign.GetAllItems)
            Assert.Equal({2, 3}, oFirst.Points.GetSequences.Select(Function(s) s.Count))
            ' Selecting b during combine logs no select line of its own; the final "select a" is
            ' the combined item.
            Assert.Equal({"layer Borders", "select a", "combine a", "select a"}, oEvents.ToArray)
        End Sub

        ' Whiteboard paints the filtered-out items grey instead of hiding them.
        <Fact>
        Public Sub ReversedFilterSwapsTheVisibleItems()
            Dim oInA As cItemFreeHandLine = pLine("A", 1, 1, 19, 1)
            Dim oInB As cItemFreeHandLine = pLine("B", 1, 5, 19, 5)
            ' CurrentCave "A" makes the filter show only cave A's items at first.
            Dim oTools As New cEditDesignTools(oSurvey, oDesign) With {.CurrentCave = "A"}
            Dim bRefresh As Boolean
            AddHandler oTools.OnFilterApplied, Sub(s, e) bRefresh = e.Refresh
            Assert.Equal({True, False}, {oTools.Filter.IsVisible(oInA), oTools.Filter.IsVisible(oInB)})
            oTools.Filter.Reversed = True
            ' Reversing the filter and applying it swaps the visible items and raises
            ' OnFilterApplied with Refresh set.
            oTools.FilterApply(True)
            Assert.True(bRefresh)
            Assert.Equal({False, True}, {oTools.Filter.IsVisible(oInA), oTools.Filter.IsVisible(oInB)})

            ' Width 0.5 makes each line about 5 pixels thick at the scale of 10 used below.
            oInA.Pen.Width = 0.5
            oInB.Pen.Width = 0.5
            ' Shots are not drawn, so only the two borders can put ink on the image.
            Dim oOptions As New cOptionsDesign With {.DrawSegments = False}
            For Each bWhiteBoard As Boolean In {False, True}
                Using oImage As New Bitmap(200, 60), oGraphics As Graphics = Graphics.FromImage(oImage)
                    oGraphics.Clear(Color.White)
                    ' At scale 10, B's line (y=5) crosses pixel row 50 and A's line (y=1) falls
                    ' inside the band of rows 5 to 15 checked below.
                    oGraphics.ScaleTransform(10, 10)
                    ' The filter's IsVisible is the visibility test for each item; the whiteboard
                    ' flag decides how hidden items are drawn.
                    oDesign.Paint(oGraphics, oOptions, "", "", Nothing, Nothing, AddressOf oTools.Filter.IsVisible, bWhiteBoard)
                    Assert.Equal(Color.Black.ToArgb, oImage.GetPixel(100, 50).ToArgb)
                    Dim oBand As New List(Of Integer)
                    For x As Integer = 20 To 180
                        For y As Integer = 5 To 15
                            oBand.Add(oImage.GetPixel(x, y).ToArgb)
                        Next
                    Next
                    ' A is filtered out, so its band never holds black: it is blank without
                    ' whiteboard and drawn in non-black shades with it.
                    Assert.DoesNotContain(Color.Black.ToArgb, oBand)
                    Assert.Equal(bWhiteBoard, oBand.Any(Function(iArgb) iArgb <> Color.White.ToArgb))
                End Using
            Next
        End Sub
    End Class
End Namespace
