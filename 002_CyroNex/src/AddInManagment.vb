' Builds the legacy command-bar UI and loads the add-in's configuration from the registry into the
' shared globals. GetRegistryDataToVar chooses a cache folder and opens the add-in key, falling
' back from the current user hive to the local machine hive. It then reads paths and settings, or
' uses defaults when no key opens, and builds the xml2ucdb path list. It closes the keys and
' finally calls UpdateSettingsVar to turn Settings into one enable flag per coverage type.
' AddDalrefenCommandBar does nothing when the toolbar already exists, and RemoveDalrefenCommandBar
' deletes both the toolbar and its menu.
Imports Microsoft.Office
Imports Microsoft.Office.Interop
Imports Microsoft.Win32


Module AddInManagment
    ''' <summary>
    ''' Linear search by name. AddDalrefenCommandBar relies on it so that a reconnect does not add a
    ''' second toolbar.
    ''' </summary>
    Private Function DoesCommandBarExist(ByVal CommandBarName As String) As Boolean
        Dim CommandBarCollection As Core.CommandBars
        Dim CommandBar As Core.CommandBar

        DoesCommandBarExist = False
        CommandBarCollection = ExcelApplication.CommandBars
        For Each CommandBar In CommandBarCollection
            If CommandBar.Name = CommandBarName Then
                DoesCommandBarExist = True
                Exit Function
            End If
        Next
    End Function

    ''' <summary>
    ''' Maps a coverage type to one of three SettingsMask group bits, and an unknown name yields 0.
    ''' Tracing "FSM": it maps to CodeCoverage (2), and 31 And 2 = 2, which is True.
    ''' </summary>
    Private Function GetCoverageTypeMask(ByVal CoverageType As String) As SettingsMask
        Select Case CoverageType
            Case "Assertion"
                GetCoverageTypeMask = SettingsMask.AssertionCoverage
            Case "Branch", _
                 "Condition", _
                 "Expression", _
                 "FSM", _
                 "Toggle"
                GetCoverageTypeMask = SettingsMask.CodeCoverage
            Case "CoverGroup", _
                 "CoverPoint", _
                 "Cross", _
                 "Directive", _
                 "DU", _
                 "Instance", _
                 "Test"
                GetCoverageTypeMask = SettingsMask.FunctionalCoverage
            Case Else
                GetCoverageTypeMask = 0
        End Select
    End Function

    Private Sub AddKeyShortCuts()
    End Sub

    ''' <summary>
    ''' Temporary is left at its default, so the bar can survive from an earlier session. In that
    ''' case the existence check skips the whole setup, including the menu and the editor buttons.
    ''' </summary>
    Public Sub AddDalrefenCommandBar()
        Dim NewCommandBar As Core.CommandBar
        Dim CommandBars As Core.CommandBars

        If DoesCommandBarExist(DalrefenCommandBarName) = True Then
            Exit Sub
        End If

        CommandBars = ExcelApplication.CommandBars
        NewCommandBar = CommandBars.Add(DalrefenCommandBarName, Core.MsoBarPosition.msoBarTop, False)
        NewCommandBar.Enabled = True
        NewCommandBar.Visible = True
        AddKeyShortCuts()
        AddDalrefenMenu()
        AddDalrefenEditorButtons()
    End Sub

    Public Sub RemoveDalrefenCommandBar()
        ' Both deletions look up by name, and an exception raised here is caught in
        ' OnDisconnection.
        ExcelApplication.CommandBars(DalrefenCommandBarName).Delete()
        ExcelApplication.CommandBars(WorksheetMenuBarName).Controls(DalrefenMenuName).Delete()
    End Sub

    ''' <summary>
    ''' Returns Nothing when neither hive yields the key, which GetRegistryDataToVar checks for.
    ''' </summary>
    Public Function OpenDalrefenAddInReg(ByVal Writeable As Boolean) As Microsoft.Win32.RegistryKey
        OpenDalrefenAddInReg = RegistrySupport.OpenCurrentUserReg(DalrefenComAddInSubKeyPath, Writeable)
        If OpenDalrefenAddInReg Is Nothing Then OpenDalrefenAddInReg = RegistrySupport.OpenLocalMachineRegKey(DalrefenComAddInSubKeyPath, Writeable)
    End Function

    Public Sub GetRegistryDataToVar()
        Dim BasicKey As Microsoft.Win32.RegistryKey
        Dim DalrefenKey As Microsoft.Win32.RegistryKey
        Dim xml2ucdbKey As Microsoft.Win32.RegistryKey
        Dim PublicDir As String

        ' The ProfileList "Public" value gives the public profile folder used for the cache.
        BasicKey = RegistrySupport.OpenLocalMachineRegKey("SOFTWARE\Microsoft\Windows NT\CurrentVersion\ProfileList", False)
        PublicDir = RegistrySupport.GetKeyValue(BasicKey, "Public")
        If String.IsNullOrEmpty(PublicDir) Then
            TmpPath = GeneralSupportFunctions.GetEnvVariable("SystemDrive") + "\DalrefenExcelAddInCache"
        Else
            TmpPath = PublicDir + "\DalrefenExcelAddInCache"
        End If
        If System.IO.Directory.Exists(TmpPath) = False Then System.IO.Directory.CreateDirectory(TmpPath)
        DalrefenKey = OpenDalrefenAddInReg(False)
        ' Defaults apply: Settings becomes 31, which leaves CreateCovItem and TpTitleSpreadsheet
        ' off, and the version list is Nothing, so no xml2ucdb paths are built.
        If DalrefenKey Is Nothing Then
            MsgBox("Could not open DalrefenExcelAddIn Registry key.", MsgBoxStyle.Critical, "Registry Error")
            xml2ucdbKey = Nothing
            ucdbDataPath = Nothing
            XMLMarkUpFilePath = Nothing
            ChildXMLFilesPath = Nothing
            Customizedxml2ucdbIniFilePath = Nothing
            DalrefenQImagePath = Nothing
            DalrefenQIconPath = Nothing
            HelpFilePath = Nothing
            Settings = SettingsMask.InteractiveValidation Or SettingsMask.CodeCoverage Or SettingsMask.AssertionCoverage Or SettingsMask.FunctionalCoverage Or SettingsMask.AutoSizeColumn
            DefaultUCDBVer = 11
            xml2ucdbVersions = Nothing
            RuleSyntax = 1
            xml2ucdbAddOptions = Nothing
        Else
            xml2ucdbKey = RegistrySupport.OpenSubKey(DalrefenKey, xml2ucdbKeyDir, False)
            ucdbDataPath = RegistrySupport.GetKeyValue(DalrefenKey, ucdbDataValueName)
            XMLMarkUpFilePath = RegistrySupport.GetKeyValue(DalrefenKey, xmlMarkUpValueName)
            ChildXMLFilesPath = RegistrySupport.GetKeyValue(DalrefenKey, ChildXMLFilesPathValueName)
            Customizedxml2ucdbIniFilePath = RegistrySupport.GetKeyValue(DalrefenKey, xml2ucdbIniFilePathValueName)
            DalrefenQImagePath = RegistrySupport.GetKeyValue(DalrefenKey, DalrefenQImageValueName)
            DalrefenQIconPath = RegistrySupport.GetKeyValue(DalrefenKey, DalrefenQIconValueName)
            HelpFilePath = RegistrySupport.GetKeyValue(DalrefenKey, HelpPathValueName)
            Settings = RegistrySupport.GetIntKeyValue(DalrefenKey, SettingsValueName)
            DefaultUCDBVer = RegistrySupport.GetIntKeyValue(DalrefenKey, DefaultUCDBVerValueName)
            xml2ucdbVersions = GetValuesSepFromString(RegistrySupport.GetKeyValue(DalrefenKey, SupportedVerValueName), ","c)
            RuleSyntax = RegistrySupport.GetIntKeyValue(DalrefenKey, RuleSyntaxName)
            xml2ucdbAddOptions = RegistrySupport.GetKeyValue(DalrefenKey, AddOptionValueName)
        End If

        'Create pathes to xml2ucdb versions
        xml2ucdbPaths = Nothing
        If Not (xml2ucdbVersions Is Nothing) Then
            Dim VerIndex As Integer
            For VerIndex = 0 To UBound(xml2ucdbVersions)
                ' Each version name is read as a value name in the xml2ucdb subkey, and nothing is
                ' added when that subkey did not open.
                If Not (xml2ucdbKey Is Nothing) Then
                    AddToStrDynamicArray(RegistrySupport.GetKeyValue(xml2ucdbKey, xml2ucdbVersions(VerIndex)), xml2ucdbPaths)
                End If
            Next
        End If
        RegistrySupport.CloseRegKey(xml2ucdbKey)
        RegistrySupport.CloseRegKey(DalrefenKey)
        RegistrySupport.CloseRegKey(BasicKey)
        ' Must run after Settings is assigned, since it derives CoverageTypesEnable from it.
        UpdateSettingsVar()
    End Sub

    Public Sub UpdateSettingsVar()
        Dim CovTypeIndex As Integer
        ' ReDim with UBound 12 gives 13 slots, one for each CoverageTypes entry.
        ReDim CoverageTypesEnable(UBound(CoverageTypes))
        For CovTypeIndex = 0 To UBound(CoverageTypesEnable)
            ' A type is enabled when its group bit is set in Settings. With Settings = 8, only the
            ' FunctionalCoverage types such as "Cross" come out True.
            CoverageTypesEnable(CovTypeIndex) = (CBool(Settings And GetCoverageTypeMask(CoverageTypes(CovTypeIndex))))
        Next
    End Sub
End Module
