Namespace cSurveyPC.cSurvey.Design
    ''' <summary>
    ''' The consecutive points of an item that form one line; the first point holds the sequence's pen.
    ''' </summary>
    Public Class cSequence
        Implements IEnumerable(Of cPoint)

        ''' <summary>
        ''' Keeps the very list it is given. cPoints passes lists from SplitSequences, and none of
        ''' those are empty.
        ''' </summary>
        Private oPoints As List(Of cPoint)

        Friend Sub New(Points As List(Of cPoint))
            oPoints = Points
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return oPoints.Count
            End Get
        End Property

        Public ReadOnly Property First As cPoint
            Get
                Return oPoints(0)
            End Get
        End Property

        Public ReadOnly Property Last As cPoint
            Get
                Return oPoints(oPoints.Count - 1)
            End Get
        End Property

        ' Closed when its last point lies on its first.
        Public ReadOnly Property IsClosed As Boolean
            Get
                ' A sequence needs more than two points to count as closed. For example, pClose
                ' turns A, B into A, B, A, which has 3 points and is closed, while two coinciding
                ' points are not.
                Return oPoints.Count > 2 AndAlso First.X = Last.X AndAlso First.Y = Last.Y
            End Get
        End Property

        Public Function ToPoints() As PointF()
            ' Returns copies of the coordinates, so changing the array does not move the points.
            Return oPoints.Select(Function(oPoint) oPoint.Point).ToArray
        End Function

        Public Function GetEnumerator() As IEnumerator(Of cPoint) Implements IEnumerable(Of cPoint).GetEnumerator
            Return oPoints.GetEnumerator
        End Function

        Private Function pGetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class
End Namespace
