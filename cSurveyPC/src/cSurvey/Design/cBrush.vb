Namespace cSurveyPC.cSurvey.Design
    ''' <summary>
    ''' A fill: a solid colour, a hatch, or a pattern of shapes (dots, pebbles, blocks or a clipart
    ''' image) scattered inside the area. Setting Type restyles the brush to that generic brush.
    ''' </summary>
    Public Class cBrush
        ' The generic brushes in the order of frmMain's brush list, then Custom.
        Public Enum BrushTypeEnum
            None = 0
            Solid
            Sand
            Pebbles
            Flow
            Water
            NotStandardWater
            SignSolid
            SmallDebrits
            BigDebrits
            SnowOrIce
            Custom
        End Enum

        Public Enum HatchTypeEnum
            None = 0
            Horizontal = 1
            Vertical = 2
            Cross = 3
            ForwardDiagonal = 4
            BackwardDiagonal = 5
            DiagonalCross = 6
        End Enum

        Public Enum PatternTypeEnum
            None = 0
            Dots = 1
            Pebbles = 2
            Blocks = 3
            Clipart = 4
        End Enum

        Public Enum ClipartAngleModeEnum
            Fixed = 0
            Random = 1
        End Enum

        Private oSurvey As cSurvey
        ''' <summary>
        ''' A new brush starts as Custom, so it keeps its own settings until Type is set to a
        ''' generic brush.
        ''' </summary>
        Private iType As BrushTypeEnum = BrushTypeEnum.Custom

        Public Property Name As String = ""
        Public Property Color As Color = Color.Black
        Public Property HatchType As HatchTypeEnum
        Public Property PatternType As PatternTypeEnum
        ' Dash style of the pattern shapes' outlines.
        Public Property PatternPenStyle As cPen.PenStylesEnum
        ' Angle of the pattern shapes when ClipartAngleMode is Fixed.
        Public Property ClipartAngle As Single
        Public Property ClipartAngleMode As ClipartAngleModeEnum
        ' Shapes per square metre at zoom 1.
        Public Property ClipartDensity As Single = 4
        Public Property ClipartZoomFactor As Single = 1
        Public Property ClipartSeed As Integer = 1
        Public Property ClipartImage As Image
        Public Property LocalLineWidth As Single
        Public Property LocalZoomFactor As Single = 1

        Public Sub New(Survey As cSurvey)
            oSurvey = Survey
        End Sub

        Public Property Type As BrushTypeEnum
            Get
                Return iType
            End Get
            Set(value As BrushTypeEnum)
                iType = value
                ' Choosing Custom keeps the current settings as they are; any other value lets
                ' ApplyPreset restyle the brush.
                If value <> BrushTypeEnum.Custom Then cGenericBrushes.ApplyPreset(Me, value)
            End Set
        End Property

        ''' <summary>
        ''' Changes only the stored type and applies no preset, so settings already in place are
        ''' kept.
        ''' </summary>
        Friend Sub SetType(Type As BrushTypeEnum)
            iType = Type
        End Sub

        ''' <summary>
        ''' iType is copied straight into the field, so no preset overwrites the copied values.
        ''' ClipartImage is a reference, so both brushes then share the same Image object.
        ''' </summary>
        Public Sub CopyFrom(Brush As cBrush)
            iType = Brush.iType
            Name = Brush.Name
            Color = Brush.Color
            HatchType = Brush.HatchType
            PatternType = Brush.PatternType
            PatternPenStyle = Brush.PatternPenStyle
            ClipartAngle = Brush.ClipartAngle
            ClipartAngleMode = Brush.ClipartAngleMode
            ClipartDensity = Brush.ClipartDensity
            ClipartZoomFactor = Brush.ClipartZoomFactor
            ClipartSeed = Brush.ClipartSeed
            ClipartImage = Brush.ClipartImage
            LocalLineWidth = Brush.LocalLineWidth
            LocalZoomFactor = Brush.LocalZoomFactor
        End Sub

        ' A new scattering of the pattern.
        Public Sub Reseed()
            ' An unseeded Random yields a seed from 1 up to Integer.MaxValue - 1; the pattern
            ' keeps that scattering until it is reseeded.
            ClipartSeed = New Random().Next(1, Integer.MaxValue)
        End Sub

        Public Overrides Function ToString() As String
            Return Name
        End Function

        ' Fills the area (design coordinates).
        Public Sub Paint(Graphics As Graphics, Area As Drawing2D.GraphicsPath)
            ' A None brush paints nothing, whatever its other settings are.
            If iType = BrushTypeEnum.None Then Exit Sub
            ' A hatch replaces the solid fill, and the fill is drawn only when there is neither a
            ' hatch nor a pattern. A pattern is then drawn on top, so a Cross hatch with Dots
            ' shows both, but a pattern alone has no background colour.
            If HatchType <> HatchTypeEnum.None Then
                pPaintHatch(Graphics, Area)
            ElseIf PatternType = PatternTypeEnum.None Then
                Using oBrush As New SolidBrush(Color)
                    Graphics.FillPath(oBrush, Area)
                End Using
            End If
            If PatternType <> PatternTypeEnum.None Then pPaintPattern(Graphics, Area)
        End Sub

        ' Hatch lines 25 cm apart, at the angles of HatchType.
        Private Sub pPaintHatch(Graphics As Graphics, Area As Drawing2D.GraphicsPath)
            Dim oAngles As Integer()
            Select Case HatchType
                Case HatchTypeEnum.Horizontal : oAngles = {0}
                Case HatchTypeEnum.Vertical : oAngles = {90}
                Case HatchTypeEnum.Cross : oAngles = {0, 90}
                Case HatchTypeEnum.ForwardDiagonal : oAngles = {45}
                Case HatchTypeEnum.BackwardDiagonal : oAngles = {135}
                ' This branch covers DiagonalCross and any other value not matched above.
                Case Else : oAngles = {45, 135}
            End Select
            Dim sSpacing As Single = 0.25
            Dim oBounds As RectangleF = Area.GetBounds
            Dim cx As Single = oBounds.Left + oBounds.Width / 2, cy As Single = oBounds.Top + oBounds.Height / 2
            ' r is half the diagonal of the bounds, so a line of length 2r through the centre
            ' covers the whole area at any angle.
            Dim r As Single = CSng(Math.Sqrt(oBounds.Width ^ 2 + oBounds.Height ^ 2) / 2)
            Dim oState As Drawing2D.GraphicsState = Graphics.Save
            ' The clip is intersected with any clip already set and undone by Restore, so lines
            ' outside the area are cut off.
            Graphics.SetClip(Area, Drawing2D.CombineMode.Intersect)
            ' The line width is at least 1/32 m (a quarter of a metre spacing divided by 8), or
            ' LocalLineWidth when that is larger.
            Using oPen As New Pen(Color, Math.Max(sSpacing / 8, LocalLineWidth))
                For Each iAngle As Integer In oAngles
                    Dim tx As Single = CSng(Math.Cos(iAngle * Math.PI / 180)), ty As Single = CSng(Math.Sin(iAngle * Math.PI / 180))
                    ' d steps across the lines along the perpendicular (-ty, tx), and each line
                    ' runs ±r along (tx, ty). For 2×2 bounds, r ≈ 1.414, which gives 12 lines per
                    ' angle.
                    For d As Single = -r To r Step sSpacing
                        Graphics.DrawLine(oPen, cx - ty * d - tx * r, cy + tx * d - ty * r, cx - ty * d + tx * r, cy + tx * d + ty * r)
                    Next
                Next
            End Using
            Graphics.Restore(oState)
        End Sub

        Private Sub pPaintPattern(Graphics As Graphics, Area As Drawing2D.GraphicsPath)
            Dim oBounds As RectangleF = Area.GetBounds
            ' Each shape is 0.2 m across at zoom 1.
            Dim sSize As Single = 0.2F * ClipartZoomFactor
            ' The count is area × density / zoom², capped at 20000. For example, a 3 × 2 m area at
            ' density 4 gets 24 shapes at zoom 1, and 6 shapes of 0.4 m at zoom 2.
            Dim iCount As Integer = CInt(Math.Min(20000, oBounds.Width * oBounds.Height * ClipartDensity / (ClipartZoomFactor * ClipartZoomFactor)))
            ' A fixed seed gives the same positions on every repaint, as long as the bounds and
            ' count stay the same.
            Dim oRandom As New Random(ClipartSeed)
            Dim oState As Drawing2D.GraphicsState = Graphics.Save
            Graphics.SetClip(Area, Drawing2D.CombineMode.Intersect)
            Using oPen As New Pen(Color, Math.Max(sSize / 10, LocalLineWidth)), oBrush As New SolidBrush(Color)
                ' The pen style is cast by number to GDI's DashStyle.
                oPen.DashStyle = CType(PatternPenStyle, Drawing2D.DashStyle)
                For i As Integer = 1 To iCount
                    ' Positions are spread over the bounding rectangle, and the clip hides those
                    ' outside the area, so irregular areas show fewer shapes. In Random mode each
                    ' shape also draws an angle, so changing the angle mode moves every shape
                    ' after the first.
                    Dim sX As Single = oBounds.Left + CSng(oRandom.NextDouble) * oBounds.Width
                    Dim sY As Single = oBounds.Top + CSng(oRandom.NextDouble) * oBounds.Height
                    Dim sAngle As Single = If(ClipartAngleMode = ClipartAngleModeEnum.Fixed, ClipartAngle, CSng(oRandom.NextDouble * 360))
                    ' Saved per shape so that this shape's translate and rotate do not add up with
                    ' the next one's.
                    Dim oShapeState As Drawing2D.GraphicsState = Graphics.Save
                    Graphics.TranslateTransform(sX, sY)
                    Graphics.RotateTransform(sAngle)
                    Select Case PatternType
                        Case PatternTypeEnum.Dots
                            Graphics.FillEllipse(oBrush, -sSize / 6, -sSize / 6, sSize / 3, sSize / 3)
                        Case PatternTypeEnum.Pebbles
                            Graphics.DrawEllipse(oPen, -sSize / 2, -sSize / 3, sSize, sSize * 2 / 3)
                        Case PatternTypeEnum.Blocks
                            Graphics.DrawPolygon(oPen, {New PointF(-sSize / 2, -sSize / 3), New PointF(sSize / 3, -sSize / 2), New PointF(sSize / 2, sSize / 3), New PointF(-sSize / 3, sSize / 2)})
                        Case PatternTypeEnum.Clipart
                            ' A Clipart pattern without an image still runs the loop but draws
                            ' nothing.
                            If ClipartImage IsNot Nothing Then Graphics.DrawImage(ClipartImage, -sSize / 2, -sSize / 2, sSize, sSize)
                    End Select
                    Graphics.Restore(oShapeState)
                Next
            End Using
            Graphics.Restore(oState)
        End Sub

        ' A preview: the brush filling the image, at LocalZoomFactor pixels per 10 cm.
        Public Function GetThumbnailImage(Options As cOptions, Paint As cItem.PaintOptionsEnum, Selection As cItem.SelectionModeEnum, Width As Integer, Height As Integer) As Image
            ' The bitmap is at least 1×1 pixel. It is returned to the caller, who then owns and
            ' must dispose it.
            Dim oImage As New Bitmap(Math.Max(1, Width), Math.Max(1, Height))
            Using oGraphics As Graphics = Graphics.FromImage(oImage), oPath As New Drawing2D.GraphicsPath
                oGraphics.Clear(Color.White)
                Dim sScale As Single = 10 * LocalZoomFactor
                oGraphics.ScaleTransform(sScale, sScale)
                oPath.AddRectangle(New RectangleF(0, 0, Width / sScale, Height / sScale))
                ' Me is needed because the Paint parameter hides the Paint method inside this
                ' function.
                Me.Paint(oGraphics, oPath)
            End Using
            Return oImage
        End Function

        ''' <summary>
        ''' LocalLineWidth and LocalZoomFactor are not part of the saved form, so LoadFrom leaves
        ''' them as they were.
        ''' </summary>
        Friend Sub SaveTo(Element As Xml.XmlElement)
            modDesignXml.SetAttr(Element, "type", CInt(iType))
            modDesignXml.SetAttr(Element, "name", Name)
            modDesignXml.SetAttr(Element, "color", Color.ToArgb)
            modDesignXml.SetAttr(Element, "hatch", CInt(HatchType))
            modDesignXml.SetAttr(Element, "pattern", CInt(PatternType))
            modDesignXml.SetAttr(Element, "patternpen", CInt(PatternPenStyle))
            modDesignXml.SetAttr(Element, "angle", ClipartAngle)
            modDesignXml.SetAttr(Element, "anglemode", CInt(ClipartAngleMode))
            modDesignXml.SetAttr(Element, "density", ClipartDensity)
            modDesignXml.SetAttr(Element, "zoom", ClipartZoomFactor)
            modDesignXml.SetAttr(Element, "seed", ClipartSeed)
            ' The image is written only when there is one; the attribute is absent otherwise.
            If ClipartImage IsNot Nothing Then Element.SetAttribute("clipart", modDesignXml.ImageToString(ClipartImage))
        End Sub

        Friend Sub LoadFrom(Element As Xml.XmlElement)
            ' iType is set directly so no preset overwrites the loaded settings; a missing type
            ' loads as Custom.
            iType = CType(modDesignXml.GetInt(Element, "type", BrushTypeEnum.Custom), BrushTypeEnum)
            Name = Element.GetAttribute("name")
            ' The colour is stored as its ARGB integer, so alpha is kept.
            Color = Color.FromArgb(modDesignXml.GetInt(Element, "color", Color.Black.ToArgb))
            HatchType = CType(modDesignXml.GetInt(Element, "hatch", HatchTypeEnum.None), HatchTypeEnum)
            PatternType = CType(modDesignXml.GetInt(Element, "pattern", PatternTypeEnum.None), PatternTypeEnum)
            PatternPenStyle = CType(modDesignXml.GetInt(Element, "patternpen", cPen.PenStylesEnum.Solid), cPen.PenStylesEnum)
            ClipartAngle = modDesignXml.GetSingle(Element, "angle", 0)
            ClipartAngleMode = CType(modDesignXml.GetInt(Element, "anglemode", ClipartAngleModeEnum.Fixed), ClipartAngleModeEnum)
            ClipartDensity = modDesignXml.GetSingle(Element, "density", 4)
            ClipartZoomFactor = modDesignXml.GetSingle(Element, "zoom", 1)
            ClipartSeed = modDesignXml.GetInt(Element, "seed", 1)
            ' Without a clipart attribute, any image the brush already holds is kept, not cleared.
            If Element.HasAttribute("clipart") Then ClipartImage = modDesignXml.StringToImage(Element.GetAttribute("clipart"))
        End Sub
    End Class
End Namespace
