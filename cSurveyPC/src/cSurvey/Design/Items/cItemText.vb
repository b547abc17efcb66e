Namespace cSurveyPC.cSurvey.Design.Items
    ''' <summary>
    ''' A text placed at its point, aligned around it.
    ''' </summary>
    Public Class cItemText
        Inherits cItem
        Implements cIItemLineableText, cIItemVerticalLineableText

        ''' <summary>
        ''' The item owns its font; the Font property exposes it read-only, so callers change its
        ''' settings rather than replace it.
        ''' </summary>
        Private oFont As New cFont

        Public Property Text As String = ""
        Public Property TextAlignment As cIItemLineableText.TextAlignmentEnum Implements cIItemLineableText.TextAlignment
        Public Property TextVerticalAlignment As cIItemVerticalLineableText.TextVerticalAlignmentEnum Implements cIItemVerticalLineableText.TextVerticalAlignment

        Public Sub New(Survey As cSurvey, Design As cDesign, Layer As cLayer)
            MyBase.New(Survey, Design, Layer, cIItem.cItemTypeEnum.Text, cIItem.cItemCategoryEnum.None)
        End Sub

        Public ReadOnly Property Font As cFont
            Get
                Return oFont
            End Get
        End Property

        Public Overrides ReadOnly Property CanBeResized As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property CanBeRotated As Boolean
            Get
                Return False
            End Get
        End Property

        Friend Overrides Sub Paint(Graphics As Graphics, Options As cOptions, Wireframe As Color?)
            ' Nothing is drawn without a point or when the text is empty.
            If Points.Count = 0 OrElse Text = "" Then Exit Sub
            ' A GDI font is built from the cFont on each paint and disposed right after.
            Using oGdiFont As Font = oFont.GetFont, oBrush As New SolidBrush(If(Wireframe, oFont.Color)), oFormat As New StringFormat
                ' Both alignments are cast by number to StringAlignment (Near 0, Center 1, Far 2),
                ' so the enum values must keep that order.
                oFormat.Alignment = CType(TextAlignment, StringAlignment)
                oFormat.LineAlignment = CType(TextVerticalAlignment, StringAlignment)
                ' The point is the text's anchor. With Near and Near it is the top-left corner;
                ' with Center it is the middle of that axis.
                Graphics.DrawString(Text, oGdiFont, oBrush, Points.First.Point, oFormat)
            End Using
        End Sub

        Friend Overrides Sub SaveTo(Element As Xml.XmlElement)
            MyBase.SaveTo(Element)
            modDesignXml.SetAttr(Element, "text", Text)
            modDesignXml.SetAttr(Element, "align", CInt(TextAlignment))
            modDesignXml.SetAttr(Element, "valign", CInt(TextVerticalAlignment))
            oFont.SaveTo(modDesignXml.AddChild(Element, "font"))
        End Sub

        Friend Overrides Sub LoadFrom(Element As Xml.XmlElement)
            MyBase.LoadFrom(Element)
            ' GetAttribute returns an empty string when the attribute is missing, and an item with
            ' no text paints nothing.
            Text = Element.GetAttribute("text")
            TextAlignment = CType(modDesignXml.GetInt(Element, "align", cIItemLineableText.TextAlignmentEnum.Left), cIItemLineableText.TextAlignmentEnum)
            TextVerticalAlignment = CType(modDesignXml.GetInt(Element, "valign", cIItemVerticalLineableText.TextVerticalAlignmentEnum.Top), cIItemVerticalLineableText.TextVerticalAlignmentEnum)
            ' Reads the child element that SaveTo writes with AddChild.
            oFont.LoadFrom(Element("font"))
        End Sub
    End Class
End Namespace
