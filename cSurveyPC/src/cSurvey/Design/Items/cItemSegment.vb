Namespace cSurveyPC.cSurvey.Design.Items
    ''' <summary>
    ''' A shot picked in a design: its two ends, painted over the plot. It is the editor's handle
    ''' on the shot and is never stored in a layer.
    ''' </summary>
    Public Class cItemSegment
        Inherits cItemHandle

        Private oSegment As cSegment

        Public Sub New(Survey As cSurvey, Design As cDesign, Segment As cSegment)
            MyBase.New(Survey, Design, cIItem.cItemTypeEnum.Segment)
            Pen.Color = Color.Red
            Pen.Width = 0.1
            Me.Segment = Segment
        End Sub

        Public Property Segment As cSegment
            Get
                Return oSegment
            End Get
            Set(value As cSegment)
                oSegment = value
                Invalidate(Nothing)
            End Set
        End Property

        ' Takes the shot's ends again from the survey.
        Public Overrides Sub Invalidate(Options As cOptions)
            Points.Clear()
            If oSegment IsNot Nothing AndAlso oSegment.IsValid Then
                Points.AddFromPaintPoint(oSegment.GetFromPoint(oDesign.Type))
                Points.AddFromPaintPoint(oSegment.GetToPoint(oDesign.Type))
            End If
        End Sub
    End Class
End Namespace
