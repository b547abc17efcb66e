Namespace cSurveyPC
    ''' <summary>
    ''' 3D view of the survey. The 3D engine behind it is not rebuilt here: the view draws the
    ''' survey's legs (and those of imported surveys) with a plain GDI+ projection; dragging turns it.
    ''' </summary>
    Public Class cHolosViewer
        Inherits UserControl

        ''' <summary>
        ''' Invalidate(Type) does not look at the value: any type redraws the whole view.
        ''' </summary>
        Public Enum InvalidateType
            All = 0
        End Enum

        Private oSurvey As cSurvey.cSurvey
        ''' <summary>
        ''' Surveys added by Import. They are drawn after the current survey, and nothing here
        ''' removes them.
        ''' </summary>
        Private oImported As New List(Of cSurvey.cSurvey)
        ''' <summary>
        ''' Degrees. OnMouseMove changes it without bounds, which is fine because it is only used
        ''' through sine and cosine.
        ''' </summary>
        Private sAzimuth As Single = 30
        ''' <summary>
        ''' Degrees, kept between -90 and 90 by OnMouseMove. At 0 the view looks horizontally with
        ''' up on screen; at 90 it looks straight down as a plan.
        ''' </summary>
        Private sTilt As Single = 30
        ''' <summary>
        ''' The pointer position at the last mouse-down or drag step. Each drag step turns the view
        ''' by the movement since this point.
        ''' </summary>
        Private oLastMouse As Point
        Private iRedrawCount As Integer

        Public Sub New()
            DoubleBuffered = True
            BackColor = Color.White
        End Sub

        ' The model options (frmMain's 3D panel); Nothing draws the plain legs.
        Public Property Options As cSurvey.Design.cOptions

        Public Property Survey As cSurvey.cSurvey
            Get
                Return oSurvey
            End Get
            Set(value As cSurvey.cSurvey)
                oSurvey = value
                ' Only repaints. The legs are read again from the survey on every paint, so
                ' nothing is cached.
                Invalidate()
            End Set
        End Property

        ' How many times the view has been drawn.
        Public ReadOnly Property RedrawCount As Integer
            Get
                Return iRedrawCount
            End Get
        End Property

        Public Overloads Sub Invalidate(Type As InvalidateType)
            Invalidate()
        End Sub

        ' Adds the legs of another survey file to the view; with no file name it asks for one.
        Public Sub Import(Filename As String)
            If Filename = "" Then
                Using oDialog As New OpenFileDialog With {.Filter = "Survey (*.csz)|*.csz"}
                    If oDialog.ShowDialog(Me) <> DialogResult.OK Then Exit Sub
                    Filename = oDialog.FileName
                End Using
            End If
            ' The loaded survey is kept for the life of the control. Loading the same file twice
            ' draws its legs twice.
            oImported.Add(cSurvey.cSurvey.Load(Filename))
            Invalidate()
        End Sub

        ' The legs as pairs of points: X east, Y north, Z up.
        Private Function pGetLegs() As List(Of Single())
            Dim oLegs As New List(Of Single())
            ' The current survey comes first, and a Nothing survey (none set yet) is skipped. The
            ' list order matches the leg order that OnPaint relies on.
            For Each oLegSurvey As cSurvey.cSurvey In oImported.Prepend(oSurvey)
                If oLegSurvey IsNot Nothing Then
                    For Each oSegment As cSurvey.cSegment In oLegSurvey.Segments
                        If oSegment.IsValid Then
                            Dim oFrom As PointF = oSegment.GetFromPoint(cSurvey.Design.cIDesign.cDesignTypeEnum.Plan)
                            Dim oTo As PointF = oSegment.GetToPoint(cSurvey.Design.cIDesign.cDesignTypeEnum.Plan)
                            ' Six values per leg: from X, Y, Z, then to X, Y, Z. Plan points give
                            ' east and north with the paint Y flipped. The profile point's flipped
                            ' Y gives the height.
                            oLegs.Add({oFrom.X, -oFrom.Y, -oSegment.GetFromPoint(cSurvey.Design.cIDesign.cDesignTypeEnum.Profile).Y,
                                       oTo.X, -oTo.Y, -oSegment.GetToPoint(cSurvey.Design.cIDesign.cDesignTypeEnum.Profile).Y})
                        End If
                    Next
                End If
            Next
            Return oLegs
        End Function

        ' Turns about the vertical axis by the azimuth, tilts by the tilt and drops the depth.
        Private Function pProject(X As Single, Y As Single, Z As Single) As PointF
            Dim dA As Double = sAzimuth * Math.PI / 180
            Dim dT As Double = sTilt * Math.PI / 180
            ' The horizontal distance along the viewing direction. The tilt mixes it with the
            ' height.
            Dim dDepth As Double = X * Math.Sin(dA) + Y * Math.Cos(dA)
            ' Worked case: at azimuth 0 and tilt 0 the screen point is (X, -Z), an elevation
            ' looking north. At tilt 90 it is (X, -Y), a plan with north up.
            Return New PointF(X * Math.Cos(dA) - Y * Math.Sin(dA), -(Z * Math.Cos(dT) + dDepth * Math.Sin(dT)))
        End Function

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            iRedrawCount += 1
            ' Two points per leg, in the same order as the legs, so leg k is drawn from points 2k
            ' and 2k+1.
            Dim oLines As New List(Of PointF)
            For Each oLeg As Single() In pGetLegs()
                oLines.Add(pProject(oLeg(0), oLeg(1), oLeg(2)))
                oLines.Add(pProject(oLeg(3), oLeg(4), oLeg(5)))
            Next
            ' Besides skipping an empty drawing, this exit also keeps the Min and Max calls below
            ' away from an empty list.
            If oLines.Count = 0 Then Exit Sub
            Dim sMinX As Single = oLines.Min(Function(p) p.X)
            Dim sMinY As Single = oLines.Min(Function(p) p.Y)
            ' A floor of 1 stops a single point or a straight line from making a zero extent and
            ' an infinite scale.
            Dim sWidth As Single = Math.Max(oLines.Max(Function(p) p.X) - sMinX, 1)
            Dim sHeight As Single = Math.Max(oLines.Max(Function(p) p.Y) - sMinY, 1)
            ' Fits the drawing into the control with a 10-pixel margin on each side. For example,
            ' a 220-pixel-wide control and a drawing 100 units wide give a scale of 2, unless the
            ' height allows less.
            Dim sScale As Single = Math.Min((Width - 20) / sWidth, (Height - 20) / sHeight)
            e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            ' The transforms apply in reverse order to the points: shift the minimum corner to
            ' 0,0, then scale, then move in by the margin.
            e.Graphics.TranslateTransform(10, 10)
            e.Graphics.ScaleTransform(sScale, sScale)
            e.Graphics.TranslateTransform(-sMinX, -sMinY)
            Dim bModel As Boolean = Options IsNot Nothing AndAlso Options.DrawModel
            ' Read again so the legs line up index for index with oLines; leg i \ 2 belongs to the
            ' line that starts at point i.
            Dim oLegs As List(Of Single()) = pGetLegs()
            ' The lowest height and the height range, floored at 1, are used for the depth shading
            ' below.
            Dim sMinZ As Single = oLegs.Min(Function(l) Math.Min(l(2), l(5))), sRangeZ As Single = Math.Max(1, oLegs.Max(Function(l) Math.Max(l(2), l(5))) - sMinZ)
            ' A width of 0 draws one-pixel lines whatever the scale transform is.
            Using oPen As New Pen(Color.Red, 0)
                ' Divided by the scale so that, once transformed, solid legs come out about 4
                ' pixels wide.
                If bModel AndAlso Options.DrawModelMode = cSurvey.Design.cOptions.DrawModelModeEnum.Solid Then oPen.Width = 4 / sScale
                For i As Integer = 0 To oLines.Count - 1 Step 2
                    If bModel Then
                        ' Depth colouring: the deeper the leg, the darker.
                        Dim iShade As Integer = If(Options.DrawModelColoringMode = cSurvey.Design.cOptions.DrawModelColoringModeEnum.Depth, CInt(200 * ((oLegs(i \ 2)(2) + oLegs(i \ 2)(5)) / 2 - sMinZ) / sRangeZ), 200)
                        ' The shade runs from 0 at the lowest leg midpoint to 200 at the highest.
                        ' Without depth colouring every leg gets 200, either grey or red.
                        oPen.Color = If(Options.DrawModelColorGray, Color.FromArgb(iShade, iShade, iShade), Color.FromArgb(iShade, 0, 0))
                    End If
                    e.Graphics.DrawLine(oPen, oLines(i), oLines(i + 1))
                Next
            End Using
        End Sub

        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            oLastMouse = e.Location
            Focus()
        End Sub

        Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
            MyBase.OnMouseMove(e)
            If e.Button = MouseButtons.Left Then
                sAzimuth += e.X - oLastMouse.X
                ' Dragging down by 10 pixels raises the tilt by 10 degrees, up to the 90-degree
                ' limit.
                sTilt = Math.Max(-90, Math.Min(90, sTilt + e.Y - oLastMouse.Y))
                oLastMouse = e.Location
                Invalidate()
            End If
        End Sub

        Protected Overrides Sub OnResize(e As EventArgs)
            MyBase.OnResize(e)
            Invalidate()
        End Sub
    End Class
End Namespace
