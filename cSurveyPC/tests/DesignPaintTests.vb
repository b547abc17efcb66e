Imports cSurveyPC.cSurvey
Imports cSurveyPC.cSurvey.Design
Imports cSurveyPC.cSurvey.Design.Items
Imports cSurveyPC.cSurvey.Design.Layers

Namespace cSurveyPC.Tests
    ' Painting designs, pens and brushes (10 pixels a metre).
    Public Class DesignPaintTests
        Private ReadOnly oSurvey As New cSurvey.cSurvey
        Private ReadOnly oDesign As New cDesign(oSurvey, cIDesign.cDesignTypeEnum.Plan)
        ''' <summary>
        ''' The options are shared by every pPaint call in a test, so a change made to them applies
        ''' to all later paints.
        ''' </summary>
        Private ReadOnly oOptions As New cOptionsDesign

        Private Function pLine(ParamArray Coords As Single()) As cItemFreeHandLine
            ' Items belong to cave "A" and draw straight lines between their points, so pixel
            ' positions can be predicted.
            Dim oItem As cItemFreeHandLine = CType(oDesign.Layers(cLayers.LayerTypeEnum.Borders), cLayerBorders).CreateBorder("A", "")
            oItem.LineType = cIItemLine.LineTypeEnum.Lines
            For i As Integer = 0 To Coords.Length - 1 Step 2
                oItem.Points.AddFromPaintPoint(New PointF(Coords(i), Coords(i + 1)))
            Next
            Return oItem
        End Function

        ''' <summary>
        ''' The bitmap is 200 × 200 and scaled by 10, so design coordinates 0–20 fill it and design
        ''' point (10, 10) is pixel (100, 100). Cave is passed to Paint as the current cave, so "B"
        ''' turns the "A" items into another cave's items. Anti-aliasing leaves partly inked pixels
        ''' at the edges.
        ''' </summary>
        Private Function pPaint(Optional Cave As String = "", Optional Selected As cItem = Nothing) As Bitmap
            Dim oImage As New Bitmap(200, 200)
            Using oGraphics As Graphics = Graphics.FromImage(oImage)
                oGraphics.Clear(Color.White)
                oGraphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
                oGraphics.ScaleTransform(10, 10)
                oDesign.Paint(oGraphics, oOptions, Cave, "", Selected)
            End Using
            Return oImage
        End Function

        ''' <summary>
        ''' Counts the pixels inside Area that are not pure white; Right and Bottom are exclusive.
        ''' </summary>
        Private Shared Function pInked(Image As Bitmap, Area As Rectangle) As Integer
            Dim iCount As Integer
            For x As Integer = Area.Left To Area.Right - 1
                For y As Integer = Area.Top To Area.Bottom - 1
                    If Image.GetPixel(x, y).ToArgb <> Color.White.ToArgb Then iCount += 1
                Next
            Next
            Return iCount
        End Function

        Private Shared ReadOnly oAll As New Rectangle(0, 0, 200, 200)

        <Fact>
        Public Sub PlanPaintsItsItemsWhereTheyAre()
            ' A line at y 10 with width 0.5 covers pixel rows of about 97.5 to 102.5. The bands
            ' 0–94 and 105–199 must therefore stay white.
            pLine(2, 10, 18, 10).Pen.Width = 0.5
            Dim oImage As Bitmap = pPaint()
            Assert.Equal(Color.Black.ToArgb, oImage.GetPixel(100, 100).ToArgb)
            Assert.Equal(0, pInked(oImage, New Rectangle(0, 0, 200, 95)))
            Assert.Equal(0, pInked(oImage, New Rectangle(0, 105, 200, 95)))
        End Sub

        <Fact>
        Public Sub AClosedTwoPointSequencePaintsAsItsLine()
            Dim oLine As cItemFreeHandLine = pLine(2, 10, 18, 10)
            oLine.Pen.Width = 0.5
            ' Closing adds a segment back to the start over the same line, so the middle pixel
            ' stays black.
            oLine.Points.CloseSequences()
            Assert.Equal(Color.Black.ToArgb, pPaint().GetPixel(100, 100).ToArgb)
        End Sub

        <Fact>
        Public Sub PlanPaintsTheShotsBetweenTheirStations()
            For Each oShot As Decimal() In {New Decimal() {90, 5}, New Decimal() {180, 5}}
                Dim oSegment As cSegment = oSurvey.Segments.Append()
                oSegment.From = If(oShot(0) = 90, "A", "B")
                oSegment.To = If(oShot(0) = 90, "B", "C")
                oSegment.Bearing = oShot(0)
                oSegment.Distance = oShot(1)
            Next
            oSurvey.Calculate()
            Dim oImage As New Bitmap(200, 200)
            Using oGraphics As Graphics = Graphics.FromImage(oImage)
                oGraphics.Clear(Color.White)
                oGraphics.ScaleTransform(10, 10)
                ' The origin is shifted 5 m along both axes so the stations land inside the
                ' bitmap.
                oGraphics.TranslateTransform(5, 5)
                oSurvey.Plan.Paint(oGraphics, oOptions)
            End Using
            ' A at (50, 50) px, B 5 m east at (100, 50), C 5 m south of B at (100, 100).
            Assert.True(pInked(oImage, New Rectangle(70, 47, 10, 7)) > 0)
            Assert.True(pInked(oImage, New Rectangle(97, 70, 7, 10)) > 0)
            ' The 30 × 30 square from (60, 60) lies inside the corner between the two shots, so
            ' nothing should be drawn there.
            Assert.Equal(0, pInked(oImage, New Rectangle(60, 60, 30, 30)))
        End Sub

        <Fact>
        Public Sub PenPropertiesChangeThePainting()
            Dim oItem As cItemFreeHandLine = pLine(2, 10, 18, 10)
            oItem.Pen.Type = cPen.PenTypeEnum.Pen
            ' This is the thin baseline of the generic pen; widening it to 0.5 must more than
            ' triple the inked pixels.
            Dim iThin As Integer = pInked(pPaint(), oAll)
            oItem.Pen.Width = 0.5
            Assert.True(pInked(pPaint(), oAll) > iThin * 3)
            oItem.Pen.Color = Color.Lime
            Assert.Equal(Color.Lime.ToArgb, pPaint().GetPixel(100, 100).ToArgb)
            oItem.Pen.Style = cPen.PenStylesEnum.Dash
            ' Row 100 from x 20 to 179 has 160 pixels, so dashes must leave more than 20 of them
            ' white.
            Assert.True(pInked(pPaint(), New Rectangle(20, 100, 160, 1)) < 140)

            ' Decorations stand on the outer (left) side of the line's direction, Y down.
            oItem.Pen.Type = cPen.PenTypeEnum.CliffUpPen
            Dim oImage As Bitmap = pPaint()
            ' The line runs left to right, so outer decorations fall in rows 94–97 above it and
            ' none fall in rows 103–106 below. Inner moves them below the line.
            Assert.True(pInked(oImage, New Rectangle(20, 94, 160, 4)) > 0)
            Assert.Equal(0, pInked(oImage, New Rectangle(20, 103, 160, 4)))
            oItem.Pen.DecorationAlignment = cPen.DecorationAlignmentEnum.Inner
            Assert.True(pInked(pPaint(), New Rectangle(20, 103, 160, 4)) > 0)
            ' At 400% spacing fewer decorations reach the lower band than at 100%.
            oItem.Pen.DecorationSpacePercentage = 400
            Dim iSparse As Integer = pInked(pPaint(), New Rectangle(20, 103, 160, 4))
            oItem.Pen.DecorationSpacePercentage = 100
            Assert.True(pInked(pPaint(), New Rectangle(20, 103, 160, 4)) > iSparse)
        End Sub

        <Fact>
        Public Sub SequencePenOverridesTheItemPen()
            Dim oItem As cItemFreeHandLine = pLine(2, 5, 18, 5)
            oItem.Pen.Width = 0.5
            ' A second sequence runs along y 15, pixel row 150. Its first point gets a pen copied
            ' from the item pen, so only the colour differs.
            oItem.Points.AddFromPaintPoint(New PointF(2, 15), True)
            oItem.Points.AddFromPaintPoint(New PointF(18, 15))
            Dim oFirst As cPoint = oItem.Points.GetSequence(oItem.Points.Last).First
            oFirst.Pen = New cPen(oSurvey)
            oFirst.Pen.CopyFrom(oItem.Pen)
            oFirst.Pen.Color = Color.Red
            Dim oImage As Bitmap = pPaint()
            Assert.Equal(Color.Black.ToArgb, oImage.GetPixel(100, 50).ToArgb)
            Assert.Equal(Color.Red.ToArgb, oImage.GetPixel(100, 150).ToArgb)
        End Sub

        <Fact>
        Public Sub BrushFillsClosedSequences()
            Dim oItem As cItemFreeHandLine = pLine(5, 5, 15, 5, 15, 15, 5, 15)
            oItem.Brush.Type = cBrush.BrushTypeEnum.Water
            ' −1 is the ARGB value of opaque white, so an open outline is not filled even when it
            ' has a brush.
            Assert.Equal(-1, pPaint().GetPixel(100, 100).ToArgb)
            oItem.Points.CloseSequences()
            Assert.Equal(Color.LightSkyBlue.ToArgb, pPaint().GetPixel(100, 100).ToArgb)
            ' A horizontal hatch leaves the 80 × 80 inner area partly inked, never empty and never
            ' full.
            oItem.Brush.HatchType = cBrush.HatchTypeEnum.Horizontal
            Dim iHatched As Integer = pInked(pPaint(), New Rectangle(60, 60, 80, 80))
            Assert.InRange(iHatched, 1, 80 * 80 - 1)
            oItem.Brush.Type = cBrush.BrushTypeEnum.Sand
            Dim oSand As Bitmap = pPaint()
            ' Reseed changes the random sand pattern. The centre pixel and the total count, joined
            ' into one string, must therefore differ between the two paints.
            oItem.Brush.Reseed()
            Dim oOther As Bitmap = pPaint()
            Assert.InRange(pInked(oSand, New Rectangle(60, 60, 80, 80)), 1, 80 * 80 - 1)
            Assert.NotEqual(oSand.GetPixel(100, 100).ToArgb & pInked(oSand, oAll), oOther.GetPixel(100, 100).ToArgb & pInked(oOther, oAll))
            ' In the Areas style an item with no brush paints nothing at all, outline included.
            oOptions.DesignStyle = cOptions.DesignStyleEnum.Areas
            oItem.Brush.Type = cBrush.BrushTypeEnum.None
            Assert.Equal(0, pInked(pPaint(), oAll))
        End Sub

        <Fact>
        Public Sub OtherCavesFollowTheUnselectedMode()
            pLine(2, 10, 18, 10).Pen.Width = 0.5
            ' With "B" as the current cave, the "A" line is drawn faintly by default: at most 400
            ' pixels, with a red channel above 150 at the centre.
            Dim oWire As Bitmap = pPaint("B")
            Assert.InRange(pInked(oWire, oAll), 1, 400)
            Assert.True(oWire.GetPixel(100, 100).R > 150)
            ' OnlyCaveBorders draws the other cave's border normally. None hides it, and the
            ' layer's visible items for cave "B" are then empty too.
            oOptions.UnselectedLevelDrawingMode = cOptionsDesign.UnselectedLevelDrawingModeEnum.OnlyCaveBorders
            Assert.Equal(Color.Black.ToArgb, pPaint("B").GetPixel(100, 100).ToArgb)
            oOptions.UnselectedLevelDrawingMode = cOptionsDesign.UnselectedLevelDrawingModeEnum.None
            Assert.Equal(0, pInked(pPaint("B"), oAll))
            Assert.Empty(oDesign.Layers(cLayers.LayerTypeEnum.Borders).GetAllVisibleItems(oOptions, "B", ""))
        End Sub

        <Fact>
        Public Sub SelectedItemIsMarked()
            Dim oItem As cItemFreeHandLine = pLine(2, 10, 18, 10)
            Dim oImage As Bitmap = pPaint(Selected:=oItem)
            ' (20, 97) is just above the line's left end, where the selection mark must be clearly
            ' blue.
            Dim oMark As Color = oImage.GetPixel(20, 97)
            Assert.True(oMark.B > oMark.R + 50)
        End Sub

        <Fact>
        Public Sub GenericPensAndBrushesAreDistinctAndPaintThemselves()
            Dim oObjects As New cEditPaintObjects(oSurvey)
            ' One generic pen is taken for each type except Custom. Among them, 27 distinct
            ' combinations of colour, width, style and decoration settings must appear.
            Dim oPens As List(Of cPen) = [Enum].GetValues(GetType(cPen.PenTypeEnum)).Cast(Of cPen.PenTypeEnum).Where(Function(t) t <> cPen.PenTypeEnum.Custom).Select(Function(t) oObjects.GenericPens.FromType(t)).ToList
            Assert.Equal(27, oPens.Select(Function(p) String.Join("|", p.Color, p.Width, p.Style, p.DecorationStyle, p.DecorationAlignment, p.DecorationSpacePercentage)).Distinct.Count)
            Assert.All(oPens.Where(Function(p) p.Type.ToString.StartsWith("Presumed")), Sub(p) Assert.Equal(cPen.PenStylesEnum.Dash, p.Style))
            Assert.Equal("Presumed cliff up", oObjects.GenericPens.PresumedCliffUpPen.Name)
            ' FromCustom gives a pen whose type is Custom.
            Dim oCustom As cPen = oObjects.GenericPens.FromCustom(Color.Black, "Custom", 1, cPen.PenStylesEnum.Solid, Nothing, cPen.DecorationStylesEnum.None, 0, cPen.DecorationAlignmentEnum.Outer)
            Assert.Equal(cPen.PenTypeEnum.Custom, oCustom.Type)

            ' LocalLineWidth is widened so the steel-blue line fully covers the thumbnail's centre
            ' pixel. The None pen's thumbnail, by contrast, stays blank.
            oObjects.GenericPens.IcePen.LocalLineWidth = 0.5
            Dim oThumb As Bitmap = oObjects.GenericPens.IcePen.GetThumbnailImage(oOptions, cItem.PaintOptionsEnum.None, cItem.SelectionModeEnum.None, 16, 16)
            Assert.Equal(Color.SteelBlue.ToArgb, oThumb.GetPixel(8, 8).ToArgb)
            Assert.Equal(0, pInked(CType(oObjects.GenericPens.None.GetThumbnailImage(oOptions, cItem.PaintOptionsEnum.None, cItem.SelectionModeEnum.None, 16, 16), Bitmap), New Rectangle(0, 0, 16, 16)))

            Dim oBrushes As cBrush() = {oObjects.GenericBrushes.None, oObjects.GenericBrushes.Solid, oObjects.GenericBrushes.Sand, oObjects.GenericBrushes.Pebbles, oObjects.GenericBrushes.Flow, oObjects.GenericBrushes.Water, oObjects.GenericBrushes.NotStandardWater, oObjects.GenericBrushes.SignSolid, oObjects.GenericBrushes.SmallDebrits, oObjects.GenericBrushes.BigDebrits, oObjects.GenericBrushes.SnowOrIce}
            ' The eleven generic brushes listed all differ in colour, hatch, pattern or clipart
            ' zoom.
            Assert.Equal(11, oBrushes.Select(Function(b) String.Join("|", b.Color, b.HatchType, b.PatternType, b.ClipartZoomFactor)).Distinct.Count)
            Dim oWater As Bitmap = oObjects.GenericBrushes.Water.GetThumbnailImage(oOptions, cItem.PaintOptionsEnum.None, cItem.SelectionModeEnum.None, 16, 16)
            ' The water thumbnail uses the same light sky blue as a filled water area.
            Assert.Equal(Color.LightSkyBlue.ToArgb, oWater.GetPixel(8, 8).ToArgb)
        End Sub
    End Class
End Namespace
