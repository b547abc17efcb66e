Namespace cSurveyPC.cSurvey.Design.Items
    ''' <summary>
    ''' A group of items (a multiple selection): its transforms move, scale and rotate every member
    ''' as one; the members stay in their own layers.
    ''' </summary>
    Public Class cItemItems
        Inherits cItem
        Implements IEnumerable(Of cItem)

        Public Enum HorizontalAlignmentEnum
            Left = 0
            Center = 1
            Right = 2
        End Enum

        Public Enum VerticalAlignmentEnum
            Top = 0
            Middle = 1
            Bottom = 2
        End Enum

        ' Makes every gap between neighbours as small or as large as the smallest or largest one.
        Public Enum SpaceEnum
            ToMinimum = 0
            ToMaximum = 1
        End Enum

        ''' <summary>
        ''' Members in the order they were first added; AddRange keeps the list free of duplicates,
        ''' and the enumerator and the spacing sort both read it.
        ''' </summary>
        Private oItems As New List(Of cItem)

        Public Sub New(Survey As cSurvey, Design As cDesign, Layer As cLayer, Optional Category As cIItem.cItemCategoryEnum = cIItem.cItemCategoryEnum.None)
            MyBase.New(Survey, Design, Layer, cIItem.cItemTypeEnum.Items, Category)
        End Sub

        ''' <summary>
        ''' An item that is already a member is skipped, so adding the same selection twice leaves
        ''' the group unchanged and keeps each member's first position.
        ''' </summary>
        Public Sub AddRange(Items As IEnumerable(Of cItem))
            For Each oItem As cItem In Items
                If Not oItems.Contains(oItem) Then oItems.Add(oItem)
            Next
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return oItems.Count
            End Get
        End Property

        ''' <summary>
        ''' The union of every member's bounds: members at (0,0,2,2) and (3,1,1,4) give (0,0,4,5).
        ''' An empty group gives RectangleF.Empty.
        ''' </summary>
        Public Overrides Function GetBounds() As RectangleF
            Dim oRects As List(Of RectangleF) = oItems.Select(Function(oItem) oItem.GetBounds).ToList
            If oRects.Count = 0 Then Return RectangleF.Empty
            Return oRects.Aggregate(Function(a, b) RectangleF.Union(a, b))
        End Function

        ''' <summary>
        ''' Each member gets the same matrix, so a rotation or scale about one pivot moves them all
        ''' as one shape. The base transform is not called, so only the members change.
        ''' </summary>
        Friend Overrides Sub Transform(Matrix As Drawing2D.Matrix)
            For Each oItem As cItem In oItems
                oItem.Transform(Matrix)
            Next
        End Sub

        ''' <summary>
        ''' The group has nothing of its own to draw.
        ''' </summary>
        Friend Overrides Sub Paint(Graphics As Graphics, Options As cOptions, Wireframe As Color?)
        End Sub

        ''' <summary>
        ''' The group bounds are taken once, before any member moves, so every member aligns to the
        ''' same edge. For example, with the group spanning x 0 to 10 and a member spanning 4 to 6,
        ''' Left moves it by -4, Center by 0 and Right by 4.
        ''' </summary>
        Public Sub HorizontalAlign(Align As HorizontalAlignmentEnum)
            Dim oBounds As RectangleF = GetBounds()
            For Each oItem As cItem In oItems
                Dim oItemBounds As RectangleF = oItem.GetBounds
                Select Case Align
                    Case HorizontalAlignmentEnum.Left : oItem.MoveBy(oBounds.Left - oItemBounds.Left, 0)
                    Case HorizontalAlignmentEnum.Center : oItem.MoveBy((oBounds.Left + oBounds.Right) / 2 - (oItemBounds.Left + oItemBounds.Right) / 2, 0)
                    Case HorizontalAlignmentEnum.Right : oItem.MoveBy(oBounds.Right - oItemBounds.Right, 0)
                End Select
            Next
        End Sub

        ''' <summary>
        ''' Works like HorizontalAlign on the Y axis, where Top is the smaller Y of the group
        ''' bounds.
        ''' </summary>
        Public Sub VerticalAlign(Align As VerticalAlignmentEnum)
            Dim oBounds As RectangleF = GetBounds()
            For Each oItem As cItem In oItems
                Dim oItemBounds As RectangleF = oItem.GetBounds
                Select Case Align
                    Case VerticalAlignmentEnum.Top : oItem.MoveBy(0, oBounds.Top - oItemBounds.Top)
                    Case VerticalAlignmentEnum.Middle : oItem.MoveBy(0, (oBounds.Top + oBounds.Bottom) / 2 - (oItemBounds.Top + oItemBounds.Bottom) / 2)
                    Case VerticalAlignmentEnum.Bottom : oItem.MoveBy(0, oBounds.Bottom - oItemBounds.Bottom)
                End Select
            Next
        End Sub

        Public Sub HorizontalSpace(Mode As SpaceEnum)
            pSpace(Mode, True)
        End Sub

        Public Sub VerticalSpace(Mode As SpaceEnum)
            pSpace(Mode, False)
        End Sub

        ' Keeps the first item (leftmost or topmost) and lines the others up after it with equal gaps.
        Private Sub pSpace(Mode As SpaceEnum, Horizontal As Boolean)
            ' With fewer than three members there is at most one gap, so there is nothing to make
            ' equal.
            If oItems.Count < 3 Then Exit Sub
            Dim fStart As Func(Of cItem, Single) = If(Horizontal, Function(oItem As cItem) oItem.GetBounds.Left, Function(oItem As cItem) oItem.GetBounds.Top)
            Dim fEnd As Func(Of cItem, Single) = If(Horizontal, Function(oItem As cItem) oItem.GetBounds.Right, Function(oItem As cItem) oItem.GetBounds.Bottom)
            ' OrderBy is stable, so members with the same start keep their order in the group.
            Dim oSorted As List(Of cItem) = oItems.OrderBy(fStart).ToList
            Dim oGaps As New List(Of Single)
            ' A gap is negative where neighbours overlap, so ToMinimum can pack items into each
            ' other.
            For i As Integer = 1 To oSorted.Count - 1
                oGaps.Add(fStart(oSorted(i)) - fEnd(oSorted(i - 1)))
            Next
            Dim sGap As Single = If(Mode = SpaceEnum.ToMinimum, oGaps.Min, oGaps.Max)
            ' Each delta reads the previous item's end after that item has already moved, so the
            ' shifts add up along the row. For example, spans 0–2, 5–6 and 7–10 have gaps 3 and 1.
            ' ToMinimum moves the second to 3–4 and the third to 5–8. ToMaximum leaves the second
            ' in place and moves the third to 9–12.
            For i As Integer = 1 To oSorted.Count - 1
                Dim sDelta As Single = fEnd(oSorted(i - 1)) + sGap - fStart(oSorted(i))
                If Horizontal Then oSorted(i).MoveBy(sDelta, 0) Else oSorted(i).MoveBy(0, sDelta)
            Next
        End Sub

#Region "What the item allows"
        Public Overrides ReadOnly Property CanBeBinded As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property CanBeLocked As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property CanBeHiddenInDesign As Boolean
            Get
                Return False
            End Get
        End Property
#End Region

        ''' <summary>
        ''' Yields the live member list, so calling AddRange while enumerating makes List(Of T)
        ''' throw InvalidOperationException.
        ''' </summary>
        Public Function GetEnumerator() As IEnumerator(Of cItem) Implements IEnumerable(Of cItem).GetEnumerator
            Return oItems.GetEnumerator
        End Function

        Private Function pGetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class
End Namespace
