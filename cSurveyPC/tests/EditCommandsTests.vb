Imports cSurveyPC.cSurvey.Design
Imports cSurveyPC.cSurvey.Design.Items

Namespace cSurveyPC.Tests
    ' The Edit commands in the running window: the focus they act on, their keys, the lists after a cut and undo after an import.
    Public Class EditCommandsTests
        ' The grid of the data dock takes the focus, as a click on it gives it.
        Private Shared Sub pFocusGrid(Form As frmMain)
            ' The data dock is activated before the grid takes the focus, because the grid lives
            ' in that dock.
            CType(Field(Form, "oDockData"), cDockContent).Activate()
            Form.grdSegments.Focus()
            Wait()
        End Sub

        ' Rows selected in the grid as a click and a Ctrl+click select them.
        Private Shared Sub pSelectRows(Form As frmMain, ParamArray Rows() As Integer)
            ' The first listed row becomes current; then the first cell of each listed row is
            ' selected, so the selection covers all of them.
            Form.grdSegments.CurrentCell = Form.grdSegments.Rows(Rows(0)).Cells(0)
            For Each iRow As Integer In Rows
                Form.grdSegments.Rows(iRow).Cells(0).Selected = True
            Next
            Wait()
        End Sub

        ' A key pressed while Control has the focus, as the window first sees it (menu shortcuts included).
        Private Shared Sub pKey(Control As Control, Key As Keys)
            ' &H100 is WM_KEYDOWN; its wParam carries only the key code, while ProcessCmdKey gets
            ' the full Key with its modifiers, so menu shortcuts such as Ctrl+C can match.
            Dim oMessage As Message = Message.Create(Control.Handle, &H100, New IntPtr(Key And Keys.KeyCode), IntPtr.Zero)
            GetType(Control).GetMethod("ProcessCmdKey", iFlags).Invoke(Control, {oMessage, Key})
            Wait()
        End Sub

        <Fact>
        Public Sub AMapItemClickedIsCopiedAndPastedByTheKeys()
            Using oForm As frmMain = NewWindow(SurveyCalculateTests.NewSurvey())
                ' NewBorder leaves the map focused, so the keys act on the map item rather than on
                ' a grid or a text box.
                Dim oBorder As cItemFreeHandLine = NewBorder(oForm)
                Assert.True(oForm.picMap.Focused)
                pKey(oForm.picMap, Keys.Control Or Keys.C)
                pKey(oForm.picMap, Keys.Control Or Keys.V)
                Dim oItems As List(Of cItem) = oBorder.Layer.Items.ToList
                Assert.Equal(2, oItems.Count)
                Assert.NotSame(oBorder, oItems(1))
                ' The pasted item is a separate copy in the same layer, with all 4 points of the
                ' original.
                Assert.Equal(4, oItems(1).Points.Count)
            End Using
        End Sub

        ' Ctrl+Key typed while Control has the focus, as Mono's loop passes it: the shortcuts first, then the control.
        Private Shared Sub pCtrlKey(Control As Control, Key As Keys)
            ' Here wParam carries the whole Key value, and Ctrl is held while the message is
            ' processed, so code that reads the modifier state sees Ctrl down.
            Dim oMessage As Message = Message.Create(Control.Handle, &H100, New IntPtr(Key), IntPtr.Zero)
            HoldKey(Keys.ControlKey, True)
            ' If the shortcut pass does not consume the message, WndProc delivers it to the
            ' control itself, as a real keystroke would be.
            If Control.PreProcessControlMessage(oMessage) <> PreProcessControlState.MessageProcessed Then GetType(Control).GetMethod("WndProc", iFlags).Invoke(Control, {oMessage})
            HoldKey(Keys.ControlKey, False)
            Wait()
        End Sub

        <Fact>
        Public Sub CtrlCAndCtrlVEditATextBoxWhileOnTheMapTheyCopyTheItem()
            Using oForm As frmMain = NewWindow(SurveyCalculateTests.NewSurvey())
                NewBorder(oForm)
                Wait()
                Dim oBox As TextBox = oForm.txtPropLeft
                oBox.Focus()
                oBox.Text = "12.5"
                oBox.SelectAll()
                pCtrlKey(oBox, Keys.C)
                Assert.Equal("12.5", Clipboard.GetText)
                ' The caret goes to position 4, the end of "12.5", so pasting the copied text
                ' appends it.
                oBox.Select(4, 0)
                pCtrlKey(oBox, Keys.V)
                Assert.Equal("12.512.5", oBox.Text)
                oForm.picMap.Focus()
                ' On the map, the same key copies the drawn item, stored on the clipboard under
                ' cItem's full type name.
                pCtrlKey(oForm.picMap, Keys.C)
                Assert.True(Clipboard.ContainsData(GetType(cItem).FullName))
            End Using
        End Sub

        <Fact>
        Public Sub TheUndoWindowTakingBackTheLastStepDisablesUndo()
            Using oForm As frmMain = NewWindow()
                NewBorder(oForm)
                ' This click adds an undo step after the border, so undo is enabled before the
                ' undo window is used.
                MouseDown(oForm, MouseButtons.Left, New PointF(30, 30), True)
                Assert.True(oForm.btnUndo.Enabled)
                Run(oForm, "pUndoManager")
                Dim oUndoWindow As frmUndoManager = Field(oForm, "frmU")
                ' cmdUndo is a non-public field of the undo window, so it is read through
                ' reflection; clicking it removes the border and, with no step left, disables
                ' undo.
                CType(GetType(frmUndoManager).GetField("cmdUndo", iFlags).GetValue(oUndoWindow), Button).PerformClick()
                Assert.Empty(SurveyOf(oForm).Plan.GetAllItems.OfType(Of cItemFreeHandLine))
                Assert.False(oForm.btnUndo.Enabled)
            End Using
        End Sub

        <Fact>
        Public Sub ShotsSelectedInTheGridAreCopiedByEditCopy()
            Using oForm As frmMain = NewWindow(SurveyCalculateTests.NewSurvey())
                pFocusGrid(oForm)
                pSelectRows(oForm, 0, 1)
                Assert.True(oForm.mnuEditCopy.Enabled)
                oForm.mnuEditCopy.PerformClick()
                ' Each clipboard line is split on tabs and only its first two fields, the shot's
                ' from and to stations, are kept.
                Assert.Equal({"A" & vbTab & "B", "B" & vbTab & "C"}, Clipboard.GetText.Split({vbCrLf}, StringSplitOptions.RemoveEmptyEntries).Select(Function(s) String.Join(vbTab, s.Split(vbTab).Take(2))))
            End Using
        End Sub

        <Fact>
        Public Sub ACutShotsRowIsGoneFromTheGrid()
            Using oForm As frmMain = NewWindow(SurveyCalculateTests.NewSurvey())
                pFocusGrid(oForm)
                pSelectRows(oForm, 2)
                oForm.mnuEditCut.PerformClick()
                ' The grid's trailing new row is left out, so only the shots remain.
                Dim oRows As IEnumerable(Of DataGridViewRow) = oForm.grdSegments.Rows.Cast(Of DataGridViewRow).Where(Function(oRow) Not oRow.IsNewRow)
                Assert.Equal({"A-B", "B-C", "B-"}, oRows.Select(Function(oRow) oRow.Cells(oForm.colFrom.Index).Value & "-" & oRow.Cells(oForm.colTo.Index).Value))
                ' After the cut, station D must also be gone from the station list.
                Assert.DoesNotContain("D", oForm.lvTrigPoints.Items.Cast(Of ListViewItem).Select(Function(oItem) oItem.Text))
            End Using
        End Sub

        <Fact>
        Public Sub AnImportAnEditAndAnUndoKeepTheImportedShots()
            Using oForm As frmMain = NewWindow()
                ImportPocketTopo(oForm)
                ' The import itself adds no undo step.
                Assert.False(oForm.btnUndo.Enabled)
                pFocusGrid(oForm)
                TypeShot(oForm, 0, "1.0", "1.1", "9")
                Assert.True(oForm.btnUndo.Enabled)
                oForm.mnuEditUndo.PerformClick()
                ' Undo after one typed shot must bring back the three imported distances and leave
                ' nothing more to undo.
                Assert.Equal({5.678D, 3.21D, 1D}, SurveyOf(oForm).Segments.Select(Function(oSegment) oSegment.Distance))
                Assert.False(oForm.btnUndo.Enabled)
            End Using
        End Sub

        <Fact>
        Public Sub AfterAnUndoTheStationInfoShowsTheRestoredStation()
            Using oForm As frmMain = NewWindow()
                ImportPocketTopo(oForm)
                pFocusGrid(oForm)
                TypeShot(oForm, 0, "1.0", "1.1", "9")
                ' Station 1.1 stays selected through the undo, so its info list must refresh to
                ' the restored East value, formatted to two decimals.
                oForm.lvTrigPoints.SelectedObject = SurveyOf(oForm).TrigPoints("1.1")
                oForm.mnuEditUndo.PerformClick()
                Dim sX As String = SurveyOf(oForm).TrigPoints("1.1").East.ToString("0.00")
                Assert.Equal(sX, oForm.lvTrigpointInfo.Items.Cast(Of ListViewItem).Single(Function(o) o.Text = "X").SubItems(1).Text)
            End Using
        End Sub
    End Class
End Namespace
