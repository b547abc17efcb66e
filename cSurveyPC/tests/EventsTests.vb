Imports System.Reflection
Imports cSurveyPC.cSurvey.Design
Imports cSurveyPC.cSurvey.Design.Items
Imports WeifenLuo.WinFormsUI.Docking

Namespace cSurveyPC.Tests
    ' The main window's commands whose events had no handler, driven as a user drives them.
    Public Class EventsTests
        ''' <summary>
        ''' Lets reflection reach the form's private fields, properties and methods, as well as the
        ''' protected handlers of its controls.
        ''' </summary>
        Private Const iFlags As BindingFlags = BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic

        ''' <summary>
        ''' The form is shown and pending messages are processed, so its controls exist before a
        ''' test drives them.
        ''' </summary>
        Private Shared Function pForm() As frmMain
            Dim oForm As New frmMain(New cCommandLineParameters({}))
            oForm.Show()
            Application.DoEvents()
            Return oForm
        End Function

        ''' <summary>
        ''' Tries a field of that name first, then a property. A name that matches neither makes the
        ''' GetValue call fail.
        ''' </summary>
        Private Shared Function pField(Form As frmMain, Name As String) As Object
            Dim oField As FieldInfo = GetType(frmMain).GetField(Name, iFlags)
            Return If(oField Is Nothing, GetType(frmMain).GetProperty(Name, iFlags).GetValue(Form), oField.GetValue(Form))
        End Function

        ''' <summary>
        ''' Returns Object, so callers use the design tools late-bound (TakeUndoSnapshot,
        ''' SelectItem, Undo).
        ''' </summary>
        Private Shared Function pDesignTools(Form As frmMain) As Object
            Return GetType(frmMain).GetMethod("pGetCurrentDesignTools", iFlags).Invoke(Form, Nothing)
        End Function

        Private Shared Function pSurvey(Form As frmMain) As cSurvey.cSurvey
            Return pField(Form, "oSurvey")
        End Function

        ' A square border (5,5)-(15,15) in the plan, selected on the map by a left click on its corner.
        Private Shared Function pBorder(Form As frmMain) As cItemFreeHandLine
            ' The border is created in the Borders layer of the plan design.
            Dim oBorder As cItemFreeHandLine = CType(pSurvey(Form).Plan.Layers(cLayers.LayerTypeEnum.Borders), Layers.cLayerBorders).CreateBorder("", "")
            For Each oPoint As PointF In {New PointF(5, 5), New PointF(15, 5), New PointF(15, 15), New PointF(5, 15)}
                oBorder.Points.AddFromPaintPoint(oPoint)
            Next
            ' The snapshot makes the finished border a step of the undo history, so a later undo
            ' comes back to it rather than to an empty layer.
            pDesignTools(Form).TakeUndoSnapshot()
            Dim sZoom As Single = pField(Form, "sPaintZoom")
            Dim oTranslation As PointF = pField(Form, "oPaintTranslation")
            ' The corner (15,5) is turned into map pixels as (design + translation) * zoom. For
            ' example, a zoom of 2 with no translation gives (30,10); CInt rounds to whole pixels.
            Dim oArgs As New MouseEventArgs(MouseButtons.Left, 1, CInt((15 + oTranslation.X) * sZoom), CInt((5 + oTranslation.Y) * sZoom), 0)
            ' OnMouseDown is protected, so the click is raised through reflection on the map
            ' control.
            GetType(Control).GetMethod("OnMouseDown", iFlags).Invoke(Form.picMap, {oArgs})
            Application.DoEvents()
            Return oBorder
        End Function

        <Fact>
        Public Sub UndoAfterARotateRestoresTheItem()
            Using oForm As frmMain = pForm()
                Dim oBorder As cItemFreeHandLine = pBorder(oForm)
                ' Rotating 15 degrees about the centre (10,10) moves the corner off X = 5.
                oForm.mnuDesignItemRotate15.PerformClick()
                Assert.NotEqual(5.0F, oBorder.Points(0).X)
                Assert.True(oForm.btnUndo.Enabled)
                oForm.btnUndo.PerformClick()
                ' The border is read again from the layer rather than through oBorder, which may
                ' no longer be the item the undo left.
                Dim oNow As cItem = pSurvey(oForm).Plan.Layers(cLayers.LayerTypeEnum.Borders).Items(0)
                Assert.Equal(5.0F, oNow.Points(0).X, 3)
                Assert.Equal(5.0F, oNow.Points(0).Y, 3)
                oForm.Close()
            End Using
        End Sub

        <Fact>
        Public Sub ZoomInOutAndFitChangeTheMapZoom()
            Using oForm As frmMain = pForm()
                ' The border gives the design bounds for Fit to work on.
                pBorder(oForm)
                Dim sZoom As Single = pField(oForm, "sPaintZoom")
                oForm.mnuZoomZoomIn.PerformClick()
                ' Zoom in multiplies by 1.5 and zoom out divides back. For example, 2 becomes 3,
                ' then 2 again.
                Assert.Equal(sZoom * 1.5F, CSng(pField(oForm, "sPaintZoom")), 3)
                oForm.mnuZoomZoomOut.PerformClick()
                Assert.Equal(sZoom, CSng(pField(oForm, "sPaintZoom")), 3)

                ' Fit: the whole design fills nine tenths of the map's tighter side, in its middle.
                oForm.btnZoomsToFit.PerformClick()
                Dim oBounds As RectangleF = pSurvey(oForm).Plan.GetBounds(pField(oForm, "oCurrentOptions"))
                Dim sFit As Single = pField(oForm, "sPaintZoom")
                Dim oTranslation As PointF = pField(oForm, "oPaintTranslation")
                ' The larger of the two fill ratios is 0.9. For example, a 10-unit-wide border on
                ' a 450-pixel-wide map, where width is the tighter side, gives a zoom of 40.5.
                Assert.Equal(0.9, Math.Max(oBounds.Width * sFit / oForm.picMap.Width, oBounds.Height * sFit / oForm.picMap.Height), 2)
                ' The design's horizontal centre lands on the middle of the map, checked to whole
                ' pixels.
                Assert.Equal(oForm.picMap.Width / 2.0, (oBounds.Left + oBounds.Width / 2 + oTranslation.X) * sFit, 0)
                oForm.Close()
            End Using
        End Sub

        <Fact>
        Public Sub AClipartAngleTypedInThePanelReachesTheBrush()
            Using oForm As frmMain = pForm()
                Dim oBorder As cItemFreeHandLine = pBorder(oForm)
                oForm.txtPropBrushClipartAngle.Value = 45
                Assert.Equal(45.0F, oBorder.Brush.ClipartAngle)
                oForm.txtPropBrushClipartDensity.Value = 2.5D
                Assert.Equal(2.5F, oBorder.Brush.ClipartDensity)
                ' Reseeding must give a seed different from the current one.
                Dim iSeed As Integer = oBorder.Brush.ClipartSeed
                oForm.cmdPropBrushReseed.PerformClick()
                Assert.NotEqual(iSeed, oBorder.Brush.ClipartSeed)
                oForm.Close()
            End Using
        End Sub

        <Fact>
        Public Sub GotoSelectsTheShotAndTheStationInTheDataDock()
            Using oForm As frmMain = pForm()
                TypeShot(oForm, 0, "0", "1", "10", "30", "0")
                TypeShot(oForm, 1, "1", "2", "5", "180", "30")
                Dim oSurvey As cSurvey.cSurvey = pSurvey(oForm)
                Dim oFirst As cSurvey.cSegment = oSurvey.Segments.ToList(0)
                ' A new design item wrapping the first shot is selected. Goto must then find that
                ' shot in the data dock.
                pDesignTools(oForm).SelectItem(New cItemSegment(oSurvey, oSurvey.Plan, oFirst))
                oForm.cmdPropSegmentGoto.PerformClick()
                Assert.Equal(0, oForm.grdSegments.CurrentCell.RowIndex)
                ' The data dock's tools hold the very same shot object.
                Assert.Same(oFirst, pField(oForm, "oTools").CurrentSegment)

                ' Station 2 is the far end of the second shot.
                Dim oStation As cSurvey.cTrigPoint = oSurvey.TrigPoints.Cast(Of cSurvey.cTrigPoint).First(Function(o) o.Name = "2")
                pDesignTools(oForm).SelectItem(New cItemTrigpoint(oSurvey, oSurvey.Plan, oStation))
                oForm.cmdPropTrigpointGoto.PerformClick()
                Assert.Same(oStation, oForm.lvTrigPoints.SelectedObject)
                oForm.Close()
            End Using
        End Sub

        <Fact>
        Public Sub CopyValuePutsTheInfoListOnTheClipboard()
            Using oForm As frmMain = pForm()
                TypeShot(oForm, 0, "0", "1", "10", "30", "0")
                ' The second row only needs a station pair here.
                TypeShot(oForm, 1, "1", "2")
                pField(oForm, "oTools").SelectSegment(pSurvey(oForm).Segments.ToList(0))
                Dim oRows As List(Of ListViewItem) = oForm.lvSegmentInfo.Items.Cast(Of ListViewItem).ToList
                ' Row 1 of the info list is the distance, which is 10 for this shot.
                Assert.Equal("Distance", oRows(1).Text)
                oForm.mnuSegmentInfoCopyAllValue.PerformClick()
                ' Copy all gives every value followed by a line break. Line endings are reduced to
                ' LF so either kind compares equal.
                Assert.Equal(String.Join("", oRows.Select(Function(o) o.SubItems(1).Text & vbCrLf)).Replace(vbCrLf, vbLf), Clipboard.GetText.Replace(vbCrLf, vbLf))
                oRows(1).Selected = True
                oForm.mnuSegmentInfoCopyValue.PerformClick()
                Assert.Equal("10", Clipboard.GetText.Trim)
                oForm.Close()
            End Using
        End Sub

        <Fact>
        Public Sub RestoreWorkspaceBringsBackTheDefaultLayout()
            Using oForm As frmMain = pForm()
                Dim oLayers As DockContent = pField(oForm, "oDockLayers")
                Dim oData As DockContent = pField(oForm, "oDockData")
                ' Both docks are moved away from their default places first, so the restore has
                ' something to undo.
                oLayers.DockState = DockState.Float
                oData.DockState = DockState.DockLeft
                Application.DoEvents()
                oForm.mnuViewWorkspacesRestore.PerformClick()
                Application.DoEvents()
                ' The default layout puts the layers dock on the right and the data dock in the
                ' document area.
                Assert.Equal(DockState.DockRight, oLayers.DockState)
                Assert.Equal(DockState.Document, oData.DockState)
                oForm.Close()
            End Using
        End Sub

        <Fact>
        Public Sub ClosingTheDistoWindowLetsCtrlAltDOpenANewOne()
            Using oForm As frmMain = pForm()
                Dim oKeyDown As MethodInfo = GetType(frmMain).GetMethod("frmMain_KeyDown", iFlags)
                ' The key handler is called directly with Ctrl+Alt+D, as a key press would call
                ' it.
                oKeyDown.Invoke(oForm, {oForm, New KeyEventArgs(Keys.D Or Keys.Control Or Keys.Alt)})
                Dim oFirst As Form = pField(oForm, "frmD")
                Assert.True(oFirst.Visible)
                oFirst.Close()
                Application.DoEvents()
                ' Closing the window clears the form's reference, so the next shortcut creates a
                ' new one.
                Assert.Null(pField(oForm, "frmD"))
                oKeyDown.Invoke(oForm, {oForm, New KeyEventArgs(Keys.D Or Keys.Control Or Keys.Alt)})
                Dim oSecond As Form = pField(oForm, "frmD")
                Assert.NotSame(oFirst, oSecond)
                ' The second window is open and not disposed.
                Assert.True(oSecond.Visible AndAlso Not oSecond.IsDisposed)
                oForm.Close()
            End Using
        End Sub
    End Class
End Namespace
