Imports System.IO
Imports System.Reflection
Imports WeifenLuo.WinFormsUI.Docking

' Mono's WinForms keeps one UI thread: test classes that show forms must not run side by side.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Namespace cSurveyPC.Tests
    ''' <summary>
    ''' Reflection is needed because the tab click goes through the strip's protected mouse-down
    ''' handler and its non-public Tabs and GetTabBounds members; the flags reach both public and
    ''' non-public instance members.
    ''' </summary>
    Public Class DockTests
        Private Const iFlags As BindingFlags = BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic

        <Fact>
        Public Sub TabsSwitchDocumentsAndLayoutRoundTrips()
            ' The form is shown before any content is docked, so the panes are laid out and have
            ' real sizes when the caption height and the hit test are checked.
            Using oForm As New Form With {.Size = New Size(800, 600)}
                Dim oPanel As New DockPanel With {.Dock = DockStyle.Fill, .DocumentStyle = DocumentStyle.DockingWindow, .Theme = New PlainTheme}
                oForm.Controls.Add(oPanel)
                oForm.Show()
                Dim oData As New cDockContent("data", "Data")
                Dim oDesigner As New cDockContent("designer", "Designer")
                Dim oLayers As New cDockContent("layers", "Layers")
                ' The array lets the loop below detach every content and lets the deserializer
                ' look contents up by Name.
                Dim oContents() As cDockContent = {oData, oDesigner, oLayers}
                ' Data and Designer share one document pane in that order, so the strip's tab 0 is
                ' Data and tab 1 is Designer; Layers gets its own pane on the right.
                oData.Show(oPanel, DockState.Document)
                oDesigner.Show(oPanel, DockState.Document)
                oLayers.Show(oPanel, DockState.DockRight)
                ' Designer was shown last, so Data is made active first; the click below must then
                ' switch the pane to Designer for the later assert to pass.
                oData.Pane.ActiveContent = oData
                Application.DoEvents()
                Assert.Same(oData, oData.Pane.ActiveContent)
                ' The right pane has a caption and nothing lies over it.
                Assert.True(oLayers.Pane.Controls.OfType(Of DockPaneCaptionBase).Single.Height > 0)
                ' Point (10,10) inside the right pane goes from pane to screen to panel
                ' coordinates; the panel's child at that point must be the pane's own parent, so
                ' no other child covers it.
                Assert.Same(oLayers.Pane.Parent, oPanel.GetChildAtPoint(oPanel.PointToClient(oLayers.Pane.PointToScreen(New Point(10, 10)))))

                ' A left click on the second tab, through the strip's mouse-down path (it hit-tests the mouse position).
                Dim oStrip As DockPaneStripBase = oData.Pane.TabStripControl
                Dim oTabs As Object = GetType(DockPaneStripBase).GetProperty("Tabs", iFlags).GetValue(oStrip)
                ' The bounds are in the strip's client coordinates; their centre uses integer
                ' halves, e.g. X 100 and Width 81 give 140.
                Dim oBounds As Rectangle = GetType(DockPaneStripBase).GetMethod("GetTabBounds", iFlags).Invoke(oStrip, {oTabs(1)})
                Dim oPoint As New Point(oBounds.X + oBounds.Width \ 2, oBounds.Y + oBounds.Height \ 2)
                ' The cursor and the event arguments carry the same point, so the hit test lands
                ' on the second tab whichever position it reads.
                Cursor.Position = oStrip.PointToScreen(oPoint)
                Application.DoEvents()
                GetType(Control).GetMethod("OnMouseDown", iFlags).Invoke(oStrip, {New MouseEventArgs(MouseButtons.Left, 1, oPoint.X, oPoint.Y, 0)})
                Assert.Same(oDesigner, oData.Pane.ActiveContent)

                Dim buf() As Byte
                Using oStream As New MemoryStream
                    oPanel.SaveAsXml(oStream, System.Text.Encoding.UTF8)
                    ' The bytes are copied out before the stream is disposed, because the load
                    ' below reads them from a new stream.
                    buf = oStream.ToArray
                End Using
                For Each oContent As cDockContent In oContents
                    ' Detaching each content first means the load must rebuild every dock state,
                    ' not merely leave the old ones in place.
                    oContent.DockPanel = Nothing
                    Assert.Equal(DockState.Unknown, oContent.DockState)
                Next
                Using oStream As New MemoryStream(buf)
                    ' The callback returns the content whose Name equals the persisted string; a
                    ' string with no match gives Nothing.
                    oPanel.LoadFromXml(oStream, New DeserializeDockContent(Function(sPersist) oContents.FirstOrDefault(Function(o) o.Name = sPersist)))
                End Using
                Assert.Equal(DockState.Document, oData.DockState)
                Assert.Equal(DockState.Document, oDesigner.DockState)
                Assert.Equal(DockState.DockRight, oLayers.DockState)
                oForm.Close()
            End Using
        End Sub
    End Class
End Namespace
