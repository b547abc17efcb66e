Namespace cSurveyPC.cSurvey
    ''' <summary>
    ''' The survey's stations, as the last calculation found them.
    ''' </summary>
    Public Class cTrigPoints
        Implements IEnumerable(Of cTrigPoint)

        ''' <summary>
        ''' Keyed by station name. SetItems replaces it as a whole at the end of each Calculate, so
        ''' it holds only stations named by a shot with both ends.
        ''' </summary>
        Private oItems As New Dictionary(Of String, cTrigPoint)
        Private oSurvey As cSurvey

        Friend Sub New(Survey As cSurvey)
            oSurvey = Survey
        End Sub

        Public Function Contains(Name As String) As Boolean
            Return oItems.ContainsKey(Name)
        End Function

        ' The station with that name, or Nothing.
        Default Public ReadOnly Property Item(Name As String) As cTrigPoint
            Get
                Dim oTrigPoint As cTrigPoint = Nothing
                ' TryGetValue leaves Nothing when the name is absent, so unknown names raise no
                ' exception, though a Nothing name still throws from the Dictionary.
                oItems.TryGetValue(Name, oTrigPoint)
                Return oTrigPoint
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return oItems.Count
            End Get
        End Property

        ' GPS positions are referred to the origin station: it, with GPS on, or Nothing.
        Public Function GetGPSBaseReferencePoint() As cTrigPoint
            If Not oSurvey.Properties.GPS.Enabled Then Return Nothing
            ' This is also Nothing when the origin is not among the stations Calculate put in the
            ' list, for example in a survey with no shots.
            Return Item(oSurvey.GetOrigin)
        End Function

        Friend Sub SetItems(Items As IEnumerable(Of cTrigPoint))
            ' Keys come from each station's Name, and a repeated name would make ToDictionary
            ' throw. Calculate passes the values of a dictionary keyed by those same names, so
            ' they are distinct.
            oItems = Items.ToDictionary(Function(oItem) oItem.Name)
        End Sub

        Public Function GetEnumerator() As IEnumerator(Of cTrigPoint) Implements IEnumerable(Of cTrigPoint).GetEnumerator
            Return oItems.Values.GetEnumerator
        End Function

        Private Function pGetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class
End Namespace
