Imports System.IO
Imports System.Xml

Namespace cSurveyPC.Tests
    Public Class CommandsMoreTests
        ' Types Text into the input box that opens next and confirms it.
        Private Shared Sub pOnInputBox(Text As String)
            Dim oTimer As New Timer With {.Interval = 50}
            AddHandler oTimer.Tick, Sub()
                                        ' Only a visible form whose type is exactly Form matches,
                                        ' so frmMain and other derived forms are skipped.
                                        Dim oBox As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(oForm) oForm.GetType Is GetType(Form) AndAlso oForm.Visible)
                                        If oBox Is Nothing Then Exit Sub
                                        oTimer.Stop()
                                        oBox.Controls.OfType(Of TextBox).First.Text = Text
                                        ' The first TextBox gets the text and the AcceptButton
                                        ' confirms, closing the box.
                                        oBox.AcceptButton.PerformClick()
                                    End Sub
            oTimer.Start()
        End Sub

        <Fact>
        Public Sub StationsToSelectsTheToStation()
            Using oForm As frmMain = NewWindow()
                ImportPocketTopo(oForm)
                ' The From cell of the second shot is made current before the command runs on it.
                oForm.grdSegments.CurrentCell = oForm.grdSegments.Rows(1).Cells(oForm.colFrom.Index)
                oForm.mnuSegmentsTrigPointsTo.PerformClick()
                Dim oStation As cSurvey.cTrigPoint = SurveyOf(oForm).TrigPoints("1.2")
                ' The shot's to station, 1.2, must be selected in the station list and be the
                ' current station of the tools.
                Assert.Same(oStation, oForm.lvTrigPoints.SelectedObject)
                Assert.Same(oStation, Run(oForm, "pGetCurrentTools").CurrentTrigpoint)
                oForm.Close()
            End Using
        End Sub

        <Fact>
        Public Sub ATypedCoordinateEnablesTrackAndTheKmlHoldsTheStations()
            Using oForm As frmMain = NewWindow()
                ImportPocketTopo(oForm)
                Dim oSurvey As cSurvey.cSurvey = SurveyOf(oForm)
                oSurvey.Properties.GPS.Enabled = True
                Run(oForm, "pGetCurrentTools").SelectTrigPoint(oSurvey.TrigPoints("1.0"))
                ' The Export menu works out its items' enabled state on opening, so the opening
                ' handler runs before each check.
                Run(oForm, "mnuFileExport_DropDownOpening", oForm.mnuFileExport, EventArgs.Empty)
                ' With no station coordinate yet, track export is off.
                Assert.False(oForm.mnuFileExportTrack.Enabled)

                ' Latitude, longitude and altitude, in the order the reloaded GPSCoordinate holds
                ' them.
                pOnInputBox("45.5; 10.25; 300")
                oForm.mnuDesignItemSegmentSetCoordinate.PerformClick()
                Run(oForm, "mnuFileExport_DropDownOpening", oForm.mnuFileExport, EventArgs.Empty)
                Assert.True(oForm.mnuFileExportTrack.Enabled)

                Dim sFilename As String = Path.Combine(Path.GetTempPath, Path.GetRandomFileName & ".kml")
                Run(oForm, "pSurveyExportTrack", sFilename)
                Dim oKml As New XmlDocument
                oKml.Load(sFilename)
                Dim oNamespaces As New XmlNamespaceManager(oKml.NameTable)
                oNamespaces.AddNamespace("k", "http://www.opengis.net/kml/2.2")
                ' KML coordinates are "longitude,latitude,altitude".
                Dim sValues() As String = oKml.SelectSingleNode("//k:Placemark[k:name='1.1']/k:Point/k:coordinates", oNamespaces).InnerText.Split(","c)
                ' 1.1's east/north offset from 1.0 (plan X, -Y) in metres, on a flat earth of radius 6371 km.
                Dim oPlan As PointF = oSurvey.TrigPoints("1.1").GetPoint(cSurvey.Design.cIDesign.cDesignTypeEnum.Plan)
                ' A plan X of 10 m at 45.5 degrees gives 10 / (6371000 * cos 45.5) radians, about
                ' 0.000128 degrees of longitude.
                Dim dLongitude As Double = 10.25 + oPlan.X / (6371000 * Math.Cos(45.5 * Math.PI / 180)) * 180 / Math.PI
                Assert.Equal(dLongitude, Double.Parse(sValues(0), Globalization.CultureInfo.InvariantCulture), 9)
                ' Plan Y grows southwards, so it is subtracted: Y = 10 m takes about 0.0000899
                ' degrees off the latitude.
                Assert.Equal(45.5 - oPlan.Y / 6371000 * 180 / Math.PI, Double.Parse(sValues(1), Globalization.CultureInfo.InvariantCulture), 9)
                ' The altitude drops by the profile Y; it is checked to 3 decimal places, the
                ' angles to 9.
                Assert.Equal(300 - oSurvey.TrigPoints("1.1").GetPoint(cSurvey.Design.cIDesign.cDesignTypeEnum.Profile).Y, Double.Parse(sValues(2), Globalization.CultureInfo.InvariantCulture), 3)
                ' Each shot is also written as a line placemark named "from - to".
                Assert.NotNull(oKml.SelectSingleNode("//k:Placemark[k:name='1.0 - 1.1']/k:LineString", oNamespaces))

                ' The coordinate is kept in the survey file.
                Dim sSurvey As String = Path.Combine(Path.GetTempPath, Path.GetRandomFileName & ".csz")
                oSurvey.Save(sSurvey, cSurvey.cSurvey.SaveOptionsEnum.None)
                Dim oLoaded As cSurvey.cSurvey = cSurvey.cSurvey.Load(sSurvey)
                oLoaded.Calculate()
                ' The coordinate read back after the save, the load and Calculate must be the
                ' typed one.
                Assert.Equal({45.5, 10.25, 300}, oLoaded.TrigPoints("1.0").GPSCoordinate)
                oForm.Close()
            End Using
        End Sub

        <Fact>
        Public Sub BarsWorkspacesHidesTheToolbar()
            Using oForm As frmMain = NewWindow()
                ' Made visible first so that the menu command's effect on it can be seen.
                oForm.tbWorkspaces.Visible = True
                oForm.mnuViewBarsWorkspaces.PerformClick()
                Assert.False(oForm.tbWorkspaces.Visible)
                oForm.Close()
            End Using
        End Sub

        <Fact>
        Public Sub APensBarButtonGivesTheItemItsPen()
            Using oForm As frmMain = NewWindow()
                Dim oBorder As cSurvey.Design.Items.cItemFreeHandLine = NewBorder(oForm)
                ' The first pen button whose Tag differs from the border's pen type, so clicking
                ' it must change the pen.
                Dim oButton As ToolStripItem = oForm.tbPens.Items.Cast(Of ToolStripItem).First(Function(oItem) TypeOf oItem Is ToolStripButton AndAlso CInt(oItem.Tag) <> CInt(oBorder.Pen.Type))
                oButton.PerformClick()
                Assert.Equal(CInt(oButton.Tag), CInt(oBorder.Pen.Type))
            End Using
        End Sub

        <Fact>
        Public Sub TheLockBoxLocksTheItem()
            Using oForm As frmMain = NewWindow()
                Dim oBorder As cSurvey.Design.cItem = NewBorder(oForm)
                Wait()
                oForm.chkPropLock.Checked = True
                Assert.True(oBorder.Locked)
                oForm.Close()
            End Using
        End Sub

        <Fact>
        Public Sub AnErrorInAHandlerReachesTheExceptionManager()
            Using oForm As frmMain = NewWindow()
                Dim sText As String = Nothing
                Dim bThrown As Boolean
                ' sText receives the text of the exception manager's first text box when that
                ' dialog shows.
                OnDialog(Of frmExceptionManager)(Sub(oDialog) sText = oDialog.Controls.OfType(Of TextBox).First.Text)
                ' A paint handler that fails once, run by the message the repaint sends.
                AddHandler oForm.sbMain.Paint, Sub()
                                                   ' bThrown makes the handler throw only on the first
                                                   ' paint, so later repaints raise no further errors.
                                                   If bThrown Then Exit Sub
                                                   bThrown = True
                                                   Throw New InvalidCastException("in a paint handler")
                                               End Sub
                oForm.sbMain.Refresh()
                For i As Integer = 1 To 10
                    Wait()
                Next
                Assert.Contains("in a paint handler", sText)
                ' The window is still up after the error.
                Assert.True(oForm.Visible)
                oForm.Close()
            End Using
        End Sub

        <Fact>
        Public Sub TheProgressWindowShowsDuringAnImport()
            Using oForm As frmMain = NewWindow()
                Dim oTexts As New List(Of String)
                ' The status text changes while the import runs, and each change records the
                ' percentage whenever the progress window is showing.
                AddHandler oForm.pnlStatusText.TextChanged, Sub()
                                                                Dim oProgress As frmProgress = Field(oForm, "frmProg")
                                                                If oProgress IsNot Nothing AndAlso oProgress.Visible Then oTexts.Add(oProgress.lblPercentage.Text)
                                                            End Sub
                ImportPocketTopo(oForm)
                Assert.NotEmpty(oTexts)
                ' Once the import ends the form no longer holds a progress window.
                Assert.Null(Field(oForm, "frmProg"))
                oForm.Close()
            End Using
        End Sub
    End Class
End Namespace
