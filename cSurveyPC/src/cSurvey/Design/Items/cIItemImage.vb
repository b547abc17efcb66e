Namespace cSurveyPC.cSurvey.Design.Items
    Public Interface cIItemImage
        ''' <summary>
        ''' Scaled keeps the image's proportions centred in its frame. Stretched fills the whole
        ''' frame.
        ''' </summary>
        Enum ImageResizeModeEnum
            Scaled = 0
            Stretched = 1
        End Enum

        Property ImageResizeMode As ImageResizeModeEnum
        Property RotateBy As Single
    End Interface
End Namespace
