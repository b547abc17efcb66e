Namespace cSurveyPC.cSurvey
    Public Class cTrigPoint
        Public Property Name As String

        ' Design coordinates (X right, Y down, metres) of the station in a plan or profile.
        Public Function GetPoint(Type As Design.cIDesign.cDesignTypeEnum) As PointF
            Return PointF.Empty
        End Function
    End Class
End Namespace
