Imports System.Configuration.Install
Imports Microsoft.Win32
Imports DalrefenAddInInstaller

''' <summary>The setup's custom action, called as the setup calls it.</summary>
<Collection("AddIn")>
Public Class InstallerTests
    ''' <summary>
    ''' Registry subtree under HKCU that the tests below clear and fill. The xUnit Collection
    ''' attribute keeps these tests from running in parallel with the other "AddIn" classes, which
    ''' share the same registry and global state.
    ''' </summary>
    Private Const Office As String = "Software\Microsoft\Office"

    ''' <summary>
    ''' Builds a new installer with its own InstallContext on each call, so Install, Commit,
    ''' Rollback and Uninstall each run on a separate instance. Only the State hashtable a test
    ''' passes along carries data between them. Passing Nothing leaves the "InstallDir" parameter
    ''' unset, which drives the missing-directory path.
    ''' </summary>
    Private Shared Function Action(ByVal InstallDir As String) As CustimizedInstaller
        Dim Installer As New CustimizedInstaller()
        Installer.Context = New InstallContext()
        If InstallDir IsNot Nothing Then Installer.Context.Parameters("InstallDir") = InstallDir
        Return Installer
    End Function

    ''' <summary>
    ''' Returns the key's value names sorted, so the array assertions do not depend on registry
    ''' enumeration order. Returns Nothing when the key does not exist, which lets a test tell a
    ''' deleted key from an emptied one.
    ''' </summary>
    Private Shared Function Values(ByVal KeyPath As String) As String()
        Using Key = Registry.CurrentUser.OpenSubKey(KeyPath)
            Return If(Key Is Nothing, Nothing, Key.GetValueNames().OrderBy(Function(n) n).ToArray())
        End Using
    End Function

    <Fact>
    Public Sub InstallRemovesTheOldAddInEntriesAndTheBeta1Registration()
        ' Starts from an empty Office subtree so that values left by an earlier test cannot be
        ' counted.
        AddInHost.DeleteKey(Office)
        ' A fresh, uniquely named temp folder recorded as the old registration's InstallPath. The
        ' test expects Install to delete it.
        Dim OldDir = IO.Path.Combine(IO.Path.GetTempPath(), "beta1-" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(OldDir)
        ' Expected afterwards: OPEN, which names another add-in, is kept; OPEN2 is gone; and OPEN1
        ' holds the bare file name without the path or quotes.
        Using Options = Registry.CurrentUser.CreateSubKey(Office & "\12.0\Excel\Options")
            Options.SetValue("OPEN", "/R other.xla")
            Options.SetValue("OPEN1", """C:\Dalrefen\dalrefen_tracker.xla""")
            Options.SetValue("OPEN2", "dalrefen_tracker.xla")
        End Using
        ' Only the value named after the tracker file should be removed from the Add-in Manager
        ' key; "C:\other.xla" must survive.
        Using Manager = Registry.CurrentUser.CreateSubKey(Office & "\11.0\Excel\Add-in Manager")
            Manager.SetValue("C:\Dalrefen\dalrefen_tracker.xla", "")
            Manager.SetValue("C:\other.xla", "")
        End Using
        ' "Common" is not a version number, so its OPEN entry is expected to stay even though it
        ' names the tracker file.
        Using NotAVersion = Registry.CurrentUser.CreateSubKey(Office & "\Common\Excel\Options")
            NotAVersion.SetValue("OPEN", "dalrefen_tracker.xla")
        End Using
        ' The registration the test name calls beta1. Both this key and the folder in its
        ' InstallPath are expected to be removed.
        Using Beta1 = Registry.CurrentUser.CreateSubKey(Office & "\Excel\AddIns\DalrefenTestPlanExcelAddIn.Connect")
            Beta1.SetValue("ComDllPath", "Old.dll")
            Beta1.SetValue("InstallPath", OldDir)
        End Using

        Using Answers As New Dialogs()
            Dim State As New Hashtable()
            Action(IO.Path.GetTempPath()).Install(State)
            ' The install is expected to show no dialog at all.
            Assert.Empty(Answers.Seen)
        End Using
        Assert.Equal({"OPEN", "OPEN1"}, Values(Office & "\12.0\Excel\Options"))
        Assert.Equal("dalrefen_tracker.xla", Registry.CurrentUser.OpenSubKey(Office & "\12.0\Excel\Options").GetValue("OPEN1"))
        Assert.Equal({"C:\other.xla"}, Values(Office & "\11.0\Excel\Add-in Manager"))
        Assert.Equal({"OPEN"}, Values(Office & "\Common\Excel\Options"))
        Assert.Null(Values(Office & "\Excel\AddIns\DalrefenTestPlanExcelAddIn.Connect"))
        Assert.False(IO.Directory.Exists(OldDir))
        ' Clears the subtree again so later tests in the collection start from nothing.
        AddInHost.DeleteKey(Office)
    End Sub

    <Fact>
    Public Sub InstallWithoutOfficeKeysGoesOnQuietly()
        AddInHost.DeleteKey(Office)
        Using Answers As New Dialogs()
            Dim State As New Hashtable()
            Action(IO.Path.GetTempPath()).Install(State)
            ' Commit receives the same State hashtable that Install filled, as the installer
            ' framework passes it between phases.
            Action(IO.Path.GetTempPath()).Commit(State)
            Assert.Empty(Answers.Seen)
        End Using
    End Sub

    <Fact>
    Public Sub UninstallRollbackAndCommitRunWithTheInstallDir()
        Using Answers As New Dialogs()
            Dim State As New Hashtable()
            Action(IO.Path.GetTempPath()).Install(State)
            Action(IO.Path.GetTempPath()).Rollback(State)
            ' Uninstall gets Nothing for its saved state and must still finish without a dialog.
            Action(IO.Path.GetTempPath()).Uninstall(Nothing)
            Assert.Empty(Answers.Seen)
        End Using
    End Sub

    <Fact>
    Public Sub AMissingInstallDirIsReportedAndFailsOnlyTheInstall()
        ' Two OK answers are queued: one for the failing Install and one for the Uninstall. The
        ' Uninstall also lacks InstallDir but is expected not to throw, and the count of 2 checks
        ' that both reported it.
        Using Answers As New Dialogs(Dialogs.Press("OK"), Dialogs.Press("OK"))
            Assert.ThrowsAny(Of Exception)(Sub() Action(Nothing).Install(New Hashtable()))
            Action(Nothing).Uninstall(Nothing)
            Assert.Equal(2, Answers.Seen.Count)
        End Using
    End Sub
End Class
