Namespace cSurveyPC.cSurvey
    ''' <summary>
    ''' Finds the default clipart of each sign in a clipart gallery.
    ''' </summary>
    Public Class cSingsImportHelper
        ' Items are gallery entries with a Name and a Filename ("file://..." or "id://..."): an entry
        ' whose Name is a sign's name is that sign's clipart (the first one wins); others are skipped.
        Public Shared Function CreateIndex(Items As List(Of Object)) As Dictionary(Of Design.Items.cIItemSign.SignEnum, String)
            Dim oIndex As New Dictionary(Of Design.Items.cIItemSign.SignEnum, String)
            Dim iSign As Design.Items.cIItemSign.SignEnum
            For Each oItem As Object In Items
                If [Enum].TryParse(CStr(oItem.Name), True, iSign) AndAlso [Enum].IsDefined(GetType(Design.Items.cIItemSign.SignEnum), iSign) AndAlso Not oIndex.ContainsKey(iSign) Then
                    oIndex.Add(iSign, oItem.Filename)
                End If
            Next
            Return oIndex
        End Function
    End Class
End Namespace
