Imports cSurveyPC
Imports cSurveyPC.cSurvey
Imports cSurveyPC.cSurvey.Design.Items
Imports cSurveyPC.cSurvey.Helper.ImExport
Imports cSurveyPC.cSurvey.Helper.Printing
Imports cSurveyPC.cSurvey.Design
Imports System.IO.Directory
Imports System.IO.Path
Imports System.IO
Imports System.Drawing.Imaging
Imports cSurveyPC.cSurvey.Helper
Imports System.Linq
Imports System.Drawing
Imports System.Drawing.Printing
Imports System.Drawing.Drawing2D
Imports cSurveyPC.cSurvey.Helper.Editor
Imports TD
Imports Ionic.Zip
Imports cSurveyPC.cSurvey.Export
Imports cSurveyPC.cSurvey.Export.Raster
Imports cSurveyPC.cSurvey.Export.Vector
Imports cSurveyPC.cSurvey.Helper.Polygon
Imports WeifenLuo.WinFormsUI.Docking
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.Utils
Imports DevExpress.XtraBars
Imports System.Windows.Forms.VisualStyles
Imports DevExpress.XtraBars.Docking2010
Imports DevExpress.XtraBars.Docking2010.Customization
Imports System.Web
Imports GeoUtility.GeoObject
Imports Ionic.Zlib
Imports Diacritics.Extensions
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraTreeList.Nodes
Imports DevExpress.XtraGrid.Views.BandedGrid
Imports BrightIdeasSoftware

