Imports CyroNex

''' <summary>Coverage annotation and UCDB links, started from the ribbon, on the sample UCDB.</summary>
<Collection("AddIn")>
Public Class CoverageLinkTests
    ''' <summary>
    ''' The sample UCDB is shared by every test in the class and is only read: tests that need a
    ''' changed copy write it into the host's Scratch folder.
    ''' </summary>
    Private Shared ReadOnly Sample As String = AddInHost.Sample("sample.ucdb")

    ''' <summary>Link Entry on D4, as the ribbon opens it, with the focus as a desktop gives it.</summary>
    Private Shared Function OpenLinkEntry(ByVal Host As AddInHost) As UCDBLinkForm
        ' D4 is the Link cell of the plan's first row, because the plans start their columns at B
        ' and put the column titles on row 3.
        Host.SelectRange("D4")
        Host.Click("AddLinkButton")
        Dim Form = Application.OpenForms.OfType(Of UCDBLinkForm)().Single()
        Dialogs.Focus(Form)
        Return Form
    End Function

    ''' <summary>
    ''' The answers are used in order: the file dialog gets the UCDB path, falling back to the
    ''' sample when none is given, and OK closes the completion message.
    ''' </summary>
    Private Shared Sub Link(ByVal Host As AddInHost, Optional ByVal UCDB As String = Nothing)
        Using Answers As New Dialogs(Dialogs.FileName(If(UCDB, Sample)), Dialogs.Press("OK"))
            Host.Click("CreateLinkButton")
            ' The completion message must be the last dialog seen, so no error shows up after the
            ' extraction.
            Assert.Contains("Links extraction completed", Answers.Seen.Last())
        End Using
    End Sub

    ''' <summary>A second plan on sheet Other, linked to the sample with "ctl" for "alu" and no global attribute.</summary>
    Private Shared Sub LinkOtherPlan(ByVal Host As AddInHost)
        ' The copy goes into the host's Scratch folder, so the sample itself stays unchanged for
        ' the other tests.
        Dim Other = IO.Path.Combine(Host.Scratch, "other.ucdb")
        IO.File.WriteAllLines(Other, IO.File.ReadAllLines(Sample).Where(Function(l) Not l.StartsWith("attribute")).Select(Function(l) l.Replace("alu", "ctl")))
        Host.App.Sheets.Add()
        Host.App.ActiveSheet.Name = "Other"
        Host.Plan("Section|Title|Link|Type", "1|First||")
        Link(Host, Other)
        ' Sheet1 is made active again, so callers continue on the first plan, as they would
        ' without this helper.
        Host.App.Sheets("Sheet1").Activate()
    End Sub

    <Fact>
    Public Sub AnnotateFillsCoverageAcrossTabsWithTotalsAndRemoveClearsIt()
        Using Host As New AddInHost()
            ' The leading apostrophe keeps Excel from turning 1.1 into a number. A Link cell can
            ' hold several paths, one per line.
            Host.Plan("Section|Title|Link|Type", "1|Arithmetic|top/alu/cg_ops|CoverGroup", "'1.1|Add|top/alu/cg_ops/cp_add\ntop/alu/cg_ops/cp_sub|CoverPoint", "'1.2|Carry|top/alu/a_carry|Assertion")
            Host.App.Sheets.Add()
            Host.App.ActiveSheet.Name = "Part2"
            Host.Plan("Section|Title|Link|Type", "2|Control|top/ctrl/fsm_state|FSM")
            ' This writes the record that Add Tab would write, with Part2 continuing Sheet1 from
            ' its section 1, so Annotate takes in both sheets.
            TestplanSupport.AddTabEntry("Part2", 1, "Sheet1")
            Host.App.Sheets("Sheet1").Activate()
            ' Annotate runs twice, and the checks below read the cells after the second run, so a
            ' repeat run must leave the columns where one run puts them.
            For Run = 1 To 2
                Using Answers As New Dialogs(Dialogs.FileName(Sample))
                    Host.Click("AnnotateButton")
                End Using
            Next
            Assert.Equal("Coverage,Objects", Host.Cell(4, 6) & "," & Host.Cell(4, 7))
            ' The totals on rows 1 and 2 weight each row by its object count. With 81.25 over 4
            ' objects and 25 over 1 object, (81.25×4 + 25×1) / 5 = 350 / 5 = 70 over 5 objects.
            Assert.Equal({"70 5", "70 5"}, {1, 2}.Select(Function(r) Host.Cell(r, 6) & " " & Host.Cell(r, 7)))
            ' The Coverage and Objects titles are on row 4, and the three plan rows are read on
            ' rows 5 to 7. The two cover points average 75, and the assertion counts as a single
            ' object.
            Assert.Equal({"81.25 4", "75 2", "100 1"}, {5, 6, 7}.Select(Function(r) Host.Cell(r, 6) & " " & Host.Cell(r, 7)))
            Assert.Equal("25 1", Host.Cell(4, 6, "Part2") & " " & Host.Cell(4, 7, "Part2"))

            Host.Click("RemoveButton")
            ' After Remove, both Sheet1's coverage cells and Part2's coverage cells read as empty.
            Assert.Equal(" , ", Host.Cell(5, 6) & " " & Host.Cell(5, 7) & "," & Host.Cell(4, 6, "Part2") & " " & Host.Cell(4, 7, "Part2"))
        End Using
    End Sub

    <Fact>
    Public Sub AFailedExtractionAndMissingColumnsAreReported()
        Using Host As New AddInHost()
            Dim Empty = IO.Path.Combine(Host.Scratch, "empty.ucdb")
            ' The file has only its first line, so the extraction finds nothing to annotate with.
            IO.File.WriteAllText(Empty, "ucdb" & vbLf)
            Host.Plan("Section|Title|Link|Type", "1|First||")
            ' The first answer is for Annotate's file dialog. Each OK answers one message: one
            ' from Annotate and one from Remove.
            Using Answers As New Dialogs(Dialogs.FileName(Empty), Dialogs.Press("OK"), Dialogs.Press("OK"))
                Host.Click("AnnotateButton")
                Host.Click("RemoveButton")
                Assert.Equal(3, Answers.Seen.Count)
                Assert.Contains("no test plan", String.Join(" ", Answers.Seen))
            End Using
            ' Row 3 column F stays empty, so a failed annotation writes no Coverage title.
            Assert.Null(Host.Cell(3, 6))
        End Using
    End Sub

    <Fact>
    Public Sub CreateAndRemoveLinkKeepTheRecordsAndTheCache()
        Using Host As New AddInHost()
            Host.Plan("Section|Title|Link|Type", "1|First||")
            Host.App.Sheets.Add()
            Host.App.ActiveSheet.Name = "Other"
            Host.Plan("Section|Title|Link|Type", "1|First||")
            ' Other is linked first, so its record is row 1 of _LINK_DETAILS and Sheet1's record
            ' is row 2.
            Link(Host)
            Host.App.Sheets("Sheet1").Activate()
            Link(Host)
            ' Columns 4 and 5 of a _LINK_DETAILS row hold the linked sheet and its UCDB path.
            ' Column 6 holds the folder of the extracted cache.
            Dim Details = Function(Row As Integer) String.Join("|", {4, 5}.Select(Function(c) Host.Cell(Row, c, "_LINK_DETAILS")))
            Assert.Equal({"Other|" & Sample, "Sheet1|" & Sample}, {Details(1), Details(2)})
            Dim Cache = Host.Cell(1, 6, "_LINK_DETAILS")
            ' The stored path uses backslashes. They are turned into slashes before the file
            ' system is checked.
            Assert.True(IO.File.Exists(IO.Path.Combine(Cache.Replace("\", "/"), "CoverPoint")))

            ' Create Link on a sheet that already has a link first asks whether to remove the
            ' connection. Answering No ends the command there.
            Using Answers As New Dialogs(Dialogs.Press("No"))
                Host.Click("CreateLinkButton")
                Assert.StartsWith("Remove Link Connection", Answers.Seen.Single())
            End Using
            ' Yes and then Cancel on the file dialog must leave Sheet1's old record and its cache
            ' in place, as the checks below show.
            Using Answers As New Dialogs(Dialogs.Press("Yes"), Dialogs.Press("Cancel"))
                Host.Click("CreateLinkButton")
                Assert.True(Answers.AllAnswered)
            End Using
            Assert.Equal("Sheet1|" & Sample, Details(2))
            Assert.True(IO.File.Exists(IO.Path.Combine(Host.Cell(2, 6, "_LINK_DETAILS").Replace("\", "/"), "CoverPoint")))
            Host.App.Sheets("Other").Activate()
            ' The second Remove Link on the same sheet also shows a message, so the two clicks
            ' show two dialogs.
            Using Answers As New Dialogs(Dialogs.Press("OK"), Dialogs.Press("OK"))
                Host.Click("RemoveLinkButton")
                Host.Click("RemoveLinkButton")
                Assert.Equal(2, Answers.Seen.Count)
            End Using
            ' Removing Other's record moves Sheet1's record up to row 1 and leaves row 2 empty.
            Assert.Equal({"Sheet1|" & Sample, "|"}, {Details(1), Details(2)})
            ' Cache still holds the folder read from row 1 before the removal, which was Other's
            ' folder, and that folder is deleted.
            Assert.False(IO.Directory.Exists(Cache.Replace("\", "/")))
        End Using
    End Sub

    <Fact>
    Public Sub AddLinkToCellMergesLinksAndTypesChecksTheSelectionAndSkipsCommentRows()
        Using Host As New AddInHost(), Answers As New Dialogs(Dialogs.Press("OK"), Dialogs.Press("OK"), Dialogs.Press("OK"))
            ' Row 5 starts with "!", which makes it a comment row. Row 4 already holds two links
            ' with a single type.
            Host.Plan("Section|Title|Link|Type", "1|First|a\nb|Branch", "!|note", "2|Second")
            TestplanSupport.LocateTestPlan("Sheet1")
            ' The refused selections are a range of two cells, the title row, and a cell outside
            ' the Link column. Each one is answered with one OK.
            For Each Refused In {"D4:D5", "D3", "C4"}
                Host.SelectRange(Refused)
                GUISupport.AddLinkToCell("Sheet1", {"x"}, "FSM")
            Next
            Assert.Equal(3, Answers.Seen.Count)
            Host.SelectRange("D4")
            ' The empty name is dropped. The single existing type Branch is repeated for each of
            ' the existing links, and FSM is added for c.
            GUISupport.AddLinkToCell("Sheet1", {"c", ""}, "FSM")
            Assert.Equal({"a", "b", "c"}, Host.Cell(4, 4).Split(CChar(vbLf)))
            Assert.Equal({"Branch", "Branch", "FSM"}, Host.Cell(4, 5).Split(CChar(vbLf)))
            ' After adding, the selection moves down to the next plan row and skips comment row 5.
            Assert.Equal("$D$6", Host.App.Selection.Address)
            GUISupport.AddLinkToCell("Sheet1", {"d", "e"}, "Toggle")
            ' On an empty cell, both links go in and the type cell receives a single Toggle.
            Assert.Equal("d" & vbLf & "e|Toggle", Host.Cell(6, 4) & "|" & Host.Cell(6, 5))
        End Using
    End Sub

    <Fact>
    Public Sub TheRuleFormBuildsRulesInBothSyntaxesFromTheLinkCache()
        Using Host As New AddInHost()
            Host.Plan("Section|Title|Link|Type", "1|First||", "2|Second||")
            Link(Host)
            ' RuleSyntax is a shared setting, and each new UCDBRuleForm writes a rule in the
            ' syntax set at that moment. Both rules end up in D4.
            For Each Syntax In {0, 1}
                AddInGlobalVariables.RuleSyntax = Syntax
                Host.SelectRange("D4")
                Dim Rule As New UCDBRuleForm()
                Rule.Show()
                Dialogs.Focus(Rule)
                Dialogs.Find(Of ComboBox)(Rule, "TypeComboBox").SelectedIndex = 0
                ' Every visible field that is still empty, apart from the type box, gets "1", so
                ' the rule has all its values.
                For Each Box In Dialogs.AllControls(Rule).OfType(Of ComboBox)().Where(Function(b) b.Visible AndAlso b.Name <> "TypeComboBox" AndAlso b.Text = "")
                    Box.Text = "1"
                Next
                Dialogs.Find(Of Button)(Rule, "AddButton").PerformClick()
                Rule.Close()
            Next
            Assert.Equal({"OBJ_COVERED_BY_NUMTESTS:0:LT:1", "TEST_ATTRIBUTE:IN_NUM_TESTS:0:LT:seed:LT:1"}, Host.Cell(4, 4).Split(CChar(vbLf)))
            Assert.Equal("Rule", Host.Cell(4, 5))

            LinkOtherPlan(Host)
            ' With no answers queued, any dialog would be recorded as unanswered. Answers.Seen
            ' must stay empty.
            Using Answers As New Dialogs()
                For Each Syntax In {0, 1}
                    AddInGlobalVariables.RuleSyntax = Syntax
                    Dim Rule As New UCDBRuleForm()
                    Rule.Show()
                    Dialogs.Focus(Rule)
                    Dialogs.Find(Of ComboBox)(Rule, "TypeComboBox").SelectedIndex = 3
                    ' The sheet is switched after the form is open, and Focus raises Activated.
                    ' The form's lists then follow the plan of the sheet now active.
                    Host.App.Sheets(If(Syntax = 0, "Other", "Sheet1")).Activate()
                    Dialogs.Focus(Rule)
                    If Syntax = 0 Then
                        ' On Other, the design units come from Other's UCDB, where alu was renamed
                        ' to ctl.
                        Assert.Equal({"work.ctl"}, Dialogs.Find(Of ComboBox)(Rule, "ComboBox1").Items.Cast(Of String)())
                        Dialogs.Find(Of ComboBox)(Rule, "TypeComboBox").SelectedIndex = 7
                        Assert.Empty(Dialogs.Find(Of ComboBox)(Rule, "ComboBox1").Items)
                    Else
                        Assert.Equal("Less Than", Dialogs.Find(Of ComboBox)(Rule, "ComboBox2").Items(0))
                        Assert.Equal(3, Dialogs.Find(Of ComboBox)(Rule, "ComboBox3").Items.Count)
                    End If
                    Rule.Close()
                Next
                Assert.Empty(Answers.Seen)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub LinkEntryAddsValuesBinsRulesAndTestplanLinks()
        Using Host As New AddInHost()
            Host.Plan("Section|Title|Link|Type", "1|First||", "2|Second||", "3|Third||")
            Link(Host)
            Dim Form = OpenLinkEntry(Host)
            Dim Types = Dialogs.Find(Of ListBox)(Form, "CoverageTypeListBox"), Values = Dialogs.Find(Of ListBox)(Form, "LinkValuesListBox")
            Types.SelectedItem = "CoverPoint"
            ' The list fills in the background. WaitFor pumps messages until it holds cp_add and
            ' cp_sub, which are shown by their short names.
            Dialogs.WaitFor(Function() Values.Items.Count = 2)
            Values.SetSelected(0, True)
            Values.SetSelected(1, True)
            Dialogs.Find(Of Button)(Form, "AddButton").PerformClick()
            Assert.Equal("cp_add" & vbLf & "cp_sub|CoverPoint", Host.Cell(4, 4) & "|" & Host.Cell(4, 5))
            ' After Add, the selection has moved to D5, and the bin below lands there.
            Assert.Equal("$D$5", Host.App.Selection.Address)

            ' With full paths checked, the list shows hierarchical paths instead of short names.
            Dialogs.Find(Of CheckBox)(Form, "FullPathCheckBox").Checked = True
            Dialogs.WaitFor(Function() Values.Items.Contains("top/alu/cg_ops/cp_sub"))
            Values.SelectedItem = "top/alu/cg_ops/cp_sub"
            Dialogs.Find(Of Button)(Form, "ShowBinsButton").PerformClick()
            Dim Bins = Application.OpenForms.OfType(Of UCDBBinLinkForm)().Single()
            Dialogs.Focus(Bins)
            Dim BinValues = Dialogs.Find(Of ListBox)(Bins, "BinLinkValuesListBox")
            Dialogs.WaitFor(Function() BinValues.Items.Count = 2)
            BinValues.SelectedItem = "top/alu/cg_ops/cp_sub/sub_zero"
            Dialogs.Find(Of Button)(Bins, "AddButton").PerformClick()
            Assert.Equal("top/alu/cg_ops/cp_sub/sub_zero|Bin", Host.Cell(5, 4) & "|" & Host.Cell(5, 5))
            Dialogs.Find(Of Button)(Bins, "DoneButton").PerformClick()

            ' D4 is selected again, so the rule is appended to the links already in D4.
            Host.SelectRange("D4")
            Dialogs.Focus(Form)
            Values.SelectedItem = "top/alu/cg_ops/cp_add"
            Dialogs.Find(Of Button)(Form, "AddRuleButton").PerformClick()
            Dim Rule = Application.OpenForms.OfType(Of UCDBRuleForm)().Single()
            Dialogs.Focus(Rule)
            Dialogs.Find(Of ComboBox)(Rule, "ComboBox2").Text = "goal"
            Dialogs.Find(Of ComboBox)(Rule, "ComboBox4").Text = "50"
            Dialogs.Find(Of Button)(Rule, "AddButton").PerformClick()
            Dialogs.Find(Of Button)(Rule, "DoneButton").PerformClick()
            ' The rule names the value picked in the Link Entry form as its object.
            Assert.Equal({"cp_add", "cp_sub", "OBJECT_ATTRIBUTE:goal:LT:50:top/alu/cg_ops/cp_add"}, Host.Cell(4, 4).Split(CChar(vbLf)))
            Assert.Equal({"CoverPoint", "CoverPoint", "Rule"}, Host.Cell(4, 5).Split(CChar(vbLf)))

            Host.SelectRange("D6")
            Dialogs.Focus(Form)
            ' A Testplan link writes a -format option with the quoted file name, and its type is
            ' XML.
            Types.SelectedItem = "Testplan"
            Dialogs.Find(Of ComboBox)(Form, "FormatComboBox").Text = "Excel"
            Dialogs.Find(Of TextBox)(Form, "XMLFileTextBox").Text = "child.xml"
            Dialogs.Find(Of Button)(Form, "AddButton").PerformClick()
            Assert.Equal("-format Excel ""child.xml""|XML", Host.Cell(6, 4) & "|" & Host.Cell(6, 5))
            Dialogs.Find(Of Button)(Form, "DoneButton").PerformClick()
        End Using
    End Sub

    <Fact>
    Public Sub LinkEntryReExtractsAChangedUCDBWhenTheUserAgrees()
        Using Host As New AddInHost()
            Dim Changed = IO.Path.Combine(Host.Scratch, "changed.ucdb")
            IO.File.Copy(Sample, Changed)
            Host.Plan("Section|Title|Link|Type", "1|First||")
            Link(Host, Changed)
            ' The appended line uses the UCDB's tab-separated object format and adds a cover point
            ' named cp_mul.
            IO.File.AppendAllText(Changed, String.Join(vbTab, "object", "CoverPoint", "top/alu/cg_ops/cp_mul", "cp_mul", "0", "mul=0", "") & vbLf)
            ' The write time is moved one minute ahead, so it differs from the time recorded at
            ' linking.
            IO.File.SetLastWriteTime(Changed, DateTime.Now.AddMinutes(1))
            ' Opening the form uses all three answers: Yes to re-extract, the file path, and OK on
            ' completion.
            Using Answers As New Dialogs(Dialogs.Press("Yes"), Dialogs.FileName(Changed), Dialogs.Press("OK"))
                Dim Form = OpenLinkEntry(Host)
                Assert.True(Answers.AllAnswered)
                Dialogs.Find(Of ListBox)(Form, "CoverageTypeListBox").SelectedItem = "CoverPoint"
                Dialogs.WaitFor(Function() Dialogs.Find(Of ListBox)(Form, "LinkValuesListBox").Items.Contains("cp_mul"))
                ' Column 7 of _LINK_DETAILS row 1 now holds the UCDB's new write time.
                Assert.Equal(IO.File.GetLastWriteTime(Changed).ToString(), Host.Cell(1, 7, "_LINK_DETAILS"))
                Dialogs.Find(Of Button)(Form, "DoneButton").PerformClick()
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub LinkEntryWorksOnTheFormsThreadRulesNameThePickedTestOrDesignUnitAndADesignUnitShowsItsBinsFromItsPlansUCDB()
        Using Host As New AddInHost(Settings:=29)
            Host.Plan("Section|Title|Link|Type", "1|First||")
            Dim TwoUnits = IO.Path.Combine(Host.Scratch, "two-units.ucdb")
            ' The added line is a design unit, work.dma, so this plan's UCDB has two units.
            IO.File.WriteAllText(TwoUnits, IO.File.ReadAllText(Sample) & String.Join(vbTab, "object", "DU", "work.dma", "dma", "60", "", "") & vbLf)
            Link(Host, TwoUnits)
            LinkOtherPlan(Host)
            Dim Form = OpenLinkEntry(Host)
            Dim Types = Dialogs.Find(Of ListBox)(Form, "CoverageTypeListBox"), Values = Dialogs.Find(Of ListBox)(Form, "LinkValuesListBox")
            Types.SelectedItem = "Test"
            ' The thread sleeps half a second without pumping messages before the list is read.
            ' "t_add" must not be in it, and the two items appear only while WaitFor pumps.
            Threading.Thread.Sleep(500)
            Assert.DoesNotContain("t_add", Values.Items.Cast(Of String)())
            Dialogs.WaitFor(Function() Values.Items.Count = 2)
            Values.SelectedItem = "t_rand"
            Dialogs.Find(Of Button)(Form, "AddRuleButton").PerformClick()
            Dim Rule = Application.OpenForms.OfType(Of UCDBRuleForm)().Single()
            Dialogs.Focus(Rule)
            Dialogs.Find(Of ComboBox)(Rule, "ComboBox5").Text = "passed"
            Dialogs.Find(Of Button)(Rule, "AddButton").PerformClick()
            Dialogs.Find(Of Button)(Rule, "DoneButton").PerformClick()
            Assert.Equal("TEST_ATTRIBUTE:SPECIFIC_TESTS:t_rand:seed:LT:passed|Rule", Host.Cell(4, 4) & "|" & Host.Cell(4, 5))

            Dialogs.Focus(Form)
            ' The DU values come from the active sheet's UCDB, which holds work.dma.
            Types.SelectedItem = "DU"
            Dialogs.WaitFor(Function() Values.Items.Contains("work.dma"))
            Values.SelectedItem = "work.dma"
            Dialogs.Find(Of Button)(Form, "AddRuleButton").PerformClick()
            Rule = Application.OpenForms.OfType(Of UCDBRuleForm)().Single()
            Dialogs.Focus(Rule)
            ' Add is pressed with none of the rule's fields changed, and the rule that results is
            ' appended as the last line of D4.
            Dialogs.Find(Of Button)(Rule, "AddButton").PerformClick()
            Dialogs.Find(Of Button)(Rule, "DoneButton").PerformClick()
            Assert.Equal("COVERAGE:RECURSIVE:DU:TOTAL:s:work.dma", Host.Cell(4, 4).Split(CChar(vbLf)).Last())

            Dialogs.Focus(Form)
            Values.SelectedItem = "work.alu"
            Dialogs.Find(Of Button)(Form, "ShowBinsButton").PerformClick()
            Dim Bins = Application.OpenForms.OfType(Of UCDBBinLinkForm)().Single()
            Dialogs.Find(Of ListBox)(Bins, "BinTypeListBox").SelectedItem = "CoverPoint"
            Dim BinValues = Dialogs.Find(Of ListBox)(Bins, "BinLinkValuesListBox")
            ' As with the tests above, the bin list is read before messages are pumped. It reaches
            ' four cover point bins only during WaitFor.
            Threading.Thread.Sleep(500)
            Assert.DoesNotContain("top/alu/cg_ops/cp_add/add", BinValues.Items.Cast(Of String)())
            Dialogs.WaitFor(Function() BinValues.Items.Count = 4)
            Dialogs.Find(Of Button)(Bins, "DoneButton").PerformClick()

            Host.App.Sheets("Other").Activate()
            Dialogs.Focus(Form)
            Dialogs.WaitFor(Function() Values.Items.Contains("work.ctl"))
            Values.SelectedItem = "work.ctl"
            Dialogs.Find(Of Button)(Form, "ShowBinsButton").PerformClick()
            ' The same bins form is shown again and is now filled from the UCDB of the plan on
            ' Other.
            Assert.True(Bins.Visible)
            Dialogs.Find(Of ListBox)(Bins, "BinTypeListBox").SelectedItem = "CoverPoint"
            Dialogs.WaitFor(Function() BinValues.Items.Contains("top/ctl/cg_ops/cp_add/add"))
            Dialogs.Find(Of Button)(Bins, "DoneButton").PerformClick()
            Dialogs.Find(Of Button)(Form, "DoneButton").PerformClick()
        End Using
    End Sub
End Class
