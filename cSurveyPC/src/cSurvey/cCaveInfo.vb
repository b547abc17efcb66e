Namespace cSurveyPC.cSurvey
    ''' <summary>
    ''' A cave of the survey.
    ''' </summary>
    Public Class cCaveInfo
        ''' <summary>
        ''' Set only by the constructor; cCaveInfos.Add uses it as the key that keeps names unique.
        ''' </summary>
        Private sName As String

        Public Sub New(Name As String)
            sName = Name
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return sName
            End Get
        End Property
    End Class
End Namespace
