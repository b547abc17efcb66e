' Stands in for the pane tab strip of DockPanelSuite's theme packages (not served here): one plain tab per
' content, text = the content's TabText (or Text); a click on a tab activates its content (the library's
' DockPaneStripBase.OnMouseDown does that through HitTest). The library places the strip (documents on top,
' tool windows below, only when a pane shows more than one content).
Imports System.Drawing.Drawing2D

Namespace WeifenLuo.WinFormsUI.Docking

  Public Class PlainDockPaneStrip
    Inherits DockPaneStripBase

    Public Class Factory
      Implements DockPanelExtender.IDockPaneStripFactory

      Public Function CreateDockPaneStrip(Pane As DockPane) As DockPaneStripBase Implements DockPanelExtender.IDockPaneStripFactory.CreateDockPaneStrip
        Return New PlainDockPaneStrip(Pane)
      End Function
    End Class

    Public Sub New(Pane As DockPane)
      MyBase.New(Pane)
      SetStyle(ControlStyles.ResizeRedraw Or ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer, True)
    End Sub

    Private Function pTabText(Index As Integer) As String
      Dim oTab As Tab = Tabs(Index)
      Dim sText As String = oTab.Content.DockHandler.TabText
      If String.IsNullOrEmpty(sText) AndAlso oTab.ContentForm IsNot Nothing Then sText = oTab.ContentForm.Text
      Return sText
    End Function

    ' Tabs side by side from the left, each as wide as its text, all narrowed evenly when they don't fit.
    Private Function pTabRectangle(Index As Integer) As Rectangle
      Dim iCount As Integer = Tabs.Count
      Dim iTotal As Integer = 0
      Dim iLeft As Integer = 0
      For i As Integer = 0 To iCount - 1
        Dim iWidth As Integer = TextRenderer.MeasureText(pTabText(i), Font).Width + 16
        If i < Index Then iLeft += iWidth
        iTotal += iWidth
      Next
      Dim iTabWidth As Integer = TextRenderer.MeasureText(pTabText(Index), Font).Width + 16
      If iTotal > Width AndAlso iTotal > 0 Then
        iLeft = iLeft * Width \ iTotal
        iTabWidth = iTabWidth * Width \ iTotal
      End If
      Return New Rectangle(iLeft, 0, iTabWidth, Height - 1)
    End Function

    Protected Overrides Function MeasureHeight() As Integer
      Return Font.Height + 8
    End Function

    Protected Overrides Sub EnsureTabVisible(Content As IDockContent)
      ' Tabs are narrowed to fit, so every tab is always visible.
    End Sub

    Protected Overrides Function HitTest(Point As Point) As Integer
      For i As Integer = 0 To Tabs.Count - 1
        If pTabRectangle(i).Contains(Point) Then Return i
      Next
      Return -1
    End Function

    Protected Overrides Function GetTabBounds(Tab As Tab) As Rectangle
      Dim iIndex As Integer = Tabs.IndexOf(Tab)
      Return If(iIndex < 0, Rectangle.Empty, pTabRectangle(iIndex))
    End Function

    ' Drag outline (screen coordinates): the pane with the tab.
    Public Overrides Function GetOutline(Index As Integer) As GraphicsPath
      Dim oPath As New GraphicsPath
      oPath.AddRectangle(DockPane.RectangleToScreen(DockPane.DisplayingRectangle))
      oPath.AddRectangle(RectangleToScreen(pTabRectangle(Index)))
      Return oPath
    End Function

    Protected Overrides Sub OnRefreshChanges()
      Invalidate()
    End Sub

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
      e.Graphics.Clear(SystemColors.Control)
      For i As Integer = 0 To Tabs.Count - 1
        Dim oRect As Rectangle = pTabRectangle(i)
        Dim bActive As Boolean = Tabs(i).Content Is DockPane.ActiveContent
        If bActive Then e.Graphics.FillRectangle(SystemBrushes.Window, oRect)
        e.Graphics.DrawRectangle(SystemPens.ControlDark, oRect)
        TextRenderer.DrawText(e.Graphics, pTabText(i), Font, oRect, SystemColors.ControlText, TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter Or TextFormatFlags.EndEllipsis Or TextFormatFlags.SingleLine)
      Next
    End Sub

  End Class

End Namespace
