Namespace cSurveyPC.cSurvey
    Public Class cSurvey
        Private oSegments As New cSegments
        Private oTrigPoints As New cTrigPoints

        Public ReadOnly Property Segments As cSegments
            Get
                Return oSegments
            End Get
        End Property

        Public ReadOnly Property TrigPoints As cTrigPoints
            Get
                Return oTrigPoints
            End Get
        End Property
    End Class
End Namespace
