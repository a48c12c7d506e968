Imports CyroNex

''' <summary>The outside tools, each through the add-in's own call.</summary>
<Collection("AddIn")>
Public Class ToolTests
    Private Shared ReadOnly RS As Char = ChrW(30)

    Private Shared Function Lines(ByVal FilePath As String) As String()
        Return IO.File.ReadAllLines(FilePath).Select(Function(l) l.Replace(RS, "|"c)).ToArray()
    End Function

    <Fact>
    Public Sub ExportToUCDBRunsXml2ucdbThroughTheBatchFileAndWritesTheLog()
        Using Host As New AddInHost()
            Host.Plan("Section|Title|Link|Type", "1|Arithmetic|top/alu/cg_ops|CoverGroup", "'1.1|Add", "2|Control")
            TestplanSupport.LocateTestPlan("Sheet1")
            Dim Xml = IO.Path.Combine(Host.Scratch, "plan.xml"), Ucdb = IO.Path.Combine(Host.Scratch, "plan.ucdb")
            ExportXML.ExportToXML(Xml, "Sheet1", True)
            ExportUCDB.ExportToUCDB(Ucdb, AddInGlobalVariables.xml2ucdbPaths(0), Nothing, Xml, AddInGlobalVariables.TmpPath, "10.4", "Plan")
            Assert.Equal({"ucdb", "title" & vbTab & "Testplan", "fields" & vbTab & "Section" & vbTab & "Title" & vbTab & "Link" & vbTab & "Type",
                          "row" & vbTab & "1" & vbTab & "Arithmetic" & vbTab & "top/alu/cg_ops" & vbTab & "CoverGroup", "row" & vbTab & "1.1" & vbTab & "Add" & vbTab & vbTab, "row" & vbTab & "2" & vbTab & "Control" & vbTab & vbTab},
                         IO.File.ReadAllLines(Ucdb))
            Assert.Contains("-rowcomments", IO.File.ReadAllText(IO.Path.Combine(AddInGlobalVariables.TmpPath, "TestplanToUCDBlog.txt")))
            Assert.False(IO.File.Exists(IO.Path.Combine(AddInGlobalVariables.TmpPath, "cmd.bat")))
        End Using
    End Sub

    <Fact>
    Public Sub Xml2ucdbOptionsFollowTheVersionAndTheSettings()
        Using Host As New AddInHost()
            Host.Plan("Section|Title|Notes", "1|First|x")
            Host.Sheet.Cells(3, 4).Font.Bold = False
            TestplanSupport.LocateTestPlan("Sheet1")
            Dim Xml = IO.Path.Combine(Host.Scratch, "plan.xml"), Ucdb = IO.Path.Combine(Host.Scratch, "plan.ucdb")
            ExportXML.ExportToXML(Xml, "Sheet1", True)
            Dim Options = Function(Version As String, Settings As Integer) As String
                              AddInGlobalVariables.Settings = Settings
                              ExportUCDB.ExportToUCDB(Ucdb, AddInGlobalVariables.xml2ucdbPaths(0), Nothing, Xml, AddInGlobalVariables.TmpPath, Version, "Alu")
                              Return IO.File.ReadAllLines(IO.Path.Combine(AddInGlobalVariables.TmpPath, "TestplanToUCDBlog.txt"))(0) & " " & IO.File.ReadAllLines(Ucdb)(1)
                          End Function
            Assert.Equal("xml2ucdb: options -noautonumber -datafields -tagseparators -root -sectiontags -datatags -verbose -cfgfilename -title -ucdbfilename title" & vbTab & "Testplan", Options("10.1a", 31))
            Assert.Equal("xml2ucdb: options -noautonumber -datafields -tagseparators -root -sectiontags -datatags -verbose -createcovitem -suppressnoformatwarn -rowcomments -cfgfilename -title -ucdbfilename title" & vbTab & "Alu", Options("10.1e", 31 + 32 + 64))
            Assert.DoesNotContain("-createcovitem", Options("9.5", 63))
            Assert.Equal("fields" & vbTab & "Section" & vbTab & "Title" & vbTab & "-", IO.File.ReadAllLines(Ucdb)(2))
        End Using
    End Sub

    <Fact>
    Public Sub UcdbDataExtractsTheTestplanAndRefusesAUcdbWithout()
        Using Host As New AddInHost()
            Dim Output = IO.Path.Combine(Host.Scratch, "tp.txt")
            Assert.Contains("Testplan extraction completed successfully.", MenuSupport.CallUCDBData(AddInGlobalVariables.ucdbDataPath, AddInHost.Sample("sample.ucdb"), Output, "-testplan"))
            Assert.Equal({"Section|Title|Description|Link|Type|Weight|Goal", "1|Arithmetic||top/alu/cg_ops|CoverGroup|1|100"}, Lines(Output).Take(2))
            Assert.Equal("1.1|Add and subtract||top/alu/cg_ops/cp_add}top/alu/cg_ops/cp_sub|CoverPoint|1|100", Lines(Output)(2))

            Dim Empty = IO.Path.Combine(Host.Scratch, "empty.ucdb")
            IO.File.WriteAllText(Empty, "ucdb" & vbLf)
            Assert.Contains("no test plan", MenuSupport.CallUCDBData(AddInGlobalVariables.ucdbDataPath, Empty, Output, "-testplan"))
            Assert.Contains("can not read", MenuSupport.CallUCDBData(AddInGlobalVariables.ucdbDataPath, Output, Output, "-testplan"))
        End Using
    End Sub

    <Fact>
    Public Sub UcdbDataCountsEachSectionsObjectsWithItsSubsections()
        Using Host As New AddInHost()
            Dim Output = IO.Path.Combine(Host.Scratch, "cov.txt")
            Assert.Contains("Coverage extraction completed successfully.", MenuSupport.CallUCDBData(AddInGlobalVariables.ucdbDataPath, AddInHost.Sample("sample.ucdb"), Output, "-coverage"))
            Assert.Equal({"Testplan|Alu plan|70|5", "1|Arithmetic|81.25|4", "1.1|Add and subtract|75|2", "1.2|Carry|100|1", "2|Control|25|1"}, Lines(Output))
        End Using
    End Sub

    <Fact>
    Public Sub UcdbDataWritesALinkFilePerCoverageType()
        Using Host As New AddInHost()
            Dim Folder = IO.Path.Combine(Host.Scratch, "links")
            Assert.Contains("Links extraction completed", MenuSupport.CallUCDBData(AddInGlobalVariables.ucdbDataPath, AddInHost.Sample("sample.ucdb"), Folder & "\\", "-links"))
            Assert.Equal(AddInGlobalVariables.CoverageTypes.Concat({"AllTestAttr", "Test_t_add", "Test_t_rand"}).OrderBy(Function(n) n, StringComparer.Ordinal), IO.Directory.GetFiles(Folder).Select(AddressOf IO.Path.GetFileName).OrderBy(Function(n) n, StringComparer.Ordinal))
            Assert.Equal({"top/alu/cg_ops/cp_add|cp_add", "top/alu/cg_ops/cp_sub|cp_sub"}, Lines(IO.Path.Combine(Folder, "CoverPoint")))
            Assert.Equal({"t_add", "t_rand"}, Lines(IO.Path.Combine(Folder, "Test")))
            Assert.Equal({"seed", "status"}, Lines(IO.Path.Combine(Folder, "AllTestAttr")))
        End Using
    End Sub
End Class
