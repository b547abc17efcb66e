Imports cSurveyPC.cSurvey
Imports cSurveyPC.cSurvey.Helper.Editor

Namespace cSurveyPC.Tests
    Public Class EditToolsTests
        ' The clipboard wants a single-threaded apartment; exceptions come back to the test thread.
        Private Shared Sub pRunSta(Action As Action)
            ' The action's exception is kept here and rethrown on the calling thread after the
            ' worker ends, so a failed assertion inside the lambda still fails the test.
            Dim oError As Exception = Nothing
            Dim oThread As New Threading.Thread(Sub()
                                                    Try
                                                        Action()
                                                    Catch ex As Exception
                                                        oError = ex
                                                    End Try
                                                End Sub)
            ' The apartment state has to be set before Start, because a running thread's apartment
            ' cannot be changed.
            oThread.SetApartmentState(Threading.ApartmentState.STA)
            oThread.Start()
            ' Join waits for the action to finish, so anything it assigns to captured variables
            ' (oPasted, sText) can be read on the next line.
            oThread.Join()
            ' The original exception is kept as the InnerException, so its message and stack are
            ' not lost.
            If oError IsNot Nothing Then Throw New Exception("On the STA thread", oError)
        End Sub

        ''' <summary>
        ''' Joins the ten stored fields of a shot into one string, so two shots compare by content
        ''' rather than identity. A shot with an empty note ends in "|", as in
        ''' "X|Y|2.5|350|0|0|0|0|0|".
        ''' </summary>
        Private Shared Function pValues(Segment As cSegment) As String
            With Segment
                Return String.Join("|", { .From, .To, .Distance, .Bearing, .Inclination, .Left, .Right, .Up, .Down, .Note})
            End With
        End Function

        Private Shared Function pName(Segment As cSegment) As String
            ' "-" stands for no shot. A shot with an empty To prints as "B>".
            Return If(Segment Is Nothing, "-", Segment.From & ">" & Segment.To)
        End Function

        Private Shared Function pName(TrigPoint As cTrigPoint) As String
            Return If(TrigPoint Is Nothing, "-", TrigPoint.Name)
        End Function

        ''' <summary>
        ''' Builds a collection of the survey's shots at the given row indexes, in the order they
        ''' are given.
        ''' </summary>
        Private Shared Function pCollection(Survey As cSurvey.cSurvey, ParamArray Rows As Integer()) As cSegmentCollection
            Dim oSegments As New cSegmentCollection(Survey)
            For Each iRow As Integer In Rows
                oSegments.Append(Survey.Segments(iRow))
            Next
            Return oSegments
        End Function

        ' A shot's station is announced before the shot, and only when it changes.
        <Fact>
        Public Sub SelectEventsCarryPreviousAndCurrentInOrder()
            Dim oSurvey As cSurvey.cSurvey = SurveyCalculateTests.NewSurvey()
            oSurvey.Calculate()
            Dim oTools As New cEditTools(oSurvey)
            Dim oEvents As New List(Of String)
            AddHandler oTools.OnTrigPointSelect, Sub(s, e) oEvents.Add("station " & pName(e.PreviousTrigpoint) & " " & pName(e.CurrentTrigpoint))
            AddHandler oTools.OnSegmentSelect, Sub(s, e) oEvents.Add("shot " & pName(e.PreviousSegment) & " " & pName(e.CurrentSegment))

            ' Rows 0, 3 and 1 are the shots A>B, B> and B>C. Row 1 is selected twice to check what
            ' a repeat does.
            oTools.SelectSegment(oSurvey.Segments(0))
            oTools.SelectSegment(oSurvey.Segments(3))
            oTools.SelectSegment(oSurvey.Segments(1))
            oTools.SelectSegment(oSurvey.Segments(1))

            ' A>B announces station A. B> changes the station to B, so a station event comes
            ' before its shot event. B>C keeps station B, so it raises only a shot event.
            ' Selecting B>C again still raises a shot event whose previous and current are the
            ' same.
            Assert.Equal({"station - A", "shot - A>B", "station A B", "shot A>B B>", "shot B> B>C", "shot B>C B>C"}, oEvents.ToArray)
            Assert.Equal("B", oTools.CurrentTrigpoint.Name)
        End Sub

        <Fact>
        Public Sub CopiedShotsPasteEqualAtTheRow()
            Dim oSurvey As cSurvey.cSurvey = SurveyCalculateTests.NewSurvey()
            ' A note and a Left value are set so the comparison covers fields past the first five.
            oSurvey.Segments(1).Note = "wet"
            oSurvey.Segments(1).Left = 1.25D
            Dim oTools As New cEditTools(oSurvey)
            Dim oPasted As List(Of cSegment) = Nothing
            pRunSta(Sub()
                        oTools.CopySegments(pCollection(oSurvey, 0, 1))
                        ' Pasting at row 3 inserts before the shot that was there.
                        oPasted = oTools.PasteSegments("", 3)
                    End Sub)

            ' Four shots plus two pasted make six.
            Assert.Equal(6, oSurvey.Segments.Count)
            Assert.Equal({oSurvey.Segments(3), oSurvey.Segments(4)}, oPasted.ToArray)
            Assert.Equal(pValues(oSurvey.Segments(0)), pValues(oPasted(0)))
            Assert.Equal(pValues(oSurvey.Segments(1)), pValues(oPasted(1)))
            ' The B> shot that was at row 3 is pushed down to row 5 by the two pasted rows.
            Assert.Equal("B>", pName(oSurvey.Segments(5)))
        End Sub

        ' Other programs' tab-separated rows paste too, with an invariant decimal point.
        <Fact>
        Public Sub PlainTextRowsPaste()
            ' An empty survey, so the pasted rows are the only shots.
            Dim oSurvey As New cSurvey.cSurvey
            Dim oTools As New cEditTools(oSurvey)
            Dim sText As String = Nothing
            pRunSta(Sub()
                        ' The copy comes from a different survey. The text it leaves on the
                        ' clipboard is read back to check its format.
                        oTools.CopySegments(pCollection(SurveyCalculateTests.NewSurvey(), 1))
                        sText = Clipboard.GetText
                        ' The second row has only From and To and ends in a bare LF. Its missing
                        ' numbers become 0.
                        Clipboard.SetText("X" & vbTab & "Y" & vbTab & "2.5" & vbTab & "350" & vbCrLf & "Y" & vbTab & "Z" & vbLf)
                        oTools.PasteSegments("", 0)
                    End Sub)

            ' One row per shot: nine tab-separated values, then the note (empty here) followed by
            ' a tab and CRLF.
            Assert.Equal("B" & vbTab & "C" & vbTab & "10" & vbTab & "0" & vbTab & "30" & vbTab & "0" & vbTab & "0" & vbTab & "0" & vbTab & "0" & vbTab & vbCrLf, sText)
            Assert.Equal({"X|Y|2.5|350|0|0|0|0|0|", "Y|Z|0|0|0|0|0|0|0|"}, oSurvey.Segments.Select(AddressOf pValues).ToArray)
        End Sub

        <Fact>
        Public Sub CutRemovesTheShotsAndTheSelection()
            Dim oSurvey As cSurvey.cSurvey = SurveyCalculateTests.NewSurvey()
            Dim oFirst As cSegment = oSurvey.Segments(0)
            Dim oLast As cSegment = oSurvey.Segments(3)
            Dim oTools As New cEditTools(oSurvey)
            ' The selected shot is one of those about to be cut.
            oTools.SelectSegment(oSurvey.Segments(2))
            pRunSta(Sub() oTools.CutSegments(pCollection(oSurvey, 1, 2)))

            ' Rows 1 and 2 are gone. The first and last shots keep their objects.
            Assert.Equal({oFirst, oLast}, oSurvey.Segments.ToArray)
            ' Cutting the selected shot clears the selection.
            Assert.Null(oTools.CurrentSegment)
        End Sub

        <Fact>
        Public Sub UndoRestoresTheShotsBeforeTheLastSnapshot()
            Dim oSurvey As cSurvey.cSurvey = SurveyCalculateTests.NewSurvey()
            ' The original shot objects, kept to check identity after each undo.
            Dim oShots As cSegment() = oSurvey.Segments.ToArray
            Dim oTools As New cEditTools(oSurvey)
            ' New tools start with nothing to undo.
            Assert.False(oTools.Undo.IsUndoable)

            ' Distance is 4 before this edit.
            oShots(2).Distance = 7
            oTools.TakeUndoSnapshot()
            Assert.True(oTools.Undo.IsUndoable)
            pRunSta(Sub() oTools.CutSegments(pCollection(oSurvey, 0, 1)))

            ' Shots that were gone come back as new objects, the others keep theirs.
            oTools.Undo.Undo()
            Assert.Equal(oShots.Select(AddressOf pValues), oSurvey.Segments.Select(AddressOf pValues))
            Assert.Equal(oShots.Skip(2), oSurvey.Segments.Skip(2))
            oTools.Undo.Undo()
            Assert.Equal(oShots.Take(2).Select(AddressOf pValues), oSurvey.Segments.Take(2).Select(AddressOf pValues))
            Assert.Equal(oShots.Skip(2), oSurvey.Segments.Skip(2))
            ' The shot object that was never removed gets its old distance of 4 back in place.
            Assert.Equal(4D, oShots(2).Distance)
            Assert.False(oTools.Undo.IsUndoable)
        End Sub
    End Class
End Namespace
