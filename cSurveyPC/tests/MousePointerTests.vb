Namespace cSurveyPC.Tests
    Public Class MousePointerTests
        <Fact>
        Public Sub PopRestoresPushedCursorsInOrderThenDefault()
            Using oControl As New Control
                Dim oPointer As New cMousePointer(oControl)
                ' Two cursors are stacked, with Hand on top.
                oPointer.Push(Cursors.WaitCursor)
                oPointer.Push(Cursors.Hand)
                oPointer.Pop()
                Assert.Same(Cursors.WaitCursor, oControl.Cursor)
                oPointer.Pop()
                ' A third Pop, with nothing left pushed, is expected to leave the default cursor
                ' rather than fail.
                oPointer.Pop()
                Assert.Same(Cursors.Default, oControl.Cursor)
            End Using
        End Sub
    End Class
End Namespace
