Imports System.IO
Imports System.Xml

Namespace cSurveyPC.cSurvey
    ''' <summary>
    ''' The survey: its settings, shots, calculated stations and designs.
    ''' </summary>
    Public Class cSurvey

#Region "Types"
        ''' <summary>
        ''' Flags: values combine, e.g. 3 is SaveForTemplate plus KeepCurrentFilename, and Save
        ''' tests each bit on its own.
        ''' </summary>
        <Flags>
        Public Enum SaveOptionsEnum
            None = 0
            SaveForTemplate = 1
            KeepCurrentFilename = 2
            ShowResultPanel = 4
        End Enum

        ''' <summary>
        ''' pMove reads this for each shot. Right adds the horizontal length to the extended-profile
        ''' position, Left subtracts it, and Vertical leaves that position unchanged.
        ''' </summary>
        Public Enum DirectionEnum
            Right = 0
            Left = 1
            Vertical = 2
        End Enum

        Public Enum SplayModeEnum
            ' No splays: a shot with no To station is only incomplete.
            None = 0
            ' A shot with a From station and no To station is a splay.
            Automatic = 1
        End Enum

        Public Class OnGetDefaultSignFromGalleryEventArgs
            Inherits EventArgs

            Private iSign As Design.Items.cIItemSign.SignEnum

            Public Sub New(Sign As Design.Items.cIItemSign.SignEnum)
                iSign = Sign
            End Sub

            Public ReadOnly Property Sign As Design.Items.cIItemSign.SignEnum
                Get
                    Return iSign
                End Get
            End Property

            ''' <summary>
            ''' Handlers fill this in. With no handler it keeps its initial empty value.
            ''' </summary>
            Public Property Filename As String = ""
            Public Property DataFormat As Design.Items.cIItemClipartBase.cClipartDataFormatEnum
        End Class

        Public Class OnProgressEventArgs
            Inherits EventArgs

            Public Enum ProgressActionEnum
                Begin = 0
                Progress = 1
                [End] = 2
            End Enum

            <Flags>
            Public Enum ProgressOptionsEnum
                None = 0
                CancelEnabled = 1
                PercentageVisible = 2
            End Enum
        End Class
#End Region

        Public Event OnGetDefaultSignFromGallery(Sender As cSurvey, Args As OnGetDefaultSignFromGalleryEventArgs)

        Private oProperties As cProperties
        Private oSegments As cSegments
        Private oTrigPoints As cTrigPoints
        Private oPlan As Design.cDesign
        Private oProfile As Design.cDesign
        Private oThreeDModel As Design.cDesign
        ''' <summary>
        ''' This one is created at its declaration. The members below are built in the constructor
        ''' because they need Me.
        ''' </summary>
        Private oCaveRegister As New cCaveRegister
        Private oEditPaintObjects As Design.cEditPaintObjects
        Private sFilename As String = ""

        Public Sub New()
            ' The shot list, station list, the three designs and the edit objects all get Me, so
            ' each can reach the survey's properties and the other parts through it.
            oProperties = New cProperties
            oSegments = New cSegments(Me)
            oTrigPoints = New cTrigPoints(Me)
            oPlan = New Design.cDesign(Me, Design.cIDesign.cDesignTypeEnum.Plan)
            oProfile = New Design.cDesign(Me, Design.cIDesign.cDesignTypeEnum.Profile)
            oThreeDModel = New Design.cDesign(Me, Design.cIDesign.cDesignTypeEnum.ThreeDModel)
            oEditPaintObjects = New Design.cEditPaintObjects(Me)
        End Sub

        Public Property Name As String = ""

        ' The file the survey was last loaded from or saved to ("" for a new survey).
        Public ReadOnly Property Filename As String
            Get
                Return sFilename
            End Get
        End Property

        Public ReadOnly Property Properties As cProperties
            Get
                Return oProperties
            End Get
        End Property

        Public ReadOnly Property Segments As cSegments
            Get
                Return oSegments
            End Get
        End Property

        Public ReadOnly Property TrigPoints As cTrigPoints
            Get
                Return oTrigPoints
            End Get
        End Property

        Public ReadOnly Property Plan As Design.cDesign
            Get
                Return oPlan
            End Get
        End Property

        Public ReadOnly Property Profile As Design.cDesign
            Get
                Return oProfile
            End Get
        End Property

        Public ReadOnly Property ThreeDModel As Design.cDesign
            Get
                Return oThreeDModel
            End Get
        End Property

        Public ReadOnly Property CaveRegister As cCaveRegister
            Get
                Return oCaveRegister
            End Get
        End Property

        Public ReadOnly Property EditPaintObjects As Design.cEditPaintObjects
            Get
                Return oEditPaintObjects
            End Get
        End Property

        ' A setting of the program (the user's registry), not of this survey.
        Public Function GetGlobalSetting(Name As String, DefaultValue As Object) As Object
            ' The key is opened read-only under the current user. A missing key gives
            ' DefaultValue, and RegistryKey.GetValue also returns DefaultValue for a missing
            ' value; Using closes the key on both returns.
            Using oRegistry As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Tordebex\cSurvey")
                If oRegistry Is Nothing Then Return DefaultValue
                Return oRegistry.GetValue(Name, DefaultValue)
            End Using
        End Function

        ' Asks the host for a sign's default clipart; the Args come back as the handlers left them.
        Friend Function GetDefaultSignFromGallery(Sign As Design.Items.cIItemSign.SignEnum) As OnGetDefaultSignFromGalleryEventArgs
            Dim oArgs As New OnGetDefaultSignFromGalleryEventArgs(Sign)
            ' RaiseEvent runs every handler in turn before returning. With several handlers, the
            ' last one to write a field decides its value.
            RaiseEvent OnGetDefaultSignFromGallery(Me, oArgs)
            Return oArgs
        End Function

        ' The origin station's name: Properties.Origin, else the first shot's From.
        Friend Function GetOrigin() As String
            ' Example: with no Origin set and rows whose From are "", "A1", "B2", the result is
            ' "A1". A survey with no From anywhere gives "", which matches no station in
            ' Calculate.
            If oProperties.Origin <> "" Then Return oProperties.Origin
            For Each oSegment As cSegment In oSegments
                If oSegment.From <> "" Then Return oSegment.From
            Next
            Return ""
        End Function

