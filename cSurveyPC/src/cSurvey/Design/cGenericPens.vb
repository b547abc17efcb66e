Namespace cSurveyPC.cSurvey.Design
    ''' <summary>
    ''' The survey's generic pens, one shared pen a type.
    ''' </summary>
    Public Class cGenericPens
        Private oSurvey As cSurvey
        ''' <summary>
        ''' Holds one pen for each pen type except Custom, filled once in the constructor.
        ''' </summary>
        Private oPens As New Dictionary(Of cPen.PenTypeEnum, cPen)

        Public Sub New(Survey As cSurvey)
            oSurvey = Survey
            ' Custom is skipped here, so FromType(Custom) and any lookup for it throw
            ' KeyNotFoundException.
            For Each iType As cPen.PenTypeEnum In [Enum].GetValues(GetType(cPen.PenTypeEnum))
                If iType <> cPen.PenTypeEnum.Custom Then
                    Dim oPen As New cPen(Survey)
                    oPen.Type = iType
                    oPens.Add(iType, oPen)
                End If
            Next
        End Sub

        ' Styles the pen as the generic pen of Type: name, colour, width, dash and decoration.
        Friend Shared Sub ApplyPreset(Pen As cPen, Type As cPen.PenTypeEnum)
            ' The preset is chosen from the text of the enum member's name rather than from its
            ' value, so renaming a member changes its look; for example, PresumedCliffUpPen gives
            ' bPresumed True and sBase "CliffUpPen", which makes a dashed line with outer dash
            ' decoration.
            Dim sName As String = Type.ToString
            Dim bPresumed As Boolean = sName.StartsWith("Presumed")
            ' Replace removes "Presumed" wherever it appears in the name, not only at its start.
            Dim sBase As String = sName.Replace("Presumed", "")
            Pen.SetType(Type)
            ' Colour, width, dash and decoration are all reset first, so a pen styled before
            ' carries nothing over; the Cases below change only what differs.
            Pen.Color = Color.Black
            Pen.Width = GetDefaultWidth(Type)
            ' Presumed variants get a dashed line, and their Case, found through the base name,
            ' adds the same colour and decoration as the solid pen.
            Pen.Style = If(bPresumed, cPen.PenStylesEnum.Dash, cPen.PenStylesEnum.Solid)
            Pen.DashPattern = Nothing
            Pen.DecorationStyle = cPen.DecorationStylesEnum.None
            Pen.DecorationAlignment = cPen.DecorationAlignmentEnum.Outer
            Pen.DecorationSpacePercentage = 100
            Pen.DecorationScale = 10
            Select Case sBase
                ' Base names with no Case, such as CavePen and Pen, stay black with no decoration,
                ' solid or dashed as set above; None becomes transparent and gets width 0 from
                ' GetDefaultWidth.
                Case "None" : Pen.Color = Color.Transparent
                Case "TooNarrowCavePen" : Pen.Style = cPen.PenStylesEnum.DashDot
                Case "UnderlyingCavePen" : Pen.Color = Color.DimGray : Pen.Style = cPen.PenStylesEnum.Dot
                Case "CliffUpPen" : pDecorate(Pen, cPen.DecorationStylesEnum.Dash, cPen.DecorationAlignmentEnum.Outer)
                Case "CliffDownPen" : pDecorate(Pen, cPen.DecorationStylesEnum.Dash, cPen.DecorationAlignmentEnum.Inner)
                Case "GradientUpPen" : pDecorate(Pen, cPen.DecorationStylesEnum.Triangle, cPen.DecorationAlignmentEnum.Outer)
                Case "GradientDownPen" : pDecorate(Pen, cPen.DecorationStylesEnum.Triangle, cPen.DecorationAlignmentEnum.Inner)
                Case "GenericPen" : Pen.Color = Color.DimGray
                Case "TightPen" : pDecorate(Pen, cPen.DecorationStylesEnum.Dot, cPen.DecorationAlignmentEnum.Both)
                ' The spacing must be set after pDecorate, because pDecorate sets only the style
                ' and alignment; the overhang pens halve the spacing from the default of 100 to
                ' 50.
                Case "OverhangUpPen" : Pen.Color = Color.Gray : pDecorate(Pen, cPen.DecorationStylesEnum.Dash, cPen.DecorationAlignmentEnum.Outer) : Pen.DecorationSpacePercentage = 50
                Case "OverhangDownPen" : Pen.Color = Color.Gray : pDecorate(Pen, cPen.DecorationStylesEnum.Dash, cPen.DecorationAlignmentEnum.Inner) : Pen.DecorationSpacePercentage = 50
                Case "MeanderPen" : Pen.Color = Color.SaddleBrown : pDecorate(Pen, cPen.DecorationStylesEnum.Triangle, cPen.DecorationAlignmentEnum.Both)
                Case "IcePen" : Pen.Color = Color.SteelBlue : pDecorate(Pen, cPen.DecorationStylesEnum.Dot, cPen.DecorationAlignmentEnum.Outer)
            End Select
            ' The name is made from the full member name and set last, so presumed pens are named
            ' "Presumed ...".
            Pen.Name = pDisplayName(sName)
        End Sub

        ''' <summary>
        ''' The width is chosen from the enum value: 0 for None, 0.1 for the four cave-outline
        ''' types, and 0.05 for all the rest.
        ''' </summary>
        Friend Shared Function GetDefaultWidth(Type As cPen.PenTypeEnum) As Single
            Select Case Type
                Case cPen.PenTypeEnum.None : Return 0
                Case cPen.PenTypeEnum.CavePen, cPen.PenTypeEnum.PresumedCavePen, cPen.PenTypeEnum.TooNarrowCavePen, cPen.PenTypeEnum.UnderlyingCavePen : Return 0.1
                Case Else : Return 0.05
            End Select
        End Function

        ''' <summary>
        ''' The decoration's space percentage and scale keep whatever values were set before this
        ''' call.
        ''' </summary>
        Private Shared Sub pDecorate(Pen As cPen, Style As cPen.DecorationStylesEnum, Alignment As cPen.DecorationAlignmentEnum)
            Pen.DecorationStyle = Style
            Pen.DecorationAlignment = Alignment
        End Sub

        ' "PresumedCliffUpPen" gives "Presumed cliff up".
        Private Shared Function pDisplayName(Name As String) As String
            ' A trailing "Pen" is removed unless the name is only "Pen", so PresumedPen becomes
            ' "Presumed" and Pen stays "Pen".
            If Name <> "Pen" AndAlso Name.EndsWith("Pen") Then Name = Name.Substring(0, Name.Length - 3)
            ' The regex puts a space before each capital letter except the first, and the result
            ' is then lowercased, so "PresumedCliffUp" gives "presumed cliff up", and the next
            ' line makes it "Presumed cliff up".
            Dim sText As String = Text.RegularExpressions.Regex.Replace(Name, "(?<!^)([A-Z])", " $1").ToLowerInvariant
            Return Char.ToUpperInvariant(sText(0)) & sText.Substring(1)
        End Function

        Public Function FromType(Type As cPen.PenTypeEnum) As cPen
            ' Returns the shared pen, so changing it restyles every user of that type.
            Return oPens(Type)
        End Function

        Public Function FromCustom(Color As Color, Name As String, Width As Single, Style As cPen.PenStylesEnum, DashPattern As Single(), Decoration As cPen.DecorationStylesEnum, DecorationScale As Single, Alignment As cPen.DecorationAlignmentEnum) As cPen
            ' Builds a new pen on each call and does not store it; DashPattern is passed on
            ' unchanged.
            Dim oPen As New cPen(oSurvey)
            oPen.Name = Name
            oPen.Color = Color
            oPen.Width = Width
            oPen.Style = Style
            oPen.DashPattern = DashPattern
            oPen.DecorationStyle = Decoration
            ' A DecorationScale of zero or less leaves the pen's own default scale in place.
            If DecorationScale > 0 Then oPen.DecorationScale = DecorationScale
            oPen.DecorationAlignment = Alignment
            Return oPen
        End Function

        Public ReadOnly Property None As cPen
            Get
                ' These properties are shortcuts for FromType, and each Presumed property returns
                ' the dashed version of the pen before it.
                Return oPens(cPen.PenTypeEnum.None)
            End Get
        End Property

        Public ReadOnly Property CavePen As cPen
            Get
                Return oPens(cPen.PenTypeEnum.CavePen)
            End Get
        End Property

        Public ReadOnly Property PresumedCavePen As cPen
            Get
                Return oPens(cPen.PenTypeEnum.PresumedCavePen)
            End Get
        End Property

        Public ReadOnly Property TooNarrowCavePen As cPen
            Get
                Return oPens(cPen.PenTypeEnum.TooNarrowCavePen)
            End Get
        End Property

        Public ReadOnly Property UnderlyingCavePen As cPen
            Get
                Return oPens(cPen.PenTypeEnum.UnderlyingCavePen)
            End Get
        End Property

        Public ReadOnly Property Pen As cPen
            Get
                Return oPens(cPen.PenTypeEnum.Pen)
            End Get
        End Property

        Public ReadOnly Property PresumedPen As cPen
            Get
                Return oPens(cPen.PenTypeEnum.PresumedPen)
            End Get
        End Property

        Public ReadOnly Property CliffUpPen As cPen
            Get
                Return oPens(cPen.PenTypeEnum.CliffUpPen)
            End Get
        End Property

        Public ReadOnly Property PresumedCliffUpPen As cPen
            Get
                Return oPens(cPen.PenTypeEnum.PresumedCliffUpPen)
            End Get
        End Property

        Public ReadOnly Property CliffDownPen As cPen
            Get
                Return oPens(cPen.PenTypeEnum.CliffDownPen)
            End Get
        End Property

        Public ReadOnly Property PresumedCliffDownPen As cPen
            Get
                Return oPens(cPen.PenTypeEnum.PresumedCliffDownPen)
            End Get
        End Property

        Public ReadOnly Property GradientUpPen As cPen
            Get
                Return oPens(cPen.PenTypeEnum.GradientUpPen)
            End Get
        End Property

        Public ReadOnly Property PresumedGradientUpPen As cPen
            Get
                Return oPens(cPen.PenTypeEnum.PresumedGradientUpPen)
            End Get
        End Property

        Public ReadOnly Property GradientDownPen As cPen
            Get
                Return oPens(cPen.PenTypeEnum.GradientDownPen)
            End Get
        End Property

        Public ReadOnly Property PresumedGradientDownPen As cPen
            Get
                Return oPens(cPen.PenTypeEnum.PresumedGradientDownPen)
            End Get
        End Property

        Public ReadOnly Property GenericPen As cPen
            Get
                Return oPens(cPen.PenTypeEnum.GenericPen)
            End Get
        End Property

        Public ReadOnly Property PresumedGenericPen As cPen
            Get
                Return oPens(cPen.PenTypeEnum.PresumedGenericPen)
            End Get
        End Property

        Public ReadOnly Property TightPen As cPen
            Get
                Return oPens(cPen.PenTypeEnum.TightPen)
            End Get
        End Property

        Public ReadOnly Property PresumedTightPen As cPen
            Get
                Return oPens(cPen.PenTypeEnum.PresumedTightPen)
            End Get
        End Property

        Public ReadOnly Property OverhangUpPen As cPen
            Get
                Return oPens(cPen.PenTypeEnum.OverhangUpPen)
            End Get
        End Property

        Public ReadOnly Property PresumedOverhangUpPen As cPen
            Get
                Return oPens(cPen.PenTypeEnum.PresumedOverhangUpPen)
            End Get
        End Property

        Public ReadOnly Property OverhangDownPen As cPen
            Get
                Return oPens(cPen.PenTypeEnum.OverhangDownPen)
            End Get
        End Property

        Public ReadOnly Property PresumedOverhangDownPen As cPen
            Get
                Return oPens(cPen.PenTypeEnum.PresumedOverhangDownPen)
            End Get
        End Property

        Public ReadOnly Property MeanderPen As cPen
            Get
                Return oPens(cPen.PenTypeEnum.MeanderPen)
            End Get
        End Property

        Public ReadOnly Property PresumedMeanderPen As cPen
            Get
                Return oPens(cPen.PenTypeEnum.PresumedMeanderPen)
            End Get
        End Property

        Public ReadOnly Property IcePen As cPen
            Get
                Return oPens(cPen.PenTypeEnum.IcePen)
            End Get
        End Property

        Public ReadOnly Property PresumedIcePen As cPen
            Get
                Return oPens(cPen.PenTypeEnum.PresumedIcePen)
            End Get
        End Property
    End Class
End Namespace
