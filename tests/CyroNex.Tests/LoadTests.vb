Imports Microsoft.Office.Core
Imports CyroNex

''' <summary>Loading the add-in as Excel does, and its ribbon and command-bar interfaces.</summary>
<Collection("AddIn")>
Public Class LoadTests
    <Fact>
    Public Sub LoadingReadsTheRegistryAndGivesTheRibbonMarkup()
        Using Host As New AddInHost()
            ' With the default host, loading is expected to fill AddInGlobalVariables from the
            ' registry: the tool path, the xml2ucdb versions and their matching paths, the
            ' Settings mask and an existing temp folder.
            Assert.EndsWith("ucdbData.exe", AddInGlobalVariables.ucdbDataPath)
            Assert.Equal({"10.2b", "10.4"}, AddInGlobalVariables.xml2ucdbVersions)
            ' Paths are indexed in step with the versions, so index 1 belongs to "10.4".
            Assert.EndsWith("net48", AddInGlobalVariables.xml2ucdbPaths(1))
            ' 31 is the Settings mask the settings test also starts from; clearing the
            ' code-coverage box there turns it into 29.
            Assert.Equal(31, AddInGlobalVariables.Settings)
            Assert.True(IO.Directory.Exists(AddInGlobalVariables.TmpPath))
            Dim Markup = Host.AddIn.GetCustomUI("Microsoft.Excel.Workbook")
            Assert.Contains("onLoad=""RibbonOnLoad""", Markup)
            Assert.Contains("id=""FormatTestplanButton""", Markup)
            Assert.NotNull(Host.AddIn.GetTabItemImage(New ExcelHost.HostControl("DalrefenVMMenu")))
        End Using
    End Sub

    <Fact>
    Public Sub AMissingRegistryKeyIsReportedAndDefaultsAreUsed()
        ' With WriteRegistry:=False the load is expected to show exactly one "Registry Error: "
        ' box, still fall back to Settings 31, and return no ribbon markup.
        Using Answers As New Dialogs(Dialogs.Press("OK")), Host As New AddInHost(WriteRegistry:=False)
            Assert.Contains("Registry Error: ", Answers.Seen.Single())
            Assert.Equal(31, AddInGlobalVariables.Settings)
            Assert.Null(Host.AddIn.GetCustomUI("Microsoft.Excel.Workbook"))
        End Using
    End Sub

    <Fact>
    Public Sub RibbonButtonsFollowTheWorkbookSheetAndSelection()
        Using Host As New AddInHost()
            ' With no workbook open, only the four commands that need no workbook stay enabled;
            ' formatting and validation are off.
            Host.App.ActiveWorkbook.Close()
            Assert.True(Host.Enabled("NewTPButton") And Host.Enabled("HelpButton") And Host.Enabled("SettingsButton") And Host.Enabled("FromTPUCDBButton"))
            Assert.False(Host.Enabled("FormatTestplanButton") Or Host.Enabled("ValidateButton"))

            ' A blank workbook enables formatting, but not the commands that need a plan on the
            ' sheet.
            Host.App.Workbooks.Add()
            Assert.True(Host.Enabled("FormatTestplanButton"))
            Assert.False(Host.Enabled("ValidateButton") Or Host.Enabled("InsertSectionButton"))

            ' The counter is read before and after, to show that adding a plan and moving the
            ' selection made the add-in invalidate the ribbon.
            Dim Before = Host.Ribbon.Invalidated
            Host.Plan("Section|Title", "1|First", "2|Second")
            Host.SelectRange("B5")
            Assert.True(Host.Ribbon.Invalidated > Before)
            Assert.True(Host.Enabled("ValidateButton") And Host.Enabled("InsertSectionButton") And Host.Enabled("SectionUpButton"))
            Assert.False(Host.Enabled("DeleteUserColumnButton"))
            ' Selecting whole columns D:E turns Insert Section off, although the single-cell
            ' selection at B5 had it on.
            Host.SelectRange("D:E")
            Assert.False(Host.Enabled("InsertSectionButton"))
        End Using
    End Sub

    <Fact>
    Public Sub OpeningAWorkbookMovesAnOldLinkRecordToItsColumns()
        Using Host As New AddInHost()
            Dim Saved = IO.Path.Combine(Host.Scratch, "old.book")
            Host.App.Sheets.Add()
            Host.App.ActiveSheet.Name = "_LINK_DETAILS"
            ' Fills the _LINK_DETAILS record from A1: sheet name, ucdb path, cache folder and
            ' date.
            Host.Fill("A1", "Sheet1|C:\old.ucdb|C:\cache|1/1/2010")
            Host.App.ActiveWorkbook.SaveAs(Saved)
            Host.App.ActiveWorkbook.Close()
            Host.App.Workbooks.Open(Saved)
            ' After reopening, columns 1 to 3 are empty and the sheet name starts in column 4, so
            ' the open handler is expected to have shifted the record right by three. Only the
            ' first five cells are compared.
            Assert.Equal("|||Sheet1|C:\old.ucdb", String.Join("|", Enumerable.Range(1, 5).Select(Function(c) Host.Cell(1, c, "_LINK_DETAILS"))))
            Assert.True(Host.Enabled("FormatTestplanButton"))
        End Using
    End Sub

    <Fact>
    Public Sub CommandBarsAtVersion11FollowTheFlagsRunCommandsAndGoOnDisconnection()
        ' At version "11.0" the add-in is expected to build a toolbar with 10 controls and a menu
        ' popup with 7, instead of a ribbon.
        Using Host As New AddInHost(Version:="11.0")
            Dim Toolbar = Host.App.CommandBars("Dalrefen Toolbar")
            Dim Menu = CType(Host.App.CommandBars("Worksheet Menu Bar").Controls("Dalrefen&VM"), CommandBarPopup)
            Assert.Equal(10, Toolbar.Controls.Count)
            Assert.Equal(7, Menu.Controls.Count)
            ' The control is found by its tooltip text. It stays disabled until a plan exists and
            ' the selection is inside it.
            Dim Insert = Toolbar.Controls.Cast(Of CommandBarControl)().First(Function(c) c.TooltipText = "Insert Section")
            Assert.False(Insert.Enabled)

            Host.Plan("Section|Title", "1|First", "2|Second")
            Host.SelectRange("B4")
            Assert.True(Insert.Enabled)
            ' Running it with B4 selected is expected to leave column 2 reading 1,2,3, one more
            ' section than the plan's two.
            Insert.Execute()
            Assert.Equal("1,2,3", Host.Column(2))

            ' Disconnecting is expected to delete the toolbar and remove the popup, leaving the
            ' menu bar with no controls.
            Host.Disconnect()
            Assert.Null(Host.App.CommandBars("Dalrefen Toolbar"))
            Assert.Empty(Host.App.CommandBars("Worksheet Menu Bar").Controls.Cast(Of Object)())
        End Using
    End Sub
End Class
