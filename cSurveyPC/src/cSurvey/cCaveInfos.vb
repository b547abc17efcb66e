Namespace cSurveyPC.cSurvey
    ''' <summary>
    ''' The survey's caves, in the order they were added.
    ''' </summary>
    Public Class cCaveInfos
        Implements IEnumerable(Of cCaveInfo)

        ''' <summary>
        ''' Kept in insertion order, which enumeration and cProperties.SaveTo follow.
        ''' </summary>
        Private oItems As New List(Of cCaveInfo)

        ' Adding a cave that is already there returns it.
        Public Function Add(Name As String) As cCaveInfo
            ' The match is exact, case-sensitive string equality, so "Main" and "main" are two
            ' caves.
            Dim oCaveInfo As cCaveInfo = oItems.Find(Function(oItem) oItem.Name = Name)
            If oCaveInfo Is Nothing Then
                oCaveInfo = New cCaveInfo(Name)
                oItems.Add(oCaveInfo)
            End If
            Return oCaveInfo
        End Function

        Public Sub Remove(CaveInfo As cCaveInfo)
            ' Removing a cave that is not in the list does nothing.
            oItems.Remove(CaveInfo)
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return oItems.Count
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator(Of cCaveInfo) Implements IEnumerable(Of cCaveInfo).GetEnumerator
            Return oItems.GetEnumerator
        End Function

        ''' <summary>
        ''' The non-generic enumerator required by IEnumerable forwards to the typed one.
        ''' </summary>
        Private Function pGetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class
End Namespace
