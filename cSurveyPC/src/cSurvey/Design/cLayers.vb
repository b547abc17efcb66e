Namespace cSurveyPC.cSurvey.Design
    ''' <summary>
    ''' The layers of a design, painted in the order of their type.
    ''' </summary>
    Public Class cLayers
        Implements IEnumerable(Of cLayer)

        ' The layers that may hold areas come after Auxiliary. The same values as cLayer.LayerTypeEnum.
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

        ''' <summary>
        ''' Sorted by key, so enumeration yields the layers from Base (0) up to
        ''' WaterAndFloorMorphologies (7).
        ''' </summary>
        Private oLayers As New SortedDictionary(Of LayerTypeEnum, cLayer)

        Friend Sub New(Survey As cSurvey, Design As cDesign)
            ' One layer is created up front for each enum value, so the indexer finds every
            ' defined type; Borders alone gets its own class.
            For Each iType As LayerTypeEnum In [Enum].GetValues(GetType(LayerTypeEnum))
                If iType = LayerTypeEnum.Borders Then
                    oLayers.Add(iType, New Layers.cLayerBorders(Survey, Design))
                Else
                    oLayers.Add(iType, New cLayer(Survey, Design, iType))
                End If
            Next
        End Sub

        Default Public ReadOnly Property Item(Type As LayerTypeEnum) As cLayer
            Get
                ' A value outside the enum throws KeyNotFoundException.
                Return oLayers(Type)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator(Of cLayer) Implements IEnumerable(Of cLayer).GetEnumerator
            Return oLayers.Values.GetEnumerator
        End Function

        Private Function pGetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class
End Namespace
