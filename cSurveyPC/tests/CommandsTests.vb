Imports System.IO
Imports System.Reflection
Imports cSurveyPC.cSurvey
Imports cSurveyPC.cSurvey.Design
Imports cSurveyPC.cSurvey.Design.Items
Imports cSurveyPC.cSurvey.Design.Layers

Namespace cSurveyPC.Tests
    Public Class CommandsTests
        ''' <summary>
        ''' Reaches private as well as public instance members, so the tests can read the main
        ''' window's fields and call its private methods by name.
        ''' </summary>
        Private Const iFlags As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public

        ' The window with the sample survey (A-B-C-D and a splay) open, as the command line opens it.
        Private Shared Function pOpen(Optional Survey As cSurvey.cSurvey = Nothing) As frmMain
            ' Saves the given survey, or the shared sample when none is given, to a fresh
            ' temporary .csz file before opening it. Show followed by one DoEvents lets the queued
            ' load messages run before the test touches the window.
            Dim sFilename As String = Path.Combine(Path.GetTempPath, Path.GetRandomFileName & ".csz")
            If Survey Is Nothing Then Survey = SurveyCalculateTests.NewSurvey()
            Survey.Save(sFilename, cSurvey.cSurvey.SaveOptionsEnum.None)
            Dim oForm As New frmMain(New cCommandLineParameters({sFilename}))
            oForm.Show()
            Application.DoEvents()
            Return oForm
        End Function

        ''' <summary>
        ''' Looks for a field first and falls back to a property of the same name. A name that is
        ''' neither makes GetProperty return Nothing, and the call then fails with
        ''' NullReferenceException. Callers assign the returned Object straight to typed variables,
        ''' which relies on implicit narrowing conversions.
        ''' </summary>
        Private Shared Function pField(Form As frmMain, Name As String) As Object
            Dim oField As FieldInfo = GetType(frmMain).GetField(Name, iFlags)
            Return If(oField IsNot Nothing, oField.GetValue(Form), GetType(frmMain).GetProperty(Name, iFlags).GetValue(Form))
        End Function

        ''' <summary>
        ''' The design tool set the tests use to select items and layers and to read the current
        ''' selection, taken from the field named oPlanTools.
        ''' </summary>
        Private Shared Function pDesignTools(Form As frmMain) As Helper.Editor.cEditDesignTools
            Return pField(Form, "oPlanTools")
        End Function

        ' Lets the clipboard commands' timer run, as it does while the user moves on.
        Private Shared Sub pWait()
            ' Thirty sleeps of 10 ms, about 300 ms in all, each followed by a message pump so
            ' timer Tick handlers on the UI thread get their turn.
            For i As Integer = 1 To 30
                Threading.Thread.Sleep(10)
                Application.DoEvents()
            Next
        End Sub

        ' Brings the dock holding Control to the front and focuses Control.
        Private Shared Sub pFocus(Control As Control, Optional Dock As cDockContent = Nothing)
            ' The dock is activated first because a control on a hidden dock page cannot take the
            ' focus. The assertion stops the test here if focusing still failed, before a menu
            ' command can act on the wrong control.
            If Dock IsNot Nothing Then Dock.Activate()
            Control.Focus()
            Application.DoEvents()
            Assert.True(Control.Focused)
        End Sub

        <Fact>
        Public Sub CopyTwoShotsAndPasteThemIntoTheGrid()
            Using oForm As frmMain = pOpen()
                Dim oSurvey As cSurvey.cSurvey = pField(oForm, "oSurvey")
                With oForm.grdSegments
                    ' The rows the shot list shows (one a shot, in survey order).
                    If .Rows.Count <= 1 Then .Rows.Add(oSurvey.Segments.Count)
                    pFocus(oForm.grdSegments, pField(oForm, "oDockData"))
                    ' Mono's docked containers do not pass the focus up to the form's active control.
                    oForm.ActiveControl = oForm.grdSegments
                    ' The two selected cells lie in different rows and columns, so the copy has to
                    ' take whole shots for each row touched rather than single cells.
                    .ClearSelection()
                    .Rows(0).Cells(0).Selected = True
                    .Rows(1).Cells(2).Selected = True
                    CType(pField(oForm, "oTools"), Helper.Editor.cEditTools).SelectSegment(oSurvey.Segments(1))
                    ' The Copy menu's enabled state is set by the timer-driven command state, so
                    ' it is only checked after pWait.
                    pWait()
                    Assert.True(oForm.mnuEditCopy.Enabled)
                    oForm.mnuEditCopy.PerformClick()
                    ' Row 3 holds the splay B- of the sample (A-B, B-C, C-D, B-). Pasting there
                    ' inserts the two copied shots before it, which is why the list ends A-B, B-C,
                    ' B-. It is also why Segments(4) is the copied B-C with its 10 m distance.
                    .CurrentCell = .Rows(3).Cells(0)
                    pWait()
                    oForm.mnuEditPaste.PerformClick()
                End With
                Assert.Equal({"A-B", "B-C", "C-D", "A-B", "B-C", "B-"}, oSurvey.Segments.Select(Function(s) s.From & "-" & s.To).ToArray)
                Assert.Equal(10D, oSurvey.Segments(4).Distance)
                Assert.Equal("Ready", oForm.pnlStatusText.Text)

                ' With no cell selected nothing is pasted, and the log says why.
                Dim oLog As TextBox = pField(oForm, "txtLog")
                ' The log text is kept so the assertion below can tell that a message was added.
                ' The segment count staying at 6 shows that nothing was inserted.
                Dim sLog As String = oLog.Text
                oForm.grdSegments.ClearSelection()
                oForm.mnuEditPaste.PerformClick()
                Assert.Equal(6, oSurvey.Segments.Count)
                Assert.NotEqual(sLog, oLog.Text)
            End Using
        End Sub

        <Fact>
        Public Sub CutAnItemOnTheMapAndPasteIt()
            Using oForm As frmMain = pOpen()
                Dim oSurvey As cSurvey.cSurvey = pField(oForm, "oSurvey")
                Dim oLayer As cLayer = oSurvey.Plan.Layers(cLayers.LayerTypeEnum.Borders)
                ' CreateBorder already adds the new item to the Borders layer. That is why the
                ' layer is empty after the cut and holds exactly one item after the paste.
                Dim oItem As cItemFreeHandLine = CType(oLayer, cLayerBorders).CreateBorder("", "")
                oItem.Points.AddFromPaintPoint(New PointF(1, 1))
                oItem.Points.AddFromPaintPoint(New PointF(4, 5))
                pDesignTools(oForm).SelectItem(oItem)
                ' Focus goes to the map before Cut, just as the grid test focuses the grid before
                ' Copy.
                pFocus(oForm.picMap, pField(oForm, "oDockDesigner"))
                oForm.mnuEditCut.PerformClick()
                Assert.Empty(oLayer.Items)
                ' One pump lets the Paste command's enabled state refresh after the cut.
                Application.DoEvents()
                Assert.True(oForm.mnuEditPaste.Enabled)
                oForm.mnuEditPaste.PerformClick()
                Dim oPasted As cItemFreeHandLine = oLayer.Items.Single
                Assert.Equal(2, oPasted.Points.Count)
                ' Only the spacing of the two points is checked, 4 − 1 = 3 in X. A paste that
                ' moves the item passes as long as its shape is kept.
                Assert.Equal(3.0F, oPasted.Points(1).X - oPasted.Points(0).X)
            End Using
        End Sub

        <Fact>
        Public Sub FindStationsByNameWildcardsAndTheLastOne()
            Using oForm As frmMain = pOpen()
                Dim oSurvey As cSurvey.cSurvey = pField(oForm, "oSurvey")
                ' When the station list has not been filled yet, its name column and objects are
                ' set here so there are rows to search.
                If oForm.lvTrigPoints.Items.Count = 0 Then
                    oForm.colTrigpointsStation.AspectName = "Name"
                    oForm.lvTrigPoints.SetObjects(oSurvey.TrigPoints)
                End If
                pField(oForm, "oDockData").Activate()
                Application.DoEvents()
                Dim sNames As String() = oForm.lvTrigPoints.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).ToArray
                oForm.mnuTrigPointsFind.PerformClick()
                ' The find dialog is reached through the window's frmF field and should open
                ' preset to searching stations.
                Dim oFind As frmFind = pField(oForm, "frmF")
                Assert.Equal(CInt(frmFind.FindWhereEnum.TrigPoints), oFind.cboFindWhere.SelectedIndex)
                ' Three searches run in turn: the second station's exact name, the one-character
                ' wildcard "?" with jolly characters on, and the last station's name.
                For Each sFind As String In {sNames(1), "?", sNames.Last}
                    ' Clearing the selection first makes each assertion depend on this search
                    ' alone.
                    oForm.lvTrigPoints.SelectedObject = Nothing
                    oFind.cboFind.Text = sFind
                    oFind.chkJollyChars.Checked = sFind = "?"
                    oFind.chkWholeWord.Checked = True
                    oFind.cmdOk.PerformClick()
                    ' The first station with a cell that matches (a connection cell names other stations).
                    Dim oExpected As ListViewItem = oForm.lvTrigPoints.Items.Cast(Of ListViewItem).First(Function(oRow) oRow.SubItems.Cast(Of ListViewItem.ListViewSubItem).Any(Function(oCell) oCell.Text.ToLower Like sFind.ToLower))
                    Assert.Equal(oExpected.Text, CType(oForm.lvTrigPoints.SelectedObject, cTrigPoint).Name)
                Next
                ' The last search was for the last name, so the selection must end on it. Together
                ' with the assertion inside the loop, this also requires that no earlier row has a
                ' cell matching that name.
                Assert.Equal(sNames.Last, CType(oForm.lvTrigPoints.SelectedObject, cTrigPoint).Name)
            End Using
        End Sub

        <Fact>
        Public Sub TherionPlanExportWritesTheOutputThroughTheStandIn()
            Using oForm As frmMain = pOpen()
                ' The executable is resolved five directories above the test assembly's folder.
                ' The assertion message carries the full path when the file is missing.
                Dim sTherion As String = Path.GetFullPath(Path.GetDirectoryName(New Uri(GetType(CommandsTests).Assembly.CodeBase).LocalPath) & "/../../../../../stubs/Therion/bin/Debug/net48/therion.exe")
                Assert.True(File.Exists(sTherion), sTherion)
                ' The tool's path is written under the current user's software key for the
                ' application, so the export can find it. The value stays in the registry after
                ' the test.
                Using oKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Tordebex\cSurvey")
                    oKey.SetValue("therion.path", sTherion)
                End Using
                Dim sOutput As String = Path.Combine(Path.GetTempPath, Path.GetRandomFileName & " plan.svg")
                ' The second argument receives a message by reference. Invoke copies that message
                ' back into oArgs(1), which is why the array is kept in a variable.
                Dim oArgs As Object() = {"export map -proj plan -fmt svg -output """ & sOutput & """", Nothing}
                Assert.True(GetType(frmMain).GetMethod("pSurveyExportToTherion", iFlags).Invoke(oForm, oArgs))
                Assert.Contains("written", CStr(oArgs(1)))
                Dim sLines As String() = File.ReadAllLines(sOutput)
                ' Whole lines of the written file are matched: one line each for stations B and C
                ' with their coordinates, and one line joining B to C.
                Assert.Contains("B 10 0", sLines)
                Assert.Contains("C 10 8.66", sLines)
                Assert.Contains("B C", sLines)
            End Using
        End Sub

        <Fact>
        Public Sub PocketTopoSampleAddsShotsSessionCaveBordersAndOrigin()
            Using oForm As frmMain = pOpen(New cSurvey.cSurvey)
                Dim oSurvey As cSurvey.cSurvey = pField(oForm, "oSurvey")
                Dim sFilename As String = Path.Combine(Path.GetTempPath, Path.GetRandomFileName & ".txt")
                ' The text is built with "|" and turned into tabs afterwards. Each data row has
                ' from, to, three numbers and a direction mark, and the third row has no target
                ' station. PLAN holds one blue polyline of two points and ELEVATION one red
                ' polyline.
                File.WriteAllText(sFilename, String.Join(vbCrLf, {"TRIP", "DATE 2012-03-04", "DECLINATION 2.50", "DATA",
                    "1.0|1.1|123.45|-12.30|5.678|>", "1.1|1.2|200.00|5.00|3.210|<", "1.1||90.00|0.00|1.000|>",
                    "PLAN", "STATIONS", "12.5|-3.0|1.0", "0.0|0.0|1.1", "SHOTS", "1.0|1.1|ignored", "POLYLINE BLUE", "1.0|2.0", "3.0|4.0",
                    "ELEVATION", "STATIONS", "0.0|0.0|1.0", "POLYLINE RED", "0.0|0.0"}).Replace("|", vbTab))
                ' Confirms the import dialog once it is up, with a prefix for the stations.
                Using oTimer As New Timer With {.Interval = 50}
                    ' pSurveyLoad shows the import dialog modally and blocks until it closes. The
                    ' Tick handler runs inside that modal loop, sets the station prefix and closes
                    ' the dialog with OK. The timer is disposed when the Using block ends, after
                    ' the load returns.
                    AddHandler oTimer.Tick, Sub()
                                                For Each oDialog As frmImportPocketTopo In Application.OpenForms.OfType(Of frmImportPocketTopo).ToList
                                                    oDialog.txtPrefix.Text = "p"
                                                    oDialog.DialogResult = DialogResult.OK
                                                Next
                                            End Sub
                    oTimer.Start()
                    GetType(frmMain).GetMethod("pSurveyLoad", iFlags).Invoke(oForm, {sFilename, False})
                End Using
                ' Loading replaces the survey object, so the field has to be read again.
                oSurvey = pField(oForm, "oSurvey")
                ' The prefix "p" appears as "P" in the station names, and the shot without a
                ' target keeps an empty To.
                Assert.Equal({"P1.0-P1.1", "P1.1-P1.2", "P1.1-"}, oSurvey.Segments.Select(Function(s) s.From & "-" & s.To).ToArray)
                Assert.Equal(cSurvey.cSurvey.DirectionEnum.Left, oSurvey.Segments(1).Direction)
                Assert.Equal(New Date(2012, 3, 4), oSurvey.Segments.Select(Function(s) s.Session).Distinct.Single.Date)
                ' The single cave is named after the file name without its extension, and the
                ' first station becomes the origin.
                Assert.Equal(Path.GetFileNameWithoutExtension(sFilename), oSurvey.Properties.CaveInfos.Single.Name)
                Assert.Equal("P1.0", oSurvey.Properties.Origin)
                Dim oPlanBorder As cItem = oSurvey.Plan.Layers(cLayers.LayerTypeEnum.Borders).Items.Single
                Assert.Equal(Color.Blue.ToArgb, oPlanBorder.Pen.Color.ToArgb)
                Assert.Equal(2, oPlanBorder.Points.Count)
                Assert.Equal(Color.Red.ToArgb, oSurvey.Profile.Layers(cLayers.LayerTypeEnum.Borders).Items.Single.Pen.Color.ToArgb)
                ' The file is closed once it is read.
                File.Open(sFilename, FileMode.Open, FileAccess.ReadWrite, FileShare.None).Close()
            End Using
        End Sub

        <Fact>
        Public Sub FlippingABranchDirectionChangesTheProfile()
            Using oForm As frmMain = pOpen()
                Dim oSurvey As cSurvey.cSurvey = pField(oForm, "oSurvey")
                ' The third argument is the number of decimal places compared.
                Assert.Equal(10.0F, oSurvey.TrigPoints("B").GetPoint(cIDesign.cDesignTypeEnum.Profile).X, 3)
                ' The first shot is wrapped in a profile segment item and selected, so the menu
                ' command acts on that shot.
                pDesignTools(oForm).SelectItem(New cItemSegment(oSurvey, oSurvey.Profile, oSurvey.Segments(0)))
                oForm.mnuDesignItemSegmentDirection4.PerformClick()
                ' B moves from X 10 to −10, and the following shot B-C takes the new direction
                ' too. The change therefore carries along the branch, not only the selected shot.
                Assert.Equal(-10.0F, oSurvey.TrigPoints("B").GetPoint(cIDesign.cDesignTypeEnum.Profile).X, 3)
                Assert.Equal(cSurvey.cSurvey.DirectionEnum.Right, oSurvey.Segments(1).Direction)
            End Using
        End Sub

        <Fact>
        Public Sub TextAlignmentReachesTheItem()
            Using oForm As frmMain = pOpen()
                Dim oSurvey As cSurvey.cSurvey = pField(oForm, "oSurvey")
                Dim oText As New cItemText(oSurvey, oSurvey.Plan, oSurvey.Plan.Layers(cLayers.LayerTypeEnum.Signs)) With {.Text = "T"}
                pDesignTools(oForm).SelectItem(oText)
                ' Checking a radio button is enough to update the selected item; no other command
                ' is run.
                oForm.optPropTextAlignRight.Checked = True
                Assert.Equal(cIItemLineableText.TextAlignmentEnum.Right, oText.TextAlignment)
                oForm.optPropTextVAlignBottom.Checked = True
                Assert.Equal(cIItemVerticalLineableText.TextVerticalAlignmentEnum.Bottom, oText.TextVerticalAlignment)
            End Using
        End Sub

        <Fact>
        Public Sub SelectAllSelectsTheVisibleItemsOfTheLayer()
            Using oForm As frmMain = pOpen()
                Dim oSurvey As cSurvey.cSurvey = pField(oForm, "oSurvey")
                Dim oLayer As cLayerBorders = oSurvey.Plan.Layers(cLayers.LayerTypeEnum.Borders)
                ' Three borders are created with the middle one hidden in design, so Select All
                ' must skip it.
                Dim oItems As cItem() = {oLayer.CreateBorder("", ""), oLayer.CreateBorder("", ""), oLayer.CreateBorder("", "")}
                oItems(1).HiddenInDesign = True
                pDesignTools(oForm).SelectLayer(oLayer)
                pFocus(oForm.picMap, pField(oForm, "oDockDesigner"))
                oForm.mnuEditSelectAll.PerformClick()
                ' The current item becomes a group whose contents keep the layer order.
                Assert.Equal({oItems(0), oItems(2)}, CType(pDesignTools(oForm).CurrentItem, cItemItems).ToArray)
            End Using
        End Sub
    End Class
End Namespace
