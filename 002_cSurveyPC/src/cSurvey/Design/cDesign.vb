Namespace cSurveyPC.cSurvey.Design
    ''' <summary>
    ''' A drawing of the survey: plan, profile or 3D model.
    ''' </summary>
    Public Class cDesign
        Implements cIDesign

        ' The same values as cIDesign.cDesignTypeEnum, reachable through the class name.
        Public Enum DesignTypeEnum
            Plan = 0
            Profile = 1
            ThreeDModel = 2
        End Enum

        Private oSurvey As cSurvey
        Private iType As cIDesign.cDesignTypeEnum

        Public Sub New(Survey As cSurvey, Type As cIDesign.cDesignTypeEnum)
            oSurvey = Survey
            iType = Type
        End Sub

        Public ReadOnly Property Type As cIDesign.cDesignTypeEnum
            Get
                Return iType
            End Get
        End Property

        ' True when an item of this design is bound to the shot.
        Friend Function IsBinded(Segment As cSegment) As Boolean
            Return False
        End Function

        ' True when an item of this design holds the shot with a locked binding.
        Friend Function IsLocked(Segment As cSegment) As Boolean
            Return False
        End Function

        ' Writes the design (its layers and items; for a template only its settings) into Element.
        Friend Sub SaveTo(Element As Xml.XmlElement, Template As Boolean)
        End Sub

        ' Reads back what SaveTo wrote.
        Friend Sub LoadFrom(Element As Xml.XmlElement)
        End Sub
    End Class
End Namespace
