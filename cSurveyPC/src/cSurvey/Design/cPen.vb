Namespace cSurveyPC.cSurvey.Design
    ''' <summary>
    ''' A line style: colour, width (metres), dash style and decorations (ticks, triangles or dots
    ''' along one or both sides of the line). Setting Type restyles the pen to that generic pen.
    ''' </summary>
    Public Class cPen
        ' The generic pens in the order of frmMain's pen list, then Custom.
        Public Enum PenTypeEnum
            ''' <summary>
            ''' Only None is numbered explicitly; the rest count up from 1. SaveTo writes the
            ''' number, so inserting a value shifts every saved type after it.
            ''' </summary>
            None = 0
            CavePen
            PresumedCavePen
            TooNarrowCavePen
            UnderlyingCavePen
            Pen
            PresumedPen
            CliffUpPen
            PresumedCliffUpPen
            CliffDownPen
            PresumedCliffDownPen
            GradientUpPen
            PresumedGradientUpPen
            GradientDownPen
            PresumedGradientDownPen
            GenericPen
            PresumedGenericPen
            TightPen
            PresumedTightPen
            OverhangUpPen
            PresumedOverhangUpPen
            OverhangDownPen
            PresumedOverhangDownPen
            MeanderPen
            PresumedMeanderPen
            IcePen
            PresumedIcePen
            Custom
        End Enum

        Public Enum PenStylesEnum
            ''' <summary>
            ''' These match Drawing2D.DashStyle's Solid through DashDotDot (0 to 4), so Paint casts
            ''' between them directly.
            ''' </summary>
            Solid = 0
            Dash = 1
            Dot = 2
            DashDot = 3
            DashDotDot = 4
        End Enum

        Public Enum DecorationStylesEnum
            None = 0
            Dash = 1
            Triangle = 2
            Dot = 3
        End Enum

        ' Outer is the left side of the line's direction (Y down).
        Public Enum DecorationAlignmentEnum
            Outer = 0
            Inner = 1
            Both = 2
        End Enum

        Private oSurvey As cSurvey
        ''' <summary>
        ''' A new pen is Custom: it keeps its own style until another Type is assigned.
        ''' </summary>
        Private iType As PenTypeEnum = PenTypeEnum.Custom

        Public Property Name As String = ""
        Public Property Style As PenStylesEnum
        Public Property Width As Single = 0.05
        Public Property Color As Color = Color.Black
        ' A custom dash pattern (in line widths) that replaces Style; Nothing for none.
        Public Property DashPattern As Single()
        Public Property DecorationStyle As DecorationStylesEnum
        Public Property DecorationAlignment As DecorationAlignmentEnum
        ' Gap between decorations, in percent of their size.
        Public Property DecorationSpacePercentage As Single = 100
        ' Decoration size in units of 5 cm.
        Public Property DecorationScale As Single = 10
        ' Least width drawn (previews).
        Public Property LocalLineWidth As Single
        ' Pixels per 10 cm in previews.
        Public Property LocalZoomFactor As Single = 1

        Public Sub New(Survey As cSurvey)
            oSurvey = Survey
        End Sub

        Public Property Type As PenTypeEnum
            Get
                Return iType
            End Get
            Set(value As PenTypeEnum)
                ' Any type except Custom restyles the pen through cGenericPens.ApplyPreset;
                ' assigning Custom keeps the current look.
                iType = value
                If value <> PenTypeEnum.Custom Then cGenericPens.ApplyPreset(Me, value)
            End Set
        End Property

        ' Sets the type without restyling.
        Friend Sub SetType(Type As PenTypeEnum)
            iType = Type
        End Sub

        Public Sub CopyFrom(Pen As cPen)
            ' The type is copied straight into the field, so no preset is applied over the copied
            ' style.
            iType = Pen.iType
            Name = Pen.Name
            Style = Pen.Style
            Width = Pen.Width
            Color = Pen.Color
            ' The dash array is cloned, so the two pens never share it.
            DashPattern = If(Pen.DashPattern Is Nothing, Nothing, CType(Pen.DashPattern.Clone, Single()))
            DecorationStyle = Pen.DecorationStyle
            DecorationAlignment = Pen.DecorationAlignment
            DecorationSpacePercentage = Pen.DecorationSpacePercentage
            DecorationScale = Pen.DecorationScale
            LocalLineWidth = Pen.LocalLineWidth
            LocalZoomFactor = Pen.LocalZoomFactor
        End Sub

        Public Overrides Function ToString() As String
            Return Name
        End Function

        ' Draws a line through Points (design coordinates) with its decorations.
        Public Sub Paint(Graphics As Graphics, Points As PointF(), LineType As Items.cIItemLine.LineTypeEnum, Closed As Boolean, Optional OverrideColor As Color? = Nothing, Optional OverrideWidth As Single = 0)
            ' Nothing is drawn for a None pen or for fewer than two points.
            If iType = PenTypeEnum.None OrElse Points.Length < 2 Then Exit Sub
            Dim oColor As Color = If(OverrideColor, Color)
            ' A positive OverrideWidth wins; otherwise Width is floored at LocalLineWidth. For
            ' example, Width 0.05 with LocalLineWidth 0.1 draws at 0.1.
            Dim sWidth As Single = If(OverrideWidth > 0, OverrideWidth, Math.Max(Width, LocalLineWidth))
            Using oPath As Drawing2D.GraphicsPath = GetPath(Points, LineType, Closed)
                Using oPen As New Pen(oColor, sWidth)
                    oPen.LineJoin = Drawing2D.LineJoin.Round
                    ' A non-empty custom pattern wins over Style; an empty array falls back to
                    ' Style.
                    If DashPattern IsNot Nothing AndAlso DashPattern.Length > 0 Then
                        oPen.DashPattern = DashPattern
                    Else
                        oPen.DashStyle = CType(Style, Drawing2D.DashStyle)
                    End If
                    Graphics.DrawPath(oPen, oPath)
                End Using
                ' Decorations follow the same path after the line is drawn, and are skipped
                ' whenever a width override is given.
                If OverrideWidth <= 0 Then pPaintDecorations(Graphics, oPath, oColor, sWidth)
            End Using
        End Sub

        Friend Shared Function GetPath(Points As PointF(), LineType As Items.cIItemLine.LineTypeEnum, Closed As Boolean) As Drawing2D.GraphicsPath
            Dim oPath As New Drawing2D.GraphicsPath
            ' For closed input the last point is dropped; AddPolygon and AddClosedCurve close the
            ' figure back to the first point themselves.
            If Closed Then Points = Points.Take(Points.Length - 1).ToArray
            ' A single point makes no line (a one-point polyline of an import), two make no area (a closed two-point sequence).
            If Points.Length < 2 Then Return oPath
            ' For example, a closed sequence of 3 points keeps 2 and is drawn as an open line.
            If Points.Length < 3 Then Closed = False
            Select Case LineType
                Case Items.cIItemLine.LineTypeEnum.Splines
                    If Closed Then oPath.AddClosedCurve(Points) Else oPath.AddCurve(Points)
                Case Items.cIItemLine.LineTypeEnum.Beziers
                    ' AddBeziers needs 3n + 1 points, such as 4, 7 or 10; other counts fall back
                    ' to straight lines. A closed Bezier sequence is always drawn as a polygon.
                    If Not Closed AndAlso Points.Length >= 4 AndAlso (Points.Length - 1) Mod 3 = 0 Then
                        oPath.AddBeziers(Points)
                    ElseIf Closed Then
                        oPath.AddPolygon(Points)
                    Else
                        oPath.AddLines(Points)
                    End If
                Case Else
                    If Closed Then oPath.AddPolygon(Points) Else oPath.AddLines(Points)
            End Select
            ' The caller owns the returned path and disposes it, as Paint and cItem.Paint do.
            Return oPath
        End Function

        Private Sub pPaintDecorations(Graphics As Graphics, Path As Drawing2D.GraphicsPath, Color As Color, LineWidth As Single)
            If DecorationStyle = DecorationStylesEnum.None Then Exit Sub
            ' Decoration size is 0.05 times DecorationScale, so the default of 10 gives 0.5. The
            ' step is the size times the percentage over 100; the 10 % floor keeps the step at
            ' least one tenth of the size.
            Dim sSize As Single = 0.05F * DecorationScale
            Dim sStep As Single = sSize * Math.Max(DecorationSpacePercentage, 10) / 100
            ' The Outer side is +1 and the Inner side is -1; Both draws on each side.
            Dim oSides As Integer() = If(DecorationAlignment = DecorationAlignmentEnum.Both, {1, -1}, If(DecorationAlignment = DecorationAlignmentEnum.Outer, {1}, {-1}))
            Using oFlat As Drawing2D.GraphicsPath = CType(Path.Clone, Drawing2D.GraphicsPath), oPen As New Pen(Color, LineWidth), oBrush As New SolidBrush(Color)
                ' Flattening on a clone turns curves into straight segments that can be walked by
                ' length, and leaves the caller's path unchanged.
                oFlat.Flatten()
                Dim oPoints As PointF() = oFlat.PathPoints
                ' The first decoration falls half a step from the start, the rest every step after
                ' it. sWalked carries the distance across segments, so spacing continues over
                ' corners.
                Dim sNext As Single = sStep / 2
                Dim sWalked As Single = 0
                For i As Integer = 1 To oPoints.Length - 1
                    Dim dx As Single = oPoints(i).X - oPoints(i - 1).X
                    Dim dy As Single = oPoints(i).Y - oPoints(i - 1).Y
                    Dim sLen As Single = CSng(Math.Sqrt(dx * dx + dy * dy))
                    ' Zero-length segments are skipped so the direction never divides by zero.
                    If sLen = 0 Then Continue For
                    Dim tx As Single = dx / sLen, ty As Single = dy / sLen
                    While sNext <= sWalked + sLen
                        Dim t As Single = sNext - sWalked
                        Dim oAt As New PointF(oPoints(i - 1).X + tx * t, oPoints(i - 1).Y + ty * t)
                        For Each iSide As Integer In oSides
                            ' For side +1 the normal is (ty, -tx). Heading right, (1, 0) gives (0,
                            ' -1), which is upward on screen with Y down: the left of the
                            ' direction.
                            Dim nx As Single = ty * iSide * sSize, ny As Single = -tx * iSide * sSize
                            Select Case DecorationStyle
                                Case DecorationStylesEnum.Dash
                                    Graphics.DrawLine(oPen, oAt, New PointF(oAt.X + nx, oAt.Y + ny))
                                Case DecorationStylesEnum.Triangle
                                    ' The triangle's base lies along the line, sSize long and
                                    ' centred on the spot, with its apex sSize out on the chosen
                                    ' side.
                                    Graphics.FillPolygon(oBrush, {New PointF(oAt.X - tx * sSize / 2, oAt.Y - ty * sSize / 2), New PointF(oAt.X + tx * sSize / 2, oAt.Y + ty * sSize / 2), New PointF(oAt.X + nx, oAt.Y + ny)})
                                Case DecorationStylesEnum.Dot
                                    ' The dot has a diameter of half the size and sits halfway out
                                    ' along the normal.
                                    Graphics.FillEllipse(oBrush, oAt.X + nx / 2 - sSize / 4, oAt.Y + ny / 2 - sSize / 4, sSize / 2, sSize / 2)
                            End Select
                        Next
                        ' The While loop can place several decorations on one long segment.
                        sNext += sStep
                    End While
                    sWalked += sLen
                Next
            End Using
        End Sub

        ' A preview: the pen drawn across the middle of a white image, at LocalZoomFactor pixels per 10 cm.
        Public Function GetThumbnailImage(Options As cOptions, Paint As cItem.PaintOptionsEnum, Selection As cItem.SelectionModeEnum, Width As Single, Height As Single) As Image
            ' The image is at least 1 x 1 pixel, whatever size is requested.
            Dim oImage As New Bitmap(Math.Max(1, CInt(Width)), Math.Max(1, CInt(Height)))
            Using oGraphics As Graphics = Graphics.FromImage(oImage)
                oGraphics.Clear(Color.White)
                oGraphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
                ' sScale is pixels per design unit. The points below are divided by it, so the
                ' line runs from pixel 1 to Width - 1 at half the height.
                Dim sScale As Single = 10 * LocalZoomFactor
                oGraphics.ScaleTransform(sScale, sScale)
                ' Me.Paint is needed because the Paint parameter shadows the method's name.
                Me.Paint(oGraphics, {New PointF(1 / sScale, Height / 2 / sScale), New PointF((Width - 1) / sScale, Height / 2 / sScale)}, Items.cIItemLine.LineTypeEnum.Lines, False)
            End Using
            Return oImage
        End Function

        Friend Sub SaveTo(Element As Xml.XmlElement)
            modDesignXml.SetAttr(Element, "type", CInt(iType))
            modDesignXml.SetAttr(Element, "name", Name)
            modDesignXml.SetAttr(Element, "style", CInt(Style))
            modDesignXml.SetAttr(Element, "width", Width)
            modDesignXml.SetAttr(Element, "color", Color.ToArgb)
            ' Written only when a pattern is set, as space-separated values in XmlConvert's
            ' culture-independent format.
            If DashPattern IsNot Nothing Then modDesignXml.SetAttr(Element, "dash", String.Join(" ", DashPattern.Select(Function(s) Xml.XmlConvert.ToString(s))))
            modDesignXml.SetAttr(Element, "decoration", CInt(DecorationStyle))
            modDesignXml.SetAttr(Element, "decorationalignment", CInt(DecorationAlignment))
            modDesignXml.SetAttr(Element, "decorationspace", DecorationSpacePercentage)
            modDesignXml.SetAttr(Element, "decorationscale", DecorationScale)
        End Sub

        Friend Sub LoadFrom(Element As Xml.XmlElement)
            ' The type goes straight into the field, so no preset overwrites the saved style.
            iType = CType(modDesignXml.GetInt(Element, "type", PenTypeEnum.Custom), PenTypeEnum)
            Name = Element.GetAttribute("name")
            Style = CType(modDesignXml.GetInt(Element, "style", PenStylesEnum.Solid), PenStylesEnum)
            Width = modDesignXml.GetSingle(Element, "width", 0.05)
            Color = Color.FromArgb(modDesignXml.GetInt(Element, "color", Color.Black.ToArgb))
            ' When the dash attribute is missing, DashPattern keeps whatever it held, which is
            ' Nothing on a new pen.
            If Element.HasAttribute("dash") Then DashPattern = Element.GetAttribute("dash").Split(" "c).Select(Function(s) Xml.XmlConvert.ToSingle(s)).ToArray
            DecorationStyle = CType(modDesignXml.GetInt(Element, "decoration", DecorationStylesEnum.None), DecorationStylesEnum)
            DecorationAlignment = CType(modDesignXml.GetInt(Element, "decorationalignment", DecorationAlignmentEnum.Outer), DecorationAlignmentEnum)
            DecorationSpacePercentage = modDesignXml.GetSingle(Element, "decorationspace", 100)
            DecorationScale = modDesignXml.GetSingle(Element, "decorationscale", 10)
        End Sub
    End Class
End Namespace