#Region "Calculation"
        ' Places every station reached from the origin through a chain of shots; the others and
        ' their shots stay uncalculated. Where shots close a loop, the first path found wins.
        Public Sub Calculate()
            ' Stations are keyed by name, and each one gets the list of shots that touch it at
            ' either end. Only shots with both ends named build these.
            Dim oStations As New Dictionary(Of String, cTrigPoint)
            Dim oLinks As New Dictionary(Of String, List(Of cSegment))
            For Each oSegment As cSegment In oSegments
                ' Each shot is reset before any placement, so only shots that the third pass
                ' reaches get SetPoints in this run.
                oSegment.ResetPoints()
                If oSegment.From <> "" AndAlso oSegment.To <> "" Then
                    For Each sName As String In {oSegment.From, oSegment.To}
                        If Not oStations.ContainsKey(sName) Then
                            ' A station that was there keeps its object (the editor may hold it), uncalculated.
                            oStations.Add(sName, If(oTrigPoints.Contains(sName), oTrigPoints(sName).Reset(), New cTrigPoint(Me, sName)))
                            oLinks.Add(sName, New List(Of cSegment))
                        End If
                        ' The shot goes into both ends' lists, so the walk can cross it forward
                        ' from From or backward from To.
                        oLinks(sName).Add(oSegment)
                    Next
                End If
            Next

            Dim sOrigin As String = GetOrigin()
            ' If the origin names no station (for example "", or a name used only by shots with no
            ' To), nothing is placed and no shot gets points.
            If oStations.ContainsKey(sOrigin) Then
                Dim oQueue As New Queue(Of cTrigPoint)
                ' The origin is fixed at 0 for east, north, elevation and extended, and every
                ' other position is relative to it.
                oStations(sOrigin).SetPosition(0, 0, 0, 0)
                oQueue.Enqueue(oStations(sOrigin))
                ' Breadth-first: stations are placed in order of how few shots separate them from
                ' the origin, and each station is placed once.
                Do While oQueue.Count > 0
                    Dim oStation As cTrigPoint = oQueue.Dequeue
                    For Each oSegment As cSegment In oLinks(oStation.Name)
                        Dim bForward As Boolean = oSegment.From = oStation.Name
                        Dim oNext As cTrigPoint = oStations(If(bForward, oSegment.To, oSegment.From))
                        ' A station already placed is never moved again, so in a loop the closing
                        ' shot places nothing.
                        If Not oNext.IsCalculated Then
                            ' Sign is -1 when the walk arrives at the shot's To end, so the From
                            ' station is placed by reversing the shot's vector.
                            pMove(oStation, oNext, oSegment, If(bForward, 1, -1))
                            oQueue.Enqueue(oNext)
                        End If
                    Next
                Loop
            End If

            ' Third pass, in grid order: it gives points to each shot whose From station was
            ' placed.
            For Each oSegment As cSegment In oSegments
                If oSegment.From <> "" AndAlso oStations.ContainsKey(oSegment.From) Then
                    Dim oFrom As cTrigPoint = oStations(oSegment.From)
                    If oFrom.IsCalculated Then
                        Dim oTo As cTrigPoint
                        If oSegment.To <> "" Then
                            ' Both ends are in the dictionary here, and To was reachable through
                            ' this very shot, so it is placed too.
                            oTo = oStations(oSegment.To)
                        ElseIf oSegment.Splay Then
                            ' A splay's far end is an unnamed station placed forward from From. It
                            ' is not added to oStations, so it never appears in TrigPoints.
                            oTo = New cTrigPoint(Me, "")
                            pMove(oFrom, oTo, oSegment, 1)
                        Else
                            ' A shot with a From but no To that is not a splay gets no points.
                            oTo = Nothing
                        End If
                        If oTo IsNot Nothing Then oSegment.SetPoints(oFrom, oTo)
                    End If
                End If
            Next
            ' This replaces the whole station list. Stations no longer named by any shot drop out,
            ' and unreached ones stay in with IsCalculated False.
            oTrigPoints.SetItems(oStations.Values)
        End Sub

        ' Places Target from Station along the shot (Sign 1) or back along it (Sign -1).
        Private Sub pMove(Station As cTrigPoint, Target As cTrigPoint, Segment As cSegment, Sign As Integer)
            ' Angles are held in degrees. Inclination is taken from the horizontal, so cos gives
            ' the horizontal part of the shot and sin the vertical part.
            Dim dInclination As Double = Segment.Inclination * Math.PI / 180
            Dim dBearing As Double = Segment.Bearing * Math.PI / 180
            ' Example: Distance 10, Inclination 30, Bearing 90, Right gives horizontal 8.66, so
            ' East +8.66, North about 0, Elevation +5 and Extended +8.66. With Sign -1 every
            ' change is negated.
            Dim dHorizontal As Double = Segment.Distance * Math.Cos(dInclination)
            Dim dExtended As Double
            ' Vertical matches no case, so dExtended keeps its default of 0.
            Select Case Segment.Direction
                Case DirectionEnum.Right
                    dExtended = dHorizontal
                Case DirectionEnum.Left
                    dExtended = -dHorizontal
            End Select
            ' Bearing runs clockwise from north: sin gives the east part and cos gives the north
            ' part.
            Target.SetPosition(Station.East + Sign * dHorizontal * Math.Sin(dBearing),
                               Station.North + Sign * dHorizontal * Math.Cos(dBearing),
                               Station.Elevation + Sign * Segment.Distance * Math.Sin(dInclination),
                               Station.Extended + Sign * dExtended)
        End Sub
