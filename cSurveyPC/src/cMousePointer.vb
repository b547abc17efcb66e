Namespace cSurveyPC
    ''' <summary>
    ''' A stack of cursors shown on a control: Push shows a cursor, Pop brings back the one before it.
    ''' </summary>
    Public Class cMousePointer
        Private oControl As Control
        Private oCursors As New Stack(Of Cursor)

        Public Sub New(Control As Control)
            oControl = Control
        End Sub

        Public Sub Push(Cursor As Cursor)
            oCursors.Push(oControl.Cursor)
            oControl.Cursor = Cursor
        End Sub

        ' With nothing pushed the default cursor comes back.
        Public Sub Pop()
            oControl.Cursor = If(oCursors.Count > 0, oCursors.Pop(), Cursors.Default)
        End Sub
    End Class
End Namespace
