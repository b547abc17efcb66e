Namespace cSurveyPC.cSurvey
    ''' <summary>
    ''' A station, with the position the calculation gave it.
    ''' </summary>
    Public Class cTrigPoint
        Private sName As String
        Private bCalculated As Boolean
        Private dEast As Double
        Private dNorth As Double
        Private dElevation As Double
        Private dExtended As Double
        Private oSurvey As cSurvey

        Friend Sub New(Survey As cSurvey, Name As String)
            oSurvey = Survey
            sName = Name
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return sName
            End Get
        End Property

        ' An internal station, which gets no design item (the calculation makes none).
        Public ReadOnly Property IsSystem As Boolean

        ' True when the station has no coordinate: with Calculated, no calculated position; without,
        ' no GPS coordinate of its own.
        Public Function Coordinate(Calculated As Boolean) As Boolean
            Return If(Calculated, Not bCalculated, GPSCoordinate Is Nothing)
        End Function

        ' The station's own GPS coordinate {latitude, longitude, altitude}, or Nothing; the survey file
        ' keeps it among the design properties.
        Public Property GPSCoordinate As Double()
            Get
                Dim sValue As String = oSurvey.Properties.DesignProperties.GetValue("coordinate." & sName, "")
                If sValue = "" Then Return Nothing
                Return sValue.Split(";"c).Select(Function(sPart) Double.Parse(sPart, Globalization.CultureInfo.InvariantCulture)).ToArray
            End Get
            Set(Value As Double())
                oSurvey.Properties.DesignProperties.SetValue("coordinate." & sName, String.Join(";", Value.Select(Function(dValue) dValue.ToString("R", Globalization.CultureInfo.InvariantCulture))))
            End Set
        End Property

        Friend ReadOnly Property IsCalculated As Boolean
            Get
                Return bCalculated
            End Get
        End Property

        Friend ReadOnly Property East As Double
            Get
                Return dEast
            End Get
        End Property

        Friend ReadOnly Property North As Double
            Get
                Return dNorth
            End Get
        End Property

        Friend ReadOnly Property Elevation As Double
            Get
                Return dElevation
            End Get
        End Property

        ' The horizontal distance along the extended profile.
        Friend ReadOnly Property Extended As Double
            Get
                Return dExtended
            End Get
        End Property

        Friend Function Reset() As cTrigPoint
            bCalculated = False
            Return Me
        End Function

        Friend Sub SetPosition(East As Double, North As Double, Elevation As Double, Extended As Double)
            dEast = East
            dNorth = North
            dElevation = Elevation
            dExtended = Extended
            bCalculated = True
        End Sub

        ' Design coordinates (X right, Y down, metres) of the station in a plan or profile.
        Public Function GetPoint(Type As Design.cIDesign.cDesignTypeEnum) As PointF
            Select Case Type
                Case Design.cIDesign.cDesignTypeEnum.Plan
                    Return New PointF(dEast, -dNorth)
                Case Design.cIDesign.cDesignTypeEnum.Profile
                    Return New PointF(dExtended, -dElevation)
                Case Else
                    Return PointF.Empty
            End Select
        End Function
    End Class
End Namespace
