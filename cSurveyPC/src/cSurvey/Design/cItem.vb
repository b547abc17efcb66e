Namespace cSurveyPC.cSurvey.Design
    ''' <summary>
    ''' Base of the design items: points grouped in sequences, a pen and a brush, the shots the item
    ''' is bound to, and the transforms, which all work on the points.
    ''' </summary>
    Public MustInherit Class cItem
        Public Enum PaintOptionsEnum
            None = 0
        End Enum

        Public Enum SelectionModeEnum
            None = 0
            Selected = 1
        End Enum

        ''' <summary>
        ''' Protected so derived items reach the survey; Rebind walks its Segments, LoadFrom
        ''' resolves saved bindings against them, and new point pens are created with it.
        ''' </summary>
        Protected oSurvey As cSurvey
        ''' <summary>
        ''' Its Type chooses which projection of each shot Rebind measures against.
        ''' </summary>
        Protected oDesign As cDesign
        ''' <summary>
        ''' Set by cLayerItems.Insert, so it follows the item when it moves between layers; Clone
        ''' passes it to the copy.
        ''' </summary>
        Private oLayer As cLayer
        ''' <summary>
        ''' Fixed at construction: LoadFrom never reads "type" back, because cLayer.CreateItem has
        ''' already picked the class from it.
        ''' </summary>
        Private iType As Items.cIItem.cItemTypeEnum
        ''' <summary>
        ''' Unlike the type, LoadFrom overwrites this from the saved "category".
        ''' </summary>
        Private iCategory As Items.cIItem.cItemCategoryEnum
        Private oPoints As cPoints
        Private oPen As cPen
        Private oBrush As cBrush
        ''' <summary>
        ''' Distinct shots in the order their first point found them; Rebind and LoadFrom refill it.
        ''' </summary>
        Private oBindedSegments As New List(Of cSegment)
        ''' <summary>
        ''' Set by cLayerItems.Remove and cleared by cLayerItems.Insert.
        ''' </summary>
        Private bDeleted As Boolean

        Public Property Name As String = ""
        Public Property Locked As Boolean
        Public Property HiddenInDesign As Boolean
        ''' <summary>
        ''' Read by cLayer.IsInCave; an empty Cave matches every cave filter.
        ''' </summary>
        Public Property Cave As String = ""
        Public Property Branch As String = ""
        ' Keep the bound shots when the item is rebound.
        Public Property SegmentsLocked As Boolean

        ''' <summary>
        ''' Every item starts with a pen of type Pen and a brush of type None; LoadFrom later
        ''' replaces both from the saved element.
        ''' </summary>
        Protected Sub New(Survey As cSurvey, Design As cDesign, Layer As cLayer, Type As Items.cIItem.cItemTypeEnum, Category As Items.cIItem.cItemCategoryEnum)
            oSurvey = Survey
            oDesign = Design
            oLayer = Layer
            iType = Type
            iCategory = Category
            ' The points collection is given this item as its owner.
            oPoints = New cPoints(Me)
            oPen = New cPen(Survey)
            ' Assigning Type, unlike SetType, applies the generic preset through cGenericPens, so
            ' the pen's look comes from it.
            oPen.Type = cPen.PenTypeEnum.Pen
            oBrush = New cBrush(Survey)
            oBrush.Type = cBrush.BrushTypeEnum.None
        End Sub

        Public ReadOnly Property Type As Items.cIItem.cItemTypeEnum
            Get
                Return iType
            End Get
        End Property

        Public ReadOnly Property Category As Items.cIItem.cItemCategoryEnum
            Get
                Return iCategory
            End Get
        End Property

        Friend ReadOnly Property Survey As cSurvey
            Get
                Return oSurvey
            End Get
        End Property

        Public ReadOnly Property Design As cDesign
            Get
                Return oDesign
            End Get
        End Property

        Public Property Layer As cLayer
            Get
                Return oLayer
            End Get
            Friend Set(value As cLayer)
                oLayer = value
            End Set
        End Property

        Public ReadOnly Property Points As cPoints
            Get
                Return oPoints
            End Get
        End Property

        Public ReadOnly Property Pen As cPen
            Get
                Return oPen
            End Get
        End Property

        Public ReadOnly Property Brush As cBrush
            Get
                Return oBrush
            End Get
        End Property

        ' Removed from its layer.
        Public Property Deleted As Boolean
            Get
                Return bDeleted
            End Get
            Friend Set(value As Boolean)
                bDeleted = value
            End Set
        End Property

#Region "What the item allows"
        ''' <summary>
        ''' Capability flags with base defaults for derived items to override; CanBeDivided and
        ''' CanBeCombined build on HaveEditablePoints, Rebind checks CanBeBinded, and
        ''' cLayerItems.Divide and Combine check the first two.
        ''' </summary>
        Public Overridable ReadOnly Property HaveImage As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overridable ReadOnly Property HaveEditablePoints As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overridable ReadOnly Property HaveSketch As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overridable ReadOnly Property HaveLineType As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overridable ReadOnly Property CanBeDivided As Boolean
            Get
                ' Needs at least two sequences. For example, points whose begin flags split them
                ' into 2 sequences give True, while a single sequence gives False and
                ' cLayerItems.Divide exits.
                Return HaveEditablePoints AndAlso oPoints.GetSequences.Count > 1
            End Get
        End Property

        Public Overridable ReadOnly Property CanBeCombined As Boolean
            Get
                ' Even a one-sequence item can be combined; cLayerItems.Combine also checks the
                ' other item and refuses an item combined with itself.
                Return HaveEditablePoints
            End Get
        End Property

        Public Overridable ReadOnly Property CanBeResized As Boolean
            Get
                Return True
            End Get
        End Property

        Public Overridable ReadOnly Property CanBeRotated As Boolean
            Get
                Return True
            End Get
        End Property

        Public Overridable ReadOnly Property CanBeBinded As Boolean
            Get
                Return True
            End Get
        End Property

        Public Overridable ReadOnly Property CanBeMoved As Boolean
            Get
                Return True
            End Get
        End Property

        Public Overridable ReadOnly Property CanBeLocked As Boolean
            Get
                Return True
            End Get
        End Property

        Public Overridable ReadOnly Property CanBeHiddenInDesign As Boolean
            Get
                Return True
            End Get
        End Property

        Public Overridable ReadOnly Property CanBeSendedToOtherDesign As Boolean
            Get
                Return True
            End Get
        End Property

        Public Overridable ReadOnly Property CanBeReduced As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overridable ReadOnly Property CanBeDeleted As Boolean
            Get
                Return True
            End Get
        End Property
