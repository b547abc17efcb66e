Namespace cSurveyPC.cSurvey.Design
    ''' <summary>
    ''' The shots and stations of a design, as lines and points in its coordinates.
    ''' </summary>
    Public Class cPlot
        Private oSurvey As cSurvey
        Private oDesign As cDesign
        ''' <summary>
        ''' Each shot is a two-element array holding its from point and then its to point, both in
        ''' the design's projection.
        ''' </summary>
        Private oShots As List(Of PointF())
        Private oStations As List(Of PointF)

        Friend Sub New(Survey As cSurvey, Design As cDesign)
            oSurvey = Survey
            oDesign = Design
        End Sub

        ' Recomputes the shots and stations from the survey.
        Public Sub Redraw(Options As cOptions)
            ' Both lists are rebuilt from scratch, so each call replaces the previous result
            ' completely.
            oShots = New List(Of PointF())
            oStations = New List(Of PointF)
            For Each oSegment As cSegment In oSurvey.Segments
                ' Only plan designs hide shots. A splay whose inclination is below the survey's
                ' PlanSplayInclinationRangeMin is left out, and every valid shot is kept in other
                ' design types.
                Dim bHidden As Boolean = oDesign.Type = cIDesign.cDesignTypeEnum.Plan AndAlso oSegment.Splay AndAlso oSegment.Inclination < oSurvey.Properties.PlanSplayInclinationRangeMin
                If oSegment.IsValid AndAlso Not bHidden Then oShots.Add({oSegment.GetFromPoint(oDesign.Type), oSegment.GetToPoint(oDesign.Type)})
            Next
            For Each oTrigPoint As cTrigPoint In oSurvey.TrigPoints
                ' Only trig points marked as calculated get a station cross.
                If oTrigPoint.IsCalculated Then oStations.Add(oTrigPoint.GetPoint(oDesign.Type))
            Next
        End Sub

        Private Sub pCheck(Options As cOptions)
            ' The first caller builds the lists, and later calls reuse them until Redraw runs
            ' again, so survey changes appear only after an explicit Redraw.
            If oShots Is Nothing Then Redraw(Options)
        End Sub

        Public Function GetBounds(Options As cOptions) As RectangleF
            pCheck(Options)
            ' Merges both ends of every shot with the stations, so the bounds cover all drawn
            ' geometry.
            Dim oAll As List(Of PointF) = oShots.SelectMany(Function(oShot) oShot).Concat(oStations).ToList
            If oAll.Count = 0 Then Return RectangleF.Empty
            Dim sMinX As Single = oAll.Min(Function(p) p.X), sMinY As Single = oAll.Min(Function(p) p.Y)
            Return New RectangleF(sMinX, sMinY, oAll.Max(Function(p) p.X) - sMinX, oAll.Max(Function(p) p.Y) - sMinY)
        End Function

        ' Shots as one-pixel lines, stations as small crosses.
        Friend Sub Paint(Graphics As Graphics, Options As cOptions)
            pCheck(Options)
            ' sPixel is one device pixel in design units: the reciprocal of the geometric mean of
            ' the transform's X and Y scales, with a floor that avoids division by zero. For
            ' example, scales of 4 and 4 give Sqrt(16) = 4 and sPixel = 0.25, while a zero scale
            ' gives 1 / 0.0001 = 10000.
            Dim sPixel As Single = 1 / Math.Max(0.0001F, CSng(Math.Sqrt(Math.Abs(Graphics.Transform.Elements(0) * Graphics.Transform.Elements(3)))))
            Using oPen As New Pen(Options.SegmentColor, sPixel)
                For Each oShot As PointF() In oShots
                    Graphics.DrawLine(oPen, oShot(0), oShot(1))
                Next
                For Each oStation As PointF In oStations
                    ' Each cross arm reaches 3 pixels on either side of the station, so crosses
                    ' keep the same screen size at any zoom.
                    Graphics.DrawLine(oPen, oStation.X - 3 * sPixel, oStation.Y, oStation.X + 3 * sPixel, oStation.Y)
                    Graphics.DrawLine(oPen, oStation.X, oStation.Y - 3 * sPixel, oStation.X, oStation.Y + 3 * sPixel)
                Next
            End Using
        End Sub
    End Class
End Namespace
