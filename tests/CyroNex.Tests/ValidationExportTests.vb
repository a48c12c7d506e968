Imports CyroNex
Imports Microsoft.Win32

''' <summary>Validation, XML and UCDB export, import from UCDB, settings and help, started from the ribbon.</summary>
<Collection("AddIn")>
Public Class ValidationExportTests
    ''' <summary>
    ''' Flattens a ValidationLog into "E&lt;row&gt;:&lt;msg&gt;" entries, then
    ''' "W&lt;row&gt;:&lt;msg&gt;" entries, joined by " / ", so one Contains call can look for any
    ''' single message. Both lists are read from index 1 through their counts.
    ''' </summary>
    Private Shared Function Messages(ByVal Log As ValidationLog) As String
        Return String.Join(" / ", Enumerable.Range(1, Log.NumOfErrors).Select(Function(i) "E" & Log(i).RowNumber & ":" & Log(i).Msg).Concat(
                                  Enumerable.Range(1, Log.NumOfWarnings).Select(Function(i) "W" & Log.Warnings(i).RowNumber & ":" & Log.Warnings(i).Msg)))
    End Function

    ''' <summary>
    ''' Finds a non-public instance method by the exact runtime types of its arguments and calls it.
    ''' This raises a protected handler such as OnClick as a user action would. No argument may be
    ''' Nothing, because GetType is called on each one.
    ''' </summary>
    Private Shared Sub Invoke(ByVal Target As Object, ByVal Method As String, ByVal ParamArray Args As Object())
        Target.GetType().GetMethod(Method, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance, Nothing, Args.Select(Function(a) a.GetType()).ToArray(), Nothing).Invoke(Target, Args)
    End Sub

    <Fact>
    Public Sub InteractiveValidationListsTheFaultsFiltersThemAndGoesToTheCell()
        Using Host As New AddInHost()
            ' The plan's rows are 4 to 6, with Section in B, Title in C and Weight in D. The
            ' expected faults are "heavy" at D4, the empty title at C5 and "2.x" at B6.
            Host.Plan("Section|Title|Weight|Goal", "1|First|heavy|100", "2||1|100", "2.x|Bad|1|100")
            Dim Shown As New List(Of String)
            Using Answers As New Dialogs(Dialogs.OnForm(Of ValidationReportForm)(
                Sub(f)
                    Dim Grid = Dialogs.Find(Of DataGridView)(f, "ErrWarnDataGridView")
                    ' Lists each fault as sheet, row and column letter, skipping the grid's
                    ' new-row placeholder.
                    Shown.Add(String.Join(";", Grid.Rows.Cast(Of DataGridViewRow)().Where(Function(r) Not r.IsNewRow).Select(Function(r) r.Cells("SheetName").Value & " " & r.Cells("Row").Value & r.Cells("Column").Value)))
                    ' Clicking the error label is expected to hide error rows; all three faults
                    ' are errors, so the visible count drops to 0.
                    Invoke(Dialogs.Find(Of Label)(f, "ErrorLabel"), "OnClick", EventArgs.Empty)
                    Shown.Add(Grid.Rows.Cast(Of DataGridViewRow)().Where(Function(r) Not r.IsNewRow AndAlso r.Visible).Count().ToString())
                    Grid.Rows(1).Selected = True
                    ' Double-clicks column 2 of grid row 1, the C5 fault. The final assertion
                    ' expects this to select $C$5 on the sheet.
                    Invoke(Grid, "OnCellDoubleClick", New DataGridViewCellEventArgs(2, 1))
                    f.Close()
                End Sub))
                Host.Click("ValidateButton")
                ' Waits until the queued form handler has run before the assertions read Shown.
                Answers.WaitUntilAnswered()
            End Using
            Assert.Equal({"Sheet1 4D;Sheet1 5C;Sheet1 6B", "0"}, Shown)
            Assert.Equal("$C$5", Host.App.Selection.Address)
        End Using
    End Sub

    <Fact>
    Public Sub ACleanPlanAsksBeforeShowingAnEmptyReport()
        ' A plan with no faults makes validation ask before opening an empty report. Answering No
        ' must leave no report form open.
        Using Host As New AddInHost(), Answers As New Dialogs(Dialogs.Press("No"))
            Host.Plan("Section|Title|Weight|Goal", "1|First|1|100")
            Host.Click("ValidateButton")
            Assert.StartsWith("Interactive Validation", Answers.Seen.Single())
            Assert.Empty(Application.OpenForms.OfType(Of ValidationReportForm)())
        End Using
    End Sub

    <Fact>
    Public Sub NonInteractiveValidationSavesTheReport()
        ' Settings 30 is 31 with bit value 1 cleared, which here makes validation write its report
        ' to the file named in the save dialog instead of showing the form.
        Using Host As New AddInHost(Settings:=30)
            Dim Report = IO.Path.Combine(Host.Scratch, "report.txt")
            Using Answers As New Dialogs(Dialogs.FileName(Report), Dialogs.Press("OK"))
                Host.Plan("Section|Title|Weight|Goal", "1|First|heavy|100")
                Host.Click("ValidateButton")
                Assert.StartsWith("Internal Error", Answers.Seen.Last())
            End Using
            Assert.Contains("Invalid Weight value", IO.File.ReadAllText(Report))
        End Using
    End Sub

    <Fact>
    Public Sub ValidationRulesCoverNumbersOrderValuesColumnsAndLinks()
        Using Host As New AddInHost()
            ' Two header columns are named Goal. Row 4 has weight "x" and goal -5. Row 5 pairs two
            ' links with three types, and row 6 has an unknown type. Row 7 has a link with no type
            ' and section 2 after section 3, and row 8 has "2.x". Each fault is expected among the
            ' messages.
            Host.Plan("Section|Title|Weight|Goal|Link|Type|Goal", "1|a|x|-5|l1|CoverGroup", "3|b|1|100|l1\nl2|Assertion\nBranch\nFSM", "'3.1|c|1|100|l3|Nonsense", "2|d|1|100|l4", "2.x|e|1|100")
            TestplanSupport.LocateTestPlan("Sheet1")
            Dim Found = Messages(TPValidate.Validate("Sheet1"))
            For Each Expected In {"Column 'Goal' is repeated", "E4:Invalid Weight", "E4:Negative Goal", "E5:Links and Types don't match", "E6:Type 'Nonsense' is not a valid type", "E7:Links and Types don't match", "E7:Section '2' is in wrong order", "E8:Invalid Section Number"}
                Assert.Contains(Expected, Found)
            Next
        End Using
    End Sub

    <Fact>
    Public Sub ExportToXMLPassesTheGateAndWritesEveryTabEscapedWithDefaults()
        Using Host As New AddInHost()
            Dim Xml = IO.Path.Combine(Host.Scratch, "plan.xml")
            ' Weight and Goal are left empty in the first row. The expected XML fills them with 1
            ' and 100 and escapes &, < and >.
            Host.Plan("Section|Title|Weight|Goal", "1|Fish & <chips>||", "2|Second|2|50")
            Host.App.Sheets.Add()
            Host.App.ActiveSheet.Name = "Part2"
            Host.Plan("Section|Title|Weight|Goal", "3|Third|1|100")
            ' Links Part2 to Sheet1, so exporting Sheet1 is expected to write Part2's row after a
            ' "<!-- Part2 -->" comment, in that order.
            TestplanSupport.AddTabEntry("Part2", 1, "Sheet1")
            Host.App.Sheets("Sheet1").Activate()
            ' The empty values raise a Warning first. Answering Cancel must write no file; the
            ' second run answers Yes, then gives the file name.
            Using Answers As New Dialogs(Dialogs.Press("Cancel"))
                Host.Click("toXMLButton")
                Assert.StartsWith("Warning", Answers.Seen.Single())
            End Using
            Assert.False(IO.File.Exists(Xml))
            Using Answers As New Dialogs(Dialogs.Press("Yes"), Dialogs.FileName(Xml))
                Host.Click("toXMLButton")
            End Using
            Dim Text = IO.File.ReadAllText(Xml)
            Assert.Contains("<Cell>Fish &amp; &lt;chips&gt;</Cell>  <!-- Title -->", Text)
            Assert.Contains("<!-- Part2 -->", Text)
            Dim Document As New System.Xml.XmlDocument()
            ' Loading the text into XmlDocument checks that it is well-formed and that the escaped
            ' title reads back unchanged.
            Document.LoadXml(Text)
            Assert.Equal({"1", "Fish & <chips>", "1", "100", "2", "Second", "2", "50", "3", "Third", "1", "100"}, Document.GetElementsByTagName("Cell").Cast(Of System.Xml.XmlNode)().Select(Function(n) n.InnerText))
        End Using
    End Sub

    <Fact>
    Public Sub ExportToUCDBKeepsTheVersionChoiceAndImportGivesThePlanBack()
        Using Host As New AddInHost()
            Dim Ucdb = IO.Path.Combine(Host.Scratch, "plan.ucdb")
            Host.Plan("Section|Title|Link|Type|Weight|Goal", "1|First|top/a\ntop/b|CoverPoint|1|100", "'1.1|Sub||CoverGroup|2|50", "2|Second|||1|100")
            ' Finds the dialog's drop-down with exactly two items and picks index 0 before giving
            ' the file name. Returns False when the form has no such drop-down.
            Using Answers As New Dialogs(Dialogs.Press("Yes"), Function(f)
                                                                   Dim Filter = Dialogs.AllControls(f).OfType(Of ComboBox)().FirstOrDefault(Function(c) c.DropDownStyle = ComboBoxStyle.DropDownList AndAlso c.Items.Count = 2)
                                                                   If Filter Is Nothing Then Return False
                                                                   Filter.SelectedIndex = 0
                                                                   Return Dialogs.FileName(Ucdb)(f)
                                                               End Function)
                Host.Click("toUCDBButton")
                Assert.True(Answers.AllAnswered)
            End Using
            ' Choosing index 0 is expected to be stored as DefaultUCDBVer 1 in the registry.
            Assert.Equal(1, RegistrySupport.GetIntKeyValue(AddInManagment.OpenDalrefenAddInReg(False), "DefaultUCDBVer"))
            Assert.Contains("xml2ucdb: wrote", IO.File.ReadAllText(IO.Path.Combine(AddInGlobalVariables.TmpPath, "TestplanToUCDBlog.txt")))

            ' Imports the exported file as a new sheet "Imported". Its rows 3 to 6 in columns B to
            ' G must match Sheet1's, and the header D3 must come back bold.
            Using Answers As New Dialogs(Dialogs.OnForm(Of ImportTPForm)(Sub(f)
                                                                             Dialogs.Find(Of TextBox)(f, "UCDBFilePathTextBox").Text = Ucdb
                                                                             Dialogs.Find(Of TextBox)(f, "TPNameTextBox").Text = "Imported"
                                                                             Dialogs.Find(Of Button)(f, "OkButton").PerformClick()
                                                                         End Sub))
                Host.Click("FromTPUCDBButton")
            End Using
            Assert.Equal("Imported", Host.App.ActiveSheet.Name)
            For Row = 3 To 6
                Assert.Equal(String.Join("|", Enumerable.Range(2, 6).Select(Function(c) Host.Cell(Row, c, "Sheet1"))), String.Join("|", Enumerable.Range(2, 6).Select(Function(c) Host.Cell(Row, c))))
            Next
            Assert.True(CBool(Host.Sheet.Cells(3, 4).Font.Bold))
        End Using
    End Sub

    <Fact>
    Public Sub ImportChecksItsDialogAndReportsAUcdbWithoutAPlan()
        Using Host As New AddInHost()
            Dim Empty = IO.Path.Combine(Host.Scratch, "empty.ucdb")
            IO.File.WriteAllText(Empty, "ucdb" & vbLf)
            ' Four answers are queued: OK on an empty form, OK on the message that follows, the
            ' form again with the header-only file, then OK on the no-plan report. Texts starting
            ' with "Enter" are left out of the count of two.
            Using Answers As New Dialogs(Dialogs.OnForm(Of ImportTPForm)(Sub(f) Dialogs.Find(Of Button)(f, "OkButton").PerformClick()), Dialogs.Press("OK"),
                                         Dialogs.OnForm(Of ImportTPForm)(Sub(f)
                                                                             Dialogs.Find(Of TextBox)(f, "UCDBFilePathTextBox").Text = Empty
                                                                             Dialogs.Find(Of Button)(f, "OkButton").PerformClick()
                                                                         End Sub), Dialogs.Press("OK"))
                Host.Click("FromTPUCDBButton")
                Assert.True(Answers.AllAnswered)
                Assert.Equal(2, Answers.Seen.Where(Function(s) Not s.StartsWith("Enter")).Count())
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub SettingsAreSavedToTheRegistryAndTheCoverageTypesFollow()
        Using Host As New AddInHost()
            ' The first form clears the code-coverage box but cancels, so the registry keeps 31.
            ' The second confirms, giving 29.
            Using Answers As New Dialogs(Dialogs.OnForm(Of SettingsEditorForm)(Sub(f)
                                                                                   Dialogs.Find(Of CheckBox)(f, "CodeCoverageCheckBox").Checked = False
                                                                                   Dialogs.Find(Of Button)(f, "CancelOpButton").PerformClick()
                                                                               End Sub),
                                         Dialogs.OnForm(Of SettingsEditorForm)(Sub(f)
                                                                                   Dialogs.Find(Of CheckBox)(f, "CodeCoverageCheckBox").Checked = False
                                                                                   Dialogs.Find(Of Button)(f, "OkButton").PerformClick()
                                                                               End Sub))
                Host.Click("SettingsButton")
                Assert.Equal(31, RegistrySupport.GetIntKeyValue(AddInManagment.OpenDalrefenAddInReg(False), "Settings"))
                Host.Click("SettingsButton")
            End Using
            Assert.Equal(29, RegistrySupport.GetIntKeyValue(AddInManagment.OpenDalrefenAddInReg(False), "Settings"))
            ' After saving 29, Branch is expected to be disabled and Assertion still enabled.
            Assert.False(AddInGlobalVariables.CoverageTypesEnable(Array.IndexOf(AddInGlobalVariables.CoverageTypes, "Branch")))
            Assert.True(AddInGlobalVariables.CoverageTypesEnable(Array.IndexOf(AddInGlobalVariables.CoverageTypes, "Assertion")))
        End Using
    End Sub

    <Fact>
    Public Sub HelpWithoutItsFileSaysSo()
        Using Host As New AddInHost(), Answers As New Dialogs(Dialogs.Press("OK"))
            ' Points the help path at a file that does not exist; clicking Help must show one box
            ' starting with "Error".
            AddInGlobalVariables.HelpFilePath = IO.Path.Combine(Host.Scratch, "missing.html")
            Host.Click("HelpButton")
            Assert.StartsWith("Error", Answers.Seen.Single())
        End Using
    End Sub
End Class
