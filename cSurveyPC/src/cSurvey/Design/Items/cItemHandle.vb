Namespace cSurveyPC.cSurvey.Design.Items
    ''' <summary>
    ''' The editor's handle on a part of the survey picked in a design (a shot or a station): it is
    ''' never stored in a layer, and none of the item commands apply to it.
    ''' </summary>
    Public MustInherit Class cItemHandle
        Inherits cItem

        Protected Sub New(Survey As cSurvey, Design As cDesign, Type As cIItem.cItemTypeEnum)
            MyBase.New(Survey, Design, Design.Layers(cLayers.LayerTypeEnum.Base), Type, cIItem.cItemCategoryEnum.None)
        End Sub

#Region "What the item allows"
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

        Public Overrides ReadOnly Property CanBeBinded As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property CanBeMoved As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property CanBeLocked As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property CanBeHiddenInDesign As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property CanBeSendedToOtherDesign As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property CanBeDeleted As Boolean
            Get
                Return False
            End Get
        End Property
#End Region
    End Class
End Namespace
