Namespace cSurveyPC.cSurvey.Design
    ''' <summary>
    ''' The survey's generic pens, brushes and fonts for the editor.
    ''' </summary>
    Public Class cEditPaintObjects
        Private oSurvey As cSurvey
        Private oGenericPens As cGenericPens
        Private oGenericBrushes As cGenericBrushes
        ''' <summary>
        ''' The font set is built when the field is initialised and needs no survey, while the pens
        ''' and brushes below take the survey in their constructors.
        ''' </summary>
        Private oGenericFonts As New cGenericFonts

        Public Sub New(Survey As cSurvey)
            oSurvey = Survey
            ' The pens and brushes are built once for each instance, and the properties hand back
            ' these same objects, so a change made through one caller is seen by every other
            ' caller of this instance.
            oGenericPens = New cGenericPens(Survey)
            oGenericBrushes = New cGenericBrushes(Survey)
        End Sub

        Public ReadOnly Property GenericPens As cGenericPens
            Get
                Return oGenericPens
            End Get
        End Property

        Public ReadOnly Property GenericBrushes As cGenericBrushes
            Get
                Return oGenericBrushes
            End Get
        End Property

        Public ReadOnly Property GenericFonts As cGenericFonts
            Get
                Return oGenericFonts
            End Get
        End Property
    End Class
End Namespace
