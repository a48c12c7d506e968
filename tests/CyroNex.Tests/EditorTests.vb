Imports CyroNex

''' <summary>The test-plan editing commands, started as the ribbon starts them.</summary>
<Collection("AddIn")>
Public Class EditorTests
    ''' <summary>
    ''' Each row becomes "section title". An empty row gives a single space.
    ''' </summary>
    Private Shared Function Rows(ByVal Host As AddInHost, ByVal ParamArray Numbers As Integer()) As String
        Return String.Join(",", Numbers.Select(Function(r) Host.Cell(r, 2) & " " & Host.Cell(r, 3)))
    End Function

    <Fact>
    Public Sub NewTestPlanMakesASheetWithTheColumnsInTheChosenOrderTitlesSampleRowsAndFrozenPanes()
        ' Items 3 and 6 are selected and moved up, down, and up, a net one step up, before the
        ' plan is named Alu.
        Dim MoveLinkAndGoal = Dialogs.OnForm(Of CreateTPForm)(Sub(f)
                                                                  Dim Columns = Dialogs.Find(Of ListBox)(f, "TPColumnsListBox")
                                                                  Columns.SetSelected(3, True)
                                                                  Columns.SetSelected(6, True)
                                                                  For Each Move In {"UpColumnOrderButton", "DownColumnOrderButton", "UpColumnOrderButton"}
                                                                      Dialogs.Find(Of Button)(f, Move).PerformClick()
                                                                  Next
                                                                  Dialogs.Enter(Of CreateTPForm)("TPNameTextBox", "Alu")(f)
                                                              End Sub)
        Using Host As New AddInHost(), Answers As New Dialogs(MoveLinkAndGoal)
            Host.Click("NewTPButton")
            Assert.Equal("Alu", Host.App.ActiveSheet.Name)
            ' The first comma-separated value of column B from row 3 is the Section title. The
            ' remaining titles are read from C3 to H3.
            Assert.Equal("Section,Title,Link,Description,Type,Goal,Weight", Host.Column(2, 3).Split(","c).First() & "," & String.Join(",", Enumerable.Range(3, 6).Select(Function(c) Host.Cell(3, c))))
            Assert.True(CBool(Host.Sheet.Cells(3, 2).Font.Bold))
            Assert.Equal("1,1.1,2", Host.Column(2))
            Assert.True(Host.App.ActiveWindow.FreezePanes)
            ' The first data row's Section and Title cells are given different fills.
            Assert.NotEqual(Host.Sheet.Cells(4, 2).Interior.Color, Host.Sheet.Cells(4, 3).Interior.Color)
        End Using
    End Sub

    <Fact>
    Public Sub NewTestPlanReplacesASheetOfThatNameOnlyWhenTheUserAgrees()
        Dim Named = Dialogs.Enter(Of CreateTPForm)("TPNameTextBox", "Sheet1")
        ' The five answers are used in order over the three clicks. Refusing to replace Sheet1 and
        ' then cancelling leave it as it was. Only the last Yes replaces it.
        Using Host As New AddInHost(), Answers As New Dialogs(Named, Dialogs.Press("No"), Dialogs.Press("Cancel"), Named, Dialogs.Press("Yes"))
            Host.Fill("A1", "keep")
            ' The added sheet becomes active, so Sheet1 is not the active sheet when the commands
            ' start.
            Host.App.Sheets.Add()
            Host.Click("NewTPButton")
            Host.Click("NewTPButton")
            Assert.Equal("keep", Host.Cell(1, 1, "Sheet1"))
            Host.Click("NewTPButton")
            Assert.Equal("Sheet1", Host.App.ActiveSheet.Name)
            ' A1's old value is gone, which shows that Sheet1 was replaced and not merely filled.
            Assert.Null(Host.Cell(1, 1))
            Assert.Equal("1,1.1,2", Host.Column(2))
            Assert.True(Answers.AllAnswered)
        End Using
    End Sub

    <Fact>
    Public Sub InsertSectionAddsARowAndRenumbersTheLaterSections()
        Using Host As New AddInHost(), Answers As New Dialogs()
            ' The apostrophe keeps Excel from storing 1.1 as the number 1.1.
            Host.Plan("Section|Title", "1|First", "'1.1|Sub", "2|Second")
            Host.SelectRange("B4")
            Host.Click("InsertSectionButton")
            ' The new section goes after section 1's subsection and takes number 2. Second is
            ' renumbered to 3.
            Assert.Equal("1 First,1.1 Sub,2 New Section 2,3 Second", Rows(Host, 4, 5, 6, 7))
            Assert.Empty(Answers.Seen)
        End Using
    End Sub

    <Fact>
    Public Sub ASelectionOutsideThePlanIsRefusedAndTheSheetKept()
        Using Host As New AddInHost(), Answers As New Dialogs(Dialogs.Press("OK"))
            Host.Plan("Section|Title", "1|First", "2|Second")
            ' B9 lies below the plan's last row, so the command refuses the selection and changes
            ' nothing.
            Host.SelectRange("B9")
            Host.Click("InsertSectionButton")
            Assert.Equal("1 First,2 Second, ", Rows(Host, 4, 5, 6))
            Assert.StartsWith("Invalid Selection", Answers.Seen.Single())
        End Using
    End Sub

    <Fact>
    Public Sub InsertSubSectionAddsAChildAfterTheSelectedSectionsSubsections()
        Using Host As New AddInHost(), Answers As New Dialogs()
            ' The comment row between First and Sub does not count as a section.
            Host.Plan("Section|Title", "1|First", "!|note", "'1.1|Sub", "2|Second")
            Host.SelectRange("B4")
            Host.Click("InsertSubSectionButton")
            ' The new child becomes 1.1, ahead of the comment row, and the old 1.1 becomes 1.2.
            Assert.Equal("1 First,1.1 New Section 1.1,! note,1.2 Sub,2 Second", Rows(Host, 4, 5, 6, 7, 8))
            Assert.Empty(Answers.Seen)
        End Using
    End Sub

    <Fact>
    Public Sub DeleteSectionsAsksAboutUnselectedSubsectionsAndRenumbers()
        Using Host As New AddInHost(), Answers As New Dialogs(Dialogs.Press("Yes"), Dialogs.Press("No"))
            Host.Plan("Section|Title", "1|First", "'1.1|Sub", "2|Second", "3|Third", "'3.1|Child")
            ' Both selected sections have subsections that are not selected, so two prompts
            ' appear. In the result, First is gone with its subsection, while Third keeps its
            ' child, now 2.1.
            Host.SelectRange("B7,B4")
            Host.Click("DeleteSectionButton")
            Assert.Equal("1 Second,2 Third,2.1 Child", Rows(Host, 4, 5, 6))
            Assert.Equal(2, Answers.Seen.Where(Function(s) s.StartsWith("Subsections Deletion")).Count())
        End Using
    End Sub

    <Fact>
    Public Sub MoveSectionTakesItsSubsectionsAndTheFirstCannotGoUp()
        Using Host As New AddInHost(), Answers As New Dialogs(Dialogs.Press("OK"))
            Host.Plan("Section|Title", "1|First", "'1.1|Sub", "2|Second")
            Host.SelectRange("B4")
            ' First moves below Second and takes 1.1 with it. The numbers follow the new order.
            Host.Click("SectionDownButton")
            Assert.Equal("1 Second,2 First,2.1 Sub", Rows(Host, 4, 5, 6))
            ' After the move down, B5 holds First, so moving it up restores the plan.
            Host.SelectRange("B5")
            Host.Click("SectionUpButton")
            Assert.Equal("1 First,1.1 Sub,2 Second", Rows(Host, 4, 5, 6))
            Host.SelectRange("B4")
            ' The first section cannot go up, so the sheet is kept and a single message is shown.
            Host.Click("SectionUpButton")
            Assert.Equal("1 First,1.1 Sub,2 Second", Rows(Host, 4, 5, 6))
            Assert.StartsWith("Invalid Section Movement", Answers.Seen.Single())
        End Using
    End Sub

    <Fact>
    Public Sub InsertUserColumnTakesItsNameFromTheDialog()
        Using Host As New AddInHost(), Answers As New Dialogs(Dialogs.Enter(Of NewColumnNameForm)("ColumnNameTextBox", "Owner"), Dialogs.Enter(Of NewColumnNameForm)("ColumnNameTextBox", "Late"))
            Host.Plan("Section|Title|Link", "1|First|a", "2|Second|b")
            Host.SelectRange("D4")
            Host.Click("InsertUserColumnButton")
            Assert.Equal("Link,Owner", Host.Cell(3, 4) & "," & Host.Cell(3, 5))
            Assert.True(CBool(Host.Sheet.Cells(3, 5).Font.Bold))
            Assert.Equal("a", Host.Cell(4, 4))

            ' The new plan puts C4 to C28 in columns D to AB, so AA, column 27, holds C27. The
            ' column inserted after it becomes 28, and C28 shifts to 29.
            Host.Plan("Section|Title|" & String.Join("|", Enumerable.Range(4, 25).Select(Function(c) "C" & c)), "1")
            Host.SelectRange("AA4")
            Host.Click("InsertUserColumnButton")
            Assert.Equal("C27,Late,C28", String.Join(",", {27, 28, 29}.Select(Function(c) Host.Cell(3, c))))
            Assert.Equal(2, Answers.Seen.Count)
        End Using
    End Sub

    <Fact>
    Public Sub DeleteUserColumnsRemovesTheSelectedColumns()
        Using Host As New AddInHost(), Answers As New Dialogs()
            Host.Plan("Section|Title|Owner|Notes|Link", "1|First|me|n|a")
            ' Whole columns D and E are selected. Link moves back to column D, and column E's
            ' title ends up empty.
            Host.SelectRange("D:E")
            Host.Click("DeleteUserColumnButton")
            Assert.Equal("Section,Title,Link,", String.Join(",", Enumerable.Range(2, 4).Select(Function(c) Host.Cell(3, c))))
            Assert.Equal("a", Host.Cell(4, 4))
        End Using
    End Sub

    <Fact>
    Public Sub AddTabContinuesThePlanOnANewSheetAndRecordsIt()
        Using Host As New AddInHost(), Answers As New Dialogs(Dialogs.Enter(Of NewTabForm)("TabNameTextBox", "Part2"))
            Host.Plan("Section|Title", "1|First", "2|Second")
            ' B5 is the second section, so the new tab's first section is numbered 3.
            Host.SelectRange("B5")
            Host.Click("AddTabButton")
            Assert.Equal("Part2", Host.App.ActiveSheet.Name)
            Assert.Equal("Section,Title", Host.Cell(3, 2) & "," & Host.Cell(3, 3))
            Assert.Equal("3", Host.Column(2))
            ' Row 1 of _LINK_DETAILS records the tab, the section it starts from, and the sheet it
            ' continues.
            Assert.Equal("Part2,1,Sheet1", String.Join(",", {1, 2, 3}.Select(Function(c) Host.Cell(1, c, "_LINK_DETAILS"))))
            Assert.Equal(Microsoft.Office.Interop.Excel.XlSheetVisibility.xlSheetVeryHidden, Host.App.Sheets("_LINK_DETAILS").Visible)

            Host.App.Sheets("Sheet1").Activate()
            Host.SelectRange("B4")
            Host.Click("InsertSectionButton")
            ' Inserting a section on Sheet1 renumbers Part2's first section from 3 to 4, so
            ' numbering continues across tabs.
            Assert.Equal("4", Host.Column(2, 4, "Part2"))
        End Using
    End Sub

    <Fact>
    Public Sub AddTabWithTheNameOfAnExistingSheetShowsTheError()
        Using Host As New AddInHost(), Answers As New Dialogs(Dialogs.Enter(Of NewTabForm)("TabNameTextBox", "Sheet1"), Dialogs.Press("OK"), Dialogs.Press("OK"))
            Host.Plan("Section|Title", "1|First")
            Host.SelectRange("B4")
            Host.Click("AddTabButton")
            ' The second message seen is the error from the rename.
            Assert.StartsWith("Internal Error: Internal Error" & vbCrLf & "Cannot rename a sheet to Sheet1", Answers.Seen(1))
        End Using
    End Sub

    <Fact>
    Public Sub FormatTestplanFormatsTheRangeTheModelessFormNames()
        Using Host As New AddInHost()
            ' Column E has an empty title. After Owner in F, 21 empty titles fill G to AA, so
            ' "Past Z" lands in AB, past the single-letter columns.
            Host.Plan("Section|Title|Weight||Owner" & String.Concat(Enumerable.Repeat("|", 21)) & "|Past Z", "1|First", "2|Second")
            ' Row 6 stays blank between the plan and the row filled here.
            Host.Fill("B7", "3|Third")
            ' The format form is modeless, so Click returns while it is still open.
            ' WaitUntilAnswered pumps messages until the answer has been given.
            Using Answers As New Dialogs(Dialogs.OnForm(Of FormatTPForm)(Sub(f)
                                                                             Host.SelectRange("B7")
                                                                             Dialogs.Find(Of Button)(f, "LastRowPickUpButton").PerformClick()
                                                                             Host.SelectRange("AB7")
                                                                             Dialogs.Find(Of Button)(f, "LastColumnPickUpButton").PerformClick()
                                                                             Dialogs.Find(Of Button)(f, "OkButton").PerformClick()
                                                                         End Sub))
                Host.Click("FormatTestplanButton")
                Answers.WaitUntilAnswered()
                Assert.True(Answers.AllAnswered)
            End Using
            ' The blank row 6 inside the picked range becomes a comment row.
            Assert.Equal("1 First,2 Second,! ,3 Third", Rows(Host, 4, 5, 6, 7))
            ' The empty Weight cell of the added row is filled with 1. E3's empty title becomes
            ' "-".
            Assert.Equal("1", Host.Cell(7, 4))
            Assert.Equal("-", Host.Cell(3, 5))
        End Using
    End Sub
End Class
