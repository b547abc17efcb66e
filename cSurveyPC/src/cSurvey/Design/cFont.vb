Namespace cSurveyPC.cSurvey.Design
    ''' <summary>
    ''' A text style; Size is the text height in metres.
    ''' </summary>
    Public Class cFont
        ''' <summary>
        ''' Only Generic has an explicit value, so the others count up from 1 in declaration order
        ''' and Custom comes last with 6.
        ''' </summary>
        Public Enum FontTypeEnum
            Generic = 0
            Title
            CaveName
            CaveComplexName
            TrigPoint
            Note
            Custom
        End Enum

        ''' <summary>
        ''' A cFont made with New is Custom until Type is set; cGenericFonts sets it for its
        ''' presets, and its FromCustom leaves it at Custom.
        ''' </summary>
        Public Property Type As FontTypeEnum = FontTypeEnum.Custom
        Public Property Name As String = ""
        Public Property FontName As String = "Arial"
        Public Property Size As Single = 1
        Public Property Color As Color = Color.Black
        Public Property Bold As Boolean
        Public Property Italic As Boolean
        Public Property Underline As Boolean

        ''' <summary>
        ''' Copies all eight properties, so the target keeps nothing of its earlier style.
        ''' </summary>
        Public Sub CopyFrom(Font As cFont)
            Type = Font.Type
            Name = Font.Name
            FontName = Font.FontName
            Size = Font.Size
            Color = Font.Color
            Bold = Font.Bold
            Italic = Font.Italic
            Underline = Font.Underline
        End Sub

        ' A GDI font sized in world units (metres when painted on a design).
        Public Function GetFont() As Font
            ' The flags are combined with Or, and Regular adds nothing because it is zero; for
            ' example, Bold and Italic set with Underline off gives Bold Or Italic.
            Dim iStyle As FontStyle = If(Bold, FontStyle.Bold, FontStyle.Regular) Or If(Italic, FontStyle.Italic, FontStyle.Regular) Or If(Underline, FontStyle.Underline, FontStyle.Regular)
            ' An empty font name falls back to Arial, and a size of zero or less falls back to 1,
            ' because a GDI+ Font does not accept a size that is not positive; the caller owns the
            ' returned Font and should dispose of it.
            Return New Font(If(FontName = "", "Arial", FontName), If(Size > 0, Size, 1), iStyle, GraphicsUnit.World)
        End Function

        Public Overrides Function ToString() As String
            ' Lists and combo boxes show the display name rather than the face name.
            Return Name
        End Function

        Friend Sub SaveTo(Element As Xml.XmlElement)
            modDesignXml.SetAttr(Element, "type", CInt(Type))
            modDesignXml.SetAttr(Element, "name", Name)
            modDesignXml.SetAttr(Element, "fontname", FontName)
            modDesignXml.SetAttr(Element, "size", Size)
            ' The colour is stored as a single ARGB integer, and LoadFrom turns it back with
            ' Color.FromArgb.
            modDesignXml.SetAttr(Element, "color", Color.ToArgb)
            modDesignXml.SetAttr(Element, "bold", Bold)
            modDesignXml.SetAttr(Element, "italic", Italic)
            modDesignXml.SetAttr(Element, "underline", Underline)
        End Sub

        Friend Sub LoadFrom(Element As Xml.XmlElement)
            ' Missing attributes fall back to Custom, size 1 and black; a missing name or fontname
            ' comes back empty from GetAttribute, and GetFont then uses Arial for an empty face
            ' name.
            Type = CType(modDesignXml.GetInt(Element, "type", FontTypeEnum.Custom), FontTypeEnum)
            Name = Element.GetAttribute("name")
            FontName = Element.GetAttribute("fontname")
            Size = modDesignXml.GetSingle(Element, "size", 1)
            Color = Color.FromArgb(modDesignXml.GetInt(Element, "color", Color.Black.ToArgb))
            Bold = modDesignXml.GetBool(Element, "bold")
            Italic = modDesignXml.GetBool(Element, "italic")
            Underline = modDesignXml.GetBool(Element, "underline")
        End Sub
    End Class
End Namespace
