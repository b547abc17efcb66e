' Stands in for DockPanelSuite's theme packages (VS2005/VS2012/VS2015 themes), which NuGet does not serve here.
' DockPanelSuite 3.1.1 will not show content while DockPanel.Theme is the library's own placeholder theme
' ("DockPanel.Theme must be set"), so this theme takes that placeholder's factories (read from a new DockPanel's
' Theme) under a theme of its own; those draw no pane tabs and no pane captions, so the plain tab strip and
' caption (PlainDockPaneStrip, PlainDockPaneCaption) take their place.
' Use: oDockPanel.Theme = New WeifenLuo.WinFormsUI.Docking.PlainTheme (before any content is shown).
Namespace WeifenLuo.WinFormsUI.Docking

  Public Class PlainTheme
    Inherits ThemeBase

    Public Sub New()
      MyBase.New()
      Using oPanel As New DockPanel
        Dim oDefault As DockPanelExtender = oPanel.Theme.Extender
        With Extender
          .DockPaneFactory = oDefault.DockPaneFactory
          .DockPaneSplitterControlFactory = oDefault.DockPaneSplitterControlFactory
          .WindowSplitterControlFactory = oDefault.WindowSplitterControlFactory
          .FloatWindowFactory = oDefault.FloatWindowFactory
          .DockWindowFactory = oDefault.DockWindowFactory
          .DockPaneCaptionFactory = New PlainDockPaneCaption.Factory
          .DockPaneStripFactory = New PlainDockPaneStrip.Factory
          .AutoHideStripFactory = New cAutoHideStripFactory(oDefault.AutoHideStripFactory)
          .AutoHideWindowFactory = oDefault.AutoHideWindowFactory
          .PaneIndicatorFactory = oDefault.PaneIndicatorFactory
          .PanelIndicatorFactory = oDefault.PanelIndicatorFactory
          .DockOutlineFactory = oDefault.DockOutlineFactory
          .DockIndicatorFactory = oDefault.DockIndicatorFactory
        End With
      End Using
    End Sub

    ' The library lays its auto-hide strip over the whole panel and clips it with a Region, which Mono does not
    ' apply to child controls: there it hides the side panes. Kept behind the dock windows, the strip still
    ' shows in the panel's padding, where its tabs go.
    Private Class cAutoHideStripFactory
      Implements DockPanelExtender.IAutoHideStripFactory

      Private ReadOnly oDefault As DockPanelExtender.IAutoHideStripFactory

      Public Sub New(DefaultFactory As DockPanelExtender.IAutoHideStripFactory)
        oDefault = DefaultFactory
      End Sub

      Public Function CreateAutoHideStrip(Panel As DockPanel) As AutoHideStripBase Implements DockPanelExtender.IAutoHideStripFactory.CreateAutoHideStrip
        Dim oStrip As AutoHideStripBase = oDefault.CreateAutoHideStrip(Panel)
        AddHandler Panel.Layout, Sub()
                                   Dim iIndex As Integer = Panel.Controls.GetChildIndex(oStrip, False)
                                   If iIndex >= 0 AndAlso iIndex < Panel.Controls.Count - 1 Then oStrip.SendToBack()
                                 End Sub
        Return oStrip
      End Function
    End Class

  End Class

End Namespace
