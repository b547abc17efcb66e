Namespace cSurveyPC
    Public Module modXML
        ''' <summary>
        ''' A present attribute comes back as its text, even if empty, and a missing one as
        ''' DefaultValue untouched, so the result's type depends on the path.
        ''' </summary>
        Public Function GetAttributeValue(Element As System.Xml.XmlElement, Name As String, DefaultValue As Object) As Object
            If Element.HasAttribute(Name) Then Return Element.GetAttribute(Name)
            Return DefaultValue
        End Function
    End Module
End Namespace
