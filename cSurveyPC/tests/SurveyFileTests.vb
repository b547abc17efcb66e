Imports System.IO
Imports cSurveyPC.cSurvey
Imports cSurveyPC.cSurvey.Design

Namespace cSurveyPC.Tests
    Public Class SurveyFileTests
        Private Shared Function pNewSurvey(Filename As String, Options As cSurvey.cSurvey.SaveOptionsEnum) As cSurvey.cSurvey
            Dim oSurvey As cSurvey.cSurvey = SurveyCalculateTests.NewSurvey()
            oSurvey.Name = "Grotta"
            ' Setting the origin to B, along with the caves, data fields, session and one shot's
            ' extra values, gives every saved part something to check after the load.
            oSurvey.Properties.Origin = "B"
            oSurvey.Properties.CaveInfos.Add("Main")
            oSurvey.Properties.DataTables.Segments.Add("import_date", Data.cDataFields.TypeEnum.Date)
            Dim oSession As cSession = oSurvey.Properties.Sessions.Add(New Date(2012, 3, 4), "S1")
            Dim oSegment As cSegment = oSurvey.Segments(1)
            oSegment.SetCave("Main", "North")
            oSegment.SetSession(oSession)
            oSegment.Left = 1.25D
            oSegment.Note = "wet"
            oSegment.DataProperties.SetValue("import_source", "pockettopo")
            ' The value carries milliseconds, so the load must keep the full time.
            oSegment.DataProperties.SetValue("import_date", New Date(2020, 1, 2, 3, 4, 5, 678))
            ' Saving under the given options sets the survey's Filename unless the options say
            ' otherwise.
            oSurvey.Save(Filename, Options)
            Return oSurvey
        End Function

        <Fact>
        Public Sub SavedSurveyLoadsBackTheSame()
            Dim sFilename As String = Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString & ".csz")
            Dim oSaved As cSurvey.cSurvey = pNewSurvey(sFilename, cSurvey.cSurvey.SaveOptionsEnum.None)
            Dim oLoaded As cSurvey.cSurvey = cSurvey.cSurvey.Load(sFilename)
            ' The file is deleted right after loading, so the loaded survey cannot depend on it.
            File.Delete(sFilename)
            ' Only the saved survey is calculated here. Equal profile points and four stations on
            ' the loaded one therefore show that Load computes the positions itself.
            oSaved.Calculate()

            Assert.Equal(sFilename, oSaved.Filename)
            Assert.Equal("Grotta", oLoaded.Name)
            Assert.Equal("B", oLoaded.Properties.Origin)
            Assert.Equal(oSaved.Segments.Count, oLoaded.Segments.Count)
            For i As Integer = 0 To oSaved.Segments.Count - 1
                Dim oA As cSegment = oSaved.Segments(i), oB As cSegment = oLoaded.Segments(i)
                Assert.Equal({oA.From, oA.To, oA.Note, oA.Cave, oA.Branch}, {oB.From, oB.To, oB.Note, oB.Cave, oB.Branch})
                Assert.Equal({oA.Distance, oA.Bearing, oA.Inclination, oA.Left}, {oB.Distance, oB.Bearing, oB.Inclination, oB.Left})
                Assert.Equal(oA.Direction, oB.Direction)
                Assert.Equal(oA.GetToPoint(cIDesign.cDesignTypeEnum.Profile), oB.GetToPoint(cIDesign.cDesignTypeEnum.Profile))
            Next
            Dim oSegment As cSegment = oLoaded.Segments(1)
            ' The shot points to the same session object that the loaded properties hold, not to a
            ' copy.
            Assert.Same(oLoaded.Properties.Sessions.Single, oSegment.Session)
            Assert.Equal(New Date(2012, 3, 4), oSegment.Session.Date)
            Assert.Equal("Main", oLoaded.Properties.CaveInfos.Single.Name)
            Assert.Equal(Data.cDataFields.TypeEnum.Date, oLoaded.Properties.DataTables.Segments.Single.Type)
            Assert.Equal("pockettopo", oSegment.DataProperties.GetValue("import_source", Nothing))
            ' The date value round-trips down to its milliseconds.
            Assert.Equal(New Date(2020, 1, 2, 3, 4, 5, 678), oSegment.DataProperties.GetValue("import_date", Nothing))
            Assert.Equal(4, oLoaded.TrigPoints.Count)
        End Sub

        <Fact>
        Public Sub TemplateKeepsSettingsWithoutShotsOrFilename()
            Dim sFilename As String = Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString & ".csz")
            ' KeepCurrentFilename leaves the survey's Filename untouched, so the survey, which had
            ' none before, still has an empty Filename afterwards.
            Dim oSaved As cSurvey.cSurvey = pNewSurvey(sFilename, cSurvey.cSurvey.SaveOptionsEnum.SaveForTemplate Or cSurvey.cSurvey.SaveOptionsEnum.KeepCurrentFilename)
            Dim oTemplate As cSurvey.cSurvey = cSurvey.cSurvey.Load(sFilename)
            File.Delete(sFilename)

            Assert.Equal("", oSaved.Filename)
            Assert.Equal(0, oTemplate.Segments.Count)
            ' The origin is dropped with the shots, since it names a station.
            Assert.Equal("", oTemplate.Properties.Origin)
            ' Sessions, cave entries and data fields each come back with their one entry.
            Assert.Equal(1, oTemplate.Properties.Sessions.Count)
            Assert.Equal(1, oTemplate.Properties.CaveInfos.Count)
            Assert.Equal(1, oTemplate.Properties.DataTables.Segments.Count)
        End Sub
    End Class
End Namespace
