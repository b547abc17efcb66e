Imports System.Xml
Imports cSurveyPC.cSurvey.Design
Imports cSurveyPC.cSurvey.Design.Items

Namespace cSurveyPC.cSurvey.Helper.Editor
    ''' <summary>
    ''' Editing tools of one design: the current layer, item and point, their edit state, combine,
    ''' undo, the items' clipboard and the filter of the items drawn.
    ''' </summary>
    Public Class cEditDesignTools
        Public Class cEditDesignToolsEventArgs
            Inherits EventArgs

            Private oCurrentItem As cItem
            Private bIsNewItem As Boolean
            Private oCurrentLayer As cLayer

            Public Sub New(CurrentItem As cItem, IsNewItem As Boolean, CurrentLayer As cLayer)
                oCurrentItem = CurrentItem
                bIsNewItem = IsNewItem
                oCurrentLayer = CurrentLayer
            End Sub

            Public ReadOnly Property CurrentItem As cItem
                Get
                    Return oCurrentItem
                End Get
            End Property

            Public ReadOnly Property IsNewItem As Boolean
                Get
                    Return bIsNewItem
                End Get
            End Property

            Public ReadOnly Property CurrentLayer As cLayer
                Get
                    Return oCurrentLayer
                End Get
            End Property
        End Class

        Public Class cFilterEventArgs
            Inherits EventArgs

            Private bRefresh As Boolean

            Public Sub New(Refresh As Boolean)
                bRefresh = Refresh
            End Sub

            Public ReadOnly Property Refresh As Boolean
                Get
                    Return bRefresh
                End Get
            End Property
        End Class

        Public Enum PasteSpecialEnum
            None = 0
        End Enum

        ' Items pass when they belong to the tools' current cave and branch; Reversed inverts it.
        Public Class cFilter
            Private oTools As cEditDesignTools

            Public Property Reversed As Boolean

            Friend Sub New(Tools As cEditDesignTools)
                oTools = Tools
            End Sub

            Public Function IsVisible(Item As cItem) As Boolean
                Return cLayer.IsInCave(Item, oTools.CurrentCave, oTools.CurrentBranch) Xor Reversed
            End Function
        End Class

        ' A point the user marked on the drawing, or none.
        Public Class cMarkedDesktopPoint
            Public Property Point As PointF?

            Public ReadOnly Property IsSet As Boolean
                Get
                    Return Point.HasValue
                End Get
            End Property
        End Class

        Public Event OnFilterApplied(Sender As Object, e As cFilterEventArgs)
        Public Event OnItemDelete(Sender As Object, e As cEditDesignToolsEventArgs)
        Public Event OnItemPointDelete(Sender As Object, e As cEditDesignToolsEventArgs)
        Public Event OnItemEdit(Sender As Object, e As cEditDesignToolsEventArgs)
        Public Event OnItemPointEdit(Sender As Object, e As cEditDesignToolsEventArgs)
        Public Event OnItemEnd(Sender As Object, e As cEditDesignToolsEventArgs)
        Public Event OnItemCombine(Sender As Object, e As cEditDesignToolsEventArgs)
        Public Event OnRefreshDesign(Sender As Object, e As cEditDesignToolsEventArgs)
        Public Event OnItemSelect(Sender As Object, e As cEditDesignToolsEventArgs)
        Public Event OnLayerSelect(Sender As Object, e As cEditDesignToolsEventArgs)
        Public Event OnItemPointEnd(Sender As Object, e As cEditDesignToolsEventArgs)

        ' The clipboard format of our items: a design's XML holding them, layer by layer.
        Private Shared ReadOnly sDataFormat As String = GetType(cItem).FullName

        Private oSurvey As cSurvey
        Private oDesign As cDesign
        Private oUndo As cUndo
        Private oFilter As cFilter
        Private oMarkedDesktopPoint As New cMarkedDesktopPoint

        Private oCurrentLayer As cLayer
        Private oCurrentItem As cItem
        Private oCurrentItemPoint As cPoint
        Private bIsInEdit As Boolean
        Private bIsInCombine As Boolean
        Private bIsNewItem As Boolean
        Private bIsNewPoint As Boolean
        Private bIsInPointEdit As Boolean

        Public Property CurrentCave As String = ""
        Public Property CurrentBranch As String = ""
        ' Draw the items the filter leaves out greyed instead of hiding them.
        Public Property FilterWhiteBoard As Boolean
        Public Property LastCenterPoint As PointF
        Public Property LastAngle As Single
        Public Property LastAnchor As AnchorRectangleTypeEnum

        Public Sub New(Survey As cSurvey, Design As cDesign)
            oSurvey = Survey
            oDesign = Design
            oCurrentLayer = Design.Layers(cLayers.LayerTypeEnum.Base)
            oFilter = New cFilter(Me)
            oUndo = New cUndo(AddressOf pGetDesignState, AddressOf pSetDesignState)
        End Sub

