' Stand-in for the add-in's Windows Installer package. It writes the add-in's registry values
' (pointing at the files in this checkout and at the outside-tool stand-ins) and runs the
' custom action with its InstallDir parameter, as the setup would:
'   install DIR    values written, then Install and Commit
'   uninstall DIR  Uninstall, then the values removed
'   rollback DIR   Install, then Rollback, as after a setup that failed
Imports System.Configuration.Install
Imports System.IO
Imports Microsoft.Win32

Public Module Setup
    Public Const AddInKeyPath As String = "SOFTWARE\DalrefenTestplanTrackingExcelAddIn"

    Public Function Main(ByVal Args As String()) As Integer
        If Args.Length < 2 OrElse Not {"install", "uninstall", "rollback"}.Contains(Args(0)) Then
            Console.WriteLine("usage: Setup install|uninstall|rollback DIR")
            Return 2
        End If
        Dim InstallDir = Path.GetFullPath(Args(1))
        If Not InstallDir.EndsWith(Path.DirectorySeparatorChar) Then InstallDir &= Path.DirectorySeparatorChar
        Dim Action As New DalrefenAddInInstaller.CustimizedInstaller()
        Action.Context = New InstallContext()
        Action.Context.Parameters("InstallDir") = InstallDir
        Dim State As New Hashtable()
        Select Case Args(0)
            Case "install"
                WriteValues(FindCheckout())
                Action.Install(State)
                Action.Commit(State)
            Case "uninstall"
                Action.Uninstall(Nothing)
                Registry.CurrentUser.DeleteSubKeyTree(AddInKeyPath, False)
            Case "rollback"
                Action.Install(State)
                Action.Rollback(State)
        End Select
        Console.WriteLine(Args(0) & " done: " & InstallDir)
        Return 0
    End Function

    Private Function FindCheckout() As String
        Dim Dir = AppDomain.CurrentDomain.BaseDirectory
        While Not Directory.Exists(Path.Combine(Dir, "002_CyroNex"))
            Dir = Path.GetDirectoryName(Dir.TrimEnd(Path.DirectorySeparatorChar))
        End While
        Return Dir
    End Function

    ''' <summary>Every value the add-in reads when it loads.</summary>
    Public Sub WriteValues(ByVal Checkout As String)
        Dim Resources = Path.Combine(Checkout, "002_CyroNex", "resources")
        Dim Tools = Path.Combine(Checkout, "stubs")
        Using Key = Registry.CurrentUser.CreateSubKey(AddInKeyPath)
            Key.SetValue("xmlMarkup", Path.Combine(Resources, "CustomUI.xml"))
            Key.SetValue("HelpPath", Path.Combine(Resources, "Help.html"))
            Key.SetValue("DalrefenQImage", Path.Combine(Resources, "DalrefenQ.png"))
            Key.SetValue("DalrefenQIcon", Path.Combine(Resources, "DalrefenQ.ico"))
            Key.SetValue("ucdbData", Path.Combine(Tools, "ucdbData", "bin", "Debug", "net48", "ucdbData.exe"))
            Key.SetValue("SupportedVer", "10.2b,10.4")
            Key.SetValue("DefaultUCDBVer", 2, RegistryValueKind.DWord)
            Key.SetValue("Settings", 31, RegistryValueKind.DWord)
            Key.SetValue("RuleSyntax", 1, RegistryValueKind.DWord)
            Key.SetValue("ChildXMLFilesPath", "")
            Key.SetValue("xml2ucdbIniFilePath", "")
            Key.SetValue("AddOptions", "")
            Using Versions = Key.CreateSubKey("xml2ucdb")
                For Each Version In {"10.2b", "10.4"}
                    Versions.SetValue(Version, Path.Combine(Tools, "xml2ucdb", "bin", "Debug", "net48"))
                Next
            End Using
        End Using
    End Sub
End Module
