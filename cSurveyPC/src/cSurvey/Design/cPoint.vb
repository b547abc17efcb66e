Namespace cSurveyPC.cSurvey.Design
    ''' <summary>
    ''' A point of an item, in design coordinates (metres, X right, Y down).
    ''' </summary>
    Public Class cPoint
        ''' <summary>
        ''' Flags let values combine. For example, the only point of a one-point item is FirstOfAll,
        ''' LastOfAll, First and Last at once (4 + 8 + 1 + 2 = 15).
        ''' </summary>
        <Flags>
        Public Enum PointTypeEnum
            Normal = 0
            First = 1
            Last = 2
            FirstOfAll = 4
            LastOfAll = 8
            ControlPoint = 16
        End Enum

        ''' <summary>
        ''' cPoints.Add sets this and cPoints.Remove clears it, and Type depends on it.
        ''' </summary>
        Friend Parent As cPoints
        ' True when the point starts a new sequence.
        Friend BeginSequence As Boolean

        Public Property X As Single
        Public Property Y As Single
        ' The sequence's own pen (held by its first point); Nothing means the item's pen.
        Public Property Pen As cPen

        Public Sub New(X As Single, Y As Single)
            Me.X = X
            Me.Y = Y
        End Sub

        ''' <summary>
        ''' Returns a new PointF value, so changing the result does not move the point.
        ''' </summary>
        Public ReadOnly Property Point As PointF
            Get
                Return New PointF(X, Y)
            End Get
        End Property

        Public ReadOnly Property Type As PointTypeEnum
            Get
                ' A point that belongs to no collection reports no flags at all.
                If Parent Is Nothing Then Return PointTypeEnum.Normal
                ' Computed on every read by searching the parent's list and re-splitting its
                ' sequences, so it costs time proportional to the number of points.
                Return Parent.GetPointType(Me)
            End Get
        End Property

        ''' <summary>
        ''' MoveTo sets absolute coordinates, whereas MoveBy below adds offsets to the current ones.
        ''' </summary>
        Public Sub MoveTo(X As Single, Y As Single)
            Me.X = X
            Me.Y = Y
        End Sub

        Public Sub MoveBy(DX As Single, DY As Single)
            X += DX
            Y += DY
        End Sub

        ''' <summary>
        ''' Each of these tests checks only its own bit, so it answers correctly whatever other
        ''' flags are set.
        ''' </summary>
        Public Shared Function IsControlPoint(Type As PointTypeEnum) As Boolean
            Return (Type And PointTypeEnum.ControlPoint) = PointTypeEnum.ControlPoint
        End Function

        Public Shared Function IsFirstOfAll(Type As PointTypeEnum) As Boolean
            Return (Type And PointTypeEnum.FirstOfAll) = PointTypeEnum.FirstOfAll
        End Function

        Public Shared Function IsLastOfAll(Type As PointTypeEnum) As Boolean
            Return (Type And PointTypeEnum.LastOfAll) = PointTypeEnum.LastOfAll
        End Function

        Public Shared Function IsFirst(Type As PointTypeEnum) As Boolean
            Return (Type And PointTypeEnum.First) = PointTypeEnum.First
        End Function

        Public Shared Function IsLast(Type As PointTypeEnum) As Boolean
            Return (Type And PointTypeEnum.Last) = PointTypeEnum.Last
        End Function
    End Class
End Namespace
