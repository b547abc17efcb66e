Namespace cSurveyPC.cSurvey.Design
    ' Culture-independent reading and writing of the design's XML attributes.
    Friend Module modDesignXml
        Friend Sub SetAttr(Element As Xml.XmlElement, Name As String, Value As Object)
            If TypeOf Value Is Single Then
                ' Single values go through XmlConvert, Booleans become "1" or "0", and everything
                ' else uses the invariant culture, so the attributes read back the same under any
                ' locale.
                Element.SetAttribute(Name, Xml.XmlConvert.ToString(CSng(Value)))
            ElseIf TypeOf Value Is Boolean Then
                Element.SetAttribute(Name, If(CBool(Value), "1", "0"))
            Else
                Element.SetAttribute(Name, Convert.ToString(Value, Globalization.CultureInfo.InvariantCulture))
            End If
        End Sub

        Friend Function GetInt(Element As Xml.XmlElement, Name As String, DefaultValue As Integer) As Integer
            If Not Element.HasAttribute(Name) Then Return DefaultValue
            ' A missing attribute yields the default, but a present malformed value makes
            ' XmlConvert throw.
            Return Xml.XmlConvert.ToInt32(Element.GetAttribute(Name))
        End Function

        Friend Function GetSingle(Element As Xml.XmlElement, Name As String, DefaultValue As Single) As Single
            If Not Element.HasAttribute(Name) Then Return DefaultValue
            Return Xml.XmlConvert.ToSingle(Element.GetAttribute(Name))
        End Function

        Friend Function GetBool(Element As Xml.XmlElement, Name As String) As Boolean
            ' Only the exact text "1" is true. A missing attribute reads as an empty string and so
            ' gives False.
            Return Element.GetAttribute(Name) = "1"
        End Function

        Friend Function AddChild(Element As Xml.XmlElement, Name As String) As Xml.XmlElement
            ' The element is created through the owner document, because an XmlDocument accepts
            ' only nodes it created itself.
            Return CType(Element.AppendChild(Element.OwnerDocument.CreateElement(Name)), Xml.XmlElement)
        End Function

        ' Images are kept in the XML as base64 PNG.
        Friend Function ImageToString(Image As Image) As String
            Using oStream As New IO.MemoryStream
                Image.Save(oStream, Imaging.ImageFormat.Png)
                Return Convert.ToBase64String(oStream.ToArray)
            End Using
        End Function

        Friend Function StringToImage(Text As String) As Image
            Using oStream As New IO.MemoryStream(Convert.FromBase64String(Text))
                ' Image.FromStream needs its stream for the image's whole life. Copying it into a
                ' new Bitmap keeps the result usable after the Using block disposes the stream.
                Return New Bitmap(Image.FromStream(oStream))
            End Using
        End Function
    End Module
End Namespace
