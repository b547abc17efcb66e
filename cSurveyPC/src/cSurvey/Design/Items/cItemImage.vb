Namespace cSurveyPC.cSurvey.Design.Items
    ''' <summary>
    ''' An image (a scanned sketch, a photo) in a frame given by three points: top-left, top-right
    ''' and bottom-left corners, so moving, scaling, mirroring and rotating the points move the image.
    ''' Without an image the frame is drawn empty.
    ''' </summary>
    Public Class cItemImage
        Inherits cItem
        Implements cIItemImage

        ''' <summary>
        ''' Nothing means an empty frame: Paint then draws only the outline.
        ''' </summary>
        Private oImage As Image

        ''' <summary>
        ''' Starts at Scaled, the enum's zero value. LoadFrom also falls back to Scaled.
        ''' </summary>
        Public Property ImageResizeMode As cIItemImage.ImageResizeModeEnum Implements cIItemImage.ImageResizeMode

        Public Sub New(Survey As cSurvey, Design As cDesign, Layer As cLayer)
            MyBase.New(Survey, Design, Layer, cIItem.cItemTypeEnum.Image, cIItem.cItemCategoryEnum.None)
        End Sub

        ' Setting an image on an empty item frames it at the origin at its printed size.
        Public Property Image As Image
            Get
                Return oImage
            End Get
            Set(value As Image)
                oImage = value
                ' Only an item with no points yet gets a frame. Replacing the image later keeps
                ' the current frame.
                If Points.Count = 0 AndAlso value IsNot Nothing Then
                    Dim oResolution As PointF = ImageResolution
                    ' Pixels divided by dots per inch give inches, and 0.0254 turns inches into
                    ' metres. Example: 960 pixels at 96 dpi gives 10 inches, which is 0.254.
                    SetFrame(PointF.Empty, New SizeF(CSng(value.Width / oResolution.X * 0.0254), CSng(value.Height / oResolution.Y * 0.0254)))
                End If
            End Set
        End Property

        ''' <summary>
        ''' Replaces all points with the three corners: top-left, top-right, bottom-left. The fourth
        ''' corner is always derived from them.
        ''' </summary>
        Public Sub SetFrame(Location As PointF, Size As SizeF)
            Points.Clear()
            Points.AddFromPaintPoint(Location)
            Points.AddFromPaintPoint(New PointF(Location.X + Size.Width, Location.Y))
            Points.AddFromPaintPoint(New PointF(Location.X, Location.Y + Size.Height))
        End Sub

        ' Pixels.
        Public ReadOnly Property ImageSize As SizeF
            Get
                If oImage Is Nothing Then Return SizeF.Empty
                Return New SizeF(oImage.Width, oImage.Height)
            End Get
        End Property

        ' Dots per inch, X and Y.
        Public ReadOnly Property ImageResolution As PointF
            Get
                ' Falls back to 96 dpi when there is no image or its horizontal resolution is not
                ' positive. The vertical resolution is not checked.
                If oImage Is Nothing OrElse oImage.HorizontalResolution <= 0 Then Return New PointF(96, 96)
                Return New PointF(oImage.HorizontalResolution, oImage.VerticalResolution)
            End Get
        End Property

        ' The frame's angle, degrees clockwise; setting it turns the frame about its centre.
        Public Property RotateBy As Single Implements cIItemImage.RotateBy
            Get
                ' A frame without all three corners reports 0.
                If Points.Count < 3 Then Return 0
                ' The angle of the top edge, from corner 0 to corner 1. For example, p0(0,0) and
                ' p1(0,5) give 90.
                Return CSng(Math.Atan2(Points(1).Y - Points(0).Y, Points(1).X - Points(0).X) * 180 / Math.PI)
            End Get
            Set(value As Single)
                ' Turns by the difference between the new and current angles. Going from 30 to 45
                ' turns the frame by 15.
                RotateAt(Center, value - RotateBy)
            End Set
        End Property

        ' Sizes the frame along its own sides, keeping its first corner.
        Public Overloads Sub ResizeTo(Size As SizeF)
            If Points.Count < 3 Then Exit Sub
            Dim p0 As cPoint = Points(0)
            ' The new width is laid along the current angle of the top edge. At angle 0, a width
            ' of 4 puts corner 1 four units to the right of corner 0.
            Points(1).MoveTo(p0.X + Size.Width * CSng(Math.Cos(RotateBy * Math.PI / 180)), p0.Y + Size.Width * CSng(Math.Sin(RotateBy * Math.PI / 180)))
            Dim dx As Single = Points(2).X - p0.X, dy As Single = Points(2).Y - p0.Y
            Dim sLength As Single = CSng(Math.Sqrt(dx * dx + dy * dy))
            ' The side edge keeps its direction and only changes length. A zero-length side cannot
            ' give a direction, so corner 2 stays put.
            If sLength > 0 Then Points(2).MoveTo(p0.X + dx / sLength * Size.Height, p0.Y + dy / sLength * Size.Height)
        End Sub

        Private Function pCorners() As PointF()
            Dim p0 As PointF = Points(0).Point, p1 As PointF = Points(1).Point, p2 As PointF = Points(2).Point
            ' The fourth corner completes the parallelogram (p1 + p2 - p0). The listed order goes
            ' around the outline, which DrawPolygon needs.
            Return {p0, p1, New PointF(p1.X + p2.X - p0.X, p1.Y + p2.Y - p0.Y), p2}
        End Function

        Public Overrides Function GetBounds() As RectangleF
            ' Without all three corners, the base item's bounds are used.
            If Points.Count < 3 Then Return MyBase.GetBounds
            Dim oCorners As PointF() = pCorners()
            Dim sMinX As Single = oCorners.Min(Function(p) p.X), sMinY As Single = oCorners.Min(Function(p) p.Y)
            Return New RectangleF(sMinX, sMinY, oCorners.Max(Function(p) p.X) - sMinX, oCorners.Max(Function(p) p.Y) - sMinY)
        End Function

        Public Overrides ReadOnly Property HaveImage As Boolean
            Get
                Return True
            End Get
        End Property

        Friend Overrides Sub Paint(Graphics As Graphics, Options As cOptions, Wireframe As Color?)
            If Points.Count < 3 Then Exit Sub
            ' A wireframe colour draws only the outline, even when there is an image.
            If oImage IsNot Nothing AndAlso Wireframe Is Nothing Then
                Dim oFrame As PointF() = {Points(0).Point, Points(1).Point, Points(2).Point}
                If ImageResizeMode = cIItemImage.ImageResizeModeEnum.Scaled Then oFrame = pFit(oFrame)
                ' The frame goes into the transform: Mono's DrawImage to points ignores the transform.
                Dim oState As Drawing2D.GraphicsState = Graphics.Save
                ' This Matrix constructor maps the rectangle's top-left, top-right and bottom-left
                ' corners onto the three frame points.
                Using oMatrix As New Drawing2D.Matrix(New RectangleF(0, 0, oImage.Width, oImage.Height), oFrame)
                    ' Multiplying keeps the caller's view transform underneath the frame's.
                    Graphics.MultiplyTransform(oMatrix)
                End Using
                Graphics.DrawImage(oImage, New RectangleF(0, 0, oImage.Width, oImage.Height))
                ' Restoring prevents the frame transform from leaking into items painted after
                ' this one.
                Graphics.Restore(oState)
            Else
                ' Uses the wireframe colour when one is given, otherwise the item pen's colour, at
                ' the item pen's width.
                Using oPen As New Pen(If(Wireframe, Pen.Color), Pen.Width)
                    Graphics.DrawPolygon(oPen, pCorners())
                End Using
            End If
        End Sub

        ' The part of the frame that keeps the image's proportions, centred.
        Private Function pFit(Frame As PointF()) As PointF()
            ' u is the top edge and v the side edge; the frame is corner 0 plus fractions of u and
            ' v.
            Dim ux As Single = Frame(1).X - Frame(0).X, uy As Single = Frame(1).Y - Frame(0).Y
            Dim vx As Single = Frame(2).X - Frame(0).X, vy As Single = Frame(2).Y - Frame(0).Y
            Dim dWidth As Double = Math.Sqrt(ux * ux + uy * uy), dHeight As Double = Math.Sqrt(vx * vx + vy * vy)
            ' A collapsed edge has no size to fit into, so the frame is used unchanged.
            If dWidth = 0 OrElse dHeight = 0 Then Return Frame
            ' The smaller ratio lets the image fit both ways without distortion.
            Dim dScale As Double = Math.Min(dWidth / oImage.Width, dHeight / oImage.Height)
            Dim fu As Single = CSng(oImage.Width * dScale / dWidth), fv As Single = CSng(oImage.Height * dScale / dHeight)
            ' Centres the shrunk frame. Example: a 200x100 frame and a 100x100 image give scale 1,
            ' fu = 0.5 and fv = 1, so the new frame starts 50 along u and runs from (50,0) to
            ' (150,0) and down to (50,100).
            Dim ox As Single = Frame(0).X + ux * (1 - fu) / 2 + vx * (1 - fv) / 2
            Dim oy As Single = Frame(0).Y + uy * (1 - fu) / 2 + vy * (1 - fv) / 2
            Return {New PointF(ox, oy), New PointF(ox + ux * fu, oy + uy * fu), New PointF(ox + vx * fv, oy + vy * fv)}
        End Function

        Friend Overrides Sub SaveTo(Element As Xml.XmlElement)
            MyBase.SaveTo(Element)
            modDesignXml.SetAttr(Element, "resizemode", CInt(ImageResizeMode))
            ' Written only when there is an image, so an empty frame has no "image" attribute.
            If oImage IsNot Nothing Then Element.SetAttribute("image", modDesignXml.ImageToString(oImage))
        End Sub

        Friend Overrides Sub LoadFrom(Element As Xml.XmlElement)
            MyBase.LoadFrom(Element)
            ImageResizeMode = CType(modDesignXml.GetInt(Element, "resizemode", cIItemImage.ImageResizeModeEnum.Scaled), cIItemImage.ImageResizeModeEnum)
            ' Without an "image" attribute, the image already on the item is kept.
            If Element.HasAttribute("image") Then oImage = modDesignXml.StringToImage(Element.GetAttribute("image"))
        End Sub
    End Class
End Namespace