#Region "State"
        Public ReadOnly Property CurrentLayer As cLayer
            Get
                Return oCurrentLayer
            End Get
        End Property

        Public ReadOnly Property CurrentItem As cItem
            Get
                Return oCurrentItem
            End Get
        End Property

        Public ReadOnly Property CurrentItemPoint As cPoint
            Get
                Return oCurrentItemPoint
            End Get
        End Property

        Public ReadOnly Property CurrentMarkedDesktopPoint As cMarkedDesktopPoint
            Get
                Return oMarkedDesktopPoint
            End Get
        End Property

        Public ReadOnly Property IsInEdit As Boolean
            Get
                Return bIsInEdit
            End Get
        End Property

        Public ReadOnly Property IsInCombine As Boolean
            Get
                Return bIsInCombine
            End Get
        End Property

        Public ReadOnly Property IsNewItem As Boolean
            Get
                Return bIsNewItem
            End Get
        End Property

        Public ReadOnly Property IsNewPoint As Boolean
            Get
                Return bIsNewPoint
            End Get
        End Property

        Public ReadOnly Property IsInPointEdit As Boolean
            Get
                Return bIsInPointEdit
            End Get
        End Property

        Public ReadOnly Property Undo As cUndo
            Get
                Return oUndo
            End Get
        End Property

        Public ReadOnly Property Filter As cFilter
            Get
                Return oFilter
            End Get
        End Property

        Private Function pArgs(Item As cItem, Optional IsNewItem As Boolean = False) As cEditDesignToolsEventArgs
            Return New cEditDesignToolsEventArgs(Item, IsNewItem, oCurrentLayer)
        End Function
#End Region

