Namespace cSurveyPC.cSurvey.Design
    ''' <summary>
    ''' The survey's generic text styles.
    ''' </summary>
    Public Class cGenericFonts
        ''' <summary>
        ''' Holds six presets, one for each font type except Custom, which has no entry.
        ''' </summary>
        Private oFonts As New Dictionary(Of cFont.FontTypeEnum, cFont)

        Public Sub New()
            ' Sizes are text heights in metres: Title is the tallest at 4, and the station labels
            ' the smallest at 0.6; the TrigPoint type is shown under the name "Station".
            pAdd(cFont.FontTypeEnum.Generic, "Generic", 1, False, False)
            pAdd(cFont.FontTypeEnum.Title, "Title", 4, True, False)
            pAdd(cFont.FontTypeEnum.CaveName, "Cave name", 2.5, True, False)
            pAdd(cFont.FontTypeEnum.CaveComplexName, "Cave complex name", 3, True, True)
            pAdd(cFont.FontTypeEnum.TrigPoint, "Station", 0.6, False, False)
            pAdd(cFont.FontTypeEnum.Note, "Note", 0.8, False, True)
        End Sub

        ''' <summary>
        ''' Only the name, size, bold and italic are set, so each preset keeps cFont's Arial face,
        ''' black colour and no underline; Dictionary.Add throws on a repeated type, so each type
        ''' can be added only once.
        ''' </summary>
        Private Sub pAdd(Type As cFont.FontTypeEnum, Name As String, Size As Single, Bold As Boolean, Italic As Boolean)
            oFonts.Add(Type, New cFont With {.Type = Type, .Name = Name, .Size = Size, .Bold = Bold, .Italic = Italic})
        End Sub

        Public ReadOnly Property Generic As cFont
            Get
                ' These properties return the shared preset, so an edit changes that style for
                ' every user of this instance.
                Return oFonts(cFont.FontTypeEnum.Generic)
            End Get
        End Property

        Public ReadOnly Property Title As cFont
            Get
                Return oFonts(cFont.FontTypeEnum.Title)
            End Get
        End Property

        Public ReadOnly Property CaveName As cFont
            Get
                Return oFonts(cFont.FontTypeEnum.CaveName)
            End Get
        End Property

        Public ReadOnly Property CaveComplexName As cFont
            Get
                Return oFonts(cFont.FontTypeEnum.CaveComplexName)
            End Get
        End Property

        Public ReadOnly Property TrigPoint As cFont
            Get
                Return oFonts(cFont.FontTypeEnum.TrigPoint)
            End Get
        End Property

        Public ReadOnly Property Note As cFont
            Get
                Return oFonts(cFont.FontTypeEnum.Note)
            End Get
        End Property

        Public Function FromCustom(FontName As String, Size As Single, Color As Color, Bold As Boolean, Italic As Boolean, Underline As Boolean) As cFont
            ' Returns a new font on each call that is not stored; the display name is the face
            ' name, and Type stays Custom.
            Return New cFont With {.Name = FontName, .FontName = FontName, .Size = Size, .Color = Color, .Bold = Bold, .Italic = Italic, .Underline = Underline}
        End Function
    End Class
End Namespace
