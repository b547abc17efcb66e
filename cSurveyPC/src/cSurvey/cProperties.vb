Imports System.Xml

Namespace cSurveyPC.cSurvey
    ''' <summary>
    ''' The survey's settings, caves, sessions and data fields.
    ''' </summary>
    Public Class cProperties
        ''' <summary>
        ''' The five child objects are created once and never replaced, since their properties are
        ''' read-only; LoadFrom fills them in place, so references handed out earlier stay valid.
        ''' </summary>
        Private oGPS As New cGPS
        Private oDesignProperties As New Data.cDataProperties
        Private oDataTables As New Data.cDataTables
        Private oCaveInfos As New cCaveInfos
        Private oSessions As New cSessions

        Public ReadOnly Property GPS As cGPS
            Get
                Return oGPS
            End Get
        End Property

        Public ReadOnly Property DesignProperties As Data.cDataProperties
            Get
                Return oDesignProperties
            End Get
        End Property

        Public ReadOnly Property DataTables As Data.cDataTables
            Get
                Return oDataTables
            End Get
        End Property

        Public ReadOnly Property CaveInfos As cCaveInfos
            Get
                Return oCaveInfos
            End Get
        End Property

        Public ReadOnly Property Sessions As cSessions
            Get
                Return oSessions
            End Get
        End Property

        ''' <summary>
        ''' Automatic is the only mode in which cSegment.Splay can be True.
        ''' </summary>
        Public Property SplayMode As cSurvey.SplayModeEnum = cSurvey.SplayModeEnum.Automatic

        ' The plan leaves out splays that slope down more than this (degrees).
        Public Property PlanSplayInclinationRangeMin As Single = -90

        ' The origin station's name; "" = the first shot's From.
        Public Property Origin As String = ""

        ' A template keeps no origin: it has no shots.
        Friend Sub SaveTo(Parent As XmlElement, Template As Boolean)
            Dim oXml As XmlDocument = Parent.OwnerDocument
            Dim oElement As XmlElement = Parent.AppendChild(oXml.CreateElement("properties"))
            ' Stored as "1" or "0"; LoadFrom treats any value other than "1", missing included, as
            ' disabled.
            oElement.SetAttribute("gps", If(oGPS.Enabled, "1", "0"))
            ' The mode is written as its integer value, which LoadFrom casts back.
            oElement.SetAttribute("splaymode", CInt(SplayMode).ToString)
            ' XmlConvert writes a culture-independent number, so -90 is stored as "-90" whatever
            ' the system locale.
            oElement.SetAttribute("plansplayinclinationmin", XmlConvert.ToString(PlanSplayInclinationRangeMin))
            If Not Template Then oElement.SetAttribute("origin", Origin)
            oDesignProperties.SaveTo(oElement.AppendChild(oXml.CreateElement("designproperties")))
            oDataTables.SaveTo(oElement)
            Dim oCaves As XmlElement = oElement.AppendChild(oXml.CreateElement("caves"))
            For Each oCaveInfo As cCaveInfo In oCaveInfos
                Dim oCave As XmlElement = oCaves.AppendChild(oXml.CreateElement("cave"))
                oCave.SetAttribute("name", oCaveInfo.Name)
            Next
            Dim oSessionsElement As XmlElement = oElement.AppendChild(oXml.CreateElement("sessions"))
            For Each oSession As cSession In oSessions
                Dim oSessionElement As XmlElement = oSessionsElement.AppendChild(oXml.CreateElement("session"))
                oSessionElement.SetAttribute("id", oSession.ID)
                ' RoundtripKind keeps the DateTimeKind, so a UTC date is read back as UTC.
                oSessionElement.SetAttribute("date", XmlConvert.ToString(oSession.Date, XmlDateTimeSerializationMode.RoundtripKind))
                oSessionElement.SetAttribute("description", oSession.Description)
            Next
        End Sub

        Friend Sub LoadFrom(Parent As XmlElement)
            ' The properties element must exist, since every line below reads from it.
            Dim oElement As XmlElement = Parent("properties")
            oGPS.Enabled = oElement.GetAttribute("gps") = "1"
            ' The splaymode attribute is required, because CInt cannot convert an empty string.
            SplayMode = CInt(oElement.GetAttribute("splaymode"))
            ' Optional: when it is absent, the current value (-90 by default) is kept.
            If oElement.HasAttribute("plansplayinclinationmin") Then PlanSplayInclinationRangeMin = XmlConvert.ToSingle(oElement.GetAttribute("plansplayinclinationmin"))
            ' A missing attribute gives "", meaning the first shot's From.
            Origin = oElement.GetAttribute("origin")
            oDesignProperties.LoadFrom(oElement("designproperties"))
            oDataTables.LoadFrom(oElement)
            ' Caves are added to the existing list; a name already present stays single, because
            ' Add returns the existing cave.
            For Each oCave As XmlElement In oElement.SelectNodes("caves/cave")
                oCaveInfos.Add(oCave.GetAttribute("name"))
            Next
            For Each oSessionElement As XmlElement In oElement.SelectNodes("sessions/session")
                ' The session that Add returns gets its description straight away.
                oSessions.Add(XmlConvert.ToDateTime(oSessionElement.GetAttribute("date"), XmlDateTimeSerializationMode.RoundtripKind), oSessionElement.GetAttribute("id")).Description = oSessionElement.GetAttribute("description")
            Next
        End Sub
    End Class
End Namespace
