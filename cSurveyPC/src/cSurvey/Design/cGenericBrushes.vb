Namespace cSurveyPC.cSurvey.Design
    ''' <summary>
    ''' The survey's generic brushes, one shared brush a type.
    ''' </summary>
    Public Class cGenericBrushes
        Private oSurvey As cSurvey
        ''' <summary>
        ''' Holds one brush for each brush type except Custom, filled once in the constructor.
        ''' </summary>
        Private oBrushes As New Dictionary(Of cBrush.BrushTypeEnum, cBrush)

        Public Sub New(Survey As cSurvey)
            oSurvey = Survey
            ' Every enum value is visited, but Custom is skipped, so FromType(Custom) and the
            ' dictionary lookups throw KeyNotFoundException for it.
            For Each iType As cBrush.BrushTypeEnum In [Enum].GetValues(GetType(cBrush.BrushTypeEnum))
                If iType <> cBrush.BrushTypeEnum.Custom Then
                    Dim oBrush As New cBrush(Survey)
                    oBrush.Type = iType
                    oBrushes.Add(iType, oBrush)
                End If
            Next
        End Sub

        ' Styles the brush as the generic brush of Type.
        Friend Shared Sub ApplyPreset(Brush As cBrush, Type As cBrush.BrushTypeEnum)
            ' All hatch, pattern and clipart settings are reset before the Select Case, so a brush
            ' that is styled again loses any earlier look; a type with no Case below keeps only
            ' the reset values, with its name and colour left as they were.
            Brush.SetType(Type)
            Brush.HatchType = cBrush.HatchTypeEnum.None
            Brush.PatternType = cBrush.PatternTypeEnum.None
            Brush.PatternPenStyle = cPen.PenStylesEnum.Solid
            Brush.ClipartAngle = 0
            Brush.ClipartAngleMode = cBrush.ClipartAngleModeEnum.Random
            ' These defaults of density 4 and zoom 1 hold unless a Case below changes them: Sand
            ' raises the density to 40, Pebbles to 8, and the debris brushes scale the clipart to
            ' 0.5 or 2.
            Brush.ClipartDensity = 4
            Brush.ClipartZoomFactor = 1
            Brush.ClipartImage = Nothing
            Select Case Type
                Case cBrush.BrushTypeEnum.None : pSet(Brush, "None", Color.Transparent)
                Case cBrush.BrushTypeEnum.Solid : pSet(Brush, "Solid", Color.LightGray)
                ' pSet must run before the extra assignment on the same line, because it rewrites
                ' PatternType; for example, for Flow pSet sets PatternType to None and the hatch
                ' is then set to Horizontal.
                Case cBrush.BrushTypeEnum.Sand : pSet(Brush, "Sand", Color.DarkKhaki, cBrush.PatternTypeEnum.Dots) : Brush.ClipartDensity = 40
                Case cBrush.BrushTypeEnum.Pebbles : pSet(Brush, "Pebbles", Color.DimGray, cBrush.PatternTypeEnum.Pebbles) : Brush.ClipartDensity = 8
                Case cBrush.BrushTypeEnum.Flow : pSet(Brush, "Flow", Color.RoyalBlue) : Brush.HatchType = cBrush.HatchTypeEnum.Horizontal
                Case cBrush.BrushTypeEnum.Water : pSet(Brush, "Water", Color.LightSkyBlue)
                Case cBrush.BrushTypeEnum.NotStandardWater : pSet(Brush, "Not standard water", Color.SteelBlue) : Brush.HatchType = cBrush.HatchTypeEnum.DiagonalCross
                Case cBrush.BrushTypeEnum.SignSolid : pSet(Brush, "Sign solid", Color.Black)
                Case cBrush.BrushTypeEnum.SmallDebrits : pSet(Brush, "Small debris", Color.Black, cBrush.PatternTypeEnum.Blocks) : Brush.ClipartZoomFactor = 0.5
                Case cBrush.BrushTypeEnum.BigDebrits : pSet(Brush, "Big debris", Color.Black, cBrush.PatternTypeEnum.Blocks) : Brush.ClipartZoomFactor = 2
                Case cBrush.BrushTypeEnum.SnowOrIce : pSet(Brush, "Snow or ice", Color.CadetBlue) : Brush.HatchType = cBrush.HatchTypeEnum.Cross
            End Select
        End Sub

        ''' <summary>
        ''' Sets the display name, the colour and the pattern; when Pattern is left out, it sets the
        ''' pattern to None.
        ''' </summary>
        Private Shared Sub pSet(Brush As cBrush, Name As String, Color As Color, Optional Pattern As cBrush.PatternTypeEnum = cBrush.PatternTypeEnum.None)
            Brush.Name = Name
            Brush.Color = Color
            Brush.PatternType = Pattern
        End Sub

        Public Function FromType(Type As cBrush.BrushTypeEnum) As cBrush
            ' Returns the shared instance, so changing it restyles every user of that type; Custom
            ' throws KeyNotFoundException.
            Return oBrushes(Type)
        End Function

        ''' <summary>
        ''' Builds a new brush on each call and does not store it; only the name, colour and hatch
        ''' are set, and the rest keeps cBrush's own defaults.
        ''' </summary>
        Public Function FromCustom(Color As Color, Name As String, Hatch As cBrush.HatchTypeEnum) As cBrush
            Dim oBrush As New cBrush(oSurvey)
            oBrush.Name = Name
            oBrush.Color = Color
            oBrush.HatchType = Hatch
            Return oBrush
        End Function

        ''' <summary>
        ''' These properties are shortcuts for FromType with a fixed type.
        ''' </summary>
        Public ReadOnly Property None As cBrush
            Get
                Return oBrushes(cBrush.BrushTypeEnum.None)
            End Get
        End Property

        Public ReadOnly Property Solid As cBrush
            Get
                Return oBrushes(cBrush.BrushTypeEnum.Solid)
            End Get
        End Property

        Public ReadOnly Property Sand As cBrush
            Get
                Return oBrushes(cBrush.BrushTypeEnum.Sand)
            End Get
        End Property

        Public ReadOnly Property Pebbles As cBrush
            Get
                Return oBrushes(cBrush.BrushTypeEnum.Pebbles)
            End Get
        End Property

        Public ReadOnly Property Flow As cBrush
            Get
                Return oBrushes(cBrush.BrushTypeEnum.Flow)
            End Get
        End Property

        Public ReadOnly Property Water As cBrush
            Get
                Return oBrushes(cBrush.BrushTypeEnum.Water)
            End Get
        End Property

        Public ReadOnly Property NotStandardWater As cBrush
            Get
                Return oBrushes(cBrush.BrushTypeEnum.NotStandardWater)
            End Get
        End Property

        Public ReadOnly Property SignSolid As cBrush
            Get
                Return oBrushes(cBrush.BrushTypeEnum.SignSolid)
            End Get
        End Property

        Public ReadOnly Property SmallDebrits As cBrush
            Get
                Return oBrushes(cBrush.BrushTypeEnum.SmallDebrits)
            End Get
        End Property

        Public ReadOnly Property BigDebrits As cBrush
            Get
                Return oBrushes(cBrush.BrushTypeEnum.BigDebrits)
            End Get
        End Property

        Public ReadOnly Property SnowOrIce As cBrush
            Get
                Return oBrushes(cBrush.BrushTypeEnum.SnowOrIce)
            End Get
        End Property
    End Class
End Namespace
