Imports cSurveyPC.cSurvey
Imports cSurveyPC.cSurvey.Design
Imports cSurveyPC.cSurvey.Design.Items
Imports cSurveyPC.cSurvey.Design.Layers

Namespace cSurveyPC.Tests
    ' Designs inside the survey's XML document.
    Public Class DesignFileTests
        ''' <summary>
        ''' Each test gets its own survey, because xUnit builds a new instance of the class for each
        ''' test.
        ''' </summary>
        Private ReadOnly oSurvey As New cSurvey.cSurvey

        ''' <summary>
        ''' Each call writes into a new XmlDocument under a "design" root, so two saves can be
        ''' compared by OuterXml. Template is passed to SaveTo unchanged.
        ''' </summary>
        Private Shared Function pSave(Design As cDesign, Template As Boolean) As Xml.XmlElement
            Dim oDocument As New Xml.XmlDocument
            Dim oElement As Xml.XmlElement = CType(oDocument.AppendChild(oDocument.CreateElement("design")), Xml.XmlElement)
            Design.SaveTo(oElement, Template)
            Return oElement
        End Function

        <Fact>
        Public Sub ItemsWithPensAndBrushesSurviveTheRoundTrip()
            Dim oDesign As New cDesign(oSurvey, cIDesign.cDesignTypeEnum.Profile)
            Dim oLine As cItemFreeHandLine = CType(oDesign.Layers(cLayers.LayerTypeEnum.Borders), cLayerBorders).CreateBorder("Cave", "B1")
            ' Values are set away from their defaults, so a value lost on save or load would show
            ' up in the checks below.
            oLine.Pen.Type = cPen.PenTypeEnum.PresumedCliffUpPen
            oLine.Pen.Color = Color.FromArgb(200, 10, 20, 30)
            oLine.Pen.DecorationSpacePercentage = 250
            oLine.Brush.Type = cBrush.BrushTypeEnum.Pebbles
            oLine.Brush.ClipartAngleMode = cBrush.ClipartAngleModeEnum.Fixed
            oLine.Brush.ClipartAngle = 33.5
            ' A 3 × 2 bitmap is enough to check, by its size, that the clipart image is stored and
            ' restored.
            oLine.Brush.ClipartImage = New Bitmap(3, 2)
            ' Reseed gives the brush a new clipart seed, which the loaded copy must carry over.
            oLine.Brush.Reseed()
            oLine.LineType = cIItemLine.LineTypeEnum.Beziers
            oLine.Locked = True
            oLine.DataProperties.SetValue("import_source", "pockettopo")
            oLine.Points.AddFromPaintPoint(New PointF(1.25, -2))
            oLine.Points.AddFromPaintPoint(New PointF(3, 4))
            ' Passing True starts a second sequence at (7, 8), and the first point of that
            ' sequence gets its own red pen.
            oLine.Points.AddFromPaintPoint(New PointF(7, 8), True).Pen = pPen(Color.Red)
            oLine.Points.AddFromPaintPoint(New PointF(9, 9))
            Dim oSign As New cItemSign(oSurvey, oDesign, oDesign.Layers(cLayers.LayerTypeEnum.Signs)) With {.Sign = cIItemSign.SignEnum.Sump, .SignFlip = cIItemSign.SignFlipEnum.Vertical, .Angle = 45}
            oSign.Points.AddFromPaintPoint(New PointF(5, 5))
            oDesign.Layers(cLayers.LayerTypeEnum.Signs).Items.Add(oSign)
            Dim oText As New cItemText(oSurvey, oDesign, oDesign.Layers(cLayers.LayerTypeEnum.Signs)) With {.Text = "Sala", .TextAlignment = cIItemLineableText.TextAlignmentEnum.Right}
            oText.Font.CopyFrom(New cGenericFonts().CaveName)
            oText.Points.AddFromPaintPoint(New PointF(0, 1))
            oDesign.Layers(cLayers.LayerTypeEnum.Signs).Items.Add(oText)

            Dim oElement As Xml.XmlElement = pSave(oDesign, False)
            Dim oLoaded As New cDesign(oSurvey, cIDesign.cDesignTypeEnum.Profile)
            oLoaded.LoadFrom(oElement)

            ' Matching XML alone would miss a property dropped on save, because both documents
            ' would then lack it. The assertions below therefore compare named values against what
            ' was set.
            Assert.Equal(pSave(oDesign, False).OuterXml, pSave(oLoaded, False).OuterXml)
            Dim oCopy As cItemFreeHandLine = oLoaded.Layers(cLayers.LayerTypeEnum.Borders).Items.Single
            Assert.Equal(oLine.Points.Select(Function(p) p.Point), oCopy.Points.Select(Function(p) p.Point))
            ' There are two sequences because the third point started a new one. Points(2) is that
            ' sequence's first point, which holds the red pen.
            Assert.Equal(2, oCopy.Points.GetSequences.Count)
            Assert.Equal(Color.Red.ToArgb, oCopy.Points(2).Pen.Color.ToArgb)
            Assert.Equal(cPen.PenTypeEnum.PresumedCliffUpPen, oCopy.Pen.Type)
            Assert.Equal(oLine.Pen.Color.ToArgb, oCopy.Pen.Color.ToArgb)
            Assert.Equal(250, oCopy.Pen.DecorationSpacePercentage)
            Assert.Equal(oLine.Brush.ClipartSeed, oCopy.Brush.ClipartSeed)
            Assert.Equal(33.5, oCopy.Brush.ClipartAngle)
            Assert.Equal(New Size(3, 2), oCopy.Brush.ClipartImage.Size)
            Assert.Equal("B1", oCopy.Branch)
            Assert.Equal("pockettopo", oCopy.DataProperties.GetValue("import_source", Nothing))
            Dim oSignCopy As cItemSign = oLoaded.Layers(cLayers.LayerTypeEnum.Signs).Items.OfType(Of cItemSign).Single
            Assert.Equal(cIItemSign.SignEnum.Sump, oSignCopy.Sign)
            ' The font name comes from the generic cave-name font that was copied into the text.
            Assert.Equal("Cave name", oLoaded.Layers(cLayers.LayerTypeEnum.Signs).Items.OfType(Of cItemText).Single.Font.Name)
        End Sub

        Private Function pPen(Color As Color) As cPen
            Return New cPen(oSurvey) With {.Color = Color}
        End Function

        <Fact>
        Public Sub TemplateKeepsLayersWithoutItems()
            Dim oDesign As New cDesign(oSurvey, cIDesign.cDesignTypeEnum.Plan)
            CType(oDesign.Layers(cLayers.LayerTypeEnum.Borders), cLayerBorders).CreateBorder("", "").Points.AddFromPaintPoint(New PointF(1, 1))
            Dim oElement As Xml.XmlElement = pSave(oDesign, True)
            ' The template keeps all eight layer elements directly under the root. "//item"
            ' searches the whole document and finds no item, although a border with one point was
            ' added.
            Assert.Equal(8, oElement.SelectNodes("layer").Count)
            Assert.Equal(0, oElement.SelectNodes("//item").Count)
        End Sub
    End Class
End Namespace
