Namespace cSurveyPC.cSurvey.Design
    ''' <summary>
    ''' The items of a layer in z-order: the first is painted first (bottom), the last on top.
    ''' </summary>
    Public Class cLayerItems
        Implements IEnumerable(Of cItem)

        Private oLayer As cLayer
        Private oItems As New List(Of cItem)

        Friend Sub New(Layer As cLayer)
            oLayer = Layer
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return oItems.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(Index As Integer) As cItem
            Get
                Return oItems(Index)
            End Get
        End Property

        Public Function IndexOf(Item As cItem) As Integer
            Return oItems.IndexOf(Item)
        End Function

        Public Function Contains(Item As cItem) As Boolean
            Return oItems.Contains(Item)
        End Function

        ' Puts the item on top of the layer.
        Public Sub Add(Item As cItem)
            ' Appending at Count places the item last, which is the top of the z-order.
            Insert(oItems.Count, Item)
        End Sub

        Public Sub Insert(Index As Integer, Item As cItem)
            ' An item lives in one layer only. It is first removed from any other layer, which
            ' marks it Deleted, then from this list, so that re-inserting it moves it instead of
            ' duplicating it.
            If Item.Layer IsNot Nothing AndAlso Item.Layer IsNot oLayer Then Item.Layer.Items.Remove(Item)
            oItems.Remove(Item)
            ' The index is clamped to the count after the removal. For example, moving the item at
            ' index 0 of 3 to index 3 puts it at index 2, the top.
            oItems.Insert(Math.Min(Index, oItems.Count), Item)
            Item.Layer = oLayer
            ' Cleared last, after another layer's Remove may have set it.
            Item.Deleted = False
        End Sub

        Public Sub Remove(Item As cItem)
            ' Only an item that was in the list is marked Deleted.
            If oItems.Remove(Item) Then Item.Deleted = True
        End Sub

        Public Sub Clear()
            ' Clear neither marks the items Deleted nor resets their Layer.
            oItems.Clear()
        End Sub

#Region "Z-order"
        Public Sub SendToBottom(Item As cItem)
            pMoveTo(Item, 0)
        End Sub

        Public Sub SendBehind(Item As cItem)
            ' At the bottom, -1 is clamped back to 0 by pMoveTo, and BringAhead on the top item is
            ' clamped the same way. An item not in the list gives IndexOf -1 and is ignored.
            pMoveTo(Item, oItems.IndexOf(Item) - 1)
        End Sub

        Public Sub BringAhead(Item As cItem)
            pMoveTo(Item, oItems.IndexOf(Item) + 1)
        End Sub

        Public Sub BringToTop(Item As cItem)
            pMoveTo(Item, oItems.Count - 1)
        End Sub

        Private Sub pMoveTo(Item As cItem, Index As Integer)
            If Not oItems.Contains(Item) Then Exit Sub
            oItems.Remove(Item)
            ' Clamped against the count after the removal, so any index from below 0 to past the
            ' end lands on a valid slot.
            oItems.Insert(Math.Max(0, Math.Min(Index, oItems.Count)), Item)
        End Sub
#End Region

        ' Splits the item into one item a sequence; the new items follow it in z-order.
        Public Sub Divide(Item As cItem)
            ' The item keeps its first sequence, and each further sequence goes to a copy placed
            ' right after it, in order. For example, three sequences at index 5 give the item at 5
            ' and copies at 6 and 7.
            If Not Item.CanBeDivided OrElse Not oItems.Contains(Item) Then Exit Sub
            Dim oSequences As List(Of List(Of cPoint)) = Item.Points.SplitSequences()
            Item.Points.SetSequences({oSequences(0)})
            Dim iIndex As Integer = oItems.IndexOf(Item)
            For i As Integer = 1 To oSequences.Count - 1
                ' The copy is made from the already trimmed item, so it carries the item's name,
                ' pens and binding before it is cut to its own sequence.
                Dim oCopy As cItem = Item.Clone()
                oCopy.Points.SetSequences({oSequences(i)})
                Insert(iIndex + i, oCopy)
            Next
        End Sub

        ' Appends the sequences of Other to Item and removes Other from its layer.
        Public Sub Combine(Item As cItem, Other As cItem)
            ' Other's sequences are appended after Item's, so Item's sequences keep their order
            ' and their first sequence.
            If Item Is Other OrElse Not Item.CanBeCombined OrElse Not Other.CanBeCombined Then Exit Sub
            Dim oSequences As List(Of List(Of cPoint)) = Item.Points.SplitSequences()
            For Each oList As List(Of cPoint) In Other.Points.SplitSequences()
                ' Other's lines keep their look through a pen of their own.
                If oList(0).Pen Is Nothing Then
                    oList(0).Pen = New cPen(Other.Survey)
                    oList(0).Pen.CopyFrom(Other.Pen)
                End If
                oSequences.Add(oList)
            Next
            Item.Points.SetSequences(oSequences)
            ' Other's layer's Remove marks it Deleted; an Other with no layer is left as it is.
            If Other.Layer IsNot Nothing Then Other.Layer.Items.Remove(Other)
        End Sub

        Public Function GetEnumerator() As IEnumerator(Of cItem) Implements IEnumerable(Of cItem).GetEnumerator
            Return oItems.GetEnumerator
        End Function

        Private Function pGetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class
End Namespace
