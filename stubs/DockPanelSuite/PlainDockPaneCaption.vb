' Stands in for the pane caption of DockPanelSuite's theme packages (not served here): the title bar of a
' docked tool-window pane, showing the pane's CaptionText (its active content's Text), highlighted while
' the pane is active. No buttons; the library places it and handles its mouse.
Namespace WeifenLuo.WinFormsUI.Docking

  Public Class PlainDockPaneCaption
    Inherits DockPaneCaptionBase

    Public Class Factory
      Implements DockPanelExtender.IDockPaneCaptionFactory

      Public Function CreateDockPaneCaption(Pane As DockPane) As DockPaneCaptionBase Implements DockPanelExtender.IDockPaneCaptionFactory.CreateDockPaneCaption
        Return New PlainDockPaneCaption(Pane)
      End Function
    End Class

    Public Sub New(Pane As DockPane)
      MyBase.New(Pane)
      SetStyle(ControlStyles.ResizeRedraw Or ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer, True)
    End Sub

    Protected Overrides Function MeasureHeight() As Integer
      Return Font.Height + 6
    End Function

    Protected Overrides Sub OnRefreshChanges()
      Invalidate()
    End Sub

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
      Dim bActive As Boolean = DockPane.IsActivated
      e.Graphics.Clear(If(bActive, SystemColors.ActiveCaption, SystemColors.InactiveCaption))
      Dim oRect As New Rectangle(4, 0, Width - 8, Height)
      TextRenderer.DrawText(e.Graphics, DockPane.CaptionText, Font, oRect, If(bActive, SystemColors.ActiveCaptionText, SystemColors.InactiveCaptionText), TextFormatFlags.Left Or TextFormatFlags.VerticalCenter Or TextFormatFlags.EndEllipsis Or TextFormatFlags.SingleLine)
    End Sub

  End Class

End Namespace
