Imports CyroNex

''' <summary>The section-number, column-letter and plan-locating rules the editing commands rest on.</summary>
<Collection("AddIn")>
Public Class TestplanSupportTests
    <Fact>
    Public Sub SectionNumbersAreDigitsBetweenSingleDots()
        ' " 1.2.10 " being valid shows that surrounding spaces are ignored, while a string of
        ' spaces alone is rejected like the empty string.
        For Each Valid In {"1", "12.3", " 1.2.10 "}
            Assert.True(TestplanSupport.IsSectionNumber(Valid), Valid)
        Next
        ' A leading, trailing or doubled dot makes an empty level and fails, as does a letter
        ' inside a level.
        For Each Invalid In {"", "d", "!", "1..2", ".1", "1.", "1a", "  "}
            Assert.False(TestplanSupport.IsSectionNumber(Invalid), Invalid)
        Next
        ' Counts the levels, so "1.2.10" gives 3; anything that is not a section number gives -1.
        Assert.Equal(3, TestplanSupport.GetNumberLevels("1.2.10"))
        Assert.Equal(-1, TestplanSupport.GetNumberLevels("x"))
    End Sub

    <Fact>
    Public Sub SectionNumbersSplitIntoParentChildAndLevels()
        ' The parent is everything before the last level, and a top-level number has none. The
        ' child is the last level, or the whole number when there is no dot.
        Assert.Equal("1.2", TestplanSupport.GetParentSection("1.2.3"))
        Assert.Null(TestplanSupport.GetParentSection("7"))
        Assert.Equal("5", TestplanSupport.GetChildSection("1.2.3.44.5"))
        Assert.Equal("7", TestplanSupport.GetChildSection("7"))
        ' Level 2 of "1.22.3" is "22". For "1.2.3" at level 2 the prefix is "1.2" and the postfix
        ' ".3" keeps its dot. "1" at level 1 has no prefix.
        Assert.Equal("22", TestplanSupport.GetLevelValue("1.22.3", 2))
        Assert.Equal("1.2", TestplanSupport.GetLevelPreFix("1.2.3", 2))
        Assert.Null(TestplanSupport.GetLevelPreFix("1", 1))
        Assert.Equal(".3", TestplanSupport.GetLevelPostFix("1.2.3", 2))
    End Sub

    <Fact>
    Public Sub ColumnLettersAreBijectiveBase26()
        ' Bijective base 26, with no zero digit: 26 is Z rather than A0, 27 is AA, 702 = 26·26 +
        ' 26 is ZZ, and 703 wraps to AAA.
        Assert.Equal({"A", "Z", "AA", "AB", "ZZ", "AAA"}, {1, 26, 27, 28, 702, 703}.Select(AddressOf TestplanSupport.GetColumnString))
        ' 0 has no letters and gives "--". Lower-case input is not accepted and gives -1.
        Assert.Equal("--", TestplanSupport.GetColumnString(0))
        Assert.Equal(28, TestplanSupport.GetColumnNum("AB"))
        Assert.Equal(-1, TestplanSupport.GetColumnNum("a"))
    End Sub

    <Fact>
    Public Sub ThePlanIsFoundAnywhereNearTheTopWithItsLastRowAndColumn()
        Using Host As New AddInHost(), Answers As New Dialogs(Dialogs.Press("OK"))
            ' A header and two rows starting at D10 are expected to be found as rows 10 to 12 and
            ' columns 4 to 6, so the plan need not start at A1.
            Host.Fill("D10", "#|Title|Goal", "1|a|", "2|b|")
            Assert.True(TestplanSupport.LocateTestPlan("Sheet1"))
            Assert.Equal({10L, 12L}, {AddInGlobalVariables.TPStartRow, AddInGlobalVariables.TPLastRow})
            Assert.Equal({4, 6}, {AddInGlobalVariables.TPStartColumn, AddInGlobalVariables.TPLastColumn})
            ' Overwriting the "#" header with "Notes" makes the location fail. Across the two
            ' failing calls, exactly one dialog is expected, a "TestPlan Location Error".
            Host.Sheet.Range("D10").Value = "Notes"
            Assert.False(TestplanSupport.LocateTestPlan("Sheet1", True))
            Assert.False(TestplanSupport.LocateTestPlan("NoSuchSheet", True))
            Assert.StartsWith("TestPlan Location Error", Answers.Seen.Single())
            ' On a missing sheet, NavigateSection gives Nothing and DeleteSheetSilently throws.
            ' DisplayAlerts is still True afterwards, so the failure path does not leave alerts
            ' off.
            Assert.Null(TestplanSupport.NavigateSection("NoSuchSheet", "1", 1, 4, 1))
            Assert.ThrowsAny(Of Exception)(Sub() ExcelObjectsHandlers.DeleteSheetSilently("NoSuchSheet"))
            Assert.True(Host.App.DisplayAlerts)
        End Using
    End Sub
End Class
