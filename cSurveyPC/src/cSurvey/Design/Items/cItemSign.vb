Namespace cSurveyPC.cSurvey.Design.Items
    ''' <summary>
    ''' A sign (entrance, sump, draught...) drawn as a symbol at its point, in the item's pen colour.
    ''' Rotating turns the symbol, mirroring flips it.
    ''' </summary>
    Public Class cItemSign
        Inherits cItem
        Implements cIItemSign

        Public Property Sign As cIItemSign.SignEnum Implements cIItemSign.Sign
        Public Property SignFlip As cIItemSign.SignFlipEnum Implements cIItemSign.SignFlip
        Public Property SignSize As cIItemSign.SignSizeEnum Implements cIItemSign.SignSize
        Public Property SignRotateMode As cIItemSign.SignRotateModeEnum Implements cIItemSign.SignRotateMode
        ' Degrees clockwise; ignored when SignRotateMode is Fixed.
        Public Property Angle As Single

        ''' <summary>
        ''' Cache of the gallery file last asked for and the image read from it. oPicture stays
        ''' Nothing when that file could not be read.
        ''' </summary>
        Private sPictureFilename As String = ""
        Private oPicture As Image

        Public Sub New(Survey As cSurvey, Design As cDesign, Layer As cLayer)
            MyBase.New(Survey, Design, Layer, cIItem.cItemTypeEnum.Sign, cIItem.cItemCategoryEnum.Sign)
            SignSize = cIItemSign.SignSizeEnum.Medium
        End Sub

        ' Side of the symbol in metres.
        Public ReadOnly Property SignWidth As Single
            Get
                ' Each step of SignSize doubles the side: a value of 0 gives 0.5 m, 1 gives 1 m
                ' and 2 gives 2 m.
                Return CSng(0.5 * 2 ^ SignSize)
            End Get
        End Property

        ' The square the symbol is drawn in, around its point.
        Public Overrides Function GetBounds() As RectangleF
            ' The base bounds are grown by half the side in every direction: a single point at
            ' (3,4) with side 1 gives (2.5,3.5,1,1).
            Dim oBounds As RectangleF = MyBase.GetBounds
            oBounds.Inflate(SignWidth / 2, SignWidth / 2)
            Return oBounds
        End Function

        ' A rotation turns the symbol; a mirroring transform flips it.
        Friend Overrides Sub Transform(Matrix As Drawing2D.Matrix)
            ' Matrix.Elements holds m11, m12, m21, m22, dx and dy; a negative determinant of the
            ' 2×2 part means the transform mirrors.
            Dim e As Single() = Matrix.Elements
            If e(0) * e(3) - e(1) * e(2) < 0 Then
                ' The sign of each diagonal element decides which axis flag toggles, so scaling by
                ' (-1,1) toggles Horizontal, and applying it twice clears it again.
                If e(0) < 0 Then SignFlip = SignFlip Xor cIItemSign.SignFlipEnum.Horizontal
                If e(3) < 0 Then SignFlip = SignFlip Xor cIItemSign.SignFlipEnum.Vertical
            Else
                ' The matrix's own rotation, atan2(m12, m11) in degrees, is added to Angle; adding
                ' 360 keeps the result in 0–360 (350 + 30 gives 20). Angle changes even in Fixed
                ' mode, where Paint ignores it.
                Angle = CSng((Angle + Math.Atan2(e(1), e(0)) * 180 / Math.PI + 360) Mod 360)
            End If
            ' The base transform then moves the sign's point itself.
            MyBase.Transform(Matrix)
        End Sub

        Friend Overrides Sub Paint(Graphics As Graphics, Options As cOptions, Wireframe As Color?)
            If Points.Count = 0 Then Exit Sub
            Dim s As Single = SignWidth / 2
            ' Both exits restore this state, so the translate, rotate and scale stay local to this
            ' sign.
            Dim oState As Drawing2D.GraphicsState = Graphics.Save
            Graphics.TranslateTransform(Points.First.X, Points.First.Y)
            If SignRotateMode = cIItemSign.SignRotateModeEnum.Rotable Then Graphics.RotateTransform(Angle)
            ' Scaling by -1 mirrors the symbol around its own point, because the origin was moved
            ' there first.
            Graphics.ScaleTransform(If((SignFlip And cIItemSign.SignFlipEnum.Horizontal) <> 0, -1, 1), If((SignFlip And cIItemSign.SignFlipEnum.Vertical) <> 0, -1, 1))
            Dim oGalleryPicture As Image = pGetGalleryPicture()
            ' A wireframe paint always uses the drawn symbol, so it can take the single wireframe
            ' colour.
            If oGalleryPicture IsNot Nothing AndAlso Wireframe Is Nothing Then
                Graphics.DrawImage(oGalleryPicture, New RectangleF(-s, -s, 2 * s, 2 * s))
                Graphics.Restore(oState)
                Exit Sub
            End If
            ' The stroke is an eighth of the half-side: a 1 m sign is drawn with a 0.0625 m pen.
            Using oPen As New Pen(If(Wireframe, Pen.Color), s / 8), oBrush As New SolidBrush(If(Wireframe, Pen.Color))
                ' Shapes are drawn around the origin within ±s. The Draught tail reaches out to
                ' -1.3s, beyond the square that GetBounds reports.
                Select Case Sign
                    Case cIItemSign.SignEnum.Entrance
                        Graphics.DrawPolygon(oPen, {New PointF(-s, s), New PointF(s, s), New PointF(0, -s)})
                        Graphics.FillPolygon(oBrush, {New PointF(-s / 3, s), New PointF(s / 3, s), New PointF(0, s / 3)})
                    Case cIItemSign.SignEnum.Sump
                        Graphics.DrawEllipse(oPen, -s, -s, 2 * s, 2 * s)
                        Graphics.DrawLine(oPen, -s, 0, s, 0)
                    Case cIItemSign.SignEnum.Draught
                        Graphics.DrawLine(oPen, -s, 0, s, 0)
                        Graphics.FillPolygon(oBrush, {New PointF(s, 0), New PointF(s / 3, -s / 2), New PointF(s / 3, s / 2)})
                        Graphics.DrawLine(oPen, -s, 0, -s * 1.3F, -s / 2)
                    Case cIItemSign.SignEnum.DrippingWater
                        Graphics.FillEllipse(oBrush, -s / 2, 0, s, s)
                        Graphics.FillPolygon(oBrush, {New PointF(-s / 2, s / 2), New PointF(s / 2, s / 2), New PointF(0, -s)})
                    Case cIItemSign.SignEnum.Bats
                        Graphics.DrawLines(oPen, {New PointF(-s, -s / 2), New PointF(-s / 2, s / 2), New PointF(0, -s / 4), New PointF(s / 2, s / 2), New PointF(s, -s / 2)})
                    Case Else
                        Graphics.DrawEllipse(oPen, -s, -s, 2 * s, 2 * s)
                End Select
            End Using
            Graphics.Restore(oState)
        End Sub

        ' A sign has no picture of its own: the survey asks the gallery for its sign's default, an SVG
        ' file holding a PNG as the gallery saves them; with none, the sign draws its symbol.
        Private Function pGetGalleryPicture() As Image
            Dim oArgs As cSurvey.OnGetDefaultSignFromGalleryEventArgs = oSurvey.GetDefaultSignFromGallery(Sign)
            ' The file is re-read only when the gallery returns a different name. The name is
            ' stored before loading, so a file that failed to load is not tried again until the
            ' name changes.
            If oArgs.Filename <> sPictureFilename Then
                sPictureFilename = oArgs.Filename
                oPicture = Nothing
                Try
                    Dim sText As String = IO.File.ReadAllText(sPictureFilename)
                    ' Takes the base64 payload of the embedded data URI, from after "base64," up
                    ' to the next double quote. Any read or decode error leaves oPicture Nothing,
                    ' and the symbol is drawn instead.
                    Dim iStart As Integer = sText.IndexOf("base64,") + 7
                    oPicture = modDesignXml.StringToImage(sText.Substring(iStart, sText.IndexOf("""", iStart) - iStart))
                Catch
                End Try
            End If
            Return oPicture
        End Function

        Friend Overrides Sub SaveTo(Element As Xml.XmlElement)
            MyBase.SaveTo(Element)
            modDesignXml.SetAttr(Element, "sign", CInt(Sign))
            modDesignXml.SetAttr(Element, "flip", CInt(SignFlip))
            modDesignXml.SetAttr(Element, "size", CInt(SignSize))
            modDesignXml.SetAttr(Element, "rotatemode", CInt(SignRotateMode))
            modDesignXml.SetAttr(Element, "angle", Angle)
        End Sub

        Friend Overrides Sub LoadFrom(Element As Xml.XmlElement)
            MyBase.LoadFrom(Element)
            Sign = CType(modDesignXml.GetInt(Element, "sign", cIItemSign.SignEnum.Undefined), cIItemSign.SignEnum)
            SignFlip = CType(modDesignXml.GetInt(Element, "flip", cIItemSign.SignFlipEnum.None), cIItemSign.SignFlipEnum)
            SignSize = CType(modDesignXml.GetInt(Element, "size", cIItemSign.SignSizeEnum.Medium), cIItemSign.SignSizeEnum)
            ' Each missing attribute falls back to a default; a missing rotatemode means Rotable,
            ' so Angle applies.
            SignRotateMode = CType(modDesignXml.GetInt(Element, "rotatemode", cIItemSign.SignRotateModeEnum.Rotable), cIItemSign.SignRotateModeEnum)
            Angle = modDesignXml.GetSingle(Element, "angle", 0)
        End Sub
    End Class
End Namespace
