Namespace cSurveyPC.cSurvey
    ''' <summary>
    ''' The survey's shots, in survey (grid) order.
    ''' </summary>
    Public Class cSegments
        Implements IEnumerable(Of cSegment)

        Private oSurvey As cSurvey
        ''' <summary>
        ''' Row order here is the grid order, so Item, Insert and enumeration all address the same
        ''' rows.
        ''' </summary>
        Private oItems As New List(Of cSegment)

        Friend Sub New(Survey As cSurvey)
            oSurvey = Survey
        End Sub

        ' The shot at that row, or Nothing past the end.
        Default Public ReadOnly Property Item(Index As Integer) As cSegment
            Get
                If Index < 0 OrElse Index >= oItems.Count Then Return Nothing
                Return oItems(Index)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return oItems.Count
            End Get
        End Property

        ' Adds a new empty shot at the end.
        Public Function Append() As cSegment
            ' The new shot is created with this survey as its owner. Load fills each one, in
            ' document order, through this method.
            Dim oSegment As New cSegment(oSurvey)
            oItems.Add(oSegment)
            Return oSegment
        End Function

        Friend Sub Insert(Index As Integer, Segment As cSegment)
            ' List.Insert accepts 0 to Count; a negative or larger index throws, unlike Item,
            ' which returns Nothing.
            oItems.Insert(Index, Segment)
        End Sub

        Friend Sub Remove(Segment As cSegment)
            ' Only the first occurrence is removed, and a shot not in the list is ignored.
            oItems.Remove(Segment)
        End Sub

        Friend Sub SetItems(Items As IEnumerable(Of cSegment))
            ' ToList builds a new list, so later changes to the passed sequence do not reach the
            ' survey's rows.
            oItems = Items.ToList
        End Sub

        ' The shots of one cave and branch ("" = the shots with no branch).
        Public Function GetCaveSegments(Cave As String, Branch As String) As cSegmentCollection
            Dim oSegments As New cSegmentCollection(oSurvey)
            ' Every row is walked, so the result keeps grid order. Cave and Branch must both be
            ' equal, and no match gives an empty collection, never Nothing.
            For Each oSegment As cSegment In oItems
                If oSegment.Cave = Cave AndAlso oSegment.Branch = Branch Then oSegments.Append(oSegment)
            Next
            Return oSegments
        End Function

        Public Function GetEnumerator() As IEnumerator(Of cSegment) Implements IEnumerable(Of cSegment).GetEnumerator
            Return oItems.GetEnumerator
        End Function

        Private Function pGetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class
End Namespace
