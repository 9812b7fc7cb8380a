Imports System.Reflection
Imports Torrelio.QuestTool
Imports Torrelio.QuestTool.Assessment
Imports Torrelio.QuestTool.Assessment.Charting
Imports Torrelio.QuestTool.Assessment.DocumentList
Imports DocList = Torrelio.QuestTool.Assessment.DocumentList.DocumentList
Imports Torrelio.QuestTool.Assessment.GlobalSettings
Imports Torrelio.QuestTool.Assessment.QuestPopups
Imports Torrelio.QuestTool.Assessment.StandardTextsProcessDimension
Imports Torrelio.QuestTool.Assessment.UserInput

''' <summary>
''' The assessment data model: files through XMLFileHandling, the comparers' orders, a whole
''' assessment through the program's own save and load calls, and the user-value lookups.
''' </summary>
<Collection("Program")>
Public Class ModelTests

    ''' <summary>QuestToolOperator's own Private Shared serializeObject / deserializeFromXML.</summary>
    Private Shared Function operatorCall(name As String, ParamArray args As Object()) As Object
        Return GetType(QuestToolOperator).GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Static).Invoke(Nothing, args)
    End Function

    Private Shared Function tempFile(extension As String) As String
        Return Path.Combine(Path.GetTempPath(), "unit-" & Guid.NewGuid().ToString("N") & extension)
    End Function

    Private Shared ReadOnly Property DemoPath As String
        Get
            Return Constants.PathConstants.Instance.ResourcePath & "demo." & MainWindowModule.AssessmentTool.ToolSettings.AssessmentFileExtension
        End Get
    End Property

    <Fact>
    Public Sub QuestionnairePartRoundTripsPlainAndEncrypted()
        Dim part = CType(XMLFileHandling.deserializeObject(New StandardTextsPD, AssessmentConfiguration.QuestionnaireFileStdTextsPD, True), StandardTextsPD)
        Dim expected As String = XMLFileHandling.toXml(part)
        Assert.Equal(4, part.Processes.Count)
        For Each encrypted In {False, True}
            Dim file = tempFile(".xmq")
            Try
                XMLFileHandling.serializeObject(part, file, encrypted)
                Assert.Equal(Not encrypted, IO.File.ReadAllText(file).StartsWith("<?xml"))
                Dim back = XMLFileHandling.deserializeObject(New StandardTextsPD, file, encrypted)
                Assert.Equal(expected, XMLFileHandling.toXml(back))
            Finally
                IO.File.Delete(file)
            End Try
        Next
    End Sub

    <Fact>
    Public Sub WrongOrDamagedFilesRaiseAssessmentSerializationException()
        Dim plain = tempFile(".xml"), damaged = tempFile(".xmq")
        Try
            XMLFileHandling.serializeObject(New DocList, plain, False)
            IO.File.WriteAllText(damaged, IO.File.ReadAllText(AssessmentConfiguration.QuestionnaireFileGlobalSettings).Substring(0, 200))
            ' a missing file, a damaged encrypted file, a plain file read as encrypted, another part's file
            Assert.Throws(Of AssessmentSerializationException)(Function() XMLFileHandling.deserializeObject(New DocList, plain & ".missing", False))
            Assert.Throws(Of AssessmentSerializationException)(Function() XMLFileHandling.deserializeObject(New GlobalAssessmentSettings, damaged, True))
            Assert.Throws(Of AssessmentSerializationException)(Function() XMLFileHandling.deserializeObject(New DocList, plain, True))
            Assert.Throws(Of AssessmentSerializationException)(Function() XMLFileHandling.deserializeObject(New StandardTextsPD, AssessmentConfiguration.QuestionnaireFileGlobalSettings, True))
            Assert.Throws(Of AssessmentSerializationException)(Sub() XMLFileHandling.serializeObject(New DocList, Path.Combine(plain & ".missing", "x.xml"), False))
            ' the program's callers: opening a damaged assessment is refused with a message, a failed save is shown
            Dim opened As CurrentQuestAssessment = Nothing
            Dim openDialogs = ProgramFixture.DialogsDuring(Sub() opened = MainWindowModule.AssessmentTool.getAssessmentFromPath(damaged))
            Assert.Null(opened)
            Assert.Single(openDialogs)
            Dim saveDialogs = ProgramFixture.DialogsDuring(Sub() operatorCall("serializeObject", Path.Combine(plain & ".missing", "x.ass"), New CurrentQuestAssessment, True))
            Assert.Contains(saveDialogs, Function(d) d.Contains("x.ass"))
        Finally
            IO.File.Delete(plain)
            IO.File.Delete(damaged)
        End Try
    End Sub

    Private Shared Function sortedIds(Of T)(items As IEnumerable(Of T), comparer As IComparer(Of T), id As Func(Of T, Object)) As String
        Dim list As New List(Of T)(items)
        list.Sort(comparer)
        Return String.Join(",", list.Select(Function(x) CStr(id(x))))
    End Function

    <Fact>
    Public Sub ComparersSortInTheOrderTheirCallersRead()
        ' ids in ordinal order: sliders, popups, hierarchy elements, stagings, staging processes
        Assert.Equal("SL01,SL02,SL10", sortedIds({New Slider With {.SliderId = "SL10"}, New Slider With {.SliderId = "SL01"}, New Slider With {.SliderId = "SL02"}},
                                                   New SliderComparer(SliderComparer.PropToSort.Name), Function(s) s.SliderId))
        Assert.Equal("P.A,P.B,P.b", sortedIds({New Popup With {.PopupId = "P.b"}, New Popup With {.PopupId = "P.B"}, New Popup With {.PopupId = "P.A"}},
                                                New PopupComparer(PopupComparer.PropToSort.PopupName), Function(p) p.PopupId))
        Assert.Equal("HL1.DEV,HL1.MGT,HL1.REQ", sortedIds({New HierarchyElement With {.ElementId = "HL1.REQ"}, New HierarchyElement With {.ElementId = "HL1.DEV"}, New HierarchyElement With {.ElementId = "HL1.MGT"}},
                                                         New HierarchyElementComparer(HierarchyElementComparer.PropToSort.Name), Function(e) e.ElementId))
        Assert.Equal("ES1,ES2", sortedIds({New EquivalentStagingDefinition With {.EquivalentStagingId = "ES2"}, New EquivalentStagingDefinition With {.EquivalentStagingId = "ES1"}},
                                           New EquivalentStagingDefinitionComparer(EquivalentStagingDefinitionComparer.PropToSort.TechnicalName), Function(e) e.EquivalentStagingId))
        Assert.Equal("SQ.X.P001,SQ.X.P003", sortedIds({New StagingElement With {.ProcessId = "SQ.X.P003"}, New StagingElement With {.ProcessId = "SQ.X.P001"}},
                                                   New StagingElementComparer(StagingElementComparer.PropToSort.Name), Function(e) e.ProcessId))
        Dim hierarchies As New ArrayList From {New Hierarchy With {.HierarchieId = "HL2"}, New Hierarchy With {.HierarchieId = "HL1"}}
        hierarchies.Sort(New HierarchyComparer(HierarchyComparer.PropToSort.Name))
        Assert.Equal("HL1", CType(hierarchies(0), Hierarchy).HierarchieId)
        Dim gq As New ArrayList From {New UserValueListEntry With {.Key = "GQORunit;GQOrganisation.GQ"}, New UserValueListEntry With {.Key = "GQAAdate;GQAboutassessment.GQ"}}
        gq.Sort(New GQUserValuesComparer(GQUserValuesComparer.PropToSort.Id))
        Assert.Equal("GQAAdate;GQAboutassessment.GQ", CType(gq(0), UserValueListEntry).Key)
        ' legend items by their number
        Assert.Equal("2,10", sortedIds({New ChartLegendItem With {.Id = 10}, New ChartLegendItem With {.Id = 2}},
                                        New ChartLegendItemComparer(ChartLegendItemComparer.PropToSort.Behavior, ""), Function(i) i.Id))
        ' rating steps from the lowest up: a rating index (0 = N ... 3 = F) picks its step by position
        Dim steps = {New RatingStep With {.LowerThreshold = 51, .Value = 0.67}, New RatingStep With {.LowerThreshold = 0, .Value = 1},
                     New RatingStep With {.LowerThreshold = 0, .Value = 0}, New RatingStep With {.LowerThreshold = 16, .Value = 0.33}}
        Assert.Equal("0,1,0.33,0.67", sortedIds(steps, New RatingStepComparer(RatingStepComparer.PropToSort.MinValue), Function(s) s.Value.ToString(Globalization.CultureInfo.InvariantCulture)))
        ' the document list is loaded in Id order, each Id being its grid row: Id 1 first
        Assert.Equal("1,2,3", sortedIds({New DocumentListEntry With {.Id = 3}, New DocumentListEntry With {.Id = 1}, New DocumentListEntry With {.Id = 2}},
                                         New DocumentListEntryComparer(DocumentListEntryComparer.PropToSort.ProcessOrder, DocumentListEntryComparer.SortOrder.Ascending), Function(d) d.Id))
    End Sub

    <Fact>
    Public Sub WholeAssessmentRoundTripsThroughTheProgramsSaveAndLoadCalls()
        Dim file = tempFile(".ass")
        Try
            Dim original As CurrentQuestAssessment = Nothing, back As CurrentQuestAssessment = Nothing
            ProgramFixture.Run(Sub()
                                   original = MainWindowModule.AssessmentTool.getAssessmentFromPath(DemoPath)
                                   operatorCall("serializeObject", file, original, True)
                                   back = CType(operatorCall("deserializeFromXML", file, New CurrentQuestAssessment, True), CurrentQuestAssessment)
                               End Sub)
            Assert.False(IO.File.ReadAllText(file).Contains("<"))
            Dim count = 0
            For Each process As DictionaryEntry In original.UserData.UserDataListProcesses
                Dim values = CType(process.Value, AssessedProcessEntry).ProcessUserValues
                Dim backValues = CType(back.UserData.UserDataListProcesses(process.Key), AssessedProcessEntry).ProcessUserValues
                Assert.Equal(values.Count, backValues.Count)
                For Each value As DictionaryEntry In values
                    Assert.Equal(CType(value.Value, UserValue).TextValue, CType(backValues(value.Key), UserValue).TextValue)
                    count += 1
                Next
            Next
            Assert.True(count > 100)
            Dim gqBack = back.UserData.UserDataListGQ.GQuserValues(0).UserValueListEntry
            Assert.Equal(original.UserData.UserDataListGQ.GQuserValues(0).UserValueListEntry.Cast(Of UserValueListEntry).Select(Function(e) e.Key & "=" & e.Value.TextValue),
                         gqBack.Cast(Of UserValueListEntry).Select(Function(e) e.Key & "=" & e.Value.TextValue))
            Assert.NotEmpty(back.UserData.AssessmentNote)
            Assert.Equal(original.UserData.AssessmentNote, back.UserData.AssessmentNote)
            Assert.NotEmpty(back.UserData.DocumentList.DocumentListEntries)
            Assert.Equal(original.UserData.DocumentList.DocumentListEntries.Select(Function(d) d.Id & d.DocId & d.Link & d.IsRelativeLink),
                         back.UserData.DocumentList.DocumentListEntries.Select(Function(d) d.Id & d.DocId & d.Link & d.IsRelativeLink))
            Assert.NotEmpty(back.AssessmentRules)
            Assert.Equal(original.AssessmentRules.Select(Function(r) r.ID & r.Type & r.Scope & r.ExplanationEN), back.AssessmentRules.Select(Function(r) r.ID & r.Type & r.Scope & r.ExplanationEN))
            Assert.Equal(original.SpecificRuleEnvironments, back.SpecificRuleEnvironments)
        Finally
            IO.File.Delete(file)
        End Try
    End Sub

    <Fact>
    Public Sub DemoRatingsAreFoundByTheUserValueLookups()
        ProgramFixture.Run(Sub()
                               MainWindowModule.FileHandling.openDemoFile()
                               MainWindowModule.AssessmentTool.LoadCurrentFillInProcess("SQ.X.P001")
                           End Sub)
        Dim tool = MainWindowModule.AssessmentTool
        ProgramFixture.Run(Sub()
                               ' REQ.1, REQ.2, DEV.1, MGT.1: PA 1.1 from the base practices, the capability level reached
                               Assert.Equal({"100", "67", "16", "100"}, {"SQ.X.P001", "SQ.X.P002", "SQ.X.P003", "SQ.X.P004"}.Select(Function(p) tool.getAttributeRatingBySliderId("SL01", p)))
                               Assert.Equal({"2", "1", "0", "2"}, {"SQ.X.P001", "SQ.X.P002", "SQ.X.P003", "SQ.X.P004"}.Select(Function(p) tool.GetProcessUserValue("CLreached", p)))
                               Assert.Equal({"100", "100"}, {"SL02", "SL03"}.Select(Function(s) tool.getAttributeRatingBySliderId(s, "SQ.X.P004")))
                               ' a practice of the current process and a generic practice each find their attribute's slider
                               Assert.Equal(New KeyValuePair(Of String, String)("SL01", "100"), tool.getAttributeRating("SQ.X.P001.BP01"))
                               Assert.Equal("SL02", tool.getAttributeRating("CD.PA02.GP01").Key)
                               Assert.Equal("0", tool.GetUserValue("RatingBPs", "SQ.X.P003", "SQ.X.P003.BP02"))
                               Assert.Equal("", tool.GetProcessUserValue("NoSuchField", "SQ.X.P001"))
                               ' general questions: their own store, and no capability level
                               Assert.Equal("Example Corporation", tool.GetProcessUserValue("GQORcompany", "GQOrganisation.GQ"))
                               Assert.Equal("-1", tool.GetProcessUserValue("CLreached", "GQOrganisation.GQ"))
                           End Sub)
    End Sub
End Class
