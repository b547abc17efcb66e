Imports cSurveyPC.cSurvey.Design.Items

Namespace cSurveyPC.cSurvey.Design.Layers
    ''' <summary>
    ''' The layer of the cave's border lines.
    ''' </summary>
    Public Class cLayerBorders
        Inherits cLayer

        Friend Sub New(Survey As cSurvey, Design As cDesign)
            MyBase.New(Survey, Design, cLayers.LayerTypeEnum.Borders)
        End Sub

        ' A new, empty border line of the cave and branch, drawn with the cave pen, on top of the layer.
        Public Function CreateBorder(Cave As String, Branch As String) As cItemFreeHandLine
            Dim oItem As New cItemFreeHandLine(oSurvey, oDesign, Me, cIItem.cItemCategoryEnum.Border)
            oItem.Cave = If(Cave, "")
            oItem.Branch = If(Branch, "")
            oItem.Pen.Type = cPen.PenTypeEnum.CavePen
            Items.Add(oItem)
            Return oItem
        End Function
    End Class
End Namespace