#Region "Selection"
        Public Sub SelectLayer(Layer As cLayer)
            If Layer Is oCurrentLayer OrElse Layer Is Nothing Then Exit Sub
            oCurrentLayer = Layer
            RaiseEvent OnLayerSelect(Me, pArgs(oCurrentItem))
        End Sub

        ' In combine mode the item is combined into the combined one. Otherwise it becomes current;
        ' an item that is in no layer yet (nor a group) is a new item, in edit until EndItem.
        Public Sub SelectItem(Item As cItem)
            If bIsInCombine Then
                If Item Is Nothing OrElse Item Is oCurrentItem OrElse Not Item.CanBeCombined Then Exit Sub
                oCurrentItem.Layer.Items.Combine(oCurrentItem, Item)
                TakeUndoSnapshot()
                RaiseEvent OnItemCombine(Me, pArgs(oCurrentItem))
                Exit Sub
            End If
            If bIsInEdit AndAlso Item IsNot oCurrentItem Then EndItem(False)
            oCurrentItem = Item
            oCurrentItemPoint = Nothing
            bIsInPointEdit = False
            bIsNewPoint = False
            bIsNewItem = Item IsNot Nothing AndAlso Not TypeOf Item Is cItemItems AndAlso (Item.Layer Is Nothing OrElse Not Item.Layer.Items.Contains(Item))
            bIsInEdit = bIsNewItem
            If Item IsNot Nothing AndAlso Not bIsNewItem AndAlso Not TypeOf Item Is cItemItems Then SelectLayer(Item.Layer)
            RaiseEvent OnItemSelect(Me, pArgs(Item, bIsNewItem))
            If bIsNewItem Then RaiseEvent OnItemEdit(Me, pArgs(Item, True))
        End Sub

        ' Clears the current item and its edit state.
        Public Sub Reset()
            Dim bSelected As Boolean = oCurrentItem IsNot Nothing
            oCurrentItem = Nothing
            oCurrentItemPoint = Nothing
            bIsInEdit = False
            bIsInCombine = False
            bIsNewItem = False
            bIsNewPoint = False
            bIsInPointEdit = False
            If bSelected Then RaiseEvent OnItemSelect(Me, pArgs(Nothing))
        End Sub

        ' Ends the item's edit: a new item with points is added to the current layer (station and
        ' shot handles are never stored), an editable item left with no points leaves its layer.
        ' Unselect drops the selection afterwards.
        Public Sub EndItem(Unselect As Boolean)
            Dim oItem As cItem = oCurrentItem
            Dim bNew As Boolean = bIsNewItem
            If oItem IsNot Nothing Then
                If bNew AndAlso oItem.Points.Count > 0 AndAlso Not TypeOf oItem Is cItemTrigpoint AndAlso Not TypeOf oItem Is cItemSegment Then
                    oCurrentLayer.Items.Add(oItem)
                ElseIf Not bNew AndAlso oItem.Points.Count = 0 AndAlso oItem.HaveEditablePoints AndAlso oItem.Layer IsNot Nothing Then
                    oItem.Layer.Items.Remove(oItem)
                End If
            End If
            TakeUndoSnapshot()
            bIsInEdit = False
            bIsNewItem = False
            bIsInPointEdit = False
            bIsNewPoint = False
            oCurrentItemPoint = Nothing
            RaiseEvent OnItemEnd(Me, pArgs(oItem, bNew))
            If Unselect Then Reset()
        End Sub

        ' Ends the edit or the combine and keeps the item selected.
        Public Sub EndAndSelectItem()
            If bIsInCombine Then
                bIsInCombine = False
                RaiseEvent OnItemSelect(Me, pArgs(oCurrentItem))
            ElseIf bIsInEdit Then
                EndItem(False)
                RaiseEvent OnItemSelect(Me, pArgs(oCurrentItem))
            End If
        End Sub

        ' The items selected next are combined into Item, until EndAndSelectItem.
        Public Sub CombineItem(Item As cItem)
            If Item Is Nothing OrElse Not Item.CanBeCombined OrElse Item.Layer Is Nothing Then Exit Sub
            If bIsInEdit Then EndItem(False)
            If Item IsNot oCurrentItem Then SelectItem(Item)
            bIsInCombine = True
        End Sub

        ' Starts editing a point of the current item; a point not in the item is a new one.
        Public Sub EditItemPoint(Point As cPoint)
            oCurrentItemPoint = Point
            bIsNewPoint = Point IsNot Nothing AndAlso Not oCurrentItem.Points.Contains(Point)
            bIsInPointEdit = Point IsNot Nothing
            RaiseEvent OnItemPointEdit(Me, pArgs(oCurrentItem, bIsNewItem))
        End Sub

        ' Ends the point's edit: a new point is appended to the item.
        Public Sub EndItemPoint()
            If Not bIsInPointEdit Then Exit Sub
            If bIsNewPoint Then oCurrentItem.Points.Add(oCurrentItemPoint)
            bIsNewPoint = False
            bIsInPointEdit = False
            TakeUndoSnapshot()
            RaiseEvent OnItemPointEnd(Me, pArgs(oCurrentItem, bIsNewItem))
        End Sub
#End Region

#Region "Deleting"
        ' Removes the current item (a group's members) from its layer and deselects it.
        Public Sub DeleteItem()
            Dim oItem As cItem = oCurrentItem
            If oItem Is Nothing OrElse Not oItem.CanBeDeleted Then Exit Sub
            Dim oItems As List(Of cItem) = If(TypeOf oItem Is cItemItems, DirectCast(oItem, cItemItems).ToList, New List(Of cItem) From {oItem})
            For Each oMember As cItem In oItems
                If oMember.Layer IsNot Nothing Then oMember.Layer.Items.Remove(oMember)
            Next
            Reset()
            TakeUndoSnapshot()
            For Each oMember As cItem In oItems
                RaiseEvent OnItemDelete(Me, pArgs(oMember))
            Next
        End Sub

        Public Sub DeleteItemPoint()
            Dim oPoint As cPoint = oCurrentItemPoint
            If oPoint Is Nothing Then Exit Sub
            oCurrentItem.Points.Remove(oPoint)
            oCurrentItemPoint = Nothing
            bIsInPointEdit = False
            bIsNewPoint = False
            TakeUndoSnapshot()
            RaiseEvent OnItemPointDelete(Me, pArgs(oCurrentItem, bIsNewItem))
        End Sub
#End Region

