Namespace cSurveyPC.cSurvey
    Public Class cSegments
        Implements IEnumerable(Of cSegment)

        Private oItems As New List(Of cSegment)

        Public Function GetEnumerator() As IEnumerator(Of cSegment) Implements IEnumerable(Of cSegment).GetEnumerator
            Return oItems.GetEnumerator
        End Function

        Private Function pGetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class
End Namespace
