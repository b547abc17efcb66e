Imports cSurveyPC.cSurvey.Design
Imports cSurveyPC.cSurvey.Design.Items

Namespace cSurveyPC.Tests
    ' The entries of the map's item and point menus, chosen after a right click as the user does.
    Public Class ItemMenuTests
        ' A right click on the map at a design point, then the menu it picked is opened there.
        Private Shared Function pRightClick(Form As frmMain, Location As PointF) As ContextMenuStrip
            ' A left button state of True is passed, so the click selects whatever lies under the
            ' point, and that selection decides which menu the map carries next.
            MouseDown(Form, MouseButtons.Right, Location, True)
            ' The menu is read only after the click, because the map's menu is either the item
            ' menu or the point menu depending on what the click hit.
            Dim oMenu As ContextMenuStrip = Form.picMap.ContextMenuStrip
            ' Opening the menu at the map's corner lets its entries update their Available and
            ' Enabled states before the caller checks them; DoEvents lets that run.
            oMenu.Show(Form.picMap, Point.Empty)
            Application.DoEvents()
            Return oMenu
        End Function

        ''' <summary>
        ''' The borders layer's item list is in paint order, so the tests compare names in list
        ''' order.
        ''' </summary>
        Private Shared Function pBorders(Form As frmMain) As cLayerItems
            Return SurveyOf(Form).Plan.Layers(cLayers.LayerTypeEnum.Borders).Items
        End Function

        <Fact>
        Public Sub ZOrderEntriesMoveTheItemInThePaintOrderAndUndoTakesItBack()
            Using oForm As frmMain = NewWindow()
                ' Each NewBorder gives the square of points (5,5), (15,5), (15,15), (5,15) seen in
                ' the point test, so both borders cover the same spot and "second" is on top.
                NewBorder(oForm).Name = "first"
                NewBorder(oForm).Name = "second"
                ' With nothing selected, a click on their corner picks the topmost border: the second one.
                MouseDown(oForm, MouseButtons.Left, New PointF(30, 30), True)
                Assert.Same(oForm.mnuDesignItem, pRightClick(oForm, New PointF(15, 5)))
                ' Send to bottom is expected to show on the item menu for a border.
                Assert.True(oForm.mnuDesignItemSendToBottom.Available)
                oForm.mnuDesignItem.Close()
                oForm.mnuDesignItemSendToBottom.PerformClick()
                ' "second" moves to index 0, under "first".
                Assert.Equal({"second", "first"}, pBorders(oForm).Select(Function(o) o.Name))
                ' The plan's list of all items starts with the same border, so the new order also
                ' holds plan-wide.
                Assert.Same(pBorders(oForm)(0), SurveyOf(oForm).Plan.GetAllItems.First)
                ' Bring ahead moves the still selected "second" one place up, which puts it back
                ' after "first".
                oForm.mnuDesignItemBringAhead.PerformClick()
                Assert.Equal({"first", "second"}, pBorders(oForm).Select(Function(o) o.Name))
                ' One Undo takes back only the last step, bring ahead, and leaves the send to
                ' bottom in place.
                oForm.btnUndo.PerformClick()
                Assert.Equal({"second", "first"}, pBorders(oForm).Select(Function(o) o.Name))
                oForm.Close()
            End Using
        End Sub

        <Fact>
        Public Sub PasteOnAnItemAddsTheCopiedItem()
            Using oForm As frmMain = NewWindow()
                NewBorder(oForm)
                ' Only one border exists and it is selected, so the click at its corner is used
                ' just to choose the copy entry.
                pRightClick(oForm, New PointF(15, 5))
                oForm.mnuDesignItemCopy.PerformClick()
                Wait()
                ' The menu is opened again after the copy so its paste entry can take the copied
                ' item into account; it is closed at once.
                pRightClick(oForm, New PointF(15, 5)).Close()
                Assert.True(oForm.mnuDesignItemPaste.Enabled)
                oForm.mnuDesignItemPaste.PerformClick()
                ' The pasted border is added after the original in the same layer, and it has the
                ' copy's four points.
                Assert.Equal(2, pBorders(oForm).Count)
                Assert.Equal(4, pBorders(oForm)(1).Points.Count)
                oForm.Close()
            End Using
        End Sub

        <Fact>
        Public Sub APointIsAddedAfterTheClickedOneAndDeleted()
            Using oForm As frmMain = NewWindow()
                Dim oBorder As cItemFreeHandLine = NewBorder(oForm)
                ' The border just added stays selected, so a right click on its corner (15,5)
                ' opens the point menu, not the item menu.
                Assert.Same(oForm.mnuDesignItemPoint, pRightClick(oForm, New PointF(15, 5)))
                oForm.mnuDesignItemPoint.Close()
                ' The new point goes after the clicked one, at index 2. Here it lands at (15,10),
                ' halfway between (15,5) and (15,15).
                oForm.mnuDesignItemPointAdd.PerformClick()
                Assert.Equal({New PointF(5, 5), New PointF(15, 5), New PointF(15, 10), New PointF(15, 15), New PointF(5, 15)}, oBorder.Points.Select(Function(o) o.Point))
                ' The added point becomes the current one, so the following delete removes it
                ' rather than the clicked corner.
                Assert.Same(oBorder.Points(2), DesignTools(oForm).CurrentItemPoint)
                oForm.mnuDesignItemPointDelete.PerformClick()
                Assert.Equal(4, oBorder.Points.Count)
                ' With (15,10) gone, (15,15) is back at index 2.
                Assert.Equal(New PointF(15, 15), oBorder.Points(2).Point)
                oForm.Close()
            End Using
        End Sub

        <Fact>
        Public Sub DivideSequenceSplitsItAtThePoint()
            Using oForm As frmMain = NewWindow()
                Dim oBorder As cItemFreeHandLine = NewBorder(oForm)
                pRightClick(oForm, New PointF(15, 5)).Close()
                ' Divide is expected to be enabled after a right click on the inner corner (15,5).
                Assert.True(oForm.mnuDesignItemPointSegmentDivide.Enabled)
                oForm.mnuDesignItemPointSegmentDivide.PerformClick()
                Dim oSequences As List(Of cSequence) = oBorder.Points.GetSequences
                Assert.Equal({New PointF(5, 5), New PointF(15, 5)}, oSequences(0).ToPoints)
                ' Both sequences hold the clicked point: the first ends at (15,5) and the second
                ' starts there.
                Assert.Equal({New PointF(15, 5), New PointF(15, 15), New PointF(5, 15)}, oSequences(1).ToPoints)
                oForm.Close()
            End Using
        End Sub

        <Fact>
        Public Sub InvertTurnsTheShotInTheProfileAndUndoTurnsItBack()
            Using oForm As frmMain = NewWindow()
                ImportPocketTopo(oForm)
                Dim oSurvey As cSurvey.cSurvey = SurveyOf(oForm)
                Dim oSegment As cSurvey.cSegment = oSurvey.Segments(0)
                ' Station 1.1's profile X is kept before the change; the inverted value is
                ' compared against it, to 3 decimals.
                Dim sX As Single = oSurvey.TrigPoints("1.1").GetPoint(cIDesign.cDesignTypeEnum.Profile).X
                oForm.btnDesignProfile.PerformClick()
                Dim oFrom As PointF = oSegment.GetFromPoint(cIDesign.cDesignTypeEnum.Profile), oTo As PointF = oSegment.GetToPoint(cIDesign.cDesignTypeEnum.Profile)
                ' The click falls at the middle of the first shot as drawn in the profile, so it
                ' hits the shot and not a station.
                pRightClick(oForm, New PointF((oFrom.X + oTo.X) / 2, (oFrom.Y + oTo.Y) / 2)).Close()
                Assert.Same(oSegment, CType(DesignTools(oForm).CurrentItem, cItemSegment).Segment)
                Assert.True(oForm.mnuDesignItemSegmentInvert.Available)
                oForm.mnuDesignItemSegmentInvert.PerformClick()
                Assert.Equal(cSurvey.cSurvey.DirectionEnum.Left, oSegment.Direction)
                ' Inverting mirrors the station across the profile's zero. For example, an X of
                ' 4.2 becomes -4.2.
                Assert.Equal(-sX, oSurvey.TrigPoints("1.1").GetPoint(cIDesign.cDesignTypeEnum.Profile).X, 3)
                ' The shots grid shows the change: its first row's Inverted cell is ticked.
                Assert.True(CBool(oForm.grdSegments.Rows(0).Cells(oForm.colInverted.Index).Value))
                ' With the shot selected on the map, Undo takes the shot's change back.
                Assert.True(oForm.btnUndo.Enabled)
                oForm.btnUndo.PerformClick()
                Assert.Equal(sX, SurveyOf(oForm).TrigPoints("1.1").GetPoint(cIDesign.cDesignTypeEnum.Profile).X, 3)
                oForm.Close()
            End Using
        End Sub

        <Fact>
        Public Sub AnExportedLargeSignHoldsTheWholeSign()
            Dim oSurvey As New cSurvey.cSurvey
            Dim oLayer As cLayer = oSurvey.Plan.Layers(cLayers.LayerTypeEnum.Signs)
            ' The sign is built in the model before any window exists, with one point at (3,3).
            Dim oSign As New cItemSign(oSurvey, oSurvey.Plan, oLayer) With {.Sign = cIItemSign.SignEnum.Sump, .SignSize = cIItemSign.SignSizeEnum.Large}
            oSign.Points.AddFromPaintPoint(New PointF(3, 3))
            oLayer.Items.Add(oSign)
            Using oForm As frmMain = NewWindow(oSurvey)
                ' The sign has a single point, yet a right click on it is expected to open the
                ' item menu.
                Assert.Same(oForm.mnuDesignItem, pRightClick(oForm, New PointF(3, 3)))
                oForm.mnuDesignItem.Close()
                ' A random name in the temp folder, so the exported file cannot collide with
                ' another run.
                Dim sFilename As String = IO.Path.Combine(IO.Path.GetTempPath, IO.Path.GetRandomFileName & ".svg")
                ' The next file dialog is answered with this name, so the export writes there
                ' without user input.
                OnFileDialog(sFilename)
                oForm.mnuDesignItemSignExport.PerformClick()
                ' 2 m and half a metre about it, at 100 pixels a metre.
                Assert.Contains("width=""300"" height=""300""", IO.File.ReadAllText(sFilename))
                oForm.Close()
            End Using
        End Sub

        <Fact>
        Public Sub AfterDeletePointThePanelShowsTheItem()
            Using oForm As frmMain = NewWindow()
                NewBorder(oForm)
                ' The right click lands on the border's last corner, (5,15), and opens the point
                ' menu.
                Assert.Same(oForm.mnuDesignItemPoint, pRightClick(oForm, New PointF(5, 15)))
                oForm.mnuDesignItemPoint.Close()
                oForm.mnuDesignItemPointDelete.PerformClick()
                ' After the point is removed, the properties panel is expected to show the item's
                ' own values: its top field reads -5.
                Assert.Equal(-5.0, CDbl(oForm.txtPropTop.Text))
                oForm.Close()
            End Using
        End Sub
    End Class
End Namespace
