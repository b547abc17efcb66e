Namespace cSurveyPC.cSurvey.Design.Items
    Public Interface cIItemSign
        ''' <summary>
        ''' An unset sign field holds Undefined, the zero value.
        ''' </summary>
        Enum SignEnum
            Undefined = 0
            Entrance = 1
            Sump = 2
            Draught = 3
            DrippingWater = 4
            Bats = 5
        End Enum

        ' Order follows cboPropSignFlip.
        Enum SignFlipEnum
            ''' <summary>
            ''' The values work as bits: Both (3) equals Horizontal (1) Or Vertical (2).
            ''' </summary>
            None = 0
            Horizontal = 1
            Vertical = 2
            Both = 3
        End Enum

        ''' <summary>
        ''' An unset size holds Small, the zero value.
        ''' </summary>
        Enum SignSizeEnum
            Small = 0
            Medium = 1
            Large = 2
        End Enum

        ''' <summary>
        ''' An unset mode holds Rotable, the zero value.
        ''' </summary>
        Enum SignRotateModeEnum
            Rotable = 0
            Fixed = 1
        End Enum

        Property Sign As SignEnum
        Property SignFlip As SignFlipEnum
        Property SignSize As SignSizeEnum
        Property SignRotateMode As SignRotateModeEnum
    End Interface
End Namespace