Namespace cSurveyPC
Partial Public Class frmMain
    Inherits cForm

    ''' <summary>
    ''' Shared by the design and view menus: it opens the object property panel and always lands on
    ''' its main tab, whichever tab was last shown.
    ''' </summary>
    Private Sub mnuDesignObjectProp_Click(sender As Object, e As EventArgs) Handles mnuDesignObjectProp.Click, mnuViewObjectProp.Click
        pObjectPropShow(True)
        tabObjectProp.SelectTab(tabObjectPropMain)
    End Sub

    Private Sub mnuDesignEndEdit_Click(sender As Object, e As EventArgs) Handles mnuDesignEndEdit.Click
        ' The end-edit commands only act while an item is being edited; afterwards all three
        ' end-edit controls are disabled together so none can fire on an item that is no longer in
        ' edit.
        If pGetCurrentDesignTools.IsInEdit Then
            pGetCurrentDesignTools.EndAndSelectItem()
            frmMFT.btnPenEndEdit.Enabled = False
            btnEndEdit.Enabled = False
            mnuDesignEndEdit.Enabled = False
            pMapInvalidate()
        End If

    End Sub


    Private Sub btnPenSmooting_CheckedChanged(sender As Object, e As EventArgs) Handles btnPenSmooting.CheckedChanged
        cboPensSmooting.Enabled = btnPenSmooting.Checked
    End Sub

    Private Sub btnPenSmooting_Click(sender As Object, e As EventArgs) Handles btnPenSmooting.Click
        ' The click only flips Checked; the CheckedChanged handler below then enables or disables
        ' the smoothing combo to match.
        btnPenSmooting.Checked = Not btnPenSmooting.Checked
    End Sub

    Private Sub cboPensSmooting_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboPensSmooting.SelectedIndexChanged
        ' The combo text is parsed with the current culture; the resulting value becomes the point
        ' precision used for pen smoothing.
        sPointPrecision = Single.Parse(cboPensSmooting.Text)
    End Sub

    Private Sub mnuAliasesRemove_Click(sender As Object, e As EventArgs) Handles mnuAliasesRemove.Click
        ' The grid's uncommitted new-row placeholder cannot be removed, so the command does
        ' nothing when that row is current.
        If Not grdTrigPointAliases.CurrentRow.IsNewRow Then
            grdTrigPointAliases.Rows.Remove(grdTrigPointAliases.CurrentRow)
        End If
    End Sub

    Private Sub mnuAliasesRemoveAll_Click(sender As Object, e As EventArgs) Handles mnuAliasesRemoveAll.Click
        grdTrigPointAliases.Rows.Clear()
    End Sub

    Private Sub btnViewer_Click(sender As Object, e As EventArgs) Handles btnViewer.Click
        pSurveyViewer()
    End Sub

    ''' <summary>
    ''' Where defaults to -1, meaning "infer the search target from the focused list"; any other
    ''' value selects that target directly.
    ''' </summary>
    Private Sub pFind(Optional Where As frmFind.FindWhereEnum = -1)
        If frmF Is Nothing Then
            frmF = New frmFind
            Dim oRegKey As Microsoft.Win32.RegistryKey
            ' CreateSubKey opens the key, creating it when absent, so the read below never starts
            ' from a missing key.
            oRegKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Tordebex\cSurvey",
                                                                        Microsoft.Win32.RegistryKeyPermissionCheck.ReadSubTree)

            Try
                ' The empty catch lets the window open at its default position when no saved
                ' position exists or it cannot be applied.
                StringToWindowSettings(oRegKey.GetValue("user.findposition"), frmF)
            Catch
            End Try
            oRegKey.Close()

        End If

        ' Under Mono the read fails once a copy of ours left a format serializable and another program
        ' (xclip) answers every format with its text: Find then opens without the clipboard's text.
        Dim sClipboard As String = ""
        Try
            sClipboard = Clipboard.GetText
        Catch
        End Try

        'prepare find data
        If sClipboard <> "" And sClipboard <> frmF.cboFind.Text Then frmF.cboFind.Text = sClipboard

        'respect select
        If Where = -1 Then
            ' The stations list wins only when it has the focus; otherwise the segments grid is
            ' the default target.
            If grdSegments.Focused Then
                frmF.cboFindWhere.SelectedIndex = frmFind.FindWhereEnum.Segments
            ElseIf lvTrigPoints.Focused Then
                frmF.cboFindWhere.SelectedIndex = frmFind.FindWhereEnum.TrigPoints
            Else
                frmF.cboFindWhere.SelectedIndex = frmFind.FindWhereEnum.Segments
            End If
        Else
            frmF.cboFindWhere.SelectedIndex = Where
        End If

        ' Showing it with this form as owner keeps the find window above the main window.
        frmF.Show(Me)

    End Sub
    Private Sub mnuEditFind_Click(sender As Object, e As EventArgs) Handles mnuEditFind.Click
        pFind()
    End Sub

    Private Sub frmThp_FormClosed(sender As Object, e As FormClosedEventArgs) Handles frmThP.FormClosed
        Dim Regkey As Microsoft.Win32.RegistryKey
        Regkey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(
                 "Software\Tordebex\cSurvey", Microsoft.Win32.RegistryKeyPermissionCheck.ReadWriteSubTree)
        ' The window's position is saved under the same value name that pFind reads when it builds
        ' the next find window.
        Regkey.SetValue("user.therionpadposition",
        WindowSettingsToString(frmThP))

        Regkey.Close()
        Regkey.Dispose()
        frmThP = Nothing
    End Sub

    Private Sub frmF_FormClosed(sender As Object, e As FormClosedEventArgs) Handles frmF.FormClosed
        Dim Regkey As Microsoft.Win32.RegistryKey
        Regkey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(
                 "Software\Tordebex\cSurvey", Microsoft.Win32.RegistryKeyPermissionCheck.ReadWriteSubTree)
        Regkey.SetValue("user.findposition",
        WindowSettingsToString(frmF))

        Regkey.Close()
        Regkey.Dispose()
        frmF = Nothing
    End Sub

    ' A closed window is disposed: clearing the reference makes the next use build a new one.
    Private Sub frmD_FormClosed(sender As Object, e As FormClosedEventArgs) Handles frmD.FormClosed
        frmD = Nothing
    End Sub

    ''' <summary>
    ''' Bound to both FormClosed and Disposed, so the reference is cleared however the progress
    ''' window goes away; the common EventArgs parameter lets one method serve both events.
    ''' </summary>
    Private Sub frmProg_FormClosed(sender As Object, e As EventArgs) Handles frmProg.FormClosed, frmProg.Disposed
        frmProg = Nothing
    End Sub

    Private Sub frmS_FormClosed(sender As Object, e As FormClosedEventArgs) Handles frmS.FormClosed
        frmS = Nothing
    End Sub

    Private Sub frmV_FormClosed(sender As Object, e As FormClosedEventArgs) Handles frmV.FormClosed
        frmV = Nothing
    End Sub

    Private Sub frmF_OnFind(Sender As Object, e As frmFind.cFindEventArg) Handles frmF.OnFind
        ' The search text is lowered here, and every cell value is lowered before comparison, so
        ' all three match modes ignore case.
        Dim Text As String = e.Text.ToLower
        Dim bWholeWord As Boolean = e.WholeWord
        Dim bUseJollyChar As Boolean = e.UseJollyChars
        Dim Where As frmFind.FindWhereEnum = e.Where

        ' e.Cancel is passed ByRef, so a cancel set by the Escape key during the scan is written
        ' back to the event arguments.
        pSurveyFind(Text, bWholeWord, bUseJollyChar, Where, e.Cancel)
    End Sub

    ''' <summary>
    ''' Search modes: with UseJollyChar the lowered text is a Like pattern matched against the whole
    ''' cell; with WholeWord the whole cell must equal it; otherwise it must occur anywhere in the
    ''' cell. Pattern characters in the text keep their Like meaning in the default mode too.
    ''' </summary>
    Private Sub pSurveyFind(ByVal Text As String,
                            ByVal WholeWord As Boolean,
                            ByVal UseJollyChar As Boolean,
                            ByVal Where As frmFind.FindWhereEnum,
                            ByRef Cancel As Boolean)

        ' Pushes the wait cursor; the Pop at the end restores the previous one.
        oMousePointer.Push(Cursors.WaitCursor)

        Dim bFound As Boolean = False
        Dim bRestarted As Boolean = False

        Select Case Where
            Case frmFind.FindWhereEnum.Segments
                'check cursor start
                pSegmentsShow(True)
                ' The scan starts after the current cell: the column index is incremented before
                ' each read. With 5 columns and the current cell at row 3, column 2, it reads row
                ' 3 columns 3 and 4, then row 4 from column 0.
                Dim oInitialCell As Point = grdSegments.CurrentCellAddress
                Dim iRowIndex As Integer = oInitialCell.Y
                Dim iColIndex As Integer = oInitialCell.X

                Dim iColMax As Integer = grdSegments.Columns.Count
                Dim iRowMax As Integer = grdSegments.Rows.Count

                Do
                    ' The last grid row is excluded from the scan by the minus one.
                    While iRowIndex < (iRowMax - 1)
                        ' The status bar shows the row index being scanned.
                        pStatusSet(String.Format(GetLocalizedString("main.textpart92"), iRowIndex))


                        While iColIndex < iColMax - 1
                            ' Holding Escape during the scan sets Cancel, which stops both loops
                            ' and skips the found/not-found handling.
                            If GetAsyncKeyState(Keys.Escape) Then Cancel = True
                            iColIndex += 1
                            'active column control


                            Dim oValue As Object = grdSegments.Rows(iRowIndex).Cells(iColIndex).Value
                            Dim sValue As String
                            ' A null cell value makes ToString throw; it is treated as empty text
                            ' so the scan continues.
                            Try
                                sValue = oValue.ToString
                            Catch ex As Exception
                                sValue = ""
                            End Try

                            If UseJollyChar Then
                                bFound = (sValue.ToLower Like Text)
                            ElseIf WholeWord Then
                                bFound = (sValue.ToLower = Text)
                            Else
                                bFound = (sValue.ToLower Like "*" & Text & "*")
                            End If

                            If bFound Or Cancel Then Exit While
                        End While

                        If bFound Or Cancel Then Exit While
                        iRowIndex += 1
                        ' Setting the column to -1 makes the next row start at column 0 after the
                        ' increment.
                        iColIndex = -1
                    End While

                    'condizioni di uscita
                    If Not Cancel Then
                        ' On a match the found cell becomes the current cell and the grid takes
                        ' focus, so a repeated search continues from there.
                        If bFound Then
                            grdSegments.CurrentCell = grdSegments.Rows(iRowIndex).Cells(iColIndex)
                            grdSegments.Focus()
                        Else
                            ' The offer to wrap to the top is made only once per search; after a
                            ' restarted scan with no match the search just ends.
                            If Not bRestarted Then
                                If MsgBox(GetLocalizedString("main.warning7"),
                                        MsgBoxStyle.Question + MsgBoxStyle.YesNo,
                                        GetLocalizedString("main.warningtitle")) = MsgBoxResult.Yes Then
                                    iRowIndex = 0
                                    bRestarted = True

                                    ' Continue Do reruns the scan from row 0; Exit Do below ends
                                    ' the search in every other case.
                                    Continue Do
                                End If
                            End If


                        End If
                    End If
                    Exit Do
                Loop


            Case frmFind.FindWhereEnum.TrigPoints
                pTrigpointsShow(True)
                ' The search starts just after the selected station; with no selection
                ' SelectedIndex is -1, so it starts at index 0.
                Dim iIndex As Integer = lvTrigPoints.SelectedIndex + 1
                Dim itemMax As Integer = lvTrigPoints.Items.Count

                Do
                    ' Every station up to the last one is searched.
                    While iIndex < itemMax
                        pStatusSet(String.Format(GetLocalizedString("main.textpart92"), iIndex))

                        For Each oCulumn As OLVColumn In lvTrigPoints.Columns
                            If GetAsyncKeyState(Keys.Escape) Then Cancel = True

                            Dim sValue As String
                            ' Each column's subitem text of the station row is compared, in column
                            ' order.
                            sValue = lvTrigPoints.GetItem(iIndex).SubItems(oCulumn.Index).Text

                            If UseJollyChar Then
                                bFound = (sValue.ToLower Like Text)
                            ElseIf WholeWord Then
                                bFound = (sValue.ToLower = Text)
                            Else
                                bFound = (sValue.ToLower Like "*" & Text & "*")
                            End If

                            If bFound Or Cancel Then Exit For
                        Next

                        If bFound Or Cancel Then Exit While
                        iIndex += 1
                    End While

                    If Not Cancel Then
                        If bFound Then
                            ' Selecting the row object moves the list selection to the found
                            ' station, so the next search starts after it.
                            lvTrigPoints.SelectedObject = lvTrigPoints.GetItem(iIndex).RowObject
                            lvTrigPoints.Focus()
                        Else
                            If Not bRestarted Then
                                If MsgBox(GetLocalizedString("main.warning7"),
                                        MsgBoxStyle.Question + MsgBoxStyle.YesNo,
                                        GetLocalizedString("main.warningtitle")) = MsgBoxResult.Yes Then
                                    ' The wrap restarts from the first station; as in the segments
                                    ' branch, it is offered only once.
                                    iIndex = 0
                                    bRestarted = True
                                    Continue Do
                                End If
                            End If


                        End If
                    End If
                    Exit Do
                Loop

        End Select

        oMousePointer.Pop()
    End Sub

    Private Sub mnuTrigPointsFind_Click(sender As Object, e As EventArgs) Handles mnuTrigPointsFind.Click
        pFind(frmFind.FindWhereEnum.TrigPoints)
    End Sub

    Private Sub mnuSegmentsFind_Click(sender As Object, e As EventArgs) Handles mnuSegmentsFind.Click
        pFind(frmFind.FindWhereEnum.Segments)
    End Sub

    Private Sub mnuFileTherion_Click(sender As Object, e As EventArgs) Handles mnuFileTherion.Click
        pSurveyTherionPad()
    End Sub

    Private Sub pSurveyTherionPad()
        ' The pad window is created once and reused until its FormClosed handler clears the
        ' reference; its saved position is applied only at creation.
        If frmThP Is Nothing Then
            frmThP = New frmTherionPad
            Dim oRegKey As Microsoft.Win32.RegistryKey
            oRegKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Tordebex\cSurvey",
                                                                        Microsoft.Win32.RegistryKeyPermissionCheck.ReadSubTree)
            Try
                StringToWindowSettings(oRegKey.GetValue("user.therionpadposition"), frmThP)
            Catch
            End Try

            oRegKey.Close()
            oRegKey.Dispose()
        End If

        ' BringToFront raises an already open pad above other windows.
        frmThP.Show()
        frmThP.BringToFront()
    End Sub

    Private Sub frmThP_OnExport3D(Sender As frmTherionPad, Args As frmTherionPad.cOnTherionPadEventArgs) Handles frmThP.OnExport3D
        ' The proposed file name is the survey file's base name with the model extension, without
        ' its folder.
        Dim sDestFileName As String = Path.GetFileNameWithoutExtension(Me.sFilename) & ".lox"

        Using oDlg As New SaveFileDialog
            With oDlg
                ' The order of these entries fixes the FilterIndex values read below, which count
                ' from 1.
                .Filter = GetLocalizedString("main.filetypeLOX") & " (*.LOX)|*.LOX|" &
                       GetLocalizedString("main.filetypeCompass") & " (*.PLT)|*.PLT|" &
                       GetLocalizedString("main.filetypeSurvex") & " (*.3D)|*.3D|" &
                       GetLocalizedString("main.filetypeDXF") & " (*.DXF)|*.DXF|" &
                       GetLocalizedString("main.filetypeShapeFile") & " (*.SHP)|*.SHP|" &
                       GetLocalizedString("main.filetypeVRML") & " (*.VRML)|*.VRML|" &
                       GetLocalizedString("main.filetype3DMF") & " (*.3DMF)|*.3DMF|" &
                       GetLocalizedString("main.filetypeKML") & " (*.KML)|*.KML"

                .FilterIndex = 1

                .FileName = sDestFileName

                If .ShowDialog(Me) = DialogResult.OK Then
                    sDestFileName = .FileName
                    Args.Filename = sDestFileName

                    Dim sFmt As String = "loch"
                    ' The format is chosen by the filter picked, not by the typed extension: for
                    ' example choosing the third entry exports Survex data even if the name ends
                    ' in .lox.
                    Select Case .FilterIndex
                        Case 1
                            sFmt = "loch"
                        Case 2
                            sFmt = "compass"
                        Case 3
                            sFmt = "survex"
                        Case 4
                            sFmt = "dxf"
                        Case 5
                            sFmt = "esri"
                        Case 6
                            sFmt = "vrml"
                        Case 7
                            sFmt = "3dmf"
                        Case 8
                            sFmt = "kml"
                    End Select

                    ' The path is wrapped in double quotes so paths with spaces stay one argument
                    ' of the Therion export command; a False result from the export is reported to
                    ' the pad as Args.Error, with its text in Args.Output.
                    Args.Error = Not pSurveyExportToTherion("export model -fmt " & sFmt & " -output " & Chr(34) & sDestFileName & Chr(34),
                                                            Args.Output)

                Else
                    ' Cancel tells the pad that the dialog was dismissed and nothing was exported.
                    Args.Cancel = True
                End If
            End With
        End Using
    End Sub

    Private Sub frmThP_OnExportPlan(Sender As frmTherionPad, Args As frmTherionPad.cOnTherionPadEventArgs) Handles frmThP.OnExportPlan
        Dim sDestFileName As String = Path.GetFileNameWithoutExtension(Me.sFilename) & ".pdf"

        Using oDlg As New SaveFileDialog
            With oDlg
                .Filter = GetLocalizedString("main.filetypePDF") & " (*.PDF)|*.PDF|" &
                       GetLocalizedString("main.filetypeSVG") & " (*.SVG)|*.SVG|" &
                       GetLocalizedString("main.filetypeDXF") & " (*.DXF)|*.DXF"

                .FilterIndex = 1

                .FileName = sDestFileName

                If .ShowDialog(Me) = DialogResult.OK Then
                    sDestFileName = .FileName
                    Dim sFmt As String

                    ' Unlike the 3D export, the format here follows the chosen file's extension;
                    ' any extension other than .svg or .dxf exports PDF.
                    Select Case GetExtension(sDestFileName).ToLower
                        Case ".svg"
                            sFmt = "svg"
                        Case ".dxf"
                            sFmt = "dxf"
                        Case Else
                            sFmt = "pdf"
                    End Select

                    Args.Filename = sDestFileName

                    ' The plan export uses the plan projection; the profile export below is the
                    ' same except for the extended projection.
                    Args.Error = Not pSurveyExportToTherion("export map -proj plan -fmt " & sFmt & " -output " & Chr(34) & sDestFileName & Chr(34),
                                                            Args.Output)

                Else
                    Args.Cancel = True
                End If
            End With
        End Using

    End Sub

    Private Sub frmThP_OnExportProfile(Sender As frmTherionPad, Args As frmTherionPad.cOnTherionPadEventArgs) Handles frmThP.OnExportProfile
        Dim sDestFileName As String = Path.GetFileNameWithoutExtension(Me.sFilename) & ".pdf"

        Using oDlg As New SaveFileDialog
            With oDlg
                .Filter = GetLocalizedString("main.filetypePDF") & " (*.PDF)|*.PDF|" &
                       GetLocalizedString("main.filetypeSVG") & " (*.SVG)|*.SVG|" &
                       GetLocalizedString("main.filetypeDXF") & " (*.DXF)|*.DXF"

                .FilterIndex = 1

                .FileName = sDestFileName

                If .ShowDialog(Me) = DialogResult.OK Then
                    sDestFileName = .FileName
                    Dim sFmt As String

                    Select Case GetExtension(sDestFileName).ToLower
                        Case ".svg"
                            sFmt = "svg"
                        Case ".dxf"
                            sFmt = "dxf"
                        Case Else
                            sFmt = "pdf"
                    End Select

                    Args.Filename = sDestFileName
                    ' Same command as the plan export with the extended projection, so the profile
                    ' is drawn as an extended elevation.
                    Args.Error = Not pSurveyExportToTherion("export map -proj extended -fmt " & sFmt & " -output " & Chr(34) & sDestFileName & Chr(34),
                                                            Args.Output)

                Else
                    Args.Cancel = True
                End If
            End With
        End Using
    End Sub

    Private Sub mnuViewBarsLog_Click(sender As Object, e As EventArgs) Handles mnuViewBarsLog.Click
        ' The log console dock is toggled between shown and hidden.
        oDockConsole.Visible = Not oDockConsole.Visible
    End Sub

    Private Sub oTools_OnTrigPointSelect(Sender As Object, ToolEventArgs As cEditTools.cEditBaseToolsEventArgs) Handles oTools.OnTrigPointSelect
        ' The previous station's edits are saved before the new station is loaded into the editor,
        ' so changes are not lost when the selection moves.
        pTrigPointSave(ToolEventArgs.PreviousTrigpoint)
        pTrigpointLoad(ToolEventArgs.CurrentTrigpoint)

        ' Both plan and profile plots are redrawn with the current options.
        oSurvey.Plan.Plot.Redraw(oCurrentOptions)
        oSurvey.Profile.Plot.Redraw(oCurrentOptions)
        ' Clipboard commands are realigned at once, without the timer used when the designer dock
        ' is left.
        pClipboardAlign()
        pTrigpointItemSelect()
    End Sub

    Private Function pGetCurrentControlInsidePanels(ParentPanel As Control) As Control
        ' The recursion descends through the child that contains the focus until no child does,
        ' which gives the control that really has focus (under Mono the ActiveControl chain of the
        ' docks stops at the last dock shown).
        For Each oControl As Control In ParentPanel.Controls
            ' If() returns the focused child found deeper down, or this control when none of its
            ' children holds the focus; a panel with no focused child gives Nothing.
            If oControl.ContainsFocus Then Return If(pGetCurrentControlInsidePanels(oControl), oControl)
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Chooses command states from the control that really has the focus: the segments grid, the
    ''' stations list, or otherwise the design. Any exception is swallowed, which can leave only
    ''' part of the states updated.
    ''' </summary>
    Private Sub pClipboardAlign()
        'check current control
        Try
            Dim oControl As Control = pGetCurrentControlInsidePanels(Me)
            If oControl Is grdSegments Then
                Dim oSegment As cSurvey.cSegment = pGetCurrentTools().CurrentSegment
                ' Copy needs both at least one segment selected in the grid and a current segment;
                ' cut and delete also need that segment to be unlocked.
                Dim bCanCopy As Boolean = pSegmentsFromGridSelection(True).Count > 0 AndAlso Not IsNothing(oSegment)

                Dim isLocked As Boolean = oSegment IsNot Nothing AndAlso oSegment.GetLocked

                'segments
                mnuEditCut.Enabled = bCanCopy AndAlso Not isLocked
                mnuEditCopy.Enabled = bCanCopy
                mnuEditDelete.Enabled = bCanCopy AndAlso Not isLocked
                btnCut.Enabled = bCanCopy AndAlso Not isLocked
                btnCopy.Enabled = bCanCopy
                btnDelete.Enabled = bCanCopy AndAlso Not isLocked

                'design
                mnuDesignItemCut.Enabled = bCanCopy AndAlso Not isLocked
                mnuDesignItemCopy.Enabled = bCanCopy
                mnuDesignItemDelete.Enabled = bCanCopy AndAlso Not isLocked
                frmMFT.btnPenCut.Enabled = bCanCopy
                frmMFT.btnPenCopy.Enabled = bCanCopy
                frmMFT.btnPenDelete.Enabled = bCanCopy

                'check format
                Dim bCanPaste As Boolean = pClipboardCheckDataFormat()
                Dim bCanPaste2 As Boolean = pClipboardCheckDesignExtraFormats()
                ' Paste is offered when the clipboard holds either the segment data format or one
                ' of the extra design formats.
                Dim bCanPasteF As Boolean = bCanPaste Or bCanPaste2
                btnPaste.Enabled = bCanPasteF
                mnuEditPaste.Enabled = bCanPasteF
                'design
                mnuDesignItemPaste.Enabled = bCanPasteF
                mnuDesignItemPasteSpecial.Enabled = bCanPasteF
                ' The pen toolbar's paste stays disabled while the segments grid has the focus.
                frmMFT.btnPenPaste.Enabled = False
            ElseIf oControl Is lvTrigPoints Then

                ' With the stations list focused every edit and design clipboard command is
                ' disabled; the pen toolbar buttons keep their last state.
                mnuEditCut.Enabled = False
                mnuEditCopy.Enabled = False
                mnuEditPaste.Enabled = False

                mnuEditDelete.Enabled = False
                btnCut.Enabled = False
                btnCopy.Enabled = False
                btnPaste.Enabled = False
                btnDelete.Enabled = False

                'design
                mnuDesignItemCut.Enabled = False
                mnuDesignItemCopy.Enabled = False
                mnuDesignItemPaste.Enabled = False
                mnuDesignItemPasteSpecial.Enabled = False
                mnuDesignItemDelete.Enabled = False
            Else 'disable everything
                ' Without a current design only cut and delete are disabled before leaving; copy
                ' and paste keep their previous state.
                If oCurrentDesign Is Nothing Then
                    mnuEditCut.Enabled = False
                    mnuEditDelete.Enabled = False
                    btnCut.Enabled = False
                    btnDelete.Enabled = False

                    'design
                    mnuDesignItemCut.Enabled = False
                    mnuDesignItemDelete.Enabled = False
                    Exit Sub
                End If

                Dim oItem As cSurvey.Design.cItem = pGetCurrentDesignTools.CurrentItem
                Dim bCanDoBasic As Boolean = Not (oItem Is Nothing)
                If bCanDoBasic Then
                    ' Segment and marker items are excluded from cut, copy and delete even when
                    ' they are the current item.
                    If TypeOf oItem Is cSurveyPC.cSurvey.Design.Items.cItemSegment Then
                        bCanDoBasic = False
                    ElseIf TypeOf oItem Is cSurveyPC.cSurvey.Design.Items.cItemMarker Then
                        bCanDoBasic = False
                    End If
                End If
                Dim bCanDeleteItem As Boolean = bCanDoBasic AndAlso oItem.CanBeDeleted
                ' Cut removes the item, so it is allowed exactly when delete is.
                Dim bCanCutItem As Boolean = bCanDeleteItem
                Dim bCanCopyItem As Boolean = bCanDoBasic

                'draw
                mnuEditCut.Enabled = bCanCutItem
                mnuEditCopy.Enabled = bCanCopyItem
                mnuEditDelete.Enabled = bCanDeleteItem
                btnCut.Enabled = bCanCutItem
                btnCopy.Enabled = bCanCopyItem
                btnDelete.Enabled = bCanDeleteItem

                mnuDesignItemCut.Enabled = bCanCutItem
                mnuDesignItemCopy.Enabled = bCanCopyItem
                mnuDesignItemDelete.Enabled = bCanDeleteItem
                frmMFT.btnPenCut.Enabled = bCanCutItem
                frmMFT.btnPenCopy.Enabled = bCanCopyItem
                frmMFT.btnPenDelete.Enabled = bCanDeleteItem

                'check format
                Dim bCanPasteDesign As Boolean = pClipboardCheckDesignFormat()
                Dim bCanPasteF As Boolean = bCanPasteDesign
                btnPaste.Enabled = bCanPasteF
                mnuEditPaste.Enabled = bCanPasteF
                'design
                mnuDesignItemPaste.Enabled = bCanPasteF
                mnuDesignItemPasteSpecial.Enabled = bCanPasteF
                frmMFT.btnPenPaste.Enabled = bCanPasteF

            End If

        Catch Ex As Exception

        End Try
    End Sub

    Private Sub tmrClipboard_Tick(sender As Object, e As EventArgs) Handles tmrClipboard.Tick
        ' The timer works as a one-shot delay: it stops itself before realigning.
        tmrClipboard.Stop()
        pClipboardAlign()
    End Sub

    ' The map's floating toolbar stays with the map; the clipboard commands follow the dock that takes the focus.
    Private Sub oDockDesigner_Leave(sender As Object, e As EventArgs) Handles oDockDesigner.Leave
        pFloatingToolbarHide()
        ' Stopping before starting restarts the interval, so the realignment runs once the focus
        ' has settled in the newly active dock.
        tmrClipboard.Stop()
        tmrClipboard.Start()
    End Sub

    Private Sub chkDesignStyle0_CheckedChanged(sender As Object, e As EventArgs) Handles chkDesignStyle0.CheckedChanged
        ' The three style checkboxes act as one choice; the style guard stops re-entry when this
        ' handler sets the others, whose own handlers see Checked False and do nothing.
        If oCurrentOptions.DesignStyle <> cOptions.DesignStyleEnum.Design And chkDesignStyle0.Checked Then
            oCurrentOptions.DesignStyle = cOptions.DesignStyleEnum.Design
            chkDesignStyle0.Checked = True
            chkDesignStyle1.Checked = False
            chkDesignStyle2.Checked = False
            ' The combine colour mode applies only to the areas and combined styles, so it is
            ' disabled for plain design.
            pnlDesignCombineColorMode.Enabled = False
            pMapInvalidate()
        End If
    End Sub

    Private Sub chkDesignStyle1_CheckedChanged(sender As Object, e As EventArgs) Handles chkDesignStyle1.CheckedChanged
        If oCurrentOptions.DesignStyle <> cOptions.DesignStyleEnum.Areas And chkDesignStyle1.Checked Then
            oCurrentOptions.DesignStyle = cOptions.DesignStyleEnum.Areas
            chkDesignStyle0.Checked = False
            chkDesignStyle1.Checked = True
            chkDesignStyle2.Checked = False
            pnlDesignCombineColorMode.Enabled = True
            pMapInvalidate()
        End If
    End Sub

    Private Sub chkDesignStyle2_CheckedChanged(sender As Object, e As EventArgs) Handles chkDesignStyle2.CheckedChanged
        If oCurrentOptions.DesignStyle <> cOptions.DesignStyleEnum.Combined And chkDesignStyle2.Checked Then
            oCurrentOptions.DesignStyle = cOptions.DesignStyleEnum.Combined
            chkDesignStyle0.Checked = False
            chkDesignStyle1.Checked = False
            chkDesignStyle2.Checked = True
            pnlDesignCombineColorMode.Enabled = True
            pMapInvalidate()
        End If
    End Sub

    ''' <summary>
    ''' Enter applies the typed angle to all items returned by the current design; a non-numeric
    ''' angle or any other failure is swallowed and nothing changes.
    ''' </summary>
    Private Sub txtDesignRotate_PreviewKeyDown(sender As Object, e As PreviewKeyDownEventArgs) Handles txtDesignRotate.PreviewKeyDown

        If e.KeyCode = Keys.Enter Then
            Try
                If oCurrentDesign IsNot Nothing Then
                    With oCurrentDesign
                        Dim sAngle As Single = CSng(txtDesignRotate.Text)
                        Dim oBounds As RectangleF = oCurrentDesign.GetBounds(oCurrentOptions)
                        Dim oCenter As PointF
                        If chkDesignRotateCenterOnOrigin.Checked Then
                            oCenter = New PointF(0, 0)
                        Else
                            ' The pivot is the centre of the design's bounds: a box at left 10,
                            ' top 20, width 100, height 40 rotates about (60, 40).
                            oCenter = New PointF(oBounds.Left + oBounds.Width / 2,
                                                 oBounds.Top + oBounds.Height / 2)
                        End If


                        ' The items are gathered into one cItemItems, tied to the current layer,
                        ' so the rotation is applied to them as a group.
                        Dim oSel As New cItemItems(oSurvey, oCurrentDesign, pGetCurrentDesignTools.CurrentLayer)
                        oSel.AddRange(.GetAllItems)
                        oSel.RotateAt(oCenter, sAngle)
                    End With

                    'update object property
                    pObjectPropertyLoad()
                    pMapInvalidate()
                End If

            Catch ex As Exception

            End Try
        End If
    End Sub

    Private Sub txtDesignScaleHeight_ValueChanged(sender As Object, e As EventArgs) Handles txtDesignScaleHeight.ValueChanged
        Try
            If oCurrentDesign IsNot Nothing Then
                With oCurrentDesign
                    Dim oBounds As RectangleF = oCurrentDesign.GetBounds(oCurrentOptions)
                    ' The box holds a percentage: 150 gives a factor of 1.5, applied only
                    ' vertically and relative to the items' current size.
                    Dim sScale As Single = CSng(CDbl(txtDesignScaleHeight.Text) / 100)

                    Dim oSel As New cItemItems(oSurvey, oCurrentDesign, pGetCurrentDesignTools.CurrentLayer, cIItem.cItemCategoryEnum.None)
                    oSel.AddRange(.GetAllItems)
                    ' A width factor of 1 keeps the horizontal size unchanged.
                    oSel.ResizeBy(1, sScale)
                End With

                'update object property

                pObjectPropertyLoad()
                pMapInvalidate()
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub txtDesignScaleWidth_ValueChanged(sender As Object, e As EventArgs) Handles txtDesignScaleWidth.ValueChanged
        Try
            If oCurrentDesign IsNot Nothing Then
                With oCurrentDesign
                    'ingrandimento direzione X
                    Dim oBounds As RectangleF = oCurrentDesign.GetBounds(oCurrentOptions)
                    ' Same percentage rule as the height box, applied only horizontally.
                    Dim sScale As Single = CSng(CDbl(txtDesignScaleWidth.Text) / 100)

                    Dim oSel As New cItemItems(oSurvey, oCurrentDesign, pGetCurrentDesignTools.CurrentLayer, cIItem.cItemCategoryEnum.None)
                    oSel.AddRange(.GetAllItems)
                    oSel.ResizeBy(sScale, 1)
                End With

                'update object property

                pObjectPropertyLoad()
                pMapInvalidate()
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Same rotation as pressing Enter in the angle box, about the origin or the bounds centre;
    ''' without a current design the call on it fails and the empty catch leaves everything
    ''' unchanged.
    ''' </summary>
    Private Sub cmdDesignRotateRightByDegree_Click(sender As Object, e As EventArgs) Handles cmdDesignRotateRightByDegree.Click
        Try
            With oCurrentDesign
                Dim sAngle As Single = CSng(txtDesignRotate.Text)
                Dim oBounds As RectangleF = oCurrentDesign.GetBounds(oCurrentOptions)
                Dim oCenter As PointF
                If chkDesignRotateCenterOnOrigin.Checked Then
                    oCenter = New PointF(0, 0)
                Else
                    oCenter = New PointF(oBounds.Left + oBounds.Width / 2,
                                         oBounds.Top + oBounds.Height / 2)
                End If


                Dim oSel As New cItemItems(oSurvey, oCurrentDesign, pGetCurrentDesignTools.CurrentLayer)
                oSel.AddRange(.GetAllItems)
                oSel.RotateAt(oCenter, sAngle)
            End With

            'update object property
            pObjectPropertyLoad()
            pMapInvalidate()

        Catch ex As Exception

        End Try
    End Sub
End Class
End Namespace
