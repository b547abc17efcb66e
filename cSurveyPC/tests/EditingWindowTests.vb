Imports System.Reflection
Imports cSurveyPC.cSurvey.Design
Imports cSurveyPC.cSurvey.Design.Items

Namespace cSurveyPC.Tests
    ' The data dock, the map and the property panel of the main window, driven through its controls.
    Public Class EditingWindowTests
        Private Const iFlags As BindingFlags = BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic

        Private Shared Function pForm() As frmMain
            Dim oForm As New frmMain(New cCommandLineParameters({}))
            oForm.Show()
            Application.DoEvents()
            Return oForm
        End Function

        Private Shared Function pField(Form As frmMain, Name As String) As Object
            ' A WithEvents field is a property over a field of another name.
            Dim oField As FieldInfo = GetType(frmMain).GetField(Name, iFlags)
            Return If(oField Is Nothing, GetType(frmMain).GetProperty(Name, iFlags).GetValue(Form), oField.GetValue(Form))
        End Function

        ' Types Text into a cell of the shots grid as the editing control does.
        Private Shared Sub pType(Form As frmMain, Row As Integer, Column As DataGridViewColumn, Text As String)
            Form.grdSegments.CurrentCell = Form.grdSegments.Rows(Row).Cells(Column.Index)
            Form.grdSegments.BeginEdit(True)
            Form.grdSegments.EditingControl.Text = Text
            Form.grdSegments.EndEdit()
            Application.DoEvents()
        End Sub

        Private Shared Sub pShot(Form As frmMain, Row As Integer, ParamArray Values() As String)
            Dim oColumns() As DataGridViewColumn = {Form.colFrom, Form.colTo, Form.colDist, Form.colDirezione, Form.colInclinazione}
            For i As Integer = 0 To Values.Length - 1
                pType(Form, Row, oColumns(i), Values(i))
            Next
        End Sub

        ' A mouse button pressed on the map at a design point (paint = (design + translation) * zoom).
        Private Shared Sub pMouseDown(Form As frmMain, Button As MouseButtons, Point As PointF)
            Dim sZoom As Single = pField(Form, "sPaintZoom")
            Dim oTranslation As PointF = pField(Form, "oPaintTranslation")
            Dim oArgs As New MouseEventArgs(Button, 1, CInt((Point.X + oTranslation.X) * sZoom), CInt((Point.Y + oTranslation.Y) * sZoom), 0)
            GetType(Control).GetMethod("OnMouseDown", iFlags).Invoke(Form.picMap, {oArgs})
            Application.DoEvents()
        End Sub

        ' A square border (5,5)-(15,15) in the plan of the window's survey.
        Private Shared Function pBorder(Form As frmMain) As cItemFreeHandLine
            Dim oSurvey As cSurvey.cSurvey = pField(Form, "oSurvey")
            Dim oBorder As cItemFreeHandLine = CType(oSurvey.Plan.Layers(cLayers.LayerTypeEnum.Borders), Layers.cLayerBorders).CreateBorder("", "")
            For Each oPoint As PointF In {New PointF(5, 5), New PointF(15, 5), New PointF(15, 15), New PointF(5, 15)}
                oBorder.Points.AddFromPaintPoint(oPoint)
            Next
            ' As a drawn border, it is a step of the design's undo history.
            pDesignTools(Form).TakeUndoSnapshot()
            Return oBorder
        End Function

        Private Shared Function pDesignTools(Form As frmMain) As Object
            Return GetType(frmMain).GetMethod("pGetCurrentDesignTools", iFlags).Invoke(Form, Nothing)
        End Function

        Private Shared Function pBorderNow(Form As frmMain) As cItem
            Return CType(pField(Form, "oSurvey"), cSurvey.cSurvey).Plan.Layers(cLayers.LayerTypeEnum.Borders).Items(0)
        End Function

        <Fact>
        Public Sub ShotsTypedInTheGridAreCalculatedAndSelected()
            Using oForm As frmMain = pForm()
                ' The new-row line takes each shot: 0-1 is 10 m at bearing 30, level; 1-2 is 5 m due south, 30 degrees up.
                pShot(oForm, 0, "0", "1", "10", "30", "0")
                pShot(oForm, 1, "1", "2", "5", "180", "30")
                Assert.Equal(3, oForm.grdSegments.Rows.Count)
                Dim oRows As Dictionary(Of String, ListViewItem) = oForm.lvTrigPoints.Items.Cast(Of ListViewItem).ToDictionary(Function(o) o.Text)
                Assert.Equal({"0", "1", "2"}, oRows.Keys.OrderBy(Function(s) s))
                ' Station 1: 10 sin 30 = 5 east, 10 cos 30 = 8.66 north; station 2: 5 cos 30 = 4.33 south, 5 sin 30 = 2.5 up.
                Assert.Equal({5.0, 8.66, 0.0}, {1, 2, 3}.Select(Function(i) Double.Parse(oRows("1").SubItems(i).Text)))
                Assert.Equal({5.0, 4.33, 2.5}, {1, 2, 3}.Select(Function(i) Double.Parse(oRows("2").SubItems(i).Text)))
                ' Editing a cell stores it: a longer first shot moves both stations.
                pType(oForm, 0, oForm.colDist, "20")
                oRows = oForm.lvTrigPoints.Items.Cast(Of ListViewItem).ToDictionary(Function(o) o.Text)
                Assert.Equal(17.32, Double.Parse(oRows("1").SubItems(2).Text))
                Assert.Equal(12.99, Double.Parse(oRows("2").SubItems(2).Text))

                ' Selecting a row makes its shot the current one: the info list and the stations list follow.
                oForm.grdSegments.CurrentCell = oForm.grdSegments.Rows(1).Cells(0)
                Application.DoEvents()
                Assert.Equal("1 - 2", oForm.lvSegmentInfo.Items(0).SubItems(1).Text)
                Assert.Equal("1", oForm.lvTrigPoints.Items.Cast(Of ListViewItem).Single(Function(oItem) oItem.Selected).Text)
                oForm.Close()
            End Using
        End Sub

        <Fact>
        Public Sub LettersTypedOverANumberAreReadAsZero()
            Using oForm As frmMain = NewWindow()
                ImportPocketTopo(oForm)
                pType(oForm, 0, oForm.colDirezione, "abc")
                Assert.False(oForm.grdSegments.IsCurrentCellInEditMode)
                Assert.Equal(0D, SurveyOf(oForm).Segments(0).Bearing)
                ' Due north of 1.0: station 1.1 is recalculated onto X = 0.
                Assert.Equal("0.00", oForm.lvTrigPoints.Items.Cast(Of ListViewItem).Single(Function(o) o.Text = "1.1").SubItems(1).Text)
            End Using
        End Sub

        <Fact>
        Public Sub ARowPickedByItsHeaderIsTheCurrentShot()
            Using oForm As frmMain = NewWindow()
                ImportPocketTopo(oForm)
                Dim oCell As Rectangle = oForm.grdSegments.GetCellDisplayRectangle(-1, 1, False)
                Dim oArgs As New MouseEventArgs(MouseButtons.Left, 1, oCell.X + oCell.Width \ 2, oCell.Y + oCell.Height \ 2, 0)
                GetType(Control).GetMethod("OnMouseDown", iFlags).Invoke(oForm.grdSegments, {oArgs})
                GetType(Control).GetMethod("OnMouseUp", iFlags).Invoke(oForm.grdSegments, {oArgs})
                Assert.True(oForm.grdSegments.Rows(1).Selected)
                Assert.Same(SurveyOf(oForm).Segments(1), Run(oForm, "pGetCurrentTools").CurrentSegment)
            End Using
        End Sub

        <Fact>
        Public Sub RightClickOpensTheMenuOfWhatIsUnderTheMouse()
            Using oForm As frmMain = pForm()
                Dim oBorder As cItemFreeHandLine = pBorder(oForm)
                pMouseDown(oForm, MouseButtons.Right, New PointF(30, 30))
                Assert.NotSame(oForm.mnuDesignItem, oForm.picMap.ContextMenuStrip)

                pMouseDown(oForm, MouseButtons.Right, New PointF(15, 5))
                Assert.Same(oForm.mnuDesignItem, oForm.picMap.ContextMenuStrip)
                Assert.True(oForm.btnLayer_Borders.Checked)
                oForm.mnuDesignItem.Show(oForm.picMap, Point.Empty)
                Application.DoEvents()
                ' A border: its points, rotation and ordering entries, no shot or image entries.
                Assert.True(oForm.mnuDesignItemGeneric.Available)
                Assert.True(oForm.mnuDesignItemRotate.Available)
                Assert.True(oForm.mnuDesignItemBringAhead.Available)
                Assert.False(oForm.mnuDesignItemSegment.Available)
                Assert.False(oForm.mnuDesignItemImage.Available)
                Assert.StartsWith("FreeHandLine (Borders)", oForm.mnuDesignItemInfo.Text)
                oForm.mnuDesignItem.Close()

                ' On a point of the selected item: the point menu.
                pMouseDown(oForm, MouseButtons.Right, New PointF(15, 5))
                Assert.Same(oForm.mnuDesignItemPoint, oForm.picMap.ContextMenuStrip)

                ' Rotate 15 turns the border about its centre (10, 10).
                Dim dBefore As Double = Math.Atan2(oBorder.Points(0).Y - 10, oBorder.Points(0).X - 10) * 180 / Math.PI
                oForm.mnuDesignItemRotate15.PerformClick()
                Dim dAfter As Double = Math.Atan2(oBorder.Points(0).Y - 10, oBorder.Points(0).X - 10) * 180 / Math.PI
                Assert.Equal(15, Math.Abs(dAfter - dBefore), 3)
                Assert.Equal(Math.Sqrt(50), Math.Sqrt((oBorder.Points(0).X - 10) ^ 2 + (oBorder.Points(0).Y - 10) ^ 2), 3)
                oForm.Close()
            End Using
        End Sub

        <Fact>
        Public Sub ThePropertyPanelEditsTheSelectedItem()
            Using oForm As frmMain = pForm()
                Dim oBorder As cItemFreeHandLine = pBorder(oForm)
                pMouseDown(oForm, MouseButtons.Left, New PointF(15, 5))
                Dim iStyle As cPen.PenStylesEnum = oBorder.Pen.Style
                oForm.cboPropPenStyle.SelectedIndex = (iStyle + 1) Mod oForm.cboPropPenStyle.Items.Count
                Assert.Equal((iStyle + 1) Mod oForm.cboPropPenStyle.Items.Count, CInt(oBorder.Pen.Style))
                pDesignTools(oForm).Undo.Undo()
                Assert.Equal(iStyle, pBorderNow(oForm).Pen.Style)

                ' Undo made new items: select the border again, then type its width and press Return.
                pMouseDown(oForm, MouseButtons.Left, New PointF(15, 5))
                Dim oItem As cItem = pBorderNow(oForm)
                oForm.txtPropWidth.Text = "20"
                GetType(Control).GetMethod("OnPreviewKeyDown", iFlags).Invoke(oForm.txtPropWidth, {New PreviewKeyDownEventArgs(Keys.Return)})
                Assert.Equal(20, oItem.Size.Width, 3)

                ' A move button moves by 0.01, or by 1 with Shift held.
                Dim sLeft As Single = oItem.Location.X
                oForm.cmdPropMoveRight.PerformClick()
                Assert.Equal(sLeft + 0.01, oItem.Location.X, 3)
                HoldKey(Keys.ShiftKey, True)
                Try
                    oForm.cmdPropMoveRight.PerformClick()
                Finally
                    HoldKey(Keys.ShiftKey, False)
                End Try
                Assert.Equal(sLeft + 1.01, oItem.Location.X, 3)

                ' Return in Top after Up or Down keeps the item where the button left it.
                For Each oButton As Button In {oForm.cmdPropMoveTop, oForm.cmdPropMoveBottom}
                    oButton.PerformClick()
                    Dim sY As Single = oItem.Location.Y
                    GetType(Control).GetMethod("OnPreviewKeyDown", iFlags).Invoke(oForm.txtPropTop, {New PreviewKeyDownEventArgs(Keys.Return)})
                    Assert.Equal(sY, oItem.Location.Y, 2)
                Next

                ' Text that is no number changes nothing.
                Dim oBounds As RectangleF = New RectangleF(oItem.Location, oItem.Size)
                For Each oBox As TextBox In {oForm.txtPropWidth, oForm.txtPropHeight, oForm.txtPropLeft, oForm.txtPropTop, oForm.txtPropRotate, oForm.txtDesignLeft}
                    oBox.Text = "x"
                    GetType(Control).GetMethod("OnPreviewKeyDown", iFlags).Invoke(oBox, {New PreviewKeyDownEventArgs(Keys.Return)})
                Next
                Assert.Equal(oBounds, New RectangleF(oItem.Location, oItem.Size))
                oForm.Close()
            End Using
        End Sub

        <Fact>
        Public Sub ClicksOnEmptyMapDrawALineInThePickedLayer()
            Using oForm As frmMain = pForm()
                ' The user presses the Borders button, then clicks three points and ends the edit.
                oForm.btnLayer_Borders.PerformClick()
                GetType(ToolStrip).GetMethod("OnItemClicked", iFlags).Invoke(oForm.tbLayers, {New ToolStripItemClickedEventArgs(oForm.btnLayer_Borders)})
                For Each oPoint As PointF In {New PointF(2, 2), New PointF(6, 2), New PointF(6, 6)}
                    pMouseDown(oForm, MouseButtons.Left, oPoint)
                Next
                Assert.True(oForm.btnEndEdit.Enabled)
                oForm.btnEndEdit.PerformClick()
                ' The point that followed the mouse is dropped; the line is a cave border, listed in the layers tree.
                Dim oLine As cItem = pBorderNow(oForm)
                Assert.Equal({New PointF(2, 2), New PointF(6, 2), New PointF(6, 6)}, oLine.Points.Select(Function(o) o.Point))
                Assert.Equal(cPen.PenTypeEnum.CavePen, oLine.Pen.Type)
                Assert.Same(oLine, oForm.tvLayers2.Nodes.Cast(Of TreeNode).Single(Function(o) o.Tag Is oLine.Layer).Nodes(0).Tag)
                Assert.False(oForm.btnEndEdit.Enabled)
                oForm.Close()
            End Using
        End Sub
    End Class
End Namespace
