Imports System.Globalization
Imports System.Xml

Namespace cSurveyPC.cSurvey.Helper.Editor
    ''' <summary>
    ''' Editing tools of the survey data: the current shot and station, the shots' clipboard and undo.
    ''' </summary>
    Public Class cEditTools
        ''' <summary>
        ''' Carries the selection before and after a change. SelectSegment passes the current
        ''' station in both station slots, and SelectTrigPoint passes the current shot in both shot
        ''' slots, so only the pair that changed differs.
        ''' </summary>
        Public Class cEditBaseToolsEventArgs
            Inherits EventArgs

            Private oPreviousSegment As cSegment
            Private oCurrentSegment As cSegment
            Private oPreviousTrigpoint As cTrigPoint
            Private oCurrentTrigpoint As cTrigPoint

            Public Sub New(PreviousSegment As cSegment, CurrentSegment As cSegment, PreviousTrigpoint As cTrigPoint, CurrentTrigpoint As cTrigPoint)
                oPreviousSegment = PreviousSegment
                oCurrentSegment = CurrentSegment
                oPreviousTrigpoint = PreviousTrigpoint
                oCurrentTrigpoint = CurrentTrigpoint
            End Sub

            Public ReadOnly Property PreviousSegment As cSegment
                Get
                    Return oPreviousSegment
                End Get
            End Property

            Public ReadOnly Property CurrentSegment As cSegment
                Get
                    Return oCurrentSegment
                End Get
            End Property

            Public ReadOnly Property PreviousTrigpoint As cTrigPoint
                Get
                    Return oPreviousTrigpoint
                End Get
            End Property

            Public ReadOnly Property CurrentTrigpoint As cTrigPoint
                Get
                    Return oCurrentTrigpoint
                End Get
            End Property
        End Class

        ''' <summary>
        ''' Raised by SelectSegment, after any change of station has already raised
        ''' OnTrigPointSelect.
        ''' </summary>
        Public Event OnSegmentSelect(Sender As Object, e As cEditBaseToolsEventArgs)
        Public Event OnTrigPointSelect(Sender As Object, e As cEditBaseToolsEventArgs)

        ' The clipboard format of our shots; they are put there as plain text too.
        Private Shared ReadOnly sDataFormat As String = GetType(cSegment).FullName

        ''' <summary>
        ''' The survey whose Segments list every tool here reads and changes.
        ''' </summary>
        Private oSurvey As cSurvey
        Private oCurrentSegment As cSegment
        Private oCurrentTrigpoint As cTrigPoint
        Private oUndo As cUndo

        Public Sub New(Survey As cSurvey)
            oSurvey = Survey
            ' cUndo's constructor calls pGetSegmentsState at once to store the first state, so
            ' oSurvey has to be assigned on the line before.
            oUndo = New cUndo(AddressOf pGetSegmentsState, AddressOf pSetSegmentsState)
        End Sub

        Public ReadOnly Property CurrentSegment As cSegment
            Get
                Return oCurrentSegment
            End Get
        End Property

        Public ReadOnly Property CurrentTrigpoint As cTrigPoint
            Get
                Return oCurrentTrigpoint
            End Get
        End Property

        Public ReadOnly Property Undo As cUndo
            Get
                Return oUndo
            End Get
        End Property

#Region "Selection"
        ' The shot's From station becomes current first (when it changes), so that the shot's own
        ' handler runs last and its design item is the one left selected.
        Public Sub SelectSegment(Segment As cSegment)
            ' A Nothing shot gives a Nothing station, so deselecting the shot deselects its
            ' station too; a Nothing From is looked up as "".
            Dim oTrigPoint As cTrigPoint = If(Segment Is Nothing, Nothing, oSurvey.TrigPoints(If(Segment.From, "")))
            ' Compared by reference, so reselecting a shot whose From station is already current
            ' raises no OnTrigPointSelect.
            If oTrigPoint IsNot oCurrentTrigpoint Then SelectTrigPoint(oTrigPoint)
            Dim oPrevious As cSegment = oCurrentSegment
            oCurrentSegment = Segment
            ' Both station slots hold the station as it is now, after any change made above.
            RaiseEvent OnSegmentSelect(Me, New cEditBaseToolsEventArgs(oPrevious, Segment, oCurrentTrigpoint, oCurrentTrigpoint))
        End Sub

        Public Sub SelectTrigPoint(TrigPoint As cTrigPoint)
            Dim oPrevious As cTrigPoint = oCurrentTrigpoint
            oCurrentTrigpoint = TrigPoint
            RaiseEvent OnTrigPointSelect(Me, New cEditBaseToolsEventArgs(oCurrentSegment, oCurrentSegment, oPrevious, TrigPoint))
        End Sub
#End Region

#Region "Clipboard"
        ' One tab-separated row a shot, with an invariant decimal point, as other programs read it.
        Public Sub CopySegments(Segments As cSegmentCollection)
            ' Each row has ten fields: From, To, the seven numbers, then Note. For example, a shot
            ' from 1 to 2 of 5.5 m, bearing 120, inclination -10 and all walls 0 gives 1, 2, 5.5,
            ' 120, -10, 0, 0, 0, 0 and the note, tab-separated, even where the system uses a
            ' decimal comma.
            Dim oText As New Text.StringBuilder
            For Each oSegment As cSegment In Segments
                With oSegment
                    Dim sValues As String() = Array.ConvertAll({ .Distance, .Bearing, .Inclination, .Left, .Right, .Up, .Down}, Function(dValue) dValue.ToString(CultureInfo.InvariantCulture))
                    oText.Append(String.Join(vbTab, { .From, .To}.Concat(sValues).Concat({ .Note}))).Append(vbCrLf)
                End With
            Next
            ' The same text goes under the private format, which PasteSegments prefers, and as
            ' Unicode text for other programs.
            Dim oData As New DataObject
            oData.SetData(sDataFormat, oText.ToString)
            oData.SetData(DataFormats.UnicodeText, oText.ToString)
            ' True leaves the data on the clipboard after the program exits.
            Clipboard.SetDataObject(oData, True)
        End Sub

        Public Sub CutSegments(Segments As cSegmentCollection)
            ' Copied first, so the clipboard holds the shots before they are removed.
            CopySegments(Segments)
            For Each oSegment As cSegment In Segments
                oSurvey.Segments.Remove(oSegment)
            Next
            ' One pEndChange after all removals, so cutting many shots makes a single undo step.
            pEndChange()
        End Sub

        ' Reads our format (or, with Format "", plain text when ours is missing) and inserts the
        ' shots at row Index, in order.
        Public Function PasteSegments(Format As String, Index As Integer) As List(Of cSegment)
            If Format = "" Then Format = If(Clipboard.ContainsData(sDataFormat), sDataFormat, DataFormats.UnicodeText)
            ' GetData gives Nothing when the format is absent; the empty text then yields no rows,
            ' and the snapshot in pEndChange adds no undo step because the state is unchanged.
            Dim sText As String = If(Clipboard.GetData(Format), "")
            Dim oSegments As New List(Of cSegment)
            ' Both Windows and Unix line ends split rows, and blank lines are dropped.
            For Each sRow As String In sText.Split({vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries)
                Dim sFields As String() = sRow.Split(vbTab)
                ' Fixes the array at ten items: short rows are padded with Nothing, which the
                ' lines below turn into "" or 0, and fields past the tenth are dropped. A row of
                ' A, B, 3 gives Distance 3 and leaves everything else empty or 0.
                ReDim Preserve sFields(9)
                Dim oSegment As New cSegment(oSurvey)
                With oSegment
                    .From = If(sFields(0), "")
                    .To = If(sFields(1), "")
                    .Distance = pGetDecimal(sFields(2))
                    .Bearing = pGetDecimal(sFields(3))
                    .Inclination = pGetDecimal(sFields(4))
                    .Left = pGetDecimal(sFields(5))
                    .Right = pGetDecimal(sFields(6))
                    .Up = pGetDecimal(sFields(7))
                    .Down = pGetDecimal(sFields(8))
                    .Note = If(sFields(9), "")
                End With
                ' Index plus the count already inserted keeps the rows in order: with Index 4,
                ' three rows go to positions 4, 5 and 6.
                oSurvey.Segments.Insert(Index + oSegments.Count, oSegment)
                oSegments.Add(oSegment)
            Next
            ' Runs once for the whole paste, so the paste is a single undo step.
            pEndChange()
            Return oSegments
        End Function

        ' An empty or unreadable value is 0.
        Private Function pGetDecimal(Value As String) As Decimal
            ' TryParse leaves dValue at 0 when it fails. NumberStyles.Number with the invariant
            ' culture takes a comma as a thousands separator, so "5,5" reads as 55 and "1,234.5"
            ' as 1234.5.
            Dim dValue As Decimal
            Decimal.TryParse(Value, NumberStyles.Number, CultureInfo.InvariantCulture, dValue)
            Return dValue
        End Function
#End Region

#Region "Undo"
        ' Raised after each snapshot, so the undo commands can follow.
        Public Event OnUndoChange(Sender As Object, e As EventArgs)

        Public Sub TakeUndoSnapshot()
            ' The snapshot is taken before the event, so handlers already see the new IsUndoable.
            oUndo.TakeSnapshot()
            RaiseEvent OnUndoChange(Me, EventArgs.Empty)
        End Sub

        ' After the tools change the shots: the stations are recalculated, one undo step is taken,
        ' and a current shot that is gone is deselected.
        Private Sub pEndChange()
            ' Calculation comes first, so the snapshot and the selection check see the
            ' recalculated survey.
            oSurvey.Calculate()
            TakeUndoSnapshot()
            pCheckCurrentSegment()
        End Sub

        Private Sub pCheckCurrentSegment()
            ' SelectSegment(Nothing) also clears the current station.
            If oCurrentSegment IsNot Nothing AndAlso Not oSurvey.Segments.Contains(oCurrentSegment) Then SelectSegment(Nothing)
        End Sub

        ' The shots as the survey file writes them.
        Private Function pGetSegmentsState() As String
            ' cUndo compares these strings to tell whether anything changed, so the same shots
            ' must always give the same text.
            Dim oXml As New XmlDocument
            Dim oRoot As XmlElement = oXml.AppendChild(oXml.CreateElement("segments"))
            For Each oSegment As cSegment In oSurvey.Segments
                oSegment.SaveTo(oRoot)
            Next
            Return oXml.OuterXml
        End Function

        ''' <summary>
        ''' The wrapper's inner XML is the shot's own element, in the same form as an element's
        ''' OuterXml in a loaded state, so pSetSegmentsState can compare the two as strings.
        ''' </summary>
        Private Function pGetSegmentXml(Segment As cSegment) As String
            Dim oXml As New XmlDocument
            Segment.SaveTo(oXml.AppendChild(oXml.CreateElement("segments")))
            Return oXml.DocumentElement.InnerXml
        End Function

        ' Unchanged shots keep their objects (design items and the selection hold them); changed
        ' shots are reloaded into the objects left over, in order, or into new ones.
        Private Sub pSetSegmentsState(State As String)
            Dim oXml As New XmlDocument
            oXml.LoadXml(State)
            Dim oElements As List(Of XmlElement) = oXml.DocumentElement.ChildNodes.Cast(Of XmlElement).ToList
            Dim oOld As List(Of cSegment) = oSurvey.Segments.ToList
            ' Shots with identical XML share one key, and the queue hands each of them out once,
            ' so duplicate shots map to distinct objects.
            Dim oByXml As Dictionary(Of String, Queue(Of cSegment)) = oOld.GroupBy(Function(oSegment) pGetSegmentXml(oSegment)).ToDictionary(Function(oGroup) oGroup.Key, Function(oGroup) New Queue(Of cSegment)(oGroup))
            Dim oNew(oElements.Count - 1) As cSegment
            For i As Integer = 0 To oElements.Count - 1
                Dim oSame As Queue(Of cSegment) = Nothing
                ' First pass: each element that matches an unchanged shot takes that object and
                ' removes it from the leftovers.
                If oByXml.TryGetValue(oElements(i).OuterXml, oSame) AndAlso oSame.Count > 0 Then
                    oNew(i) = oSame.Dequeue
                    oOld.Remove(oNew(i))
                End If
            Next
            ' Second pass: unmatched elements reuse the leftovers in their list order, then new
            ' objects. With old A, B, C and a state of A, B2, C, the B object is reloaded as B2.
            For i As Integer = 0 To oElements.Count - 1
                If oNew(i) Is Nothing Then
                    oNew(i) = If(oOld.FirstOrDefault, New cSegment(oSurvey))
                    oOld.Remove(oNew(i))
                    oNew(i).LoadFrom(oElements(i))
                End If
            Next
            ' Leftover objects not placed in oNew drop out of the survey.
            oSurvey.Segments.SetItems(oNew)
            oSurvey.Calculate()
            pCheckCurrentSegment()
        End Sub
#End Region
    End Class
End Namespace
