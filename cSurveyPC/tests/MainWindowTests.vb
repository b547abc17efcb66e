Imports System.IO
Imports System.Reflection
Imports cSurveyPC.cSurvey.Design
Imports cSurveyPC.cSurvey.Design.Items
Imports cSurveyPC.cSurvey.Helper.Editor
Imports WeifenLuo.WinFormsUI.Docking

Namespace cSurveyPC.Tests
    Public Class MainWindowTests
        ''' <summary>
        ''' Used to reach the form's private members by reflection, in pField, pKey and the
        ''' recent-files check.
        ''' </summary>
        Private Const iFlags As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic

        ''' <summary>
        ''' xUnit builds a new instance for each test, so this removes the application's saved
        ''' settings under the current user before every test. False lets the delete pass when the
        ''' key is absent.
        ''' </summary>
        Public Sub New()
            ' Each test starts as a first run.
            Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree("Software\Tordebex\cSurvey", False)
        End Sub

        Private Shared Function pShow(ParamArray Args As String()) As frmMain
            ' The arguments go to the form as if typed on the command line; with none, the form
            ' starts a new survey.
            Dim oForm As New frmMain(New cCommandLineParameters(Args))
            oForm.Show()
            ' DoEvents lets the form finish loading and laying out before the caller asserts
            ' anything.
            Application.DoEvents()
            Return oForm
        End Function

        ' A WithEvents field is a property.
        Private Shared Function pField(Form As frmMain, Name As String) As Object
            ' A name that matches no private property makes GetProperty return Nothing, so
            ' GetValue then throws.
            Return GetType(frmMain).GetProperty(Name, iFlags).GetValue(Form)
        End Function

        Private Shared Sub pKey(Form As frmMain, Key As Keys)
            ' Calls the form's protected OnKeyDown, which raises its KeyDown handlers just as a
            ' real key press would, without needing keyboard focus from the system.
            GetType(Control).GetMethod("OnKeyDown", iFlags).Invoke(Form, {New KeyEventArgs(Key)})
        End Sub

        <Fact>
        Public Sub StartWithoutArgumentMakesNewSurveyAndPlacesDocks()
            Using oForm As frmMain = pShow()
                Assert.Contains("New survey", oForm.Text)
                ' The designer opens in the document area and the layers panel docks on the right.
                Assert.Equal(DockState.Document, CType(pField(oForm, "oDockDesigner"), DockContent).DockState)
                Assert.Equal(DockState.DockRight, CType(pField(oForm, "oDockLayers"), DockContent).DockState)
                Assert.True(oForm.picMap.Visible AndAlso oForm.btnDesignPlan.Checked)
                oForm.btnDesign3D.PerformClick()
                ' Switching to 3D hides the 2D map and unchecks the plan button.
                Assert.False(oForm.picMap.Visible OrElse oForm.btnDesignPlan.Checked)
                oForm.Close()
            End Using
        End Sub

        <Fact>
        Public Sub StartWithSavedSurveyLoadsIt()
            Dim sFilename As String = Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString & ".csz")
            Dim oSurvey As cSurvey.cSurvey = SurveyCalculateTests.NewSurvey()
            oSurvey.Name = "Grotta"
            oSurvey.Save(sFilename, cSurvey.cSurvey.SaveOptionsEnum.None)
            ' The file is given once as a bare path and once as a filename= argument, and both
            ' forms must load it.
            For Each sArgument As String In {sFilename, "filename=" & sFilename}
                Using oForm As frmMain = pShow(sArgument)
                    ' Four shots, matching NewSurvey.
                    Assert.Equal(4, CType(pField(oForm, "oSurvey"), cSurvey.cSurvey).Segments.Count)
                    Assert.Contains("Grotta [" & sFilename & "]", oForm.Text)
                    ' The private recent-files loader is expected to list the opened file first.
                    Assert.Equal(sFilename, GetType(frmMain).GetMethod("pSurveyRecentsLoad", iFlags).Invoke(oForm, Nothing)(0))
                    oForm.Close()
                End Using
            Next
            ' The file is removed only after both runs have used it.
            File.Delete(sFilename)
        End Sub

        <Fact>
        Public Sub ClosingStoresLayoutThatNewWindowRestores()
            Using oForm As frmMain = pShow()
                ' The main toolbar and the layers panel are changed here so the next window can
                ' show they were stored on close.
                oForm.tbMain.Visible = False
                CType(pField(oForm, "oDockLayers"), DockContent).DockState = DockState.DockLeft
                oForm.Close()
            End Using
            Using oForm As frmMain = pShow()
                Assert.False(oForm.tbMain.Visible)
                ' The view toolbar was never touched and is expected to stay visible.
                Assert.True(oForm.tbView.Visible)
                Assert.Equal(DockState.DockLeft, CType(pField(oForm, "oDockLayers"), DockContent).DockState)
                ' The data panel keeps its default place in the document area.
                Assert.Equal(DockState.Document, CType(pField(oForm, "oDockData"), DockContent).DockState)
                oForm.Close()
            End Using
        End Sub

        <Fact>
        Public Sub SavedWorkspaceRestoresHiddenToolbar()
            ' A unique name keeps this workspace apart from any others on disk.
            Dim sName As String = "ws" & Guid.NewGuid.ToString("N")
            Using oForm As frmMain = pShow()
                ' The handler is registered before the click that opens the dialog: it types the
                ' name and saves, with the pens bar already shown by the next line.
                OnDialog(Of frmManageWorkspaces)(Sub(oDialog)
                                                      oDialog.txtName.Text = sName
                                                      oDialog.cmdSave.PerformClick()
                                                  End Sub)
                oForm.mnuViewBarsPens.PerformClick()
                oForm.btnWorkspacesManage.PerformClick()
                ' After saving, every workspace button fits on the bar instead of moving to its
                ' overflow.
                Assert.All(oForm.tbWorkspaces.Items.Cast(Of ToolStripItem), Sub(oButton) Assert.Equal(ToolStripItemPlacement.Main, oButton.Placement))
                oForm.tbMain.Visible = False
                ' The second click on the same entry hides the pens bar again, so the restore has
                ' two bars to bring back.
                oForm.mnuViewBarsPens.PerformClick()
                ' The restore entries sit in the same menu as mnuViewWorkspacesRestore and are
                ' found by their text.
                Dim oItem As ToolStripItem = oForm.mnuViewWorkspacesRestore.Owner.Items.Cast(Of ToolStripItem).Single(Function(o) o.Text = sName)
                oItem.PerformClick()
                Assert.True(oForm.tbMain.Visible)
                ' The pens bar, shown again, lays its buttons out in one row.
                Assert.All(oForm.tbPens.Items.Cast(Of ToolStripItem), Sub(oButton) Assert.True(oButton.Placement = ToolStripItemPlacement.Main AndAlso oForm.tbPens.ClientRectangle.Contains(oButton.Bounds)))
                ' The entry's Tag holds the saved workspace's file path, which is deleted here.
                File.Delete(oItem.Tag)
                oForm.Close()
            End Using
        End Sub

        <Fact>
        Public Sub SavedTemplateIsListed()
            Dim sName As String = "t" & Guid.NewGuid.ToString("N")
            Using oForm As frmMain = pShow()
                Dim sCaption As String = oForm.Text
                ' This handler answers the save-as-template dialog. The next handler is set only
                ' after that click, so each dialog gets its own handler.
                OnDialog(Of frmTemplates)(Sub(oDialog)
                                               oDialog.txtName.Text = sName
                                               oDialog.cmdOk.PerformClick()
                                           End Sub)
                oForm.mnuFileSaveAsTemplate.PerformClick()
                Dim oNames As New List(Of String)
                ' The manage dialog is used here only to read the listed template names.
                OnDialog(Of frmTemplates)(Sub(oDialog) oNames.AddRange(oDialog.lstTemplates.Items.Cast(Of Object).Select(Function(o) CStr(o.Name))))
                oForm.mnuFileManageTemplates.PerformClick()
                Assert.Contains(sName, oNames)
                ' Saving a template does not rename the window or attach a file to the open
                ' survey.
                Assert.Equal(sCaption, oForm.Text)
                oForm.Close()
            End Using
        End Sub

        ' Escape drops the point being placed and ends the new line into its layer.
        <Fact>
        Public Sub EscapeEndsEdit()
            Using oForm As frmMain = pShow()
                Dim oSurvey As cSurvey.cSurvey = pField(oForm, "oSurvey")
                Dim oTools As cEditDesignTools = pField(oForm, "oPlanTools")
                ' The line belongs to no layer yet, and it gets three points: (0,0), (1,1) and
                ' (2,2).
                Dim oItem As New cItemFreeHandLine(oSurvey, oSurvey.Plan, Nothing)
                For i As Integer = 0 To 2
                    oItem.Points.AddFromPaintPoint(New PointF(i, i))
                Next
                ' Selecting the borders layer before the item makes that layer the place where the
                ' ended line is put.
                oTools.SelectLayer(oSurvey.Plan.Layers(cLayers.LayerTypeEnum.Borders))
                oTools.SelectItem(oItem)
                pKey(oForm, Keys.Escape)
                Assert.False(oTools.IsInEdit)
                ' Three points become two: the last one was the point still being placed.
                Assert.Equal(2, oItem.Points.Count)
                Assert.Contains(oItem, oSurvey.Plan.Layers(cLayers.LayerTypeEnum.Borders).Items)
                oForm.Close()
            End Using
        End Sub

        <Fact>
        Public Sub PageKeysChangeItemPlaceInLayer()
            Using oForm As frmMain = pShow()
                Dim oSurvey As cSurvey.cSurvey = pField(oForm, "oSurvey")
                Dim oTools As cEditDesignTools = pField(oForm, "oPlanTools")
                Dim oItems As New List(Of cItem)
                For i As Integer = 0 To 2
                    ' Each border is added to the borders layer, so the three end up in one list
                    ' in creation order.
                    Dim oItem As cItem = CType(oSurvey.Plan.Layers(cLayers.LayerTypeEnum.Borders), Layers.cLayerBorders).CreateBorder("", "")
                    oItem.Points.AddFromPaintPoint(New PointF(i, i))
                    oItems.Add(oItem)
                Next
                Dim oLayerItems As cLayerItems = oItems(0).Layer.Items
                oTools.SelectItem(oItems(1))
                ' The map gets focus so the page keys act on the selected item.
                oForm.picMap.Focus()
                Application.DoEvents()
                pKey(oForm, Keys.PageUp Or Keys.Control)
                ' Ctrl+PageUp moves the middle item to the top, index 2.
                Assert.Equal(2, oLayerItems.IndexOf(oItems(1)))
                pKey(oForm, Keys.PageDown Or Keys.Shift)
                ' Shift+PageDown moves the same item to the bottom, index 0.
                Assert.Equal(0, oLayerItems.IndexOf(oItems(1)))
                Assert.True(oTools.Undo.IsUndoable)
                oForm.Close()
            End Using
        End Sub

        <Fact>
        Public Sub FirstRunShowsTheWorkspacesBarAndBarsPensAllThePensThenHidesThem()
            Using oForm As frmMain = NewWindow()
                ' On first run the workspaces bar sits fully inside the top panel: its right edge
                ' is at least 1 and not past the panel's width.
                Assert.InRange(oForm.tbWorkspaces.Right, 1, oForm.tsMain.TopToolStripPanel.Width)
                Dim oPlace As Point = oForm.tbWorkspaces.Location
                oForm.mnuViewBarsPens.PerformClick()
                Application.DoEvents()
                ' When shown, every pen button is placed on the bar instead of its overflow.
                Assert.All(oForm.tbPens.Items.Cast(Of ToolStripItem), Sub(oItem) Assert.Equal(ToolStripItemPlacement.Main, oItem.Placement))
                ' Hidden again, the pens bar leaves the workspaces bar where it was.
                oForm.mnuViewBarsPens.PerformClick()
                Application.DoEvents()
                Assert.Equal(oPlace, oForm.tbWorkspaces.Location)
                oForm.Close()
            End Using
        End Sub

        <Fact>
        Public Sub WiderWindowKeepsTheToolsAndWorkspacesBarsInTheTopPanel()
            Using oForm As frmMain = NewWindow()
                ' The wider width runs first, then the window is narrowed, so both a grow and a
                ' shrink are checked.
                For Each iWidth As Integer In {1600, 1024}
                    oForm.Width = iWidth
                    Application.DoEvents()
                    For Each oToolbar As ToolStrip In {oForm.tbDesign, oForm.tbWorkspaces}
                        ' The message names the bar and the width, so a failure shows which case
                        ' broke.
                        Assert.True(oToolbar.Visible AndAlso oForm.tsMain.TopToolStripPanel.ClientRectangle.Contains(oToolbar.Bounds), oToolbar.Name & " at " & iWidth)
                    Next
                Next
                oForm.Close()
            End Using
        End Sub
    End Class
End Namespace