#Region "Clipboard"
        ' Only items kept in a layer are copied (not the station and shot handles).
        Public Sub CopyItem()
            If oCurrentItem Is Nothing Then Exit Sub
            Dim oItems As IEnumerable(Of cItem) = If(TypeOf oCurrentItem Is cItemItems, DirectCast(oCurrentItem, cItemItems), {oCurrentItem})
            oItems = oItems.Where(Function(oItem) oItem.Layer IsNot Nothing AndAlso oItem.Layer.Items.Contains(oItem)).ToList
            If Not oItems.Any Then Exit Sub
            Dim oXml As New XmlDocument
            Dim oRoot As XmlElement = oXml.AppendChild(oXml.CreateElement("design"))
            For Each oItem As cItem In oItems
                Dim oLayerElement As XmlElement = oRoot.AppendChild(oXml.CreateElement("layer"))
                oLayerElement.SetAttribute("type", CInt(oItem.Layer.Type).ToString)
                oItem.SaveTo(oLayerElement.AppendChild(oXml.CreateElement("item")))
            Next
            Dim oData As New DataObject
            oData.SetData(sDataFormat, oXml.OuterXml)
            Clipboard.SetDataObject(oData, True)
        End Sub

        Public Sub CutItem()
            CopyItem()
            DeleteItem()
        End Sub

        ' Adds the items on the clipboard to their layers, with their top-left corner at Location;
        ' each is announced as a new item ended, then they are selected.
        Public Sub PasteItem(Format As String, Location As PointF, Mode As PasteSpecialEnum)
            If Format = "" Then Format = sDataFormat
            Dim sXml As String = TryCast(Clipboard.GetData(Format), String)
            If String.IsNullOrEmpty(sXml) Then Exit Sub
            Dim oXml As New XmlDocument
            oXml.LoadXml(sXml)
            Dim oItems As New List(Of cItem)
            For Each oLayerElement As XmlElement In oXml.DocumentElement.SelectNodes("layer")
                Dim oLayer As cLayer = oDesign.Layers(CType(CInt(oLayerElement.GetAttribute("type")), cLayers.LayerTypeEnum))
                For Each oElement As XmlElement In oLayerElement.SelectNodes("item")
                    Dim oItem As cItem = cLayer.CreateItem(oSurvey, oDesign, oLayer, oElement)
                    oItem.LoadFrom(oElement)
                    oLayer.Items.Add(oItem)
                    oItems.Add(oItem)
                Next
            Next
            If oItems.Count = 0 Then Exit Sub
            Dim oSelection As cItem = oItems(0)
            If oItems.Count > 1 Then
                oSelection = New cItemItems(oSurvey, oDesign, oCurrentLayer)
                DirectCast(oSelection, cItemItems).AddRange(oItems)
            End If
            Dim oBounds As RectangleF = oSelection.GetBounds
            oSelection.MoveBy(Location.X - oBounds.Left, Location.Y - oBounds.Top)
            TakeUndoSnapshot()
            For Each oItem As cItem In oItems
                RaiseEvent OnItemEnd(Me, pArgs(oItem, True))
            Next
            SelectItem(oSelection)
        End Sub
#End Region

#Region "Filter"
        ' The filter changed: the callers refresh what depends on it (and the drawing when Refresh).
        Public Sub FilterApply(Refresh As Boolean)
            RaiseEvent OnFilterApplied(Me, New cFilterEventArgs(Refresh))
        End Sub
#End Region

#Region "Undo"
        ' Raised after each snapshot, so the undo commands can follow.
        Public Event OnUndoChange(Sender As Object, e As EventArgs)

        Public Sub TakeUndoSnapshot()
            oUndo.TakeSnapshot()
            RaiseEvent OnUndoChange(Me, EventArgs.Empty)
        End Sub

        ' The design's layers and items as the survey file writes them.
        Private Function pGetDesignState() As String
            Dim oXml As New XmlDocument
            oDesign.SaveTo(oXml.AppendChild(oXml.CreateElement("design")), False)
            Return oXml.OuterXml
        End Function

        ' The items come back as new objects, so the selection is dropped.
        Private Sub pSetDesignState(State As String)
            Dim oXml As New XmlDocument
            oXml.LoadXml(State)
            oDesign.LoadFrom(oXml.DocumentElement)
            Reset()
            RaiseEvent OnRefreshDesign(Me, pArgs(Nothing))
        End Sub
#End Region
    End Class
End Namespace
