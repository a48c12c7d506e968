' Runs during setup of an Excel COM add-in; RunInstaller(True) lets the .NET installer framework
' find and run this class. Install first removes earlier releases: it clears an XLA entry from
' each Office version's Excel startup and Add-in Manager keys, and it removes an older COM
' registration together with its folder. It then calls the base Install and registers whichever
' add-in DLL it finds in the install directory with regasm /codebase. Rollback and Uninstall call
' the base method and then unregister the same DLL with regasm /u. Every regasm run goes through
' MenuSupport.RunCommand. The install directory is joined straight to file names, so it must end
' with a path separator.
Imports System.IO
Imports Microsoft.Win32

<System.ComponentModel.RunInstaller(True)> _
<System.Runtime.InteropServices.ComVisible(False)> _
Public Class CustimizedInstaller
    Inherits System.Configuration.Install.Installer

    ''' <summary>
    ''' Key under HKEY_CURRENT_USER whose numeric subkeys, such as "16.0", are the Office versions
    ''' scanned by UninstallOldXLAVersion.
    ''' </summary>
    Private Const OfficeRegKeyPath As String = "Software\Microsoft\Office"
    Private Const BatchFileName As String = "ComAddInReg.bat"
    Private Const RegAsmOutputFileName As String = "regasmoutput"
    ''' <summary>
    ''' GetRuntimeDirectory returns the running CLR's folder with a trailing backslash, so plain
    ''' concatenation gives the regasm that matches the installer process's bitness.
    ''' </summary>
    Private Function GetRegAsmPath() As String
        Return System.Runtime.InteropServices.RuntimeEnvironment.GetRuntimeDirectory() & "regasm.exe"
    End Function
    Private Function GetRegAsmPath64() As String
        ' "...\Framework\<version>\regasm.exe" becomes "...\Framework64\<version>\regasm.exe". A path
        ' that already holds Framework64 (the 64-bit runtime) is kept, and where that regasm is
        ' missing (a 32-bit system) the runtime's own is used.
        Dim RegAsmPath As String = GetRegAsmPath()
        If Not RegAsmPath.Contains("Framework64") Then RegAsmPath = RegAsmPath.Replace("Framework", "Framework64")
        If Not File.Exists(RegAsmPath) Then Return GetRegAsmPath()
        Return RegAsmPath
    End Function

    Private Function GetInstallDir() As String

        ' Context.Parameters returns Nothing for an absent key, and ToString then throws; each
        ' caller runs this inside its own Try.
        Return Context.Parameters("InstallDir").ToString()

    End Function

    ''' <summary>
    ''' Removes the Excel AddIn embedded as XLA file.
    ''' </summary>
    Private Sub UninstallOldXLAVersion()

        ' Any exception ends the cleanup without a message, so the install carries on whatever
        ' this step finds.
        Try
            '-----------------------------------------------------------
            ' Read the registry keys for Excel regardless of the version
            '-----------------------------------------------------------
            Dim OfficeRegKey As Microsoft.Win32.RegistryKey = RegistrySupport.OpenCurrentUserReg(CustimizedInstaller.OfficeRegKeyPath, True)

            'Office is not installed
            If OfficeRegKey Is Nothing Then
                Exit Sub
            End If

            Dim RegKeyName As String
            For Each OfficeRegKeyName As String In OfficeRegKey.GetSubKeyNames()


                'RegKeyName indicates office version (e.g: v7.0, 8.0, 10.0)
                Dim version As Double
                ' Only subkey names that parse as numbers count as versions, so sibling keys with
                ' non-numeric names are skipped.
                If Double.TryParse(OfficeRegKeyName, version) Then
                    Dim ExcelOptionsRegKey As Microsoft.Win32.RegistryKey = RegistrySupport.OpenCurrentUserReg("Software\Microsoft\Office\" & OfficeRegKeyName & "\Excel\Options", True)
                    Dim ExcelAddInManagerKey As Microsoft.Win32.RegistryKey = RegistrySupport.OpenCurrentUserReg("Software\Microsoft\Office\" & OfficeRegKeyName & "\Excel\Add-in Manager", True)

                    ' Handle the Excel Options for items that will be opened on startup
                    If ExcelOptionsRegKey IsNot Nothing Then
                        ' Index 0 maps to the bare name "OPEN", and later entries are "OPEN1",
                        ' "OPEN2" and so on.
                        Dim ItemIndex As Integer = 0
                        Const KeyNameStart As String = "OPEN"
                        RegKeyName = KeyNameStart
                        Dim KeyValue As String
                        While (True)
                            ' GetKeyValue returns Nothing for a missing value. VB's <> compares
                            ' Nothing as "", so an empty value also ends the scan.
                            KeyValue = RegistrySupport.GetKeyValue(ExcelOptionsRegKey, RegKeyName)

                            ' Key exists
                            If KeyValue <> Nothing Then
                                ' String.Contains is an ordinal, case-sensitive match, so the file
                                ' name must appear with exactly this casing.
                                If KeyValue.Contains("dalrefen_tracker.xla") Then
                                    RegistrySupport.DeleteKeyValue(ExcelOptionsRegKey, RegKeyName)

                                    ' Only the first matching entry is deleted. The entries after
                                    ' it move down one name each, so the sequence keeps no gap
                                    ' at which Excel would stop reading.
                                    KeyValue = RegistrySupport.GetKeyValue(ExcelOptionsRegKey, KeyNameStart & (ItemIndex + 1).ToString())
                                    ' Example: OPEN, OPEN1 (match) and OPEN2. OPEN1 is deleted,
                                    ' OPEN2's value is copied to OPEN1, ItemIndex becomes 2, OPEN2
                                    ' is deleted, OPEN3 is missing, and the loop stops with OPEN
                                    ' and OPEN1 left.
                                    While KeyValue <> Nothing
                                        RegistrySupport.SetKeyValue(ExcelOptionsRegKey, RegKeyName, KeyValue, RegistryValueKind.String)
                                        ItemIndex = ItemIndex + 1
                                        RegKeyName = KeyNameStart & ItemIndex.ToString()
                                        RegistrySupport.DeleteKeyValue(ExcelOptionsRegKey, RegKeyName)
                                        KeyValue = RegistrySupport.GetKeyValue(ExcelOptionsRegKey, KeyNameStart & (ItemIndex + 1).ToString())
                                    End While
                                    Exit While
                                Else
                                    ItemIndex = ItemIndex + 1
                                    RegKeyName = KeyNameStart & ItemIndex.ToString()
                                End If

                            Else
                                ' The first missing or empty name ends the scan, so entries after
                                ' a gap are never examined.
                                Exit While
                            End If
                        End While

                        ExcelOptionsRegKey.Close()
                    End If

                    ' Handle the Excel Add-in Manager items
                    If Not (ExcelAddInManagerKey Is Nothing) Then
                        Dim AddInRegKeyValueName As String
                        ' In this key every value name containing the XLA file name is deleted,
                        ' not just the first one.
                        For Each AddInRegKeyValueName In ExcelAddInManagerKey.GetValueNames()
                            If AddInRegKeyValueName <> Nothing Then
                                If AddInRegKeyValueName.Contains("dalrefen_tracker.xla") Then
                                    RegistrySupport.DeleteKeyValue(ExcelAddInManagerKey, AddInRegKeyValueName)
                                End If
                            End If

                        Next
                        ExcelAddInManagerKey.Close()
                    End If
                End If
            Next
            OfficeRegKey.Close()

        Catch ex As Exception
            'ignore all exception
        End Try

    End Sub

    ''' <summary>
    ''' Removes the previous version setup.
    ''' </summary>
    Private Sub UninstallBeta1Version()

        Dim InstallDir As String = Nothing
        Dim ComDllPath As String = Nothing
        Dim AddInsReg As Microsoft.Win32.RegistryKey = Nothing
        Dim AddInReg As Microsoft.Win32.RegistryKey = Nothing

        Try
            ' An older registration lives under this version-independent Excel key. If the key is
            ' absent, there is nothing to remove.
            AddInsReg = RegistrySupport.OpenCurrentUserReg("Software\Microsoft\Office\Excel\AddIns", True)

            If AddInsReg Is Nothing Then
                Exit Sub
            End If
            AddInReg = RegistrySupport.OpenSubKey(AddInsReg, "DalrefenTestPlanExcelAddIn.Connect")

            If AddInReg Is Nothing Then
                RegistrySupport.CloseRegKey(AddInsReg)
                Exit Sub
            End If
            ' Both values are read before DeleteSubKeyTree, because they are stored in the subtree
            ' that it removes.
            ComDllPath = RegistrySupport.GetKeyValue(AddInReg, "ComDllPath")
            InstallDir = RegistrySupport.GetKeyValue(AddInReg, "InstallPath")
            RegistrySupport.CloseRegKey(AddInReg)
            RegistrySupport.DeleteSubKeyTree(AddInsReg, "DalrefenTestPlanExcelAddIn.Connect")

            ' This uses the regasm from the current runtime directory, not the Framework64 one.
            ' The stored path is quoted, as it may hold spaces.
            MenuSupport.RunCommand(GetRegAsmPath(), "/u """ & ComDllPath & """", InstallDir)

            ' DeleteDirectoryRecursive skips a Nothing, empty or missing path, so a missing
            ' InstallPath value leaves the file system untouched.
            MenuSupport.DeleteDirectoryRecursive(InstallDir)

            RegistrySupport.CloseRegKey(AddInsReg)

        Catch ex As Exception
            'ignore all exceptions
        End Try
    End Sub

    ''' <summary>
    ''' Adds nothing to the base behaviour.
    ''' </summary>
    Protected Overrides Sub OnBeforeInstall(ByVal savedState As System.Collections.IDictionary)
        MyBase.OnBeforeInstall(savedState)
    End Sub

    ''' <summary>
    ''' Register the Addin 
    ''' </summary>
    ''' <param name="stateSaver">Installer state</param>
    Public Overloads Overrides Sub Install(ByVal stateSaver As System.Collections.IDictionary)
        Dim InstallDir As String = Nothing
        Try
            ' Both cleanups run before the base install and swallow their own errors, so they
            ' cannot make the setup fail.
            UninstallOldXLAVersion()
            UninstallBeta1Version()
            ' The base Install runs first, so the add-in is registered only after the framework's
            ' own install step succeeds.
            MyBase.Install(stateSaver)

            InstallDir = GetInstallDir()

            ' CyroNex.dll is checked first. If both DLLs are present, only it is registered, and
            ' Rollback and Uninstall use the same order, so they unregister the same file.
            If File.Exists(InstallDir & "CyroNex.dll") Then
                ' The working directory is InstallDir, so the bare DLL name resolves there, and
                ' /codebase records that file's location in the registration. RunCommand's
                ' returned output is not examined.
                MenuSupport.RunCommand(GetRegAsmPath64(), "/codebase CyroNex.dll", InstallDir)
            ElseIf File.Exists(InstallDir & "DalrefenTestplanTrackingExcelAddIn2003.dll") Then
                MenuSupport.RunCommand(GetRegAsmPath64(), "/codebase DalrefenTestplanTrackingExcelAddIn2003.dll", InstallDir)
            End If
        Catch ex As Exception

            ' The error is shown, then rethrown, so the setup fails and rolls back.
            MsgBox(MsgErrorHandler.GetErrorMsg(MsgErrorHandler.ErrorMsgEnum.problems_occured_while_event_try_later, "installation", "installed", "reinstall"), MsgBoxStyle.Critical, MsgErrorHandler.GetErrorTitle(MsgErrorHandler.ErrorMsgTitleEnum.Exception_Error))
            ' A bare Throw keeps the original stack trace.
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' The base Rollback runs first, then the DLL is unregistered. Errors are shown but not
    ''' rethrown.
    ''' </summary>
    Public Overrides Sub Rollback(ByVal savedState As IDictionary)

        Try

            Dim InstallDir As String = Nothing
            MyBase.Rollback(savedState)

            InstallDir = GetInstallDir()

            If File.Exists(InstallDir & "CyroNex.dll") Then
                MenuSupport.RunCommand(GetRegAsmPath64(), "/u CyroNex.dll", InstallDir)
            ElseIf File.Exists(InstallDir & "DalrefenTestplanTrackingExcelAddIn2003.dll") Then
                MenuSupport.RunCommand(GetRegAsmPath64(), "/u DalrefenTestplanTrackingExcelAddIn2003.dll", InstallDir)
            End If

        Catch ex As Exception
            MsgBox(MsgErrorHandler.GetErrorMsg(MsgErrorHandler.ErrorMsgEnum.problems_occured_while_event_try_later, "rollback operation", "un-installed", "un-install"), MsgBoxStyle.Critical, MsgErrorHandler.GetErrorTitle(MsgErrorHandler.ErrorMsgTitleEnum.Installer_Error))

        End Try
    End Sub
    ''' <summary>
    ''' Un-registers the Addin 
    ''' </summary>
    Public Overrides Sub Uninstall(ByVal savedState As System.Collections.IDictionary)

        Try
            Dim InstallDir As String = Nothing
            ' The base Uninstall runs before regasm /u. An error in either step skips the rest and
            ' only shows a message.
            MyBase.Uninstall(savedState)

            InstallDir = GetInstallDir()

            If File.Exists(InstallDir & "CyroNex.dll") Then
                MenuSupport.RunCommand(GetRegAsmPath64(), "/u CyroNex.dll", InstallDir)
            ElseIf File.Exists(InstallDir & "DalrefenTestplanTrackingExcelAddIn2003.dll") Then
                MenuSupport.RunCommand(GetRegAsmPath64(), "/u DalrefenTestplanTrackingExcelAddIn2003.dll", InstallDir)
            End If
        Catch ex As Exception
            MsgBox(MsgErrorHandler.GetErrorMsg(MsgErrorHandler.ErrorMsgEnum.problems_occured_while_event_try_later, "un-installation", "un-installed", "un-install"), MsgBoxStyle.Critical, MsgErrorHandler.GetErrorTitle(MsgErrorHandler.ErrorMsgTitleEnum.Installer_Error))
        End Try

    End Sub
    ''' <summary>
    ''' Commit adds only an error message around the base call and does not rethrow.
    ''' </summary>
    Public Overrides Sub Commit(ByVal savedState As System.Collections.IDictionary)
        Try
            MyBase.Commit(savedState)

        Catch ex As Exception
            MsgBox(MsgErrorHandler.GetErrorMsg(MsgErrorHandler.ErrorMsgEnum.problems_occured_while_event_try_later, "installation", "installed", "reinstall"), MsgBoxStyle.Critical, MsgErrorHandler.GetErrorTitle(MsgErrorHandler.ErrorMsgTitleEnum.Installer_Error))
        End Try
    End Sub

    ''' <summary>
    ''' The installer framework creates this class through its public parameterless constructor.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

End Class
