Namespace cSurveyPC.cSurvey
    ''' <summary>
    ''' A list of some of a survey's shots (a selection, or one cave's shots).
    ''' </summary>
    Public Class cSegmentCollection
        Implements IEnumerable(Of cSegment)

        Private oSurvey As cSurvey
        ''' <summary>
        ''' Shots are kept in the order Append is called. Append does not check for duplicates, so a
        ''' shot added twice is enumerated twice.
        ''' </summary>
        Private oItems As New List(Of cSegment)

        Public Sub New(Survey As cSurvey)
            oSurvey = Survey
        End Sub

        Public Sub Append(Segment As cSegment)
            oItems.Add(Segment)
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return oItems.Count
            End Get
        End Property

        ''' <summary>
        ''' Enumeration follows append order. Calling Append while enumerating makes the List
        ''' enumerator throw.
        ''' </summary>
        Public Function GetEnumerator() As IEnumerator(Of cSegment) Implements IEnumerable(Of cSegment).GetEnumerator
            Return oItems.GetEnumerator
        End Function

        Private Function pGetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class
End Namespace
