' Imports a PocketTopo text export into the open survey, behind a menu command that picks the
' file. The import runs as a line-by-line state machine: keyword lines such as DATE, PLAN,
' ELEVATION, STATIONS, DATA and POLYLINE set flags and context, and the lines after them are read
' as stations, shot data or border points. Shots are buffered first and appended as segments only
' after the whole file has been read. Borders go straight into the plan or profile design. For the
' length of the import, splay mode is forced to automatic and two form-level flags are raised;
' both are put back before the views are refreshed and the survey is re-set.
Imports cSurveyPC.cSurvey
Imports cSurveyPC.cSurvey.Design
Imports DevExpress.XtraBars
Imports System.IO
Imports System.Text
Imports System.Windows.Forms
Imports WeifenLuo.WinFormsUI.Docking

Namespace cSurveyPC
Partial Public Class frmMain
    Inherits cForm

    ''' <summary>
    ''' Shared cursor stack for the form; the import pushes a wait cursor and pops it once the file
    ''' has been processed.
    ''' </summary>
    Private oMousePointer As cMousePointer

    ''' <summary>
    ''' Raised while an import appends segments, and lowered again once the import's own try block
    ''' is done.
    ''' </summary>
    Private bDisableSegmentsChangeEvent As Boolean
    ''' <summary>
    ''' Raised and lowered together with bDisableSegmentsChangeEvent.
    ''' </summary>
    Private bDisableTrigpointsChangeEvent As Boolean

    ''' <summary>
    ''' Append tells whether the survey already holds data; when it is False and the form has no
    ''' file name yet, the survey takes a name derived from the imported file.
    ''' </summary>
    Private Sub pSurveyImportPocketTopo(ByVal Filename As String, ByVal Append As Boolean)
        Dim oFrm As New frmImportPocketTopo
        ' One timestamp is taken here, so every segment and border from this import carries the
        ' same import_date.
        Dim dImportDate As Date = Date.Now
        Try
            oFrm.txtFilename.Text = Filename
            ' Any result other than OK leaves the survey untouched; only the dialog is disposed.
            If oFrm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                oMousePointer.Push(Cursors.WaitCursor)
                Dim bImportData As Boolean = oFrm.chkPocketTopoImportData.Checked
                Dim bImportGraphics As Boolean = oFrm.chkPocketTopoImportGraphics.Checked
                Dim sCaveName As String = oFrm.txtCaveName.Text
                ' The prefix is trimmed and upper-cased here, and later prepended to station
                ' names. With prefix "a " and station "1.0", for example, the name becomes "A1.0".
                Dim sPrefix As String = oFrm.txtPrefix.Text.Trim.ToUpper
                bDisableSegmentsChangeEvent = True
                bDisableTrigpointsChangeEvent = True

                ' For example, importing survey.txt into a survey with no name gives survey.CSZ in
                ' the same folder.
                If Append = False AndAlso sFilename = "" Then
                    sFilename = Filename
                    sFilename = Path.Combine(Path.GetDirectoryName(sFilename), Path.GetFileNameWithoutExtension(sFilename) & ".CSZ")
                End If
                If bImportData = True Then
                    ' These two fields hold the provenance values written on each imported segment
                    ' below.
                    oSurvey.Properties.DataTables.Segments.Add("import_source", cSurvey.Data.cDataFields.TypeEnum.Text)
                    oSurvey.Properties.DataTables.Segments.Add("import_date", cSurvey.Data.cDataFields.TypeEnum.Date)
                End If
                ' Design items get the same provenance fields, written on each imported border.
                If bImportGraphics = True Then
                    oSurvey.Properties.DataTables.DesignItems.Add("import_source", cSurvey.Data.cDataFields.TypeEnum.Text)
                    oSurvey.Properties.DataTables.DesignItems.Add("import_date", cSurvey.Data.cDataFields.TypeEnum.Date)
                End If

                Dim sLine As String
                Dim sCaveInfoName As String = ""
                Dim sParts() As String
                Dim oImportSegments As New List(Of cImportSegment)
                ' Only lines whose first space-separated word exactly matches one of these words
                ' are treated as section headers. The match is case-sensitive.
                Dim oKeywords As New List(Of String)(New String() {"TRIP", "FIX", "DATE", "DATA", "PLAN", "ELEVATION", "STATIONS", "SHOTS", "POLYLINE", "DECLINATION"})
                ' The current splay mode is saved so it can be restored after the import, even
                ' when reading the file fails.
                Dim eSplay As cSurveyPC.cSurvey.cSurvey.SplayModeEnum = oSurvey.Properties.SplayMode
                oSurvey.Properties.SplayMode = cSurveyPC.cSurvey.cSurvey.SplayModeEnum.Automatic

                ' Stays Nothing until a DATE line is read, so shots before any date are buffered
                ' with no session.
                Dim oSession As cSurvey.cSession = Nothing

                Dim bInData As Boolean = False
                Dim bInPolyline As Boolean = False
                Dim bInStations As Boolean = False
                Dim eDesignType As cIDesign.cDesignTypeEnum
                Dim oBorder As cSurvey.Design.Items.cItemFreeHandLine
                Dim oPlanStartPoint As SizeF
                Dim oProfileStartPoint As SizeF
                Dim fPlanOrientation As Single
                Dim sStartPointName As String = ""
                ' Counts appended segments and is used as the numerator for the final progress
                ' phase.
                Dim iSegmentsAdded As Integer
                Dim dSegmentTape, dSegmentClino, dSegmentBearing As Decimal
                Dim sSegmentNote As String
                Dim oDirection As cSurvey.cSurvey.DirectionEnum
                Dim dSegmentLeft As Decimal
                Dim dSegmentRight As Decimal
                Dim dSegmentUp As Decimal
                Dim dSegmentDown As Decimal
                Dim sVal() As String
                Dim oStream As StreamReader = Nothing
                Try
                    ' An empty cave name from the dialog falls back to the file name without its
                    ' extension.
                    If sCaveName = "" Then
                        sCaveInfoName = Path.GetFileNameWithoutExtension(Filename)
                    Else
                        sCaveInfoName = sCaveName
                    End If
                    oSurvey.Properties.CaveInfos.Add(sCaveInfoName)
                    pSurveyProgress("import", cSurveyPC.cSurvey.cSurvey.OnProgressEventArgs.ProgressActionEnum.Begin, 0, GetLocalizedString("main.progressbegin6"), cSurveyPC.cSurvey.cSurvey.OnProgressEventArgs.ProgressOptionsEnum.CancelEnabled Or cSurveyPC.cSurvey.cSurvey.OnProgressEventArgs.ProgressOptionsEnum.PercentageVisible)
                    Dim f As New FileInfo(Filename)
                    ' The file is read as ASCII, so any non-ASCII bytes do not come through as
                    ' their original characters.
                    oStream = New StreamReader(f.FullName, System.Text.Encoding.ASCII)
                    ' An empty file skips the parse, the segment append and the origin update, but
                    ' the cleanup and refresh below still run.
                    If oStream.EndOfStream = False Then
                        Do While oStream.EndOfStream = False
                            sLine = oStream.ReadLine
                            If sLine <> "" Then
                                ' Runs of spaces collapse, so sParts(0) is the first word and
                                ' sParts(1) is its first argument.
                                sParts = sLine.Split(New String() {" "}, StringSplitOptions.RemoveEmptyEntries)
                                If oKeywords.Contains(sParts(0)) Then
                                    Select Case sParts(0)

                                        ' TRIP and FIX lines are recognised but ignored. They
                                        ' leave the current section flags unchanged.
                                        Case "TRIP"
                                        Case "DATE"
                                            ' The date argument is split on '-' and read as year,
                                            ' month and day, so "2010-03-15" gives 15 March 2010.
                                            Dim aDateParts() As String = sParts(1).Split("-"c)
                                            Dim dSessionDate As Date = New Date(CInt(aDateParts(0)), CInt(aDateParts(1)), CInt(aDateParts(2)))
                                            ' Each DATE line opens a new session, and every shot
                                            ' read after it is tied to that session until the next
                                            ' DATE.
                                            oSession = oSurvey.Properties.Sessions.Add(dSessionDate, oSurvey.Properties.Sessions.GetUniqueID(dSessionDate, GetLocalizedString("main.textpart13")))
                                        Case "FIX"
                                        Case "DECLINATION"
                                            ' The declination is kept and later used, negated, to
                                            ' rotate plan border points. Elevation points are not
                                            ' rotated.
                                            fPlanOrientation = StringToSingle(sParts(1))
                                        ' Switching design clears all section flags, so no data,
                                        ' station or polyline lines are read until a new section
                                        ' header appears.
                                        Case "PLAN"
                                            eDesignType = cIDesign.cDesignTypeEnum.Plan
                                            bInData = False
                                            bInPolyline = False
                                            bInStations = False
                                        Case "ELEVATION"
                                            eDesignType = cIDesign.cDesignTypeEnum.Profile
                                            bInData = False
                                            bInPolyline = False
                                            bInStations = False
                                        Case "STATIONS"
                                            ' Unlike the other headers, STATIONS does not clear
                                            ' the data or polyline flags.
                                            bInStations = True
                                        Case "DATA" 'start data
                                            ' Shot lines are read only when the dialog asked for
                                            ' data; otherwise the DATA section is skipped.
                                            bInData = bImportData
                                            bInPolyline = False
                                            bInStations = False
                                        Case "POLYLINE"
                                            ' The second word of the header is the colour name
                                            ' used for the border's pen.
                                            Dim sColor As String = sParts(1)
                                            Select Case eDesignType
                                                Case cIDesign.cDesignTypeEnum.Plan
                                                    ' Each POLYLINE header creates a new border in the
                                                    ' current design. Its points are added by the lines
                                                    ' that follow.
                                                    oBorder = CType(oSurvey.Plan.Layers(cLayers.LayerTypeEnum.Borders), cSurvey.Design.Layers.cLayerBorders).CreateBorder(sCaveInfoName, "")
                                                Case cIDesign.cDesignTypeEnum.Profile
                                                    oBorder = CType(oSurvey.Profile.Layers(cLayers.LayerTypeEnum.Borders), cSurvey.Design.Layers.cLayerBorders).CreateBorder(sCaveInfoName, "")
                                            End Select
                                            Dim oColor As Color
                                            Select Case sColor
                                                Case "ORANGE"
                                                    oColor = Color.Orange
                                                Case "BLUE"
                                                    oColor = Color.Blue
                                                Case "BLACK"
                                                    oColor = Color.Black
                                                Case "GREEN"
                                                    oColor = Color.Green
                                                Case "BROWN"
                                                    oColor = Color.Brown
                                                Case "GRAY"
                                                    oColor = Color.Gray
                                                Case "RED"
                                                    oColor = Color.Red
                                                ' Other names are tried as .NET colour names, and
                                                ' anything unknown falls back to dim gray.
                                                Case Else
                                                    Try
                                                        oColor = Color.FromName(sColor)
                                                        If Not oColor.IsKnownColor Then oColor = Color.DimGray
                                                    Catch
                                                        oColor = Color.DimGray
                                                    End Try
                                            End Select
                                            oBorder.Pen.Color = oColor
                                            oBorder.DataProperties.SetValue("import_source", "pockettopo")
                                            oBorder.DataProperties.SetValue("import_date", dImportDate)
                                            bInData = False
                                            ' Border points are read only when graphics import was
                                            ' chosen; the border itself is still created and
                                            ' tagged either way.
                                            bInPolyline = bImportGraphics
                                            bInStations = False
                                        Case Else
                                            bInData = False
                                            bInPolyline = False
                                            bInStations = False
                                    End Select
                                Else
                                    ' Only the single line directly after a STATIONS header is
                                    ' read, because bInStations is cleared after it whichever
                                    ' branch runs.
                                    If bInStations = True Then
                                        sVal = sLine.Split(vbTab)
                                        ' The first station ever read defines the start point
                                        ' name. Its first two fields become the design's offset,
                                        ' with the first one negated. If they read 12.5 and 3, for
                                        ' example, the offset is (-12.5, 3).
                                        If sStartPointName = "" Then
                                            sStartPointName = sVal(2)
                                            If eDesignType = cIDesign.cDesignTypeEnum.Plan Then
                                                oPlanStartPoint = New SizeF(-StringToDecimal(sVal(0)), StringToDecimal(sVal(1)))
                                            Else
                                                oProfileStartPoint = New SizeF(-StringToDecimal(sVal(0)), StringToDecimal(sVal(1)))
                                            End If
                                            bInStations = False
                                        Else
                                            ' In later sections the offset is updated only when
                                            ' the first listed station is the same start station.
                                            ' Otherwise the previous offset is kept.
                                            If sVal(2) = sStartPointName Then
                                                If eDesignType = cIDesign.cDesignTypeEnum.Plan Then
                                                    oPlanStartPoint = New SizeF(-StringToDecimal(sVal(0)), StringToDecimal(sVal(1)))
                                                Else
                                                    oProfileStartPoint = New SizeF(-StringToDecimal(sVal(0)), StringToDecimal(sVal(1)))
                                                End If
                                            End If
                                            bInStations = False
                                        End If
                                    End If

                                    If bInPolyline = True Then
                                        ' Progress here is the fraction of the underlying file
                                        ' stream already consumed. Because the reader buffers, it
                                        ' moves in steps rather than line by line.
                                        pSurveyProgress("import", cSurveyPC.cSurvey.cSurvey.OnProgressEventArgs.ProgressActionEnum.Progress, oStream.BaseStream.Position / oStream.BaseStream.Length, GetLocalizedString("main.progress6b"), cSurveyPC.cSurvey.cSurvey.OnProgressEventArgs.ProgressOptionsEnum.None)
                                        sVal = sLine.Split(vbTab)
                                        ' The Y value is negated to flip the file's vertical axis
                                        ' into the design's.
                                        Dim oPoint As New PointF(StringToSingle(sVal(0)), -1 * StringToSingle(sVal(1)))

                                        Select Case eDesignType
                                            Case cIDesign.cDesignTypeEnum.Plan
                                                ' The start point offset is added next. For a point
                                                ' read as (2, 5) with a plan offset of (-12.5, 3),
                                                ' this gives (-10.5, -2) before rotation.
                                                oPoint.X += oPlanStartPoint.Width
                                                oPoint.Y += oPlanStartPoint.Height
                                                ' Plan points are also rotated by the negated
                                                ' declination, so the borders line up with the
                                                ' shots.
                                                oPoint = RotatePoint(oPoint, -fPlanOrientation)
                                            Case Else
                                                oPoint.X += oProfileStartPoint.Width
                                                oPoint.Y += oProfileStartPoint.Height
                                        End Select
                                        oBorder.Points.AddFromPaintPoint(oPoint)
                                    End If

                                    If bInData = True Then
                                        pSurveyProgress("import", cSurveyPC.cSurvey.cSurvey.OnProgressEventArgs.ProgressActionEnum.Progress, oStream.BaseStream.Position / oStream.BaseStream.Length, GetLocalizedString("main.progress6a"), cSurveyPC.cSurvey.cSurvey.OnProgressEventArgs.ProgressOptionsEnum.None)

                                        ' Fields are tab-separated in this order: from, to,
                                        ' bearing, inclination, tape, and an optional direction
                                        ' marker.
                                        sVal = sLine.Split(vbTab)
                                        ' A line that still fails after the per-field fallbacks is
                                        ' dropped silently, and reading goes on.
                                        Try 'segment
                                            Dim sFrom As String
                                            Dim sTo As String
                                            Try
                                                ' A missing field makes the index throw, and each
                                                ' catch falls back to an empty name or zero instead
                                                ' of dropping the line.
                                                sFrom = sPrefix & sVal(0).Trim.ToUpper
                                            Catch
                                                sFrom = ""
                                            End Try
                                            Try
                                                sTo = sVal(1).Trim.ToUpper
                                            Catch
                                                sTo = ""
                                            End Try
                                            ' The prefix is added only when a target station
                                            ' exists, so shots with no target keep an empty To.
                                            If sTo <> "" Then
                                                sTo = sPrefix & sTo
                                            End If
                                            Try
                                                dSegmentBearing = StringToDecimal(sVal(2))
                                            Catch
                                                dSegmentBearing = 0
                                            End Try
                                            Try
                                                dSegmentClino = StringToDecimal(sVal(3))
                                            Catch
                                                dSegmentClino = 0
                                            End Try
                                            Try
                                                dSegmentTape = StringToDecimal(sVal(4))
                                            Catch
                                                dSegmentTape = 0
                                            End Try
                                            Try
                                                ' "<" marks a leg drawn to the left. Any other
                                                ' value, or no sixth field, gives Right.
                                                If sVal(5) = "<" Then
                                                    oDirection = cSurvey.cSurvey.DirectionEnum.Left
                                                Else
                                                    oDirection = cSurvey.cSurvey.DirectionEnum.Right
                                                End If
                                            Catch
                                                oDirection = cSurvey.cSurvey.DirectionEnum.Right
                                            End Try
                                            ' PocketTopo shots carry no left, right, up, down or
                                            ' note values, so these are reset to zero and empty
                                            ' for every shot.
                                            dSegmentLeft = 0
                                            dSegmentRight = 0
                                            dSegmentUp = 0
                                            dSegmentDown = 0
                                            sSegmentNote = ""
                                            ' Shots are only buffered here. They are appended
                                            ' after the whole file has been read.
                                            oImportSegments.Add(New cImportSegment(oSession, sFrom, sTo, dSegmentTape, dSegmentBearing, dSegmentClino, sSegmentNote, oDirection, dSegmentLeft, dSegmentRight, dSegmentUp, dSegmentDown))
                                        Catch
                                        End Try
                                    End If
                                End If
                            End If
                        Loop
                        ' The count is at least one whenever the loop body runs, so the progress
                        ' ratio below never divides by zero.
                        Dim iSegmentsCount As Integer = oImportSegments.Count

                        For Each oImportSegment As cImportSegment In oImportSegments
                            ' Each buffered shot becomes a new segment at the end of the survey,
                            ' placed in the import's cave and in the session captured from its
                            ' DATE line.
                            Dim oNewSegment As cSegment = oSurvey.Segments.Append
                            oNewSegment.SetCave(sCaveInfoName, "")
                            oNewSegment.SetSession(oImportSegment.Session)
                            oNewSegment.From = oImportSegment.From
                            oNewSegment.To = oImportSegment.To
                            oNewSegment.Distance = oImportSegment.Distance
                            oNewSegment.Bearing = oImportSegment.Bearing
                            oNewSegment.Inclination = oImportSegment.Inclination
                            oNewSegment.Left = oImportSegment.Left
                            oNewSegment.Right = oImportSegment.Right
                            oNewSegment.Up = oImportSegment.Up
                            oNewSegment.Down = oImportSegment.Down
                            oNewSegment.Note = oImportSegment.Note
                            oNewSegment.Direction = oImportSegment.Direction
                            oNewSegment.DataProperties.SetValue("import_source", "pockettopo")
                            oNewSegment.DataProperties.SetValue("import_date", dImportDate)
                            ' Each segment is saved as soon as its fields and provenance are set.
                            oNewSegment.Save(False, cSurvey.cSegment.SaveOptionsEnum.None)
                            iSegmentsAdded += 1
                            ' This progress phase counts appended segments, unlike the reading
                            ' phase, which used the stream position.
                            pSurveyProgress("import", cSurveyPC.cSurvey.cSurvey.OnProgressEventArgs.ProgressActionEnum.Progress, iSegmentsAdded / iSegmentsCount, GetLocalizedString("main.progress6c"), cSurveyPC.cSurvey.cSurvey.OnProgressEventArgs.ProgressOptionsEnum.None)
                        Next

                        ' An existing origin is kept. Otherwise the first station read becomes the
                        ' origin, with the prefix added, or the origin stays empty if no station
                        ' was read.
                        If oSurvey.Properties.Origin = "" Then
                            oSurvey.Properties.Origin = If(sStartPointName = "", "", sPrefix & sStartPointName.Trim.ToUpper)
                        End If
                    End If
                Catch ex As Exception
                    ' A read or parse failure is logged, and the restore and refresh steps below
                    ' still run on whatever was appended.
                    pLogAdd(ex)
                Finally
                    ' The file is closed whether the read ended or failed.
                    If oStream IsNot Nothing Then oStream.Close()
                End Try
                ' Splay mode and the event flags are restored before the views refresh, so the
                ' refresh sees the survey's usual settings.
                oSurvey.Properties.SplayMode = eSplay
                bDisableSegmentsChangeEvent = False
                bDisableTrigpointsChangeEvent = False
                ' Closes the progress phase opened by the Begin call before reading.
                pSurveyProgress("import", cSurveyPC.cSurvey.cSurvey.OnProgressEventArgs.ProgressActionEnum.End, 0, GetLocalizedString("main.progressend6"), cSurveyPC.cSurvey.cSurvey.OnProgressEventArgs.ProgressOptionsEnum.None)
                oMousePointer.Pop()
                ' Session and cave lists are rebuilt because the import may have added sessions
                ' and a cave.
                pSurveyFillSessionList(False)
                pSurveyFillCaveList(False)
                pSurveyCaption()
                pSurveySegmentsRefresh(True)
                pSurveyTrigpointsRefresh(False)
                pSurveyLoadTreeLayers()
                ' The survey is recalculated after the segments and layers are reloaded, and the
                ' map is then redrawn with the result.
                pSurveyCalculate(True)
                pMapInvalidate()
                ' The undo histories start from the survey as imported.
                pSurveySet(oSurvey, sFilename)
            End If
        Finally
            ' The dialog is disposed whether the user confirmed it or not.
            If oFrm IsNot Nothing Then oFrm.Dispose()
        End Try
    End Sub

    ' Into the open survey; an empty one takes the file's name.
    Private Sub mnuFileImportPocketTopo_Click(sender As Object, e As EventArgs) Handles mnuFileImportPocketTopo.Click
        ' Only .TXT files are offered, matching PocketTopo's text export.
        Using oDialog As New OpenFileDialog With {.Filter = "PocketTopo (*.TXT)|*.TXT"}
            ' Append is True whenever the survey already has segments, so only a survey with no
            ' segments can take a name from the imported file.
            If oDialog.ShowDialog(Me) = DialogResult.OK Then pSurveyImportPocketTopo(oDialog.FileName, oSurvey.Segments.Count > 0)
        End Using
    End Sub

End Class
End Namespace
