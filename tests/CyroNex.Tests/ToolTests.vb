Imports CyroNex

''' <summary>The outside tools, each through the add-in's own call.</summary>
<Collection("AddIn")>
Public Class ToolTests
    <Fact>
    Public Sub ExportToUCDBRunsXml2ucdbThroughTheBatchFileAndWritesTheLog()
        Using Host As New AddInHost()
            ' The leading apostrophe makes Excel store 1.1 as text rather than a number.
            Host.Plan("Section|Title|Link|Type", "1|Arithmetic|top/alu/cg_ops|CoverGroup", "'1.1|Add", "2|Control")
            ' Locating the plan fills the TP row and column globals that the XML export reads, so
            ' it has to come first.
            TestplanSupport.LocateTestPlan("Sheet1")
            Dim Xml = IO.Path.Combine(Host.Scratch, "plan.xml"), Ucdb = IO.Path.Combine(Host.Scratch, "plan.ucdb")
            ExportXML.ExportToXML(Xml, "Sheet1", True)
            ' The expected .ucdb text has a header line, a title line, the field names, and one
            ' row per plan row, with empty trailing fields kept as tabs.
            ExportUCDB.ExportToUCDB(Ucdb, AddInGlobalVariables.xml2ucdbPaths(0), Nothing, Xml, AddInGlobalVariables.TmpPath, "10.4", "Plan")
            Assert.Equal({"ucdb", "title" & vbTab & "Testplan", "fields" & vbTab & "Section" & vbTab & "Title" & vbTab & "Link" & vbTab & "Type",
                          "row" & vbTab & "1" & vbTab & "Arithmetic" & vbTab & "top/alu/cg_ops" & vbTab & "CoverGroup", "row" & vbTab & "1.1" & vbTab & "Add" & vbTab & vbTab, "row" & vbTab & "2" & vbTab & "Control" & vbTab & vbTab},
                         IO.File.ReadAllLines(Ucdb))
            ' With version "10.4" and the default settings, the log is expected to contain
            ' -rowcomments, and the batch file must be gone after the run.
            Dim Log = IO.Path.Combine(AddInGlobalVariables.TmpPath, "TestplanToUCDBlog.txt")
            Assert.Contains("-rowcomments", IO.File.ReadAllText(Log))
            Assert.False(IO.File.Exists(IO.Path.Combine(AddInGlobalVariables.TmpPath, "cmd.bat")))

            ' Deleting the log first means its absence afterwards shows that a missing tool path
            ' stops before any log is written, with exactly one dialog shown.
            IO.File.Delete(Log)
            Using Answers As New Dialogs(Dialogs.Press("OK"))
                ExportUCDB.ExportToUCDB(Ucdb, IO.Path.Combine(Host.Scratch, "missing"), Nothing, Xml, AddInGlobalVariables.TmpPath, "10.4", "Plan")
                Assert.Single(Answers.Seen)
            End Using
            Assert.False(IO.File.Exists(Log))

            ' Saving the workbook in Scratch\plans makes the relative link "../child.xml" resolve
            ' to Scratch\child.xml. A link of type XML is expected to be exported as a "-root 2
            ' <path>" cell.
            IO.Directory.CreateDirectory(IO.Path.Combine(Host.Scratch, "plans"))
            Host.App.ActiveWorkbook.SaveAs(IO.Path.Combine(Host.Scratch, "plans", "plan.xls"))
            Host.Fill("D6", "../child.xml|XML")
            ExportXML.ExportToXML(Xml, "Sheet1", True)
            Assert.Contains("<Cell>-root 2 " & Host.Scratch & "\child.xml</Cell>", IO.File.ReadAllText(Xml))
        End Using
    End Sub

    <Fact>
    Public Sub Xml2ucdbOptionsFollowTheVersionAndTheSettings()
        Using Host As New AddInHost()
            Host.Plan("Section|Title|Notes", "1|First|x")
            ' With the Notes header cell D3 not bold, the fields line is expected to show "-" in
            ' place of Notes.
            Host.Sheet.Cells(3, 4).Font.Bold = False
            TestplanSupport.LocateTestPlan("Sheet1")
            Dim Xml = IO.Path.Combine(Host.Scratch, "plan.xml"), Ucdb = IO.Path.Combine(Host.Scratch, "plan.ucdb")
            ExportXML.ExportToXML(Xml, "Sheet1", True)
            ' Sets the Settings mask, runs the export, and joins the first log line with the .ucdb
            ' title line, so one string shows both the option list and the title.
            Dim Options = Function(Version As String, Settings As Integer) As String
                              AddInGlobalVariables.Settings = Settings
                              ExportUCDB.ExportToUCDB(Ucdb, AddInGlobalVariables.xml2ucdbPaths(0), Nothing, Xml, AddInGlobalVariables.TmpPath, Version, "Alu")
                              Return IO.File.ReadAllLines(IO.Path.Combine(AddInGlobalVariables.TmpPath, "TestplanToUCDBlog.txt"))(0) & " " & IO.File.ReadAllLines(Ucdb)(1)
                          End Function
            ' Version "10.1a" with mask 31 gives the base options and the default title
            ' "Testplan". "10.1e" with 32 and 64 added also gets -createcovitem,
            ' -suppressnoformatwarn and -rowcomments, and takes the passed title "Alu".
            Assert.Equal("xml2ucdb: options -noautonumber -datafields -tagseparators -root -sectiontags -datatags -verbose -cfgfilename -title -ucdbfilename title" & vbTab & "Testplan", Options("10.1a", 31))
            Assert.Equal("xml2ucdb: options -noautonumber -datafields -tagseparators -root -sectiontags -datatags -verbose -createcovitem -suppressnoformatwarn -rowcomments -cfgfilename -title -ucdbfilename title" & vbTab & "Alu", Options("10.1e", 31 + 32 + 64))
            ' At "9.5", -createcovitem is expected to be left out even with mask 63, so the option
            ' depends on the version as well as the bits.
            Assert.DoesNotContain("-createcovitem", Options("9.5", 63))
            ' Reads the .ucdb from the last run inside Options.
            Assert.Equal("fields" & vbTab & "Section" & vbTab & "Title" & vbTab & "-", IO.File.ReadAllLines(Ucdb)(2))
        End Using
    End Sub
End Class
