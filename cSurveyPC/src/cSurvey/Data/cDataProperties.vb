Imports System.Globalization
Imports System.Xml

Namespace cSurveyPC.cSurvey.Data
    ''' <summary>
    ''' Named values (of a shot, a design item or the survey's design settings).
    ''' </summary>
    Public Class cDataProperties
        ''' <summary>
        ''' At most one value per name. SetValue replaces any earlier value for that name.
        ''' </summary>
        Private oValues As New Dictionary(Of String, Object)

        Public Sub SetValue(Name As String, Value As Object)
            oValues(Name) = Value
        End Sub

        ' Takes every value of Source, in place of its own.
        Public Sub CopyFrom(Source As cDataProperties)
            ' Makes a new dictionary, so later changes to either object's names do not reach the
            ' other. The value objects themselves are shared.
            oValues = New Dictionary(Of String, Object)(Source.oValues)
        End Sub

        Public Function GetValue(Name As String, DefaultValue As Object) As Object
            Dim oValue As Object = Nothing
            ' A name set to Nothing returns Nothing here, not DefaultValue.
            If oValues.TryGetValue(Name, oValue) Then Return oValue
            Return DefaultValue
        End Function

        ' One <value name type> a value; the type is the value's TypeCode, so it reads back as it was.
        Friend Sub SaveTo(Element As XmlElement)
            For Each oPair As KeyValuePair(Of String, Object) In oValues
                ' Nothing values are not written. After a reload they are simply absent, and
                ' GetValue returns its default for them.
                If oPair.Value IsNot Nothing Then
                    Dim oValueElement As XmlElement = Element.AppendChild(Element.OwnerDocument.CreateElement("value"))
                    Dim iTypeCode As TypeCode = Type.GetTypeCode(oPair.Value.GetType)
                    oValueElement.SetAttribute("name", oPair.Key)
                    ' The type is written as the TypeCode name. For example, a Single 1.5 becomes
                    ' type="Single" with the text "1.5".
                    oValueElement.SetAttribute("type", iTypeCode.ToString)
                    If iTypeCode = TypeCode.DateTime Then
                        ' Dates use the round-trip form so their kind (UTC or local) survives the
                        ' reload.
                        oValueElement.InnerText = XmlConvert.ToString(CDate(oPair.Value), XmlDateTimeSerializationMode.RoundtripKind)
                    Else
                        ' The invariant culture keeps the decimal point the same on every machine,
                        ' which is what ChangeType expects when reading.
                        oValueElement.InnerText = Convert.ToString(oPair.Value, CultureInfo.InvariantCulture)
                    End If
                End If
            Next
        End Sub

        Friend Sub LoadFrom(Element As XmlElement)
            ' Unlike cDataFields, loading replaces every existing value.
            oValues.Clear()
            For Each oValueElement As XmlElement In Element.SelectNodes("value")
                ' A missing or unknown type name makes Enum.Parse throw, and the load stops there.
                Dim iTypeCode As TypeCode = [Enum].Parse(GetType(TypeCode), oValueElement.GetAttribute("type"))
                If iTypeCode = TypeCode.DateTime Then
                    SetValue(oValueElement.GetAttribute("name"), XmlConvert.ToDateTime(oValueElement.InnerText, XmlDateTimeSerializationMode.RoundtripKind))
                Else
                    ' Values whose TypeCode is Object cannot be converted back from text by
                    ' ChangeType.
                    SetValue(oValueElement.GetAttribute("name"), Convert.ChangeType(oValueElement.InnerText, iTypeCode, CultureInfo.InvariantCulture))
                End If
            Next
        End Sub
    End Class
End Namespace
