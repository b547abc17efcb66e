Imports cSurveyPC.cSurvey

Namespace cSurveyPC.Tests
    Public Class SurveyModelTests
        <Fact>
        Public Sub CaveSegmentsAreOneCaveAndBranch()
            Dim oSurvey As cSurvey.cSurvey = SurveyCalculateTests.NewSurvey()
            oSurvey.Segments(0).SetCave("Main", "")
            oSurvey.Segments(1).SetCave("Main", "North")
            oSurvey.Segments(2).SetCave("Main", "")
            oSurvey.Segments(3).SetCave("Other", "")

            ' Only shots with the cave "Main" and an empty branch are returned, in list order. The
            ' "North" branch shot and the "Other" cave shot are left out.
            Assert.Equal({oSurvey.Segments(0), oSurvey.Segments(2)}, oSurvey.Segments.GetCaveSegments("Main", "").ToArray)
            ' Index 4 is one past the four shots, and it yields Nothing instead of throwing.
            Assert.Null(oSurvey.Segments(4))
        End Sub

        ' An import adds its fields and its cave each time it runs.
        <Fact>
        Public Sub RepeatedAddsKeepOneEntry()
            Dim oProperties As cProperties = New cSurvey.cSurvey().Properties
            For i As Integer = 1 To 2
                ' Adding the same field name twice to a table leaves one field, and the same holds
                ' for cave names.
                oProperties.DataTables.Segments.Add("import_source", Data.cDataFields.TypeEnum.Text)
                oProperties.DataTables.DesignItems.Add("import_source", Data.cDataFields.TypeEnum.Text)
                oProperties.CaveInfos.Add("Main")
            Next
            Assert.Equal(1, oProperties.DataTables.Segments.Count)
            Assert.Equal(1, oProperties.DataTables.DesignItems.Count)
            Assert.Equal(1, oProperties.CaveInfos.Count)
        End Sub

        <Fact>
        Public Sub SessionIDsStayUnique()
            Dim oSessions As cSessions = New cSurvey.cSurvey().Properties.Sessions
            Dim dDate As New Date(2012, 3, 4)
            ' GetUniqueID builds the ID from the prefix and the date. A second call for the same
            ' date appends " (2)", because the first ID is already taken.
            oSessions.Add(dDate, oSessions.GetUniqueID(dDate, "Session"))
            oSessions.Add(dDate, oSessions.GetUniqueID(dDate, "Session"))
            Assert.Equal({"Session 2012-03-04", "Session 2012-03-04 (2)"}, oSessions.Select(Function(s) s.ID).ToArray)
        End Sub

        <Fact>
        Public Sub SignIndexTakesTheFirstEntryOfASign()
            Dim oItems As New List(Of Object) From {New With {.Name = "nothing", .Filename = "file://a.svg"}, New With {.Name = "undefined", .Filename = "id://b"}, New With {.Name = "Undefined", .Filename = "file://c.svg"}}
            ' The items are anonymous objects that give only a Name and a Filename.
            Dim oIndex = cSingsImportHelper.CreateIndex(oItems)
            ' The test expects one entry, holding the second item's filename. The third item,
            ' whose name differs only in letter case, does not replace it, and "nothing" adds no
            ' entry of its own.
            Assert.Equal("id://b", oIndex.Single.Value)
        End Sub
    End Class
End Namespace
