' Holds the state shared by the whole add-in: the host application handles, fixed names, testplan
' geometry, registry value names with the paths read from them, and bit masks. OnConnection fills
' the host handles, and GetRegistryDataToVar fills the paths and configuration. ButtonsEnableFalg
' is tested against ButtonEnableMask bits by Connect.GetTabItemEnabled, and Settings is tested
' against SettingsMask bits by UpdateSettingsVar.
Imports Microsoft.Office
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel.XlColorIndex
Imports Microsoft.Office.Core
Imports System.Drawing
Imports CyroNex.TestplanSupport

Module AddInGlobalVariables
    '---------------------------------------------------------
    'Global variables should only be read by anyone protect
    '  them using EnterCriticalSection and LeaveCriticalSection
    'Names of variable start in capital letter
    '--------------------------------------------------------

    'Excel Versions, Office & Excel handle
    Public ExcelApplication As Excel.Application
    ''' <summary>
    ''' Captured from the current thread in OnConnection before any other setup.
    ''' </summary>
    Public OriginalCultureInfo As Globalization.CultureInfo
    ''' <summary>
    ''' Set from GetExcelVersion. A value above 0 and below 12 selects the command-bar UI, and any
    ''' other value the ribbon.
    ''' </summary>
    Public ExcelVersion As Double
    ''' <summary>
    ''' Assigned in RibbonOnLoad, and Nothing until then or on a command-bar host.
    ''' </summary>
    Public ExcelRibbon As Core.IRibbonUI
    Public TestplanInCurrentSheet As Boolean

    'Excel objects names
    Public Const DalrefenCommandBarName As String = "Dalrefen Toolbar"
    ''' <summary>
    ''' RemoveDalrefenCommandBar deletes the DalrefenMenuName control from this bar.
    ''' </summary>
    Public Const WorksheetMenuBarName As String = "Worksheet Menu Bar"
    Public Const DalrefenMenuName As String = "Dalrefen&VM"

    'File names
    Public Const FunctionStackLogFileName As String = "\FunctionStackLog.txt"

    'Startup Values
    Public Const DefaultStartRow As Long = 3
    Public Const DefaultStartColumn As Long = 2
    Public Const DeletionMark As String = "d" 'For testplan XLS header
    Public Const TPTabNameNumSepChar As String = "_" 'Character that seperates the numbering of the tabs from the name
    Public Const CommentChar As String = "!"
    Public Const ErrWarnLogSeparatorChar As String = "*"
    Public Const InvalidRowOrColumn As String = "--"

    'Char constants
    Public Const Tab As Char = Chr(&H9)

    'Testplans
    Public TPStartRow As Long
    Public TPLastRow As Long
    Public TPStartColumn As Integer
    Public TPLastColumn As Integer
    Public SelectedRow As Long
    Public SelectedRows() As Long
    Public SelectedColumn As Integer
    Public SelectedColumns() As Integer

    'Testplan constants
    Public Const DefaultWeightValues As Double = 1
    Public Const DefaultGoalValues As Double = 100
    Public Const NewTPNameNumberSeparator As String = ""

    'Registry Values
    Public Const UCDBFilesFilter As String = "UCDB files (*.ucdb)|*.ucdb|All files (*.*)|*.*"
    ''' <summary>
    ''' OpenDalrefenAddInReg tries this path under the current user hive first and under the local
    ''' machine hive second.
    ''' </summary>
    Public Const DalrefenComAddInSubKeyPath As String = "SOFTWARE\DalrefenTestplanTrackingExcelAddIn\"
    Public Const ucdbDataValueName As String = "ucdbData"
    Public Const xml2ucdbKeyDir As String = "xml2ucdb" 'Name of subkey inside add-in registry fodler which contains the path names to the xml2ucdb versions
    Public Const xmlMarkUpValueName As String = "xmlMarkup"
    Public Const DalrefenQImageValueName As String = "DalrefenQImage"
    Public Const DalrefenQIconValueName As String = "DalrefenQIcon"
    Public Const HelpPathValueName As String = "HelpPath"
    Public Const SettingsValueName As String = "Settings"
    Public Const ChildXMLFilesPathValueName As String = "ChildXMLFilesPath"
    Public Const xml2ucdbIniFilePathValueName As String = "xml2ucdbIniFilePath"
    ''' <summary>
    ''' Comma-separated list. For example, "a,b" is split into xml2ucdbVersions {"a","b"}, and each
    ''' entry is a value name inside the xml2ucdbKeyDir subkey.
    ''' </summary>
    Public Const SupportedVerValueName As String = "SupportedVer"
    Public Const DefaultUCDBVerValueName As String = "DefaultUCDBVer"
    Public Const RuleSyntaxName As String = "RuleSyntax"
    Public Const AddOptionValueName As String = "AddOptions"

    Public xml2ucdbVersions() As String 'Names of version files
    ''' <summary>
    ''' GetRegistryDataToVar rebuilds it in the order of xml2ucdbVersions. It stays Nothing when the
    ''' versions list or the xml2ucdb subkey is missing.
    ''' </summary>
    Public xml2ucdbPaths() As String    'Path to these version files
    Public ucdbDataPath As String
    Public XMLMarkUpFilePath As String
    ''' <summary>
    ''' Cache folder under the public profile directory, or under SystemDrive when that is unknown,
    ''' and created if absent.
    ''' </summary>
    Public TmpPath As String
    Public DalrefenQImagePath As String
    Public DalrefenQIconPath As String
    Public HelpFilePath As String
    Public ChildXMLFilesPath As String
    Public Customizedxml2ucdbIniFilePath As String
    Public xml2ucdbAddOptions As String

    'Configuration
    Public Settings As Integer
    Public DefaultUCDBVer As Integer
    Public RuleSyntax As Integer


    'Excel user interface riboons
    Public Enum ButtonEnableMask
        NewTPButton = 1
        FromTPUCDBButton = 2
        toXMLButton = 4
        toUCDBButton = 8
        AnnotateButton = 16
        RemoveButton = 32
        CreateLinkButton = 64
        RemoveLinkButton = 128
        ValidateButton = 256
        HelpButton = 512
        SettingsButton = 1024
        InsertSectionButton = 2048
        InsertSubSectionButton = 4096
        DeleteSectionButton = 8192
        SectionUpButton = 16384
        SectionDownButton = 32768
        InsertUserColumnButton = 65536
        DeleteUserColumnButton = 131072
        AddTabButton = 262144
        AddLinkButton = 524288
        FormatTestplanButton = 1048576
    End Enum
    ''' <summary>
    ''' Tested bit by bit in GetTabItemEnabled. For example, 5 (1 Or 4) enables NewTPButton and
    ''' toXMLButton and disables the rest.
    ''' </summary>
    Public ButtonsEnableFalg As Integer

    Public ColorOneDefault As Color = Color.LightGreen
    Public ColorTwoDefault As Color = Color.LightBlue

    ''' <summary>
    ''' 31 is Excel's limit on worksheet name length.
    ''' </summary>
    Public MaximumSheetNameLen As Integer = 31
    ''' <summary>
    ''' The order matters because UpdateSettingsVar sizes CoverageTypesEnable to this array and
    ''' fills it index for index.
    ''' </summary>
    Public CoverageTypes() As String = {"Assertion", _
                                        "Branch", _
                                        "Condition", _
                                        "CoverGroup", _
                                        "CoverPoint", _
                                        "Cross", _
                                        "Directive", _
                                        "DU", _
                                        "Expression", _
                                        "FSM", _
                                        "Instance", _
                                        "Test", _
                                        "Toggle"}
    Public CoverageTypesEnable() As Boolean
    ''' <summary>
    ''' Bits 2, 4 and 8 are the groups that GetCoverageTypeMask assigns coverage types to, and the
    ''' remaining bits are independent options.
    ''' </summary>
    Public Enum SettingsMask
        InteractiveValidation = 1
        CodeCoverage = 2
        AssertionCoverage = 4
        FunctionalCoverage = 8
        AutoSizeColumn = 16
        CreateCovItem = 32
        TpTitleSpreadsheet = 64
    End Enum
End Module
