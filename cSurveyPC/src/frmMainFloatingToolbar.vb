Namespace cSurveyPC
    ''' <summary>
    ''' Floating toolbar with the pen commands of the drawing editor.
    ''' </summary>
    Public Class frmMainFloatingToolbar
        Inherits cForm

        ''' <summary>
        ''' CheckOnClick makes Lock flip its Checked state on each click, so it holds an on/off
        ''' state, while the other buttons only raise Click; WithEvents lets a Handles clause attach
        ''' to them.
        ''' </summary>
        Friend WithEvents btnPenLock As New ToolStripButton("Lock") With {.CheckOnClick = True}
        Friend WithEvents btnPenEndEdit As New ToolStripButton("End edit")
        Friend WithEvents btnPenCut As New ToolStripButton("Cut")
        Friend WithEvents btnPenCopy As New ToolStripButton("Copy")
        Friend WithEvents btnPenPaste As New ToolStripButton("Paste")
        Friend WithEvents btnPenDelete As New ToolStripButton("Delete")

        Public Sub New()
            Dim tbPen As New ToolStrip With {.Dock = DockStyle.Fill}
            ' The array order is the left-to-right order on the strip; the separator parts Lock
            ' and End edit from the clipboard commands.
            tbPen.Items.AddRange({btnPenLock, btnPenEndEdit, New ToolStripSeparator, btnPenCut, btnPenCopy, btnPenPaste, btnPenDelete})
            Controls.Add(tbPen)
            FormBorderStyle = FormBorderStyle.FixedToolWindow
            ShowInTaskbar = False
            ' 360 by 28 leaves room for one row of the strip, which fills the whole client area.
            ClientSize = New Size(360, 28)
            Text = "Pen"
        End Sub
    End Class
End Namespace
