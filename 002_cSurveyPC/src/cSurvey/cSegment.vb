Namespace cSurveyPC.cSurvey
    Public Class cSegment
        Public Property From As String
        Public Property [To] As String

        ' True once the calculation has placed both ends.
        Public ReadOnly Property IsValid As Boolean
            Get
                Return False
            End Get
        End Property

        ' Design coordinates (X right, Y down, metres) of the shot's From end in a plan or profile.
        Public Function GetFromPoint(Type As Design.cIDesign.cDesignTypeEnum) As PointF
            Return PointF.Empty
        End Function

        ' Design coordinates of the shot's To end (a splay's end too).
        Public Function GetToPoint(Type As Design.cIDesign.cDesignTypeEnum) As PointF
            Return PointF.Empty
        End Function
    End Class
End Namespace
