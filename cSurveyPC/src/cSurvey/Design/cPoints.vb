Namespace cSurveyPC.cSurvey.Design
    ''' <summary>
    ''' The points of an item, grouped in sequences (each sequence is drawn as one line).
    ''' </summary>
    Public Class cPoints
        Implements IEnumerable(Of cPoint)

        ''' <summary>
        ''' The owning item; GetPointType reads it to tell whether Bezier control points apply.
        ''' </summary>
        Private oItem As cItem
        ''' <summary>
        ''' One flat list of all points in drawing order. Sequences are not stored separately but
        ''' marked by BeginSequence on their first point.
        ''' </summary>
        Private oPoints As New List(Of cPoint)

        Friend Sub New(Item As cItem)
            oItem = Item
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return oPoints.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(Index As Integer) As cPoint
            Get
                Return oPoints(Index)
            End Get
        End Property

        Public ReadOnly Property First As cPoint
            Get
                ' First and Last assume at least one point, because the list indexer throws on an
                ' empty collection.
                Return oPoints(0)
            End Get
        End Property

        Public ReadOnly Property Last As cPoint
            Get
                Return oPoints(oPoints.Count - 1)
            End Get
        End Property

        Public Function Add(Point As cPoint, Optional NewSequence As Boolean = False) As cPoint
            Point.Parent = Me
            ' The first point added to an empty collection always begins a sequence, even when
            ' NewSequence is False.
            Point.BeginSequence = NewSequence OrElse oPoints.Count = 0
            oPoints.Add(Point)
            Return Point
        End Function

        ' Appends a point given in design coordinates, optionally starting a new sequence with it.
        Public Function AddFromPaintPoint(Point As PointF, Optional NewSequence As Boolean = False) As cPoint
            Return Add(New cPoint(Point.X, Point.Y), NewSequence)
        End Function

        Public Sub Remove(Point As cPoint)
            Dim iIndex As Integer = oPoints.IndexOf(Point)
            ' A point that is not in this collection is ignored.
            If iIndex < 0 Then Exit Sub
            ' The next point of the same sequence inherits the sequence start and its pen.
            If Point.BeginSequence AndAlso iIndex + 1 < oPoints.Count AndAlso Not oPoints(iIndex + 1).BeginSequence Then
                oPoints(iIndex + 1).BeginSequence = True
                oPoints(iIndex + 1).Pen = Point.Pen
            End If
            oPoints.RemoveAt(iIndex)
            ' With Parent cleared, the removed point's Type reads as Normal.
            Point.Parent = Nothing
        End Sub

        Public Sub Clear()
            oPoints.Clear()
        End Sub

        Public Function GetSequences() As List(Of cSequence)
            ' Each call splits the points afresh, so the sequences reflect the points at the time
            ' of the call.
            Return SplitSequences().Select(Function(oList) New cSequence(oList)).ToList
        End Function

        ' The sequence that holds the point, or Nothing.
        Public Function GetSequence(Point As cPoint) As cSequence
            For Each oList As List(Of cPoint) In SplitSequences()
                If oList.Contains(Point) Then Return New cSequence(oList)
            Next
            Return Nothing
        End Function

        Friend Function GetPointType(Point As cPoint) As cPoint.PointTypeEnum
            Dim iType As cPoint.PointTypeEnum = cPoint.PointTypeEnum.Normal
            Dim iIndex As Integer = oPoints.IndexOf(Point)
            ' A point that is not in this collection gets no flags.
            If iIndex < 0 Then Return iType
            If iIndex = 0 Then iType = iType Or cPoint.PointTypeEnum.FirstOfAll
            If iIndex = oPoints.Count - 1 Then iType = iType Or cPoint.PointTypeEnum.LastOfAll
            ' This lookup cannot fail, because iIndex has already shown the point is present.
            Dim oList As List(Of cPoint) = SplitSequences().First(Function(oSeq) oSeq.Contains(Point))
            Dim iPos As Integer = oList.IndexOf(Point)
            If iPos = 0 Then iType = iType Or cPoint.PointTypeEnum.First
            If iPos = oList.Count - 1 Then iType = iType Or cPoint.PointTypeEnum.Last
            ' In a Bezier line two control points follow every anchor.
            Dim oLine As Items.cIItemLine = TryCast(oItem, Items.cIItemLine)
            ' Positions are counted within the sequence, with anchors at 0, 3, 6 and so on. For
            ' example, position 4 gives 4 Mod 3 = 1 and is a control point, while position 6 is an
            ' anchor.
            If oLine IsNot Nothing AndAlso oLine.LineType = Items.cIItemLine.LineTypeEnum.Beziers AndAlso iPos Mod 3 <> 0 Then
                iType = iType Or cPoint.PointTypeEnum.ControlPoint
            End If
            Return iType
        End Function

        ' Closes the sequence of the point by ending it on its first point.
        Public Sub CloseSequence(Point As cPoint)
            ' pClose appends to the split lists rather than to oPoints, so the collection must be
            ' rebuilt from them with SetSequences.
            Dim oLists As List(Of List(Of cPoint)) = SplitSequences()
            For Each oList As List(Of cPoint) In oLists
                If oList.Contains(Point) Then pClose(oList)
            Next
            SetSequences(oLists)
        End Sub

        Public Sub CloseSequences()
            Dim oLists As List(Of List(Of cPoint)) = SplitSequences()
            For Each oList As List(Of cPoint) In oLists
                pClose(oList)
            Next
            SetSequences(oLists)
        End Sub

        ' Chains the sequences: each next one is the one starting (or, reversed, ending) nearest
        ' to where the previous one ends.
        Public Sub ReorderSequences()
            Dim oLeft As List(Of List(Of cPoint)) = SplitSequences()
            ' With fewer than two sequences there is nothing to reorder. The first sequence always
            ' stays first and anchors the chain.
            If oLeft.Count < 2 Then Exit Sub
            Dim oResult As New List(Of List(Of cPoint))
            oResult.Add(oLeft(0))
            oLeft.RemoveAt(0)
            While oLeft.Count > 0
                Dim oEnd As cPoint = oResult.Last.Last
                Dim oBest As List(Of cPoint) = Nothing
                Dim bReverse As Boolean
                Dim dBest As Double = Double.MaxValue
                For Each oList As List(Of cPoint) In oLeft
                    Dim dFirst As Double = pDistance(oEnd, oList.First)
                    Dim dLast As Double = pDistance(oEnd, oList.Last)
                    ' Because both comparisons are strict, on equal distances the earlier sequence
                    ' wins, and within a sequence its start wins over its end.
                    If dFirst < dBest Then dBest = dFirst : oBest = oList : bReverse = False
                    If dLast < dBest Then dBest = dLast : oBest = oList : bReverse = True
                Next
                oLeft.Remove(oBest)
                If bReverse Then
                    ' The pen belongs on the first point, so it is taken off before reversing and
                    ' put on the new first point. Otherwise the pen would end up on the last
                    ' point.
                    Dim oPen As cPen = oBest.First.Pen
                    oBest.First.Pen = Nothing
                    oBest.Reverse()
                    oBest.First.Pen = oPen
                End If
                oResult.Add(oBest)
            End While
            ' SetSequences rewrites BeginSequence from the list boundaries, in the new order.
            SetSequences(oResult)
        End Sub

        ' Joins every sequence into the first one.
        Public Sub CombineSequences()
            ' Afterwards only the first point begins a sequence. The other sequences' pens are
            ' dropped, so the whole line uses the first sequence's pen.
            For Each oPoint As cPoint In oPoints.Skip(1)
                oPoint.BeginSequence = False
                oPoint.Pen = Nothing
            Next
        End Sub

        Public Function GetBounds() As RectangleF
            ' An empty collection gives RectangleF.Empty. A vertical or horizontal line gives a
            ' rectangle of zero width or zero height.
            If oPoints.Count = 0 Then Return RectangleF.Empty
            Dim sMinX As Single = oPoints.Min(Function(p) p.X)
            Dim sMinY As Single = oPoints.Min(Function(p) p.Y)
            Return New RectangleF(sMinX, sMinY, oPoints.Max(Function(p) p.X) - sMinX, oPoints.Max(Function(p) p.Y) - sMinY)
        End Function

        Friend Sub Transform(Matrix As Drawing2D.Matrix)
            If oPoints.Count = 0 Then Exit Sub
            ' TransformPoints works on this copied array in place. Its order matches oPoints, so
            ' each point is moved back by index.
            Dim oArray As PointF() = oPoints.Select(Function(p) p.Point).ToArray
            Matrix.TransformPoints(oArray)
            For i As Integer = 0 To oArray.Length - 1
                oPoints(i).MoveTo(oArray(i).X, oArray(i).Y)
            Next
        End Sub

        Friend Sub SetSequences(Lists As IEnumerable(Of List(Of cPoint)))
            ' Callers pass lists built from these same point objects, so clearing first loses
            ' nothing. Add then resets Parent and BeginSequence on each point.
            oPoints.Clear()
            For Each oList As List(Of cPoint) In Lists
                For i As Integer = 0 To oList.Count - 1
                    ' Only each list's first point (i = 0) begins a sequence; pens are left
                    ' untouched.
                    Add(oList(i), i = 0)
                Next
            Next
        End Sub

        Friend Function SplitSequences() As List(Of List(Of cPoint))
            Dim oLists As New List(Of List(Of cPoint))
            For Each oPoint As cPoint In oPoints
                ' A first point without BeginSequence still opens a list, so no point is ever left
                ' out. No list is ever empty.
                If oPoint.BeginSequence OrElse oLists.Count = 0 Then oLists.Add(New List(Of cPoint))
                oLists.Last.Add(oPoint)
            Next
            Return oLists
        End Function

        Private Shared Sub pClose(List As List(Of cPoint))
            If List.Count < 2 Then Exit Sub
            ' A sequence whose ends already coincide exactly is not closed a second time.
            If List.First.X = List.Last.X AndAlso List.First.Y = List.Last.Y Then Exit Sub
            ' The closing point is a new cPoint with no pen, placed at the first point's
            ' coordinates rather than reusing that object.
            List.Add(New cPoint(List.First.X, List.First.Y))
        End Sub

        Private Shared Function pDistance(A As cPoint, B As cPoint) As Double
            Return Math.Sqrt((A.X - B.X) ^ 2 + (A.Y - B.Y) ^ 2)
        End Function

        Public Function GetEnumerator() As IEnumerator(Of cPoint) Implements IEnumerable(Of cPoint).GetEnumerator
            Return oPoints.GetEnumerator
        End Function

        Private Function pGetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class
End Namespace
