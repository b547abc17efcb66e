Namespace cSurveyPC.cSurvey.Design
    ''' <summary>
    ''' A drawing of the survey: plan, profile or 3D model.
    ''' </summary>
    Public Class cDesign
        Implements cIDesign

        ' The same values as cIDesign.cDesignTypeEnum, reachable through the class name.
        Public Enum DesignTypeEnum
            Plan = 0
            Profile = 1
            ThreeDModel = 2
        End Enum

        Private oSurvey As cSurvey
        Private iType As cIDesign.cDesignTypeEnum
        Private oLayers As cLayers
        Private oPlot As cPlot

        Public Sub New(Survey As cSurvey, Type As cIDesign.cDesignTypeEnum)
            oSurvey = Survey
            iType = Type
            oLayers = New cLayers(Survey, Me)
            oPlot = New cPlot(Survey, Me)
        End Sub

        Public ReadOnly Property Type As cIDesign.cDesignTypeEnum
            Get
                Return iType
            End Get
        End Property

        Public ReadOnly Property Layers As cLayers
            Get
                Return oLayers
            End Get
        End Property

        Public ReadOnly Property Plot As cPlot
            Get
                Return oPlot
            End Get
        End Property

        ' Every item, layer by layer in z-order.
        Public Function GetAllItems() As List(Of cItem)
            Return oLayers.SelectMany(Function(oLayer) oLayer.Items).ToList
        End Function

        ' The extent of the items and, when painted, of the shots.
        Public Function GetBounds(Options As cOptions) As RectangleF
            Dim oRects As New List(Of RectangleF)
            For Each oItem As cItem In GetAllItems()
                If oItem.Points.Count > 0 Then oRects.Add(oItem.GetBounds)
            Next
            If Options.DrawSegments Then
                Dim oPlotBounds As RectangleF = oPlot.GetBounds(Options)
                If Not oPlotBounds.IsEmpty OrElse oPlotBounds.Location <> PointF.Empty Then oRects.Add(oPlotBounds)
            End If
            If oRects.Count = 0 Then Return RectangleF.Empty
            Return oRects.Aggregate(Function(a, b) RectangleF.Union(a, b))
        End Function

        ' Paints the design in its coordinates (the caller sets Graphics' transform): the shots and
        ' stations, then each layer's items in z-order, then the selection. Items of other caves
        ' than Cave/Branch follow the options' UnselectedLevelDrawingMode. Items that Filter
        ' rejects are hidden or, on a WhiteBoard, drawn greyed.
        Public Sub Paint(Graphics As Graphics, Options As cOptions, Optional Cave As String = "", Optional Branch As String = "", Optional SelectedItem As cItem = Nothing, Optional SelectedPoint As cPoint = Nothing, Optional Filter As Func(Of cItem, Boolean) = Nothing, Optional WhiteBoard As Boolean = False)
            If Options.DrawSegments Then oPlot.Paint(Graphics, Options)
            Dim oOptionsDesign As cOptionsDesign = TryCast(Options, cOptionsDesign)
            For Each oLayer As cLayer In oLayers
                For Each oItem As cItem In oLayer.Items
                    If oItem.HiddenInDesign Then Continue For
                    If Filter IsNot Nothing AndAlso Not Filter(oItem) Then
                        If WhiteBoard Then oItem.Paint(Graphics, Options, Color.LightGray)
                        Continue For
                    End If
                    If cLayer.IsInCave(oItem, Cave, Branch) OrElse oOptionsDesign Is Nothing Then
                        oItem.Paint(Graphics, Options, Nothing)
                    Else
                        Select Case oOptionsDesign.UnselectedLevelDrawingMode
                            Case cOptionsDesign.UnselectedLevelDrawingModeEnum.Wireframe
                                oItem.Paint(Graphics, Options, oOptionsDesign.WireframeColor)
                            Case cOptionsDesign.UnselectedLevelDrawingModeEnum.OnlyCaveBorders
                                If oLayer.Type = cLayers.LayerTypeEnum.Borders Then oItem.Paint(Graphics, Options, Nothing)
                        End Select
                    End If
                Next
            Next
            If SelectedItem IsNot Nothing Then SelectedItem.PaintSelection(Graphics, Options, SelectedPoint)
        End Sub

        ' True when an item of this design is bound to the shot.
        Friend Function IsBinded(Segment As cSegment) As Boolean
            Return GetAllItems.Any(Function(oItem) oItem.BindedSegments.Contains(Segment))
        End Function

        ' True when an item of this design holds the shot with a locked binding.
        Friend Function IsLocked(Segment As cSegment) As Boolean
            Return GetAllItems.Any(Function(oItem) oItem.SegmentsLocked AndAlso oItem.BindedSegments.Contains(Segment))
        End Function

        ' Writes the design (its layers and items; for a template only its layers) into Element.
        Friend Sub SaveTo(Element As Xml.XmlElement, Template As Boolean)
            modDesignXml.SetAttr(Element, "type", CInt(iType))
            For Each oLayer As cLayer In oLayers
                Dim oLayerElement As Xml.XmlElement = modDesignXml.AddChild(Element, "layer")
                If Template Then modDesignXml.SetAttr(oLayerElement, "type", CInt(oLayer.Type)) Else oLayer.SaveTo(oLayerElement)
            Next
        End Sub

        ' Reads back what SaveTo wrote.
        Friend Sub LoadFrom(Element As Xml.XmlElement)
            For Each oLayerElement As Xml.XmlElement In Element.SelectNodes("layer")
                oLayers(CType(modDesignXml.GetInt(oLayerElement, "type", cLayers.LayerTypeEnum.Base), cLayers.LayerTypeEnum)).LoadFrom(oLayerElement)
            Next
            oPlot.Redraw(Nothing)
        End Sub
    End Class
End Namespace
