Imports System.Xml

Namespace cSurveyPC.cSurvey.Data
    ''' <summary>
    ''' The user-defined data fields of shots or of design items, in the order they were added.
    ''' </summary>
    Public Class cDataFields
        Implements IEnumerable(Of cDataField)

        Public Enum TypeEnum
            Text = 0
            [Date] = 1
        End Enum

        ''' <summary>
        ''' Holds the fields in insertion order, which is also the order SaveTo writes them.
        ''' </summary>
        Private oItems As New List(Of cDataField)

        ' Adding a field that is already there returns it unchanged.
        Public Function Add(Name As String, Type As TypeEnum) As cDataField
            ' Only the name is compared. An existing field keeps its original type even when Add
            ' asks for another one.
            Dim oField As cDataField = oItems.Find(Function(oItem) oItem.Name = Name)
            If oField Is Nothing Then
                oField = New cDataField(Name, Type)
                oItems.Add(oField)
            End If
            Return oField
        End Function

        Public ReadOnly Property Count As Integer
            Get
                Return oItems.Count
            End Get
        End Property

        Friend Sub SaveTo(Element As XmlElement)
            ' Writes one "field" child per field, with the type as an integer, for example
            ' type="1" for a date field.
            For Each oField As cDataField In oItems
                Dim oFieldElement As XmlElement = Element.AppendChild(Element.OwnerDocument.CreateElement("field"))
                oFieldElement.SetAttribute("name", oField.Name)
                oFieldElement.SetAttribute("type", CInt(oField.Type).ToString)
            Next
        End Sub

        ''' <summary>
        ''' Does not clear first. Fields already present stay, and a loaded name that matches one
        ''' keeps the existing field.
        ''' </summary>
        Friend Sub LoadFrom(Element As XmlElement)
            For Each oFieldElement As XmlElement In Element.SelectNodes("field")
                ' The type attribute must be an integer string. A missing or empty attribute makes
                ' CInt throw.
                Add(oFieldElement.GetAttribute("name"), CInt(oFieldElement.GetAttribute("type")))
            Next
        End Sub

        Public Function GetEnumerator() As IEnumerator(Of cDataField) Implements IEnumerable(Of cDataField).GetEnumerator
            Return oItems.GetEnumerator
        End Function

        Private Function pGetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class
End Namespace
