Namespace cSurveyPC.cSurvey
    ''' <summary>
    ''' A survey session: the shots taken on one date.
    ''' </summary>
    Public Class cSession
        Private sID As String
        Private dDate As Date

        Public Sub New([Date] As Date, ID As String)
            dDate = [Date]
            sID = ID
            Description = ID
        End Sub

        Public ReadOnly Property ID As String
            Get
                Return sID
            End Get
        End Property

        ' ToOADate = 0 means no date.
        Public ReadOnly Property [Date] As Date
            Get
                Return dDate
            End Get
        End Property

        Public Property Description As String
    End Class
End Namespace
