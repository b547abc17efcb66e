Namespace cSurveyPC
    ' A position is "panel,x,y": panel 1 top, 2 bottom, 3 left, 4 right of the container; x, y the
    ' toolbar's location in that panel.
    Public Module modToolbars
        ''' <summary>
        ''' Returns "" when the toolbar is not in a ToolStripContainer's panel, and
        ''' LoadToolbarPosition then leaves it alone.
        ''' </summary>
        Public Function SaveToolbarPosition(Toolbar As ToolStrip) As String
            Dim oPanel As ToolStripPanel = TryCast(Toolbar.Parent, ToolStripPanel)
            If oPanel Is Nothing Then Return ""
            Dim oContainer As ToolStripContainer = TryCast(oPanel.Parent, ToolStripContainer)
            If oContainer Is Nothing Then Return ""
            ' The panel's place in pGetPanels, counted from 1: a toolbar at (0, 25) in the left
            ' panel gives "3,0,25".
            Dim iPanel As Integer = Array.IndexOf(pGetPanels(oContainer), oPanel) + 1
            Return iPanel & "," & Toolbar.Location.X & "," & Toolbar.Location.Y
        End Function

        Public Sub LoadToolbarPosition(Container As ToolStripContainer, Toolbar As ToolStrip, Position As String)
            ' Nothing or "" leaves the toolbar where it is.
            If Position Is Nothing OrElse Position = "" Then Exit Sub
            Dim sParts() As String = Position.Split(","c)
            Dim oPanel As ToolStripPanel = pGetPanels(Container)(Integer.Parse(sParts(0)) - 1)
            ' Join moves the toolbar into that panel at the saved location.
            oPanel.Join(Toolbar, Integer.Parse(sParts(1)), Integer.Parse(sParts(2)))
        End Sub

        Private Function pGetPanels(Container As ToolStripContainer) As ToolStripPanel()
            ' This order is what the numbers 1 to 4 in saved positions mean, so it must not
            ' change.
            Return New ToolStripPanel() {Container.TopToolStripPanel, Container.BottomToolStripPanel, Container.LeftToolStripPanel, Container.RightToolStripPanel}
        End Function
    End Module
End Namespace
