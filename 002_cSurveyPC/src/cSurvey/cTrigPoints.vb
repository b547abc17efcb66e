Namespace cSurveyPC.cSurvey
    Public Class cTrigPoints
        Implements IEnumerable(Of cTrigPoint)

        Private oItems As New List(Of cTrigPoint)

        Public Function GetEnumerator() As IEnumerator(Of cTrigPoint) Implements IEnumerable(Of cTrigPoint).GetEnumerator
            Return oItems.GetEnumerator
        End Function

        Private Function pGetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class
End Namespace
