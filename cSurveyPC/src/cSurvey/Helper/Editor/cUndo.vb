Namespace cSurveyPC.cSurvey.Helper.Editor
    ''' <summary>
    ''' Undo steps of one editor: each state is an XML string that GetState reads and Restore puts back.
    ''' The state at creation is the first one; every snapshot adds the state after a change
    ''' (a snapshot of an unchanged state adds no step).
    ''' </summary>
    Public Class cUndo
        Private oGetState As Func(Of String)
        Private oRestore As Action(Of String)
        Private oStates As New Stack(Of String)

        Public Sub New(GetState As Func(Of String), Restore As Action(Of String))
            oGetState = GetState
            oRestore = Restore
            oStates.Push(oGetState())
        End Sub

        ' The states held: the first one and one a snapshot.
        Public ReadOnly Property Count As Integer
            Get
                Return oStates.Count
            End Get
        End Property

        Public ReadOnly Property IsUndoable As Boolean
            Get
                Return oStates.Count > 1
            End Get
        End Property

        Public Sub TakeSnapshot()
            Dim sState As String = oGetState()
            If sState <> oStates.Peek Then oStates.Push(sState)
        End Sub

        ' Drops the last snapshot and restores the state before it.
        Public Sub Undo()
            If Not IsUndoable Then Exit Sub
            oStates.Pop()
            oRestore(oStates.Peek)
        End Sub
    End Class
End Namespace
