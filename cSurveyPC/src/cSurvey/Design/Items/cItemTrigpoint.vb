Namespace cSurveyPC.cSurvey.Design.Items
    ''' <summary>
    ''' A station picked in a design: its point, painted as a ring. It is the editor's handle
    ''' on the station and is never stored in a layer.
    ''' </summary>
    Public Class cItemTrigpoint
        Inherits cItemHandle

        Private oTrigpoint As cTrigPoint

        Public Sub New(Survey As cSurvey, Design As cDesign, Trigpoint As cTrigPoint)
            MyBase.New(Survey, Design, cIItem.cItemTypeEnum.Trigpoint)
            Pen.Color = Color.Red
            Pen.Width = 0.1
            Me.Trigpoint = Trigpoint
        End Sub

        Public Property Trigpoint As cTrigPoint
            Get
                Return oTrigpoint
            End Get
            Set(value As cTrigPoint)
                oTrigpoint = value
                Invalidate(Nothing)
            End Set
        End Property

        ' Takes the station's point again from the survey.
        Public Overrides Sub Invalidate(Options As cOptions)
            Points.Clear()
            If oTrigpoint IsNot Nothing Then Points.AddFromPaintPoint(oTrigpoint.GetPoint(oDesign.Type))
        End Sub

        Friend Overrides Sub Paint(Graphics As Graphics, Options As cOptions, Wireframe As Color?)
            If Points.Count = 0 Then Exit Sub
            Using oPen As New Pen(If(Wireframe, Pen.Color), Pen.Width)
                Graphics.DrawEllipse(oPen, Points.First.X - 0.3F, Points.First.Y - 0.3F, 0.6F, 0.6F)
            End Using
        End Sub
    End Class
End Namespace
