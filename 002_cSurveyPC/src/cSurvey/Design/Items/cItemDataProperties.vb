Namespace cSurveyPC.cSurvey.Design.Items
    ''' <summary>
    ''' User field values of an item, by field name (read back from a file as text).
    ''' </summary>
    Public Class cItemDataProperties
        Private oValues As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)

        Public Sub SetValue(Name As String, Value As Object)
            oValues(Name) = Value
        End Sub

        Public Function GetValue(Name As String, Optional DefaultValue As Object = Nothing) As Object
            Dim oValue As Object = Nothing
            If oValues.TryGetValue(Name, oValue) Then Return oValue
            Return DefaultValue
        End Function

        Friend Sub SaveTo(Element As Xml.XmlElement)
            For Each oPair As KeyValuePair(Of String, Object) In oValues
                Dim oField As Xml.XmlElement = modDesignXml.AddChild(Element, "field")
                oField.SetAttribute("name", oPair.Key)
                modDesignXml.SetAttr(oField, "value", oPair.Value)
            Next
        End Sub

        Friend Sub LoadFrom(Element As Xml.XmlElement)
            oValues.Clear()
            For Each oField As Xml.XmlElement In Element.SelectNodes("field")
                oValues(oField.GetAttribute("name")) = oField.GetAttribute("value")
            Next
        End Sub
    End Class
End Namespace
