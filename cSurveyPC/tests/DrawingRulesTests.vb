Imports System.IO
Imports cSurveyPC.cSurvey.Design
Imports cSurveyPC.cSurvey.Design.Items
Imports cSurveyPC.cSurvey.Design.Layers

Namespace cSurveyPC.Tests
    ' The view's rules reach the map: quality, snap, design switch, recalculation, stations, sign pictures.
    Public Class DrawingRulesTests
        ' The map as its Paint handlers draw it.
        Private Shared Function pPaintMap(Form As frmMain) As Bitmap
            ' The bitmap matches the picture box, and OnPaint is called through reflection with a
            ' clip covering the whole bitmap, so the map's paint code draws into the bitmap
            ' instead of onto the screen.
            Dim oImage As New Bitmap(Form.picMap.Width, Form.picMap.Height)
            Using oGraphics As Graphics = Graphics.FromImage(oImage)
                GetType(Control).GetMethod("OnPaint", iFlags).Invoke(Form.picMap, {New PaintEventArgs(oGraphics, New Rectangle(Point.Empty, oImage.Size))})
            End Using
            Return oImage
        End Function

        ' The pixel of a design point, as MouseDown places it.
        Private Shared Function pPixel(Form As frmMain, Image As Bitmap, Point As PointF) As Color
            ' The zoom and translation are the ones the last paint used, so the mapping matches
            ' the image just drawn.
            Dim sZoom As Single = Field(Form, "sPaintZoom")
            Dim oTranslation As PointF = Field(Form, "oPaintTranslation")
            ' A design point maps to a pixel as (point + translation) * zoom; for example, point
            ' (3,3) with translation (2,1) and zoom 10 gives pixel (50,40).
            Return Image.GetPixel(CInt((Point.X + oTranslation.X) * sZoom), CInt((Point.Y + oTranslation.Y) * sZoom))
        End Function

        ''' <summary>
        ''' Counts the distinct ARGB values over every pixel: 1 means nothing was drawn on the
        ''' background, and 2 means one ink colour with no blended edge pixels.
        ''' </summary>
        Private Shared Function pColours(Image As Bitmap) As Integer
            Dim oColours As New HashSet(Of Integer)
            For x As Integer = 0 To Image.Width - 1
                For y As Integer = 0 To Image.Height - 1
                    oColours.Add(Image.GetPixel(x, y).ToArgb)
                Next
            Next
            Return oColours.Count
        End Function

        <Fact>
        Public Sub AClickOnAProfileWithAOnePointLineSelectsTheShotBeneath()
            Using oForm As frmMain = NewWindow()
                ' The sample's profile border has one point.
                ImportPocketTopo(oForm)
                oForm.btnDesignProfile.PerformClick()
                ' The click lands at design point (0,0), where the one-point profile border and
                ' the first shot meet.
                MouseDown(oForm, MouseButtons.Left, New PointF(0, 0), True)
                ' The click picks the shot rather than the one-point border.
                Assert.IsType(Of cItemSegment)(DesignTools(oForm).CurrentItem)
            End Using
        End Sub

        <Fact>
        Public Sub BaseQualityPaintsWithoutAntiAliasing()
            Using oForm As frmMain = NewWindow()
                ' The two points make a diagonal line, whose edges show blended shades only when
                ' anti-aliasing is on.
                Dim oLine As cItemFreeHandLine = CType(SurveyOf(oForm).Plan.Layers(cLayers.LayerTypeEnum.Borders), cLayerBorders).CreateBorder("", "")
                oLine.Points.AddFromPaintPoint(New PointF(1, 1))
                oLine.Points.AddFromPaintPoint(New PointF(9, 4))
                oForm.mnuViewGraphics0.PerformClick()
                ' Base quality leaves exactly two colours, background and pen; the higher quality
                ' below adds anti-aliased shades, so the count goes above 2.
                Assert.Equal(2, pColours(pPaintMap(oForm)))
                oForm.mnuViewGraphics2.PerformClick()
                Assert.True(pColours(pPaintMap(oForm)) > 2)
                oForm.Close()
            End Using
        End Sub

        <Fact>
        Public Sub PointDrawnWithSnapOnLandsOnTheGrid()
            Using oForm As frmMain = NewWindow()
                oForm.chkDesignSnapToGrid.Checked = True
                oForm.btnLayer_Borders.PerformClick()
                ' The toolbar's ItemClicked is also raised through reflection, so handlers on
                ' tbLayers see the borders button as clicked.
                GetType(ToolStrip).GetMethod("OnItemClicked", iFlags).Invoke(oForm.tbLayers, {New ToolStripItemClickedEventArgs(oForm.btnLayer_Borders)})
                ' With snap on, each coordinate goes to the nearest whole unit: (2.3,3.8) becomes
                ' (2,4) and (6.4,2.2) becomes (6,2), as asserted below.
                MouseDown(oForm, MouseButtons.Left, New PointF(2.3, 3.8))
                MouseDown(oForm, MouseButtons.Left, New PointF(6.4, 2.2))
                ' Ending the edit commits the line, so the layer holds exactly one item for
                ' Single.
                oForm.btnEndEdit.PerformClick()
                Dim oLine As cItem = SurveyOf(oForm).Plan.Layers(cLayers.LayerTypeEnum.Borders).Items.Single
                Assert.Equal({New PointF(2, 4), New PointF(6, 2)}, oLine.Points.Select(Function(o) o.Point))
                oForm.Close()
            End Using
        End Sub

        <Fact>
        Public Sub ProfileAfterADataDockSelectionPaintsTheProfile()
            Using oForm As frmMain = NewWindow(SurveyCalculateTests.NewSurvey())
                ' Selecting a row in the data dock sets oFrozenDesktop; the profile switch below
                ' must clear it and paint the live profile.
                oForm.grdSegments.CurrentCell = oForm.grdSegments.Rows(1).Cells(0)
                Assert.NotNull(Field(oForm, "oFrozenDesktop"))
                oForm.btnDesignProfile.PerformClick()
                ' B-C runs 8.66 m back and 5 m up in the profile: its middle is inked.
                Dim oSegment As cSurvey.cSegment = SurveyOf(oForm).Segments(1)
                Dim oFrom As PointF = oSegment.GetFromPoint(cIDesign.cDesignTypeEnum.Profile), oTo As PointF = oSegment.GetToPoint(cIDesign.cDesignTypeEnum.Profile)
                ' The midpoint of the shot's profile ends, mapped through pPixel, must not be
                ' white.
                Assert.NotEqual(Color.White.ToArgb, pPixel(oForm, pPaintMap(oForm), New PointF((oFrom.X + oTo.X) / 2, (oFrom.Y + oTo.Y) / 2)).ToArgb)
                Assert.Null(Field(oForm, "oFrozenDesktop"))
                oForm.Close()
            End Using
        End Sub

        <Fact>
        Public Sub BranchFlipUpdatesTheGridsDirectionColumn()
            Using oForm As frmMain = NewWindow(SurveyCalculateTests.NewSurvey())
                oForm.grdSegments.CurrentCell = oForm.grdSegments.Rows(0).Cells(0)
                ' The menu command on row 0 must turn segment 1 to Right, and the loop checks that
                ' every row's inverted cell is true exactly when its segment's direction is Left.
                oForm.mnuDesignItemSegmentDirection4.PerformClick()
                Dim oSegments As cSurvey.cSegments = SurveyOf(oForm).Segments
                Assert.Equal(cSurvey.cSurvey.DirectionEnum.Right, oSegments(1).Direction)
                For i As Integer = 0 To oSegments.Count - 1
                    Assert.Equal(oSegments(i).Direction = cSurvey.cSurvey.DirectionEnum.Left, CBool(oForm.grdSegments.Rows(i).Cells(oForm.colInverted.Index).Value))
                Next
                oForm.Close()
            End Using
        End Sub

        <Fact>
        Public Sub ARecalculationKeepsTheCurrentShotsRowCurrent()
            Using oForm As frmMain = NewWindow(SurveyCalculateTests.NewSurvey())
                oForm.grdSegments.CurrentCell = oForm.grdSegments.Rows(2).Cells(0)
                ' Ctrl+F5 reaches the window's key handler through reflection and starts a
                ' recalculation, after which row 2 and segment 2 must still be current.
                GetType(Control).GetMethod("OnKeyDown", iFlags).Invoke(oForm, {New KeyEventArgs(Keys.Control Or Keys.F5)})
                Assert.Equal(2, oForm.grdSegments.CurrentCell.RowIndex)
                Assert.Same(SurveyOf(oForm).Segments(2), CType(Field(oForm, "oTools"), cSurvey.Helper.Editor.cEditTools).CurrentSegment)
            End Using
        End Sub

        <Fact>
        Public Sub UncalculatedStationIsNotDrawn()
            Using oForm As frmMain = NewWindow(SurveyCalculateTests.NewSurvey())
                ' With the origin set to Z, the recalculation leaves the stations uncalculated, so
                ' the painted map must hold a single colour.
                SurveyOf(oForm).Properties.Origin = "Z"
                GetType(Control).GetMethod("OnKeyDown", iFlags).Invoke(oForm, {New KeyEventArgs(Keys.F5 Or Keys.Control)})
                Assert.Equal(1, pColours(pPaintMap(oForm)))
                oForm.Close()
            End Using
        End Sub

        <Fact>
        Public Sub SignWithNoPictureAsksTheSurveyForTheGallerys()
            Dim oSurvey As cSurvey.cSurvey = New cSurvey.cSurvey
            Dim oLayer As cLayer = oSurvey.Plan.Layers(cLayers.LayerTypeEnum.Signs)
            ' The sign has no picture of its own, so painting it must ask the survey for the
            ' gallery's Bats picture.
            Dim oSign As New cItemSign(oSurvey, oSurvey.Plan, oLayer) With {.Sign = cIItemSign.SignEnum.Bats}
            oSign.Points.AddFromPaintPoint(New PointF(3, 3))
            oLayer.Items.Add(oSign)
            ' The gallery's picture: an SVG holding a red PNG, as the gallery saves them.
            Dim sFilename As String = Path.Combine(Path.GetTempPath, Path.GetRandomFileName & ".svg")
            Using oRed As New Bitmap(4, 4), oStream As New MemoryStream
                Graphics.FromImage(oRed).Clear(Color.Red)
                oRed.Save(oStream, Imaging.ImageFormat.Png)
                ' The PNG bytes go into the SVG as a base64 data URI in the image element's
                ' xlink:href.
                File.WriteAllText(sFilename, "<svg><image xlink:href=""data:image/png;base64," & Convert.ToBase64String(oStream.ToArray) & """/></svg>")
            End Using
            Using oForm As frmMain = NewWindow(oSurvey)
                Dim oAsked As New List(Of cIItemSign.SignEnum)
                ' The handler records each sign the survey asks about and answers with the
                ' temporary SVG file.
                AddHandler SurveyOf(oForm).OnGetDefaultSignFromGallery, Sub(Sender, Args)
                                                                            oAsked.Add(Args.Sign)
                                                                            Args.Filename = sFilename
                                                                        End Sub
                Dim oImage As Bitmap = pPaintMap(oForm)
                Assert.Contains(cIItemSign.SignEnum.Bats, oAsked)
                ' Red at the sign's point shows the picture came from the file given in the
                ' handler.
                Assert.Equal(Color.Red.ToArgb, pPixel(oForm, oImage, New PointF(3, 3)).ToArgb)
                oForm.Close()
            End Using
        End Sub

        <Fact>
        Public Sub AClipartPickedOnANoneBrushIsDrawn()
            Using oForm As frmMain = NewWindow()
                NewBorder(oForm)
                oForm.mnuDesignItemGenericCloseAllSequences.PerformClick()
                ' This baseline colour count is taken after the border is closed and before any
                ' clipart is picked.
                Dim iColours As Integer = pColours(pPaintMap(oForm))
                Dim sFilename As String = Path.Combine(Path.GetTempPath, Path.GetRandomFileName & ".png")
                Using oRed As New Bitmap(8, 8)
                    Graphics.FromImage(oRed).Clear(Color.Red)
                    oRed.Save(sFilename, Imaging.ImageFormat.Png)
                End Using
                ' The red 8 by 8 PNG is the file the browse command picks for the brush clipart.
                OnFileDialog(sFilename)
                oForm.cmdPropBrushBrowseClipart.PerformClick()
                ' More colours than the baseline means the red clipart was painted on the brush
                ' that had none.
                Assert.True(pColours(pPaintMap(oForm)) > iColours)
                oForm.Close()
            End Using
        End Sub
    End Class
End Namespace
