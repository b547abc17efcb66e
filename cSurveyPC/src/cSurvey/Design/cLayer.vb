Imports cSurveyPC.cSurvey.Design.Items

Namespace cSurveyPC.cSurvey.Design
    ''' <summary>
    ''' A layer of a design and its items in z-order (first is bottom).
    ''' </summary>
    Public Class cLayer
        ' The same values as cLayers.LayerTypeEnum, reachable through this class.
        Public Enum LayerTypeEnum
            Base = 0
            Borders = 1
            Signs = 2
            Auxiliary = 3
            RocksAndConcretion = 4
            Soil = 5
            CeilingMorphologies = 6
            WaterAndFloorMorphologies = 7
        End Enum

        Protected oSurvey As cSurvey
        Protected oDesign As cDesign
        ''' <summary>
        ''' Stored with cLayers' enum type, which the indexer of cLayers is keyed by.
        ''' </summary>
        Private iType As cLayers.LayerTypeEnum
        Private oItems As cLayerItems

        Friend Sub New(Survey As cSurvey, Design As cDesign, Type As cLayers.LayerTypeEnum)
            oSurvey = Survey
            oDesign = Design
            iType = Type
            ' The item list belongs to this layer; its Insert points every added item's Layer back
            ' here.
            oItems = New cLayerItems(Me)
        End Sub

        Public ReadOnly Property Type As cLayers.LayerTypeEnum
            Get
                Return iType
            End Get
        End Property

        Public ReadOnly Property Design As cDesign
            Get
                Return oDesign
            End Get
        End Property

        Public ReadOnly Property Items As cLayerItems
            Get
                Return oItems
            End Get
        End Property

        ' True when the item belongs to the cave and branch ("" is any cave; a branch covers its sub-branches).
        Friend Shared Function IsInCave(Item As cItem, Cave As String, Branch As String) As Boolean
            ' An empty cave filter or an item without a cave always matches, and comparisons
            ' ignore case. For example, with Cave "A" and Branch "B", branch "b" and "B\C" match,
            ' while "BC" does not, because the backslash is required.
            If String.IsNullOrEmpty(Cave) OrElse Item.Cave = "" Then Return True
            If Not String.Equals(Item.Cave, Cave, StringComparison.OrdinalIgnoreCase) Then Return False
            Return String.IsNullOrEmpty(Branch) OrElse String.Equals(Item.Branch, Branch, StringComparison.OrdinalIgnoreCase) OrElse Item.Branch.StartsWith(Branch & "\", StringComparison.OrdinalIgnoreCase)
        End Function

        ' The items shown in the design for the cave and branch.
        Public Function GetAllVisibleItems(Options As cOptions, Cave As String, Branch As String) As List(Of cItem)
            ' Where keeps the list order, so the result is still in z-order, bottom first.
            Return oItems.Where(Function(oItem) Not oItem.HiddenInDesign AndAlso IsInCave(oItem, Cave, Branch)).ToList
        End Function

        ' A new item of the class that Element's "type" names (as cItem.SaveTo writes it).
        Friend Shared Function CreateItem(Survey As cSurvey, Design As cDesign, Layer As cLayer, Element As Xml.XmlElement) As cItem
            ' Any type besides the four listed, including a missing attribute read as None,
            ' becomes a free-hand line.
            Select Case CType(modDesignXml.GetInt(Element, "type", cIItem.cItemTypeEnum.None), cIItem.cItemTypeEnum)
                Case cIItem.cItemTypeEnum.Sign : Return New cItemSign(Survey, Design, Layer)
                Case cIItem.cItemTypeEnum.Text : Return New cItemText(Survey, Design, Layer)
                Case cIItem.cItemTypeEnum.Image : Return New cItemImage(Survey, Design, Layer)
                Case cIItem.cItemTypeEnum.CrossSectionMarker : Return New cItemMarker(Survey, Design, Layer)
                Case Else : Return New cItemFreeHandLine(Survey, Design, Layer)
            End Select
        End Function

        ''' <summary>
        ''' Items are written bottom first, so LoadFrom's appends restore the same z-order.
        ''' </summary>
        Friend Sub SaveTo(Element As Xml.XmlElement)
            modDesignXml.SetAttr(Element, "type", CInt(iType))
            For Each oItem As cItem In oItems
                oItem.SaveTo(modDesignXml.AddChild(Element, "item"))
            Next
        End Sub

        Friend Sub LoadFrom(Element As Xml.XmlElement)
            ' Loading replaces the items. The saved layer "type" is not read back, since the layer
            ' already has its type.
            oItems.Clear()
            ' SelectNodes("item") takes only direct child elements named item.
            For Each oElement As Xml.XmlElement In Element.SelectNodes("item")
                Dim oItem As cItem = CreateItem(oSurvey, oDesign, Me, oElement)
                oItem.LoadFrom(oElement)
                ' Add sets the item's Layer to this layer and clears Deleted.
                oItems.Add(oItem)
            Next
        End Sub
    End Class
End Namespace
