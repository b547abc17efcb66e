Namespace cSurveyPC.cSurvey
    ''' <summary>
    ''' The survey's sessions, in the order they were added.
    ''' </summary>
    Public Class cSessions
        Implements IEnumerable(Of cSession)

        Private oItems As New List(Of cSession)

        Public Function Add([Date] As Date, ID As String) As cSession
            ' No ID check is made. Adding an ID already present leaves two sessions with it, and
            ' GetSession then returns only the first, so GetUniqueID should give a free ID first.
            Dim oSession As New cSession([Date], ID)
            oItems.Add(oSession)
            Return oSession
        End Function

        Public Function Contains(ID As String) As Boolean
            Return oItems.Exists(Function(oItem) oItem.ID = ID)
        End Function

        ' The session with that ID, or Nothing.
        Public Function GetSession(ID As String) As cSession
            Return oItems.Find(Function(oItem) oItem.ID = ID)
        End Function

        ' "Text yyyy-MM-dd", with " (2)", " (3)"... when that ID is taken.
        Public Function GetUniqueID([Date] As Date, Text As String) As String
            ' Example: Text "Trip" gives "Trip " plus the date as yyyy-MM-dd. If that ID exists,
            ' the loop tries the same base with " (2)", then " (3)", and returns the first one
            ' free.
            Dim sBase As String = Text & " " & [Date].ToString("yyyy-MM-dd")
            Dim sID As String = sBase
            ' It starts at 1 and is raised before use, so the first suffix tried is (2), never
            ' (1).
            Dim iIndex As Integer = 1
            Do While Contains(sID)
                iIndex += 1
                sID = sBase & " (" & iIndex & ")"
            Loop
            Return sID
        End Function

        Public Sub Remove(Session As cSession)
            ' Removal is by object, not by ID, and a session not in the list is ignored.
            oItems.Remove(Session)
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return oItems.Count
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator(Of cSession) Implements IEnumerable(Of cSession).GetEnumerator
            Return oItems.GetEnumerator
        End Function

        Private Function pGetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class
End Namespace