#End Region

#Region "File"
        ' Writes the survey as one XML document in a zip (.csz).
        Public Sub Save(Filename As String, Options As SaveOptionsEnum)
            ' A template keeps the settings and designs but no shots. The flag is passed on so the
            ' properties and designs decide what they write.
            Dim bTemplate As Boolean = (Options And SaveOptionsEnum.SaveForTemplate) = SaveOptionsEnum.SaveForTemplate
            Dim oXml As New XmlDocument
            Dim oRoot As XmlElement = oXml.AppendChild(oXml.CreateElement("survey"))
            oRoot.SetAttribute("name", Name)
            oProperties.SaveTo(oRoot, bTemplate)
            If Not bTemplate Then
                Dim oSegmentsElement As XmlElement = oRoot.AppendChild(oXml.CreateElement("segments"))
                For Each oSegment As cSegment In oSegments
                    oSegment.SaveTo(oSegmentsElement)
                Next
            End If
            oPlan.SaveTo(oRoot.AppendChild(oXml.CreateElement("plan")), bTemplate)
            oProfile.SaveTo(oRoot.AppendChild(oXml.CreateElement("profile")), bTemplate)
            oThreeDModel.SaveTo(oRoot.AppendChild(oXml.CreateElement("threedmodel")), bTemplate)

            ' The XML is written to memory first and then stored as the single entry survey.xml,
            ' which Load looks for. ZipFile.Save writes the file to disk.
            Using oStream As New MemoryStream, oZip As New Ionic.Zip.ZipFile
                oXml.Save(oStream)
                oZip.AddEntry("survey.xml", oStream.ToArray)
                oZip.Save(Filename)
            End Using
            ' This runs only after the write has succeeded, so if the zip write throws, sFilename
            ' is left unchanged.
            If (Options And SaveOptionsEnum.KeepCurrentFilename) = SaveOptionsEnum.None Then sFilename = Filename
        End Sub

        ' Reads back a survey (or a template) that Save wrote, and calculates it.
        Public Shared Function Load(Filename As String) As cSurvey
            Dim oXml As New XmlDocument
            ' Only the survey.xml entry is read, and a file without that entry fails here.
            Using oZip As Ionic.Zip.ZipFile = Ionic.Zip.ZipFile.Read(Filename), oStream As New MemoryStream
                oZip("survey.xml").Extract(oStream)
                ' Extract leaves the stream at its end, so rewinding lets XmlDocument read from
                ' the start.
                oStream.Position = 0
                oXml.Load(oStream)
            End Using
            Dim oSurvey As New cSurvey
            Dim oRoot As XmlElement = oXml.DocumentElement
            oSurvey.Name = oRoot.GetAttribute("name")
            oSurvey.oProperties.LoadFrom(oRoot)
            ' Rows are appended in document order, so grid order survives the round trip. A
            ' template has no segments element and loads with no shots.
            For Each oElement As XmlElement In oRoot.SelectNodes("segments/segment")
                oSurvey.oSegments.Append.LoadFrom(oElement)
            Next
            oSurvey.oPlan.LoadFrom(oRoot("plan"))
            oSurvey.oProfile.LoadFrom(oRoot("profile"))
            oSurvey.oThreeDModel.LoadFrom(oRoot("threedmodel"))
            oSurvey.sFilename = Filename
            ' Calculate runs last, after shots and designs are in, so TrigPoints is filled before
            ' the survey is returned.
            oSurvey.Calculate()
            Return oSurvey
        End Function
#End Region
    End Class
End Namespace