#End Region

#Region "Geometry"
        ''' <summary>
        ''' Size, Location, Center, ResizeBy, MoveTo and PaintSelection all read the bounds through
        ''' this overridable call, so an override changes all of them.
        ''' </summary>
        Public Overridable Function GetBounds() As RectangleF
            Return oPoints.GetBounds
        End Function

        ''' <summary>
        ''' Recomputed from the bounds on every read, as Location is.
        ''' </summary>
        Public ReadOnly Property Size As SizeF
            Get
                Return GetBounds.Size
            End Get
        End Property

        Public ReadOnly Property Location As PointF
            Get
                Return GetBounds.Location
            End Get
        End Property

        Public ReadOnly Property Center As PointF
            Get
                Dim oBounds As RectangleF = GetBounds()
                ' For example, bounds at (2, 4) sized 10 x 6 give a centre of (7, 7).
                Return New PointF(oBounds.Left + oBounds.Width / 2, oBounds.Top + oBounds.Height / 2)
            End Get
        End Property

        ' Applies a transform to the item's geometry; every transform below ends here.
        Friend Overridable Sub Transform(Matrix As Drawing2D.Matrix)
            oPoints.Transform(Matrix)
        End Sub

        Public Sub MoveBy(DX As Single, DY As Single)
            ' Using disposes the GDI+ matrix once Transform returns.
            Using oMatrix As New Drawing2D.Matrix
                oMatrix.Translate(DX, DY)
                Transform(oMatrix)
            End Using
        End Sub

        Public Sub MoveTo(X As Single, Y As Single)
            ' Moves the bounds' top-left corner to (X, Y). For example, Location (3, 5) and target
            ' (10, 10) give MoveBy(7, 5).
            Dim oLocation As PointF = Location
            MoveBy(X - oLocation.X, Y - oLocation.Y)
        End Sub

        ' Scales the item: a positive factor keeps its left (or top) side, a negative one mirrors
        ' it in place about its centre.
        Public Sub ResizeBy(FactorX As Single, FactorY As Single)
            Dim oBounds As RectangleF = GetBounds()
            ' For example, with Left 2 and width 4, a factor of -1 pivots on x = 4, so x = 2 maps
            ' to 6 and x = 6 maps to 2, leaving the bounds where they were.
            Dim sX As Single = If(FactorX < 0, oBounds.Left + oBounds.Width / 2, oBounds.Left)
            Dim sY As Single = If(FactorY < 0, oBounds.Top + oBounds.Height / 2, oBounds.Top)
            Using oMatrix As New Drawing2D.Matrix
                ' The default Prepend order makes the matrix send p to (p - s) * factor + s. For
                ' example, with s = 2 and a factor of 0.5, x = 6 maps to 4 and x = 2 stays put.
                oMatrix.Translate(sX, sY)
                oMatrix.Scale(FactorX, FactorY)
                oMatrix.Translate(-sX, -sY)
                Transform(oMatrix)
            End Using
        End Sub

        ' Scales the item to the given size, keeping its location; a side of size 0 is kept.
        Public Sub ResizeTo(Width As Single, Height As Single)
            Dim oSize As SizeF = Size
            ' For example, a 4 x 0 item resized to 8 x 3 gets factors 2 and 1. The zero height
            ' stays, since any factor would leave it 0. A negative target size gives a negative
            ' factor, so ResizeBy mirrors about the centre.
            ResizeBy(If(oSize.Width = 0, 1, Width / oSize.Width), If(oSize.Height = 0, 1, Height / oSize.Height))
        End Sub

        ' Degrees clockwise on the drawing (Y down).
        Public Sub Rotate(Degrees As Single)
            RotateAt(Center, Degrees)
        End Sub

        Public Sub RotateAt(Center As PointF, Degrees As Single)
            Using oMatrix As New Drawing2D.Matrix
                ' Matrix.RotateAt turns about the given pivot, which therefore stays fixed; Rotate
                ' passes the bounds' centre.
                oMatrix.RotateAt(Degrees, Center)
                Transform(oMatrix)
            End Using
        End Sub
#End Region

#Region "Binding to shots"
        ''' <summary>
        ''' Returns the live list, not a copy, so a caller's changes go straight into the binding
        ''' that SaveTo writes.
        ''' </summary>
        Public ReadOnly Property BindedSegments As List(Of cSegment)
            Get
                Return oBindedSegments
            End Get
        End Property

        ' Binds the item to the shots nearest to its points; a locked binding is kept.
        Public Sub Rebind()
            ' A locked binding, or an item that cannot be bound, is left exactly as it is: not
            ' even cleared.
            If SegmentsLocked OrElse Not CanBeBinded Then Exit Sub
            oBindedSegments.Clear()
            ' Each point picks its single nearest valid shot in this design's projection. A shot
            ' is added only once, however many points choose it, so the list holds at most one
            ' entry per point.
            For Each oPoint As cPoint In oPoints
                Dim oNearest As cSegment = Nothing
                Dim dNearest As Double = Double.MaxValue
                For Each oSegment As cSegment In oSurvey.Segments
                    If oSegment.IsValid Then
                        Dim dDistance As Double = pDistanceToShot(oPoint.Point, oSegment.GetFromPoint(oDesign.Type), oSegment.GetToPoint(oDesign.Type))
                        ' Strict less-than: on a tie, the shot that comes earlier in
                        ' oSurvey.Segments wins.
                        If dDistance < dNearest Then dNearest = dDistance : oNearest = oSegment
                    End If
                Next
                ' With no valid shots, oNearest stays Nothing and the point adds nothing; an item
                ' with no points ends with an empty binding.
                If oNearest IsNot Nothing AndAlso Not oBindedSegments.Contains(oNearest) Then oBindedSegments.Add(oNearest)
            Next
        End Sub

        ''' <summary>
        ''' Distance from P to segment A-B. t is P's projection onto AB as a fraction of its length,
        ''' clamped to [0, 1] so a point beyond an end measures to that end. For example, A = (0,
        ''' 0), B = (10, 0) and P = (15, 3) give t = 1.5, clamped to 1, and a distance of sqrt(25 +
        ''' 9), about 5.83.
        ''' </summary>
        Private Shared Function pDistanceToShot(P As PointF, A As PointF, B As PointF) As Double
            Dim dx As Double = B.X - A.X, dy As Double = B.Y - A.Y
            Dim dLength As Double = dx * dx + dy * dy
            ' A zero-length shot sets t to 0, which avoids dividing by zero and measures to A.
            Dim t As Double = If(dLength = 0, 0, Math.Max(0, Math.Min(1, ((P.X - A.X) * dx + (P.Y - A.Y) * dy) / dLength)))
            Return Math.Sqrt((A.X + t * dx - P.X) ^ 2 + (A.Y + t * dy - P.Y) ^ 2)
        End Function
#End Region

#Region "Painting"
        ' Drops what the item keeps from the survey, so the next paint recomputes it.
        Public Overridable Sub Invalidate(Options As cOptions)
        End Sub

        ' The line type its sequences are drawn with.
        Friend Overridable ReadOnly Property PaintLineType As Items.cIItemLine.LineTypeEnum
            Get
                ' The base draws straight segments between points; derived items override this for
                ' other line types, and both the fill path and the stroke use it.
                Return Items.cIItemLine.LineTypeEnum.Lines
            End Get
        End Property

        ' Paints each sequence with its own pen (or the item's), filling closed ones with the brush.
        Friend Overridable Sub Paint(Graphics As Graphics, Options As cOptions, Wireframe As Color?)
            ' Within each sequence the fill comes first and the stroke after it, so the line sits
            ' on top of its own area.
            For Each oSequence As cSequence In oPoints.GetSequences
                Dim oArray As PointF() = oSequence.ToPoints
                ' When a Wireframe colour is given, no sequence is filled and only outlines show.
                If oSequence.IsClosed AndAlso Wireframe Is Nothing Then
                    Using oPath As Drawing2D.GraphicsPath = cPen.GetPath(oArray, PaintLineType, True)
                        oBrush.Paint(Graphics, oPath)
                    End Using
                End If
                ' The Areas style shows fills without strokes, while Design and Combined stroke as
                ' well; wireframe always strokes because it has no fills.
                If Options.DesignStyle <> cOptions.DesignStyleEnum.Areas OrElse Wireframe IsNot Nothing Then
                    ' A pen on the sequence's first point, such as the one cLayerItems.Combine
                    ' gives to merged lines, replaces the item's pen for that whole sequence.
                    Dim oSequencePen As cPen = If(oSequence.First.Pen, oPen)
                    ' In wireframe the given colour and a fixed width of 0.02 override the pen's
                    ' own; since OverrideWidth is positive, cPen.Paint then draws no decorations.
                    oSequencePen.Paint(Graphics, oArray, PaintLineType, oSequence.IsClosed, Wireframe, If(Wireframe Is Nothing, 0, 0.02F))
                End If
            Next
        End Sub

        ' Marks the item as selected: its bounds and its points, the current point filled.
        Friend Sub PaintSelection(Graphics As Graphics, Options As cOptions, CurrentPoint As cPoint)
            ' Design units per screen pixel: the square root of |scaleX * scaleY| from the
            ' transform gives pixels per unit, and its inverse keeps markers the same size on
            ' screen at any zoom. The 0.0001 floor prevents division by zero. For example, 50
            ' pixels per unit gives 0.02.
            Dim sPixel As Single = 1 / Math.Max(0.0001F, CSng(Math.Sqrt(Math.Abs(Graphics.Transform.Elements(0) * Graphics.Transform.Elements(3)))))
            ' Inside this block these GDI+ objects shadow the item's oPen and oBrush fields.
            Using oPen As New Pen(Options.SelectionColor, sPixel), oBrush As New SolidBrush(Options.SelectionColor)
                oPen.DashStyle = Drawing2D.DashStyle.Dash
                Dim oBounds As RectangleF = GetBounds()
                Graphics.DrawRectangle(oPen, oBounds.Left, oBounds.Top, oBounds.Width, oBounds.Height)
                oPen.DashStyle = Drawing2D.DashStyle.Solid
                For Each oPoint As cPoint In oPoints
                    If oPoint Is CurrentPoint Then
                        ' The current point gets a filled 8-pixel square centred on it; every
                        ' other point gets an outlined 6-pixel one.
                        Graphics.FillRectangle(oBrush, oPoint.X - 4 * sPixel, oPoint.Y - 4 * sPixel, 8 * sPixel, 8 * sPixel)
                    Else
                        Graphics.DrawRectangle(oPen, oPoint.X - 3 * sPixel, oPoint.Y - 3 * sPixel, 6 * sPixel, 6 * sPixel)
                    End If
                Next
            End Using
        End Sub
#End Region

#Region "Saving"
        ''' <summary>
        ''' Writes the attributes, then pen, brush, points and binding as children. LoadFrom reads
        ''' the same names, so the two methods must change together.
        ''' </summary>
        Friend Overridable Sub SaveTo(Element As Xml.XmlElement)
            ' Written so that cLayer.CreateItem can choose the class; LoadFrom does not read it.
            modDesignXml.SetAttr(Element, "type", CInt(iType))
            modDesignXml.SetAttr(Element, "category", CInt(iCategory))
            modDesignXml.SetAttr(Element, "name", Name)
            modDesignXml.SetAttr(Element, "locked", Locked)
            modDesignXml.SetAttr(Element, "hidden", HiddenInDesign)
            modDesignXml.SetAttr(Element, "cave", Cave)
            modDesignXml.SetAttr(Element, "branch", Branch)
            oPen.SaveTo(modDesignXml.AddChild(Element, "pen"))
            oBrush.SaveTo(modDesignXml.AddChild(Element, "brush"))
            Dim oPointsElement As Xml.XmlElement = modDesignXml.AddChild(Element, "points")
            For Each oPoint As cPoint In oPoints
                Dim oPointElement As Xml.XmlElement = modDesignXml.AddChild(oPointsElement, "point")
                modDesignXml.SetAttr(oPointElement, "x", oPoint.X)
                modDesignXml.SetAttr(oPointElement, "y", oPoint.Y)
                ' Written only on points that start a sequence, and a point's own pen only when it
                ' has one.
                If oPoint.BeginSequence Then modDesignXml.SetAttr(oPointElement, "begin", True)
                If oPoint.Pen IsNot Nothing Then oPoint.Pen.SaveTo(modDesignXml.AddChild(oPointElement, "pen"))
            Next
            Dim oBinding As Xml.XmlElement = modDesignXml.AddChild(Element, "binding")
            modDesignXml.SetAttr(oBinding, "locked", SegmentsLocked)
            ' Shots are saved by their From and To station names rather than by reference, and are
            ' looked up again on load.
            For Each oSegment As cSegment In oBindedSegments
                Dim oSegmentElement As Xml.XmlElement = modDesignXml.AddChild(oBinding, "segment")
                modDesignXml.SetAttr(oSegmentElement, "from", oSegment.From)
                modDesignXml.SetAttr(oSegmentElement, "to", oSegment.To)
            Next
        End Sub

        ''' <summary>
        ''' Expects the layout that SaveTo writes: the pen, brush, points and binding children are
        ''' dereferenced directly.
        ''' </summary>
        Friend Overridable Sub LoadFrom(Element As Xml.XmlElement)
            ' Falls back to None when no category is saved.
            iCategory = CType(modDesignXml.GetInt(Element, "category", Items.cIItem.cItemCategoryEnum.None), Items.cIItem.cItemCategoryEnum)
            Name = Element.GetAttribute("name")
            Locked = modDesignXml.GetBool(Element, "locked")
            HiddenInDesign = modDesignXml.GetBool(Element, "hidden")
            Cave = Element.GetAttribute("cave")
            Branch = Element.GetAttribute("branch")
            oPen.LoadFrom(Element("pen"))
            oBrush.LoadFrom(Element("brush"))
            ' Cleared first, so loading replaces the points instead of appending to them.
            oPoints.Clear()
            For Each oPointElement As Xml.XmlElement In Element("points").ChildNodes
                ' Each point is appended in saved order along with its saved begin flag, which
                ' keeps the sequence boundaries.
                Dim oPoint As cPoint = oPoints.Add(New cPoint(modDesignXml.GetSingle(oPointElement, "x", 0), modDesignXml.GetSingle(oPointElement, "y", 0)), modDesignXml.GetBool(oPointElement, "begin"))
                If oPointElement("pen") IsNot Nothing Then
                    ' A saved point pen becomes a fresh cPen. Its LoadFrom sets the type without a
                    ' preset, so the saved style stands.
                    oPoint.Pen = New cPen(oSurvey)
                    oPoint.Pen.LoadFrom(oPointElement("pen"))
                End If
            Next
            Dim oBinding As Xml.XmlElement = Element("binding")
            SegmentsLocked = modDesignXml.GetBool(oBinding, "locked")
            oBindedSegments.Clear()
            ' Each saved pair binds the first survey shot with the same From and To; a pair with
            ' no such shot is dropped without notice.
            For Each oSegmentElement As Xml.XmlElement In oBinding.ChildNodes
                For Each oSegment As cSegment In oSurvey.Segments
                    If oSegment.From = oSegmentElement.GetAttribute("from") AndAlso oSegment.To = oSegmentElement.GetAttribute("to") Then oBindedSegments.Add(oSegment) : Exit For
                Next
            Next
        End Sub

        ' A copy of the item in the same layer (not added to it).
        Public Function Clone() As cItem
            Dim oDocument As New Xml.XmlDocument
            Dim oElement As Xml.XmlElement = oDocument.CreateElement("item")
            SaveTo(oElement)
            Dim oCopy As cItem = cLayer.CreateItem(oSurvey, oDesign, oLayer, oElement)
            oCopy.LoadFrom(oElement)
            Return oCopy
        End Function
#End Region
    End Class
End Namespace
