Imports System.Globalization
Imports System.Xml

Namespace cSurveyPC.cSurvey
    ''' <summary>
    ''' A shot: from one station to another (or, for a splay, to no station).
    ''' </summary>
    Public Class cSegment
        ''' <summary>
        ''' None is the only option, and Save does not read Options.
        ''' </summary>
        Public Enum SaveOptionsEnum
            None = 0
        End Enum

        Private oSurvey As cSurvey
        Private sCave As String = ""
        Private sBranch As String = ""
        Private oSession As cSession
        ''' <summary>
        ''' Each shot owns its own data properties, saved under its "data" child element.
        ''' </summary>
        Private oDataProperties As New Data.cDataProperties
        ''' <summary>
        ''' Set by SetPoints and cleared by ResetPoints; the Get…Point methods and IsValid read
        ''' them.
        ''' </summary>
        Private oFromPoint As cTrigPoint
        Private oToPoint As cTrigPoint

        ''' <summary>
        ''' Friend, so shots are created inside the assembly, such as by paste and by undo restore.
        ''' </summary>
        Friend Sub New(Survey As cSurvey)
            oSurvey = Survey
        End Sub

        Public Property From As String = ""
        Public Property [To] As String = ""
        Public Property Distance As Decimal
        Public Property Bearing As Decimal
        Public Property Inclination As Decimal
        Public Property Left As Decimal
        Public Property Right As Decimal
        Public Property Up As Decimal
        Public Property Down As Decimal
        Public Property Note As String = ""
        Public Property Direction As cSurvey.DirectionEnum = cSurvey.DirectionEnum.Right

        Public ReadOnly Property Cave As String
            Get
                Return sCave
            End Get
        End Property

        ' "" = no branch.
        Public ReadOnly Property Branch As String
            Get
                Return sBranch
            End Get
        End Property

        Public Sub SetCave(Cave As String, Branch As String)
            sCave = Cave
            sBranch = Branch
        End Sub

        ' Nothing = no session.
        Public ReadOnly Property Session As cSession
            Get
                Return oSession
            End Get
        End Property

        Public Sub SetSession(Session As cSession)
            oSession = Session
        End Sub

        Public ReadOnly Property DataProperties As Data.cDataProperties
            Get
                Return oDataProperties
            End Get
        End Property

        ' Commits the shot's edits; with Calculate the survey is recalculated at once (after a
        ' batch of shots, the caller calculates once instead).
        Public Sub Save(Calculate As Boolean, Options As SaveOptionsEnum)
            ' Only recalculates; the property setters have already stored the edits.
            If Calculate Then oSurvey.Calculate()
        End Sub

        ' With SplayMode Automatic, a shot with a From station and no To station.
        Public ReadOnly Property Splay As Boolean
            Get
                ' For example, From "1" with To "" is a splay; under any other SplayMode this is
                ' always False.
                Return oSurvey.Properties.SplayMode = cSurvey.SplayModeEnum.Automatic AndAlso From <> "" AndAlso [To] = ""
            End Get
        End Property

        ' The shot starts at the survey's origin station.
        Public ReadOnly Property IsOrigin As Boolean
            Get
                ' A shot with an empty From is never the origin.
                Return From <> "" AndAlso From = oSurvey.GetOrigin
            End Get
        End Property

#Region "Binding"
        Public Function IsPlanBinded() As Boolean
            Return oSurvey.Plan.IsBinded(Me)
        End Function

        Public Function IsProfileBinded() As Boolean
            Return oSurvey.Profile.IsBinded(Me)
        End Function

        ' Design items of the plan or of the profile are bound to the shot.
        Public ReadOnly Property IsBinded As Boolean
            Get
                ' True when either the plan or the profile holds a binding.
                Return IsPlanBinded() OrElse IsProfileBinded()
            End Get
        End Property

        ' A locked binding: the shot may not be cut or deleted.
        Public Function GetLocked() As Boolean
            Return oSurvey.Plan.IsLocked(Me) OrElse oSurvey.Profile.IsLocked(Me)
        End Function
#End Region

#Region "Calculated points"
        ' True once the calculation has placed both ends.
        Public ReadOnly Property IsValid As Boolean
            Get
                ' Only oToPoint is tested; ResetPoints clears both ends together and SetPoints
                ' sets both at once.
                Return oToPoint IsNot Nothing
            End Get
        End Property

        ' Design coordinates (X right, Y down, metres) of the shot's From end in a plan or profile.
        Public Function GetFromPoint(Type As Design.cIDesign.cDesignTypeEnum) As PointF
            ' PointF.Empty is (0, 0), which a real point can also be, so check IsValid to tell
            ' them apart.
            If oFromPoint Is Nothing Then Return PointF.Empty
            Return oFromPoint.GetPoint(Type)
        End Function

        ' Design coordinates of the shot's To end (a splay's end too).
        Public Function GetToPoint(Type As Design.cIDesign.cDesignTypeEnum) As PointF
            If oToPoint Is Nothing Then Return PointF.Empty
            Return oToPoint.GetPoint(Type)
        End Function

        Friend Sub ResetPoints()
            oFromPoint = Nothing
            oToPoint = Nothing
        End Sub

        Friend Sub SetPoints(FromPoint As cTrigPoint, ToPoint As cTrigPoint)
            oFromPoint = FromPoint
            oToPoint = ToPoint
        End Sub
#End Region

#Region "File"
        ''' <summary>
        ''' cEditTools compares this output as strings for undo, so the same shot must always be
        ''' written the same way; numbers use the invariant culture.
        ''' </summary>
        Friend Sub SaveTo(Parent As XmlElement)
            Dim oElement As XmlElement = Parent.AppendChild(Parent.OwnerDocument.CreateElement("segment"))
            oElement.SetAttribute("from", From)
            oElement.SetAttribute("to", [To])
            oElement.SetAttribute("distance", Distance.ToString(CultureInfo.InvariantCulture))
            oElement.SetAttribute("bearing", Bearing.ToString(CultureInfo.InvariantCulture))
            oElement.SetAttribute("inclination", Inclination.ToString(CultureInfo.InvariantCulture))
            oElement.SetAttribute("left", Left.ToString(CultureInfo.InvariantCulture))
            oElement.SetAttribute("right", Right.ToString(CultureInfo.InvariantCulture))
            oElement.SetAttribute("up", Up.ToString(CultureInfo.InvariantCulture))
            oElement.SetAttribute("down", Down.ToString(CultureInfo.InvariantCulture))
            oElement.SetAttribute("note", Note)
            ' Direction is written as its integer value, which LoadFrom casts back.
            oElement.SetAttribute("direction", CInt(Direction).ToString)
            oElement.SetAttribute("cave", sCave)
            oElement.SetAttribute("branch", sBranch)
            ' Written only when a session is set, and LoadFrom reads it only when present.
            If oSession IsNot Nothing Then oElement.SetAttribute("session", oSession.ID)
            oDataProperties.SaveTo(oElement.AppendChild(Parent.OwnerDocument.CreateElement("data")))
        End Sub

        Friend Sub LoadFrom(Element As XmlElement)
            From = Element.GetAttribute("from")
            [To] = Element.GetAttribute("to")
            Distance = pGetDecimal(Element, "distance")
            Bearing = pGetDecimal(Element, "bearing")
            Inclination = pGetDecimal(Element, "inclination")
            Left = pGetDecimal(Element, "left")
            Right = pGetDecimal(Element, "right")
            Up = pGetDecimal(Element, "up")
            Down = pGetDecimal(Element, "down")
            Note = Element.GetAttribute("note")
            ' The direction attribute is required, because CInt cannot convert an empty string.
            Direction = CInt(Element.GetAttribute("direction"))
            SetCave(Element.GetAttribute("cave"), Element.GetAttribute("branch"))
            ' When the attribute is absent, the current session is left as it was.
            If Element.HasAttribute("session") Then SetSession(oSurvey.Properties.Sessions.GetSession(Element.GetAttribute("session")))
            oDataProperties.LoadFrom(Element("data"))
        End Sub

        Private Function pGetDecimal(Element As XmlElement, Name As String) As Decimal
            ' Unlike the paste parser in cEditTools, this throws on an empty or unreadable value
            ' instead of returning 0.
            Return Decimal.Parse(Element.GetAttribute(Name), CultureInfo.InvariantCulture)
        End Function
#End Region
    End Class
End Namespace
