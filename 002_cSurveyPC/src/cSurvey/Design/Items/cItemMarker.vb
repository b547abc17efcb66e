Namespace cSurveyPC.cSurvey.Design.Items
    ''' <summary>
    ''' A cross-section marker: a point of the design drawn as a crossed ring.
    ''' </summary>
    Public Class cItemMarker
        Inherits cItem

        Public Sub New(Survey As cSurvey, Design As cDesign, Layer As cLayer)
            MyBase.New(Survey, Design, Layer, cIItem.cItemTypeEnum.CrossSectionMarker, cIItem.cItemCategoryEnum.None)
        End Sub

        Public Overrides ReadOnly Property CanBeResized As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property CanBeRotated As Boolean
            Get
                Return False
            End Get
        End Property

        Friend Overrides Sub Paint(Graphics As Graphics, Options As cOptions, Wireframe As Color?)
            If Points.Count = 0 Then Exit Sub
            Dim p As cPoint = Points.First
            Using oPen As New Pen(If(Wireframe, Pen.Color), Pen.Width)
                Graphics.DrawEllipse(oPen, p.X - 0.5F, p.Y - 0.5F, 1, 1)
                Graphics.DrawLine(oPen, p.X - 0.7F, p.Y, p.X + 0.7F, p.Y)
                Graphics.DrawLine(oPen, p.X, p.Y - 0.7F, p.X, p.Y + 0.7F)
            End Using
        End Sub
    End Class
End Namespace
