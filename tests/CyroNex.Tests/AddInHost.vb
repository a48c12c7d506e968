Imports Microsoft.Office.Core
Imports Microsoft.Win32
Imports Excel = Microsoft.Office.Interop.Excel

''' <summary>Counts Invalidate calls as Excel's ribbon would re-ask its callbacks.</summary>
Public Class RibbonUI
    Implements IRibbonUI
    Public Invalidated As Integer

    Public Sub Invalidate() Implements IRibbonUI.Invalidate
        Invalidated += 1
    End Sub
End Class

''' <summary>
''' Joins the add-in to the Excel stand-in as Excel does, with the add-in's registry values
''' written as the setup writes them, and a scratch SystemDrive for the cache folder.
''' </summary>
Public Class AddInHost
    Implements IDisposable
    Public Const RegPath As String = "SOFTWARE\DalrefenTestplanTrackingExcelAddIn"
    Public ReadOnly App As New Excel.Application()
    Public ReadOnly AddIn As New CyroNex.Connect()
    Public ReadOnly Scratch As String
    Public ReadOnly Ribbon As New RibbonUI()

    Public Sub New(Optional ByVal Version As String = "12.0", Optional ByVal Settings As Integer = 31, Optional ByVal WriteRegistry As Boolean = True)
        Scratch = IO.Path.Combine(IO.Path.GetTempPath(), "cyronex-test-" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(Scratch)
        Environment.SetEnvironmentVariable("SystemDrive", Scratch)
        If Not Environment.GetEnvironmentVariable("PATH").Contains("notepad") Then
            Environment.SetEnvironmentVariable("PATH", IO.Path.Combine(RepoRoot(), "stubs", "notepad") & IO.Path.PathSeparator & Environment.GetEnvironmentVariable("PATH"))
        End If
        DeleteKey(RegPath)
        ForgetOpenedKeys()
        If WriteRegistry Then
            Setup.Setup.WriteValues(RepoRoot())
            Using Key = Registry.CurrentUser.CreateSubKey(RegPath)
                Key.SetValue("Settings", Settings, RegistryValueKind.DWord)
            End Using
        End If
        App.Version = Version
        App.Workbooks.Add()
        AddIn.OnConnection(App, Extensibility.ext_ConnectMode.ext_cm_Startup, Nothing, Nothing)
        AddIn.OnAddInsUpdate(Nothing)
        AddIn.OnStartupComplete(Nothing)
        If CDbl(Version) >= 12 Then AddIn.RibbonOnLoad(Ribbon)
    End Sub

    ''' <summary>
    ''' Mono's registry saves a written key from a timer three seconds later, under a lock on its
    ''' KeyHandler type, so a key tree is deleted under that lock, not while a save writes into it.
    ''' </summary>
    Public Shared Sub DeleteKey(ByVal KeyPath As String)
        SyncLock If(Type.GetType("Microsoft.Win32.KeyHandler"), GetType(AddInHost))
            Registry.CurrentUser.DeleteSubKeyTree(KeyPath, False)
        End SyncLock
    End Sub

    ''' <summary>
    ''' Mono's registry keeps each key a process has opened by its spelled path, and the add-in's
    ''' path ends in a separator, so a deleted key would still open: its cache entry is dropped.
    ''' </summary>
    Private Shared Sub ForgetOpenedKeys()
        Dim Handlers = Type.GetType("Microsoft.Win32.KeyHandler")?.GetField("dir_to_handler", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static)?.GetValue(Nothing)
        If Handlers Is Nothing Then Return
        Dim Table = CType(Handlers, Hashtable)
        For Each Spelled In Table.Keys.Cast(Of String)().Where(Function(d) d.ToLower().Contains("dalrefen")).ToList()
            Table.Remove(Spelled)
        Next
    End Sub

    Public Shared Function RepoRoot() As String
        Dim Dir = AppDomain.CurrentDomain.BaseDirectory
        While Not IO.Directory.Exists(IO.Path.Combine(Dir, "002_CyroNex"))
            Dir = IO.Path.GetDirectoryName(Dir.TrimEnd(IO.Path.DirectorySeparatorChar))
        End While
        Return Dir
    End Function

    Public ReadOnly Property Sheet As Object
        Get
            Return App.ActiveSheet
        End Get
    End Property

    ''' <summary>Types rows of values from a cell on, as a user would.</summary>
    Public Sub Fill(ByVal TopLeft As String, ByVal ParamArray Rows As String())
        Dim Start As Excel.Range = App.ActiveSheet.Range(TopLeft)
        For R As Integer = 0 To Rows.Length - 1
            Dim Values = Rows(R).Split("|"c)
            For C As Integer = 0 To Values.Length - 1
                App.ActiveSheet.Cells(Start.Row + R, Start.Column + C).Value = Values(C).Replace("\n", vbLf)
            Next
        Next
    End Sub

    ''' <summary>A plan as the New command lays it out: bold titles at B3 and sections below.</summary>
    Public Sub Plan(ByVal Titles As String, ByVal ParamArray Rows As String())
        Fill("B3", {Titles}.Concat(Rows).ToArray())
        For C As Integer = 0 To Titles.Split("|"c).Length - 1
            App.ActiveSheet.Cells(3, 2 + C).Font.Bold = True
        Next
    End Sub

    Public Function Cell(ByVal Row As Integer, ByVal Column As Integer, Optional ByVal SheetName As String = Nothing) As String
        Dim Target = If(SheetName Is Nothing, App.ActiveSheet, App.Sheets(SheetName))
        Return If(Target.Cells(Row, Column).Value Is Nothing, Nothing, CStr(Target.Cells(Row, Column).Value))
    End Function

    ''' <summary>The values of a column from a row down to the first empty cell.</summary>
    Public Function Column(ByVal Col As Integer, Optional ByVal FromRow As Integer = 4, Optional ByVal SheetName As String = Nothing) As String
        Dim Values As New List(Of String)
        Dim R = FromRow
        While Cell(R, Col, SheetName) IsNot Nothing
            Values.Add(Cell(R, Col, SheetName))
            R += 1
        End While
        Return String.Join(",", Values)
    End Function

    Public Shared Function Sample(ByVal Name As String) As String
        Return IO.Path.Combine(RepoRoot(), "tests", "CyroNex.Tests", "data", Name)
    End Function

    Public Sub SelectRange(ByVal Address As String)
        App.ActiveSheet.Range(Address).Select()
    End Sub

    Public Sub Click(ByVal Id As String)
        AddIn.TabEventsHandler(New ExcelHost.HostControl(Id))
    End Sub

    Public Function Enabled(ByVal Id As String) As Boolean
        Return AddIn.GetTabItemEnabled(New ExcelHost.HostControl(Id))
    End Function

    Private Disconnected As Boolean

    ''' <summary>Shuts Excel down once, as it does: OnBeginShutdown, then OnDisconnection.</summary>
    Public Sub Disconnect()
        If Disconnected Then Return
        Disconnected = True
        AddIn.OnBeginShutdown(Nothing)
        AddIn.OnDisconnection(Extensibility.ext_DisconnectMode.ext_dm_HostShutdown, Nothing)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each Form In Application.OpenForms.Cast(Of Form)().ToList()
            Form.Close()
        Next
        Disconnect()
        Try
            IO.Directory.Delete(Scratch, True)
        Catch
        End Try
    End Sub
End Class
