Imports cSurveyPC.cSurvey
Imports cSurveyPC.cSurvey.Design

Namespace cSurveyPC.Tests
    Public Class SurveyCalculateTests
        Friend Shared Function AddShot(Survey As cSurvey.cSurvey, From As String, [To] As String, Distance As Decimal, Bearing As Decimal, Inclination As Decimal, Direction As cSurvey.cSurvey.DirectionEnum) As cSegment
            ' Append adds the new shot at the end of the list, so shots keep the order in which
            ' they were added.
            Dim oSegment As cSegment = Survey.Segments.Append
            oSegment.From = From
            oSegment.To = [To]
            oSegment.Distance = Distance
            oSegment.Bearing = Bearing
            oSegment.Inclination = Inclination
            oSegment.Direction = Direction
            Return oSegment
        End Function

        ' A east 10 to B (right); B north 10 at +30 deg to C (left); C north 4 at -60 deg, vertical, to D;
        ' a splay from B south 2.
        Friend Shared Function NewSurvey() As cSurvey.cSurvey
            Dim oSurvey As New cSurvey.cSurvey
            AddShot(oSurvey, "A", "B", 10, 90, 0, cSurvey.cSurvey.DirectionEnum.Right)
            AddShot(oSurvey, "B", "C", 10, 0, 30, cSurvey.cSurvey.DirectionEnum.Left)
            AddShot(oSurvey, "C", "D", 4, 0, -60, cSurvey.cSurvey.DirectionEnum.Vertical)
            ' An empty To makes this shot a splay from B.
            AddShot(oSurvey, "B", "", 2, 180, 0, cSurvey.cSurvey.DirectionEnum.Right)
            Return oSurvey
        End Function

        Private Shared Sub pAssertPoint(X As Double, Y As Double, Point As PointF)
            Assert.Equal(X, Point.X, 4)
            Assert.Equal(Y, Point.Y, 4)
        End Sub

        <Fact>
        Public Sub StationsFromShotsInPlanAndProfile()
            Dim oSurvey As cSurvey.cSurvey = NewSurvey()
            ' No origin is set, so A, as the first shot's From, is placed at zero.
            oSurvey.Calculate()

            ' dH is the level length of B to C: 10 × cos 30° ≈ 8.660. dD is C's height above B, 5,
            ' minus the drop to D, 4 × sin 60° ≈ 3.464, which gives ≈ 1.536.
            Dim dH As Double = 10 * Math.Cos(Math.PI / 6)
            Dim dD As Double = 5 - 4 * Math.Sin(Math.PI / 3)
            Assert.Equal({"A", "B", "C", "D"}, oSurvey.TrigPoints.Select(Function(t) t.Name).OrderBy(Function(s) s).ToArray)
            pAssertPoint(0, 0, oSurvey.TrigPoints("A").GetPoint(cIDesign.cDesignTypeEnum.Plan))
            pAssertPoint(10, 0, oSurvey.TrigPoints("B").GetPoint(cIDesign.cDesignTypeEnum.Plan))
            ' North is negative Y in the plan, so C lies at (10, -8.660).
            pAssertPoint(10, -dH, oSurvey.TrigPoints("C").GetPoint(cIDesign.cDesignTypeEnum.Plan))
            ' The -60° shot covers 4 × cos 60° = 2 on the level, which puts D at Y ≈ -10.660.
            pAssertPoint(10, -dH - 2, oSurvey.TrigPoints("D").GetPoint(cIDesign.cDesignTypeEnum.Plan))
            pAssertPoint(10, 0, oSurvey.TrigPoints("B").GetPoint(cIDesign.cDesignTypeEnum.Profile))
            ' Going left moves X back by dH, and the 5 m rise gives Y -5, since up is negative Y
            ' in the profile.
            pAssertPoint(10 - dH, -5, oSurvey.TrigPoints("C").GetPoint(cIDesign.cDesignTypeEnum.Profile))
            ' The vertical shot keeps X and drops 3.464 from -5, so Y is ≈ -1.536.
            pAssertPoint(10 - dH, -dD, oSurvey.TrigPoints("D").GetPoint(cIDesign.cDesignTypeEnum.Profile))

            Dim oSplay As cSegment = oSurvey.Segments(3)
            Assert.True(oSplay.Splay AndAlso oSplay.IsValid)
            pAssertPoint(10, 0, oSplay.GetFromPoint(cIDesign.cDesignTypeEnum.Plan))
            ' South is positive Y in the plan, so the splay ends at (10,2). In the profile it goes
            ' right by 2, to X 12.
            pAssertPoint(10, 2, oSplay.GetToPoint(cIDesign.cDesignTypeEnum.Plan))
            pAssertPoint(12, 0, oSplay.GetToPoint(cIDesign.cDesignTypeEnum.Profile))
            ' The shot's end point equals its To station's place.
            pAssertPoint(10, -dH, oSurvey.Segments(1).GetToPoint(cIDesign.cDesignTypeEnum.Plan))
        End Sub

        ' From C the shots are walked backwards: B and A are placed by taking each shot off.
        <Fact>
        Public Sub OriginMovesTheZero()
            Dim oSurvey As cSurvey.cSurvey = NewSurvey()
            oSurvey.Calculate()
            Dim oStationC As cTrigPoint = oSurvey.TrigPoints("C")
            oSurvey.Properties.Origin = "C"
            oSurvey.Calculate()
            ' A recalculation keeps the station objects that the editor may hold.
            Assert.Same(oStationC, oSurvey.TrigPoints("C"))

            Dim dH As Double = 10 * Math.Cos(Math.PI / 6)
            ' C is now at zero; B lies dH south of it in the plan, at (0, 8.660), and A lies 10
            ' west of B.
            pAssertPoint(0, 0, oSurvey.TrigPoints("C").GetPoint(cIDesign.cDesignTypeEnum.Plan))
            pAssertPoint(-10, dH, oSurvey.TrigPoints("A").GetPoint(cIDesign.cDesignTypeEnum.Plan))
            ' In the profile B is dH to the right of C and 5 below it, because C→B takes back the
            ' left move and the rise.
            pAssertPoint(dH, 5, oSurvey.TrigPoints("B").GetPoint(cIDesign.cDesignTypeEnum.Profile))
            pAssertPoint(dH - 10, 5, oSurvey.TrigPoints("A").GetPoint(cIDesign.cDesignTypeEnum.Profile))
            ' IsOrigin is expected on the shot that starts at C, not on the one that ends there.
            Assert.True(oSurvey.Segments(1).IsOrigin = False AndAlso oSurvey.Segments(2).IsOrigin)
        End Sub

        <Fact>
        Public Sub UnreachedShotsAndSplaysWithoutAutomaticModeStayUncalculated()
            Dim oSurvey As cSurvey.cSurvey = NewSurvey()
            ' X and Y share no station with the rest, so calculating from the origin cannot reach
            ' this shot.
            Dim oLoose As cSegment = AddShot(oSurvey, "X", "Y", 3, 0, 0, cSurvey.cSurvey.DirectionEnum.Right)
            oSurvey.Properties.SplayMode = cSurvey.cSurvey.SplayModeEnum.None
            oSurvey.Calculate()

            Assert.False(oLoose.IsValid)
            ' An unreached shot still adds its stations to the list.
            Assert.True(oSurvey.TrigPoints.Contains("X"))
            ' With SplayMode None, a shot with an empty To is neither marked as a splay nor
            ' calculated.
            Assert.False(oSurvey.Segments(3).Splay OrElse oSurvey.Segments(3).IsValid)
            ' The shot from C to D is still reached and calculated.
            Assert.True(oSurvey.Segments(2).IsValid)
        End Sub
    End Class
End Namespace
