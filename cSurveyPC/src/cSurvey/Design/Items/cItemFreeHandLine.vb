Namespace cSurveyPC.cSurvey.Design.Items
    ''' <summary>
    ''' A free-hand line (a cave border, for one): sequences of points drawn as lines, splines or
    ''' Beziers with the item's pen; closed sequences are filled with its brush.
    ''' </summary>
    Public Class cItemFreeHandLine
        Inherits cItem
        Implements cIItemLine

        ''' <summary>
        ''' Splines is both the default for new lines and the fallback when loading.
        ''' </summary>
        Private iLineType As cIItemLine.LineTypeEnum = cIItemLine.LineTypeEnum.Splines
        ''' <summary>
        ''' Per-item values of user-defined fields. Saved in a "data" child and loaded only if that
        ''' child exists.
        ''' </summary>
        Private oDataProperties As New Data.cDataProperties

        Public Sub New(Survey As cSurvey, Design As cDesign, Layer As cLayer, Optional Category As cIItem.cItemCategoryEnum = cIItem.cItemCategoryEnum.None)
            MyBase.New(Survey, Design, Layer, cIItem.cItemTypeEnum.FreeHandLine, Category)
        End Sub

        Public Property LineType As cIItemLine.LineTypeEnum Implements cIItemLine.LineType
            Get
                Return iLineType
            End Get
            Set(value As cIItemLine.LineTypeEnum)
                iLineType = value
            End Set
        End Property

        Public ReadOnly Property DataProperties As Data.cDataProperties
            Get
                Return oDataProperties
            End Get
        End Property

        Public Overrides ReadOnly Property HaveEditablePoints As Boolean
            Get
                Return True
            End Get
        End Property

        Public Overrides ReadOnly Property HaveLineType As Boolean
            Get
                Return True
            End Get
        End Property

        Public Overrides ReadOnly Property CanBeReduced As Boolean
            Get
                Return True
            End Get
        End Property

        ''' <summary>
        ''' Painting follows the chosen line type directly.
        ''' </summary>
        Friend Overrides ReadOnly Property PaintLineType As cIItemLine.LineTypeEnum
            Get
                Return iLineType
            End Get
        End Property

        ' Drops the points that lie within Precision of the line through the kept ones
        ' (Douglas-Peucker, each sequence on its own; its ends stay).
        Public Sub ReducePoints(Precision As Single) Implements cIItemLine.ReducePoints
            ' Each sequence is reduced on its own, so a gap between sequences is never bridged and
            ' no sequence merges with another.
            Dim oLists As List(Of List(Of cPoint)) = Points.SplitSequences()
            For i As Integer = 0 To oLists.Count - 1
                ' A HashSet, so a sequence whose first and last points are the same object holds
                ' it only once.
                Dim oKeep As New HashSet(Of cPoint) From {oLists(i).First, oLists(i).Last}
                pReduce(oLists(i), 0, oLists(i).Count - 1, Precision, oKeep)
                ' Filtering the original list keeps the surviving points in their drawing order.
                oLists(i) = oLists(i).Where(Function(oPoint) oKeep.Contains(oPoint)).ToList
            Next
            Points.SetSequences(oLists)
        End Sub

        Private Shared Sub pReduce(List As List(Of cPoint), iFirst As Integer, iLast As Integer, Precision As Single, Keep As HashSet(Of cPoint))
            ' With fewer than one point between the ends, there is nothing to drop.
            If iLast - iFirst < 2 Then Exit Sub
            Dim a As cPoint = List(iFirst), b As cPoint = List(iLast)
            Dim dx As Double = b.X - a.X, dy As Double = b.Y - a.Y
            Dim dLength As Double = Math.Sqrt(dx * dx + dy * dy)
            Dim iFar As Integer = -1
            ' Starting at Precision means only a point strictly farther than Precision is kept.
            Dim dFar As Double = Precision
            For i As Integer = iFirst + 1 To iLast - 1
                Dim p As cPoint = List(i)
                ' The distance from the line through a and b, or from a when a and b coincide.
                ' Example: a(0,0), b(10,0), p(5,3) gives |0 - 10·3| / 10 = 3, so p stays at a
                ' Precision of 2.
                Dim dDistance As Double = If(dLength = 0, Math.Sqrt((p.X - a.X) ^ 2 + (p.Y - a.Y) ^ 2), Math.Abs(dy * (p.X - a.X) - dx * (p.Y - a.Y)) / dLength)
                If dDistance > dFar Then dFar = dDistance : iFar = i
            Next
            ' No point lies beyond Precision, so every inner point of this span is dropped.
            If iFar < 0 Then Exit Sub
            Keep.Add(List(iFar))
            ' The farthest point ends the left span and starts the right one, so both halves are
            ' measured against it.
            pReduce(List, iFirst, iFar, Precision, Keep)
            pReduce(List, iFar, iLast, Precision, Keep)
        End Sub

        Friend Overrides Sub SaveTo(Element As Xml.XmlElement)
            MyBase.SaveTo(Element)
            modDesignXml.SetAttr(Element, "linetype", CInt(iLineType))
            oDataProperties.SaveTo(modDesignXml.AddChild(Element, "data"))
        End Sub

        Friend Overrides Sub LoadFrom(Element As Xml.XmlElement)
            MyBase.LoadFrom(Element)
            ' A missing attribute gives Splines.
            iLineType = CType(modDesignXml.GetInt(Element, "linetype", cIItemLine.LineTypeEnum.Splines), cIItemLine.LineTypeEnum)
            ' Without a "data" child, the values already on the item are left as they are.
            If Element("data") IsNot Nothing Then oDataProperties.LoadFrom(Element("data"))
        End Sub
    End Class
End Namespace
