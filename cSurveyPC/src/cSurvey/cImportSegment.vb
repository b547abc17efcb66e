Namespace cSurveyPC.cSurvey
    ''' <summary>
    ''' One shot read by an import, held until it is appended to the survey.
    ''' </summary>
    Public Class cImportSegment
        ''' <summary>
        ''' Only the reference is kept; the session itself is not read or changed here.
        ''' </summary>
        Private oSession As cSession
        Private sFrom As String
        Private sTo As String
        Private dDistance As Decimal
        Private dBearing As Decimal
        Private dInclination As Decimal
        Private sNote As String
        ''' <summary>
        ''' Same enum type as cSegment.Direction, so the value can be copied across unchanged.
        ''' </summary>
        Private iDirection As cSurvey.DirectionEnum
        ''' <summary>
        ''' Left, Right, Up and Down match the cSegment properties of the same names.
        ''' </summary>
        Private dLeft As Decimal
        Private dRight As Decimal
        Private dUp As Decimal
        Private dDown As Decimal

        ''' <summary>
        ''' Every value is stored exactly as given, with no check or conversion. No member changes
        ''' them afterwards, so each instance stays a fixed record of one shot as it was read.
        ''' </summary>
        Public Sub New(Session As cSession, From As String, [To] As String, Distance As Decimal, Bearing As Decimal, Inclination As Decimal, Note As String, Direction As cSurvey.DirectionEnum, Left As Decimal, Right As Decimal, Up As Decimal, Down As Decimal)
            oSession = Session
            sFrom = From
            sTo = [To]
            dDistance = Distance
            dBearing = Bearing
            dInclination = Inclination
            sNote = Note
            iDirection = Direction
            dLeft = Left
            dRight = Right
            dUp = Up
            dDown = Down
        End Sub

        ' Nothing for shots read before any session.
        Public ReadOnly Property Session As cSession
            Get
                Return oSession
            End Get
        End Property

        Public ReadOnly Property From As String
            Get
                Return sFrom
            End Get
        End Property

        ' "" for a splay.
        Public ReadOnly Property [To] As String
            Get
                Return sTo
            End Get
        End Property

        Public ReadOnly Property Distance As Decimal
            Get
                Return dDistance
            End Get
        End Property

        Public ReadOnly Property Bearing As Decimal
            Get
                Return dBearing
            End Get
        End Property

        Public ReadOnly Property Inclination As Decimal
            Get
                Return dInclination
            End Get
        End Property

        Public ReadOnly Property Note As String
            Get
                Return sNote
            End Get
        End Property

        ''' <summary>
        ''' Passed through from the constructor; unlike cSegment, there is no default of Right here.
        ''' </summary>
        Public ReadOnly Property Direction As cSurvey.DirectionEnum
            Get
                Return iDirection
            End Get
        End Property

        Public ReadOnly Property Left As Decimal
            Get
                Return dLeft
            End Get
        End Property

        Public ReadOnly Property Right As Decimal
            Get
                Return dRight
            End Get
        End Property

        Public ReadOnly Property Up As Decimal
            Get
                Return dUp
            End Get
        End Property

        Public ReadOnly Property Down As Decimal
            Get
                Return dDown
            End Get
        End Property
    End Class
End Namespace
