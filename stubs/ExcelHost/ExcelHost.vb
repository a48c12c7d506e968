' Stand-in for Excel as the host program of the add-in. It starts with one workbook (Book1,
' Sheet1), creates CyroNex.Connect and drives it as Excel does: OnConnection, OnAddInsUpdate,
' OnStartupComplete, then at version 12 and later the ribbon built from GetCustomUI's markup
' with its callbacks called by name; at version 11 and older the command bars the add-in built.
' The user's actions come as typed commands on standard input, each run on the UI thread while
' a WinForms message loop keeps the add-in's dialogs and modeless forms working.
Imports System.Threading
Imports System.Xml
Imports Microsoft.Office.Core
Imports Excel = Microsoft.Office.Interop.Excel

''' <summary>A ribbon control as the host hands it to the callbacks.</summary>
Public Class HostControl
    Implements IRibbonControl
    Private ReadOnly ControlId As String

    Public Sub New(ByVal Id As String)
        ControlId = Id
    End Sub

    Public ReadOnly Property Id As String Implements IRibbonControl.Id
        Get
            Return ControlId
        End Get
    End Property
End Class

''' <summary>The ribbon built from the markup: controls, their callbacks and enabled states.</summary>
Public Class HostRibbon
    Implements IRibbonUI
    Private ReadOnly AddIn As Object
    Public ReadOnly Controls As New List(Of XmlElement)
    Public ReadOnly Enabled As New Dictionary(Of String, Boolean)

    Public Sub New(ByVal AddIn As Object, ByVal Markup As String)
        Me.AddIn = AddIn
        Dim Document As New XmlDocument()
        Document.LoadXml(Markup)
        For Each Element As XmlElement In Document.GetElementsByTagName("*")
            If Element.HasAttribute("id") Then Controls.Add(Element)
        Next
        If Document.DocumentElement.HasAttribute("onLoad") Then
            CallBack(Document.DocumentElement.GetAttribute("onLoad"), CType(Me, IRibbonUI))
        End If
        For Each Element In Controls.Where(Function(e) e.HasAttribute("getImage"))
            CallBack(Element.GetAttribute("getImage"), New HostControl(Element.GetAttribute("id")))
        Next
        Invalidate()
    End Sub

    Public Function CallBack(ByVal Name As String, ByVal Argument As Object) As Object
        Return AddIn.GetType().GetMethod(Name).Invoke(AddIn, New Object() {Argument})
    End Function

    ''' <summary>Asks every getEnabled callback again, as Excel does after Invalidate.</summary>
    Public Sub Invalidate() Implements IRibbonUI.Invalidate
        For Each Element In Controls
            Enabled(Element.GetAttribute("id")) = Not Element.HasAttribute("getEnabled") OrElse
                CBool(CallBack(Element.GetAttribute("getEnabled"), New HostControl(Element.GetAttribute("id"))))
        Next
    End Sub

    Public Function Click(ByVal Id As String) As String
        Dim Element = Controls.FirstOrDefault(Function(e) e.GetAttribute("id") = Id AndAlso e.HasAttribute("onAction"))
        If Element Is Nothing Then Return "no ribbon control " & Id
        If Not Enabled(Id) Then Return Id & " is disabled"
        CallBack(Element.GetAttribute("onAction"), New HostControl(Id))
        Return Nothing
    End Function
End Class

Public Module ExcelHost
    Private App As Excel.Application
    Private AddIn As CyroNex.Connect
    Private Ribbon As HostRibbon
    Private Invoker As Control

    Public Sub Main(ByVal Args As String())
        Dim Version As String = "12.0"
        Dim VersionAt = Array.IndexOf(Args, "--version")
        If VersionAt >= 0 AndAlso VersionAt + 1 < Args.Length Then Version = Args(VersionAt + 1)
        If Not Version.Contains(".") Then Version &= ".0"

        Invoker = New Control()
        ' Reading Handle creates the window that BeginInvoke posts to, on this thread.
        Invoker.Handle.ToString()
        Dim Reader As New Thread(
            Sub()
                Dim Line As String = Console.ReadLine()
                While Line IsNot Nothing
                    Dim Command = Line
                    Dim Done As New ManualResetEvent(False)
                    Invoker.BeginInvoke(New MethodInvoker(Sub()
                                                              Done.Set()
                                                              Run(Command)
                                                          End Sub))
                    Done.WaitOne()
                    If Command.Trim() = "quit" Then Return
                    Line = Console.ReadLine()
                End While
                Invoker.BeginInvoke(New MethodInvoker(Sub() Run("quit")))
            End Sub)
        Reader.IsBackground = True
        Reader.Start()
        Dim Announced As New HashSet(Of Form)
        Dim Watcher As New System.Windows.Forms.Timer() With {.Interval = 200}
        AddHandler Watcher.Tick, Sub()
                                     For Each Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Visible AndAlso Announced.Add(f)).ToList()
                                         Dim Message = MessageText(Form)
                                         Console.WriteLine("window: " & Form.Text & If(Message Is Nothing, "", " | " & Message.Replace(vbCr, "").Replace(vbLf, " / ")))
                                         ' Posted, so that a dialog its Activated opens does not hold up this timer.
                                         Invoker.BeginInvoke(New MethodInvoker(Sub() Focus(Form)))
                                     Next
                                     Announced.RemoveWhere(Function(f) Not f.Visible)
                                 End Sub
        Watcher.Start()
        App = New Excel.Application With {.Version = Version}
        App.Workbooks.Add()
        AddIn = New CyroNex.Connect()
        AddIn.OnConnection(App, Extensibility.ext_ConnectMode.ext_cm_Startup, Nothing, Nothing)
        AddIn.OnAddInsUpdate(Nothing)
        AddIn.OnStartupComplete(Nothing)
        If Double.Parse(Version, Globalization.CultureInfo.InvariantCulture) >= 12 Then
            Dim Markup = AddIn.GetCustomUI("Microsoft.Excel.Workbook")
            If Markup Is Nothing Then
                Console.WriteLine("no ribbon markup")
            Else
                Ribbon = New HostRibbon(AddIn, Markup)
            End If
        End If
        Console.WriteLine("Excel " & Version & " ready: " & App.ActiveWorkbook.Name & " " & App.ActiveSheet.Name)

        Application.Run()
    End Sub

    ''' <summary>
    ''' Runs one command. A command given while a dialog is open runs inside the dialog's own
    ''' message loop, as a user's clicks would.
    ''' </summary>
    Private Sub Run(ByVal Line As String)
        Dim Parts = Line.Trim().Split(New Char() {" "c}, 2)
        Dim Argument = If(Parts.Length > 1, Parts(1).Trim(), "")
        Try
            Select Case Parts(0).ToLowerInvariant()
                Case "" : Return
                Case "sheet"
                    Focused = Nothing
                    App.Worksheets(Argument).Activate()
                Case "select"
                    Focused = Nothing
                    App.ActiveSheet.Range(Argument).Select()
                Case "set"
                    Dim CellAndText = Argument.Split(New Char() {" "c}, 2)
                    App.ActiveSheet.Range(CellAndText(0)).Value = If(CellAndText.Length > 1, CellAndText(1).Replace("\n", vbLf), "")
                Case "click" : Click(Argument)
                Case "buttons" : Buttons()
                Case "show" : Show(Argument)
                Case "open" : App.Workbooks.Open(Argument)
                Case "save" : App.ActiveWorkbook.SaveAs(Argument)
                Case "close" : App.ActiveWorkbook.Close()
                Case "forms" : Forms()
                Case "press" : Press(Argument)
                Case "type" : TypeInto(Argument)
                Case "closewindow" : TopForm().Close()
                Case "dblclick" : DoubleClickRow(CInt(Argument))
                Case "quit"
                    AddIn.OnBeginShutdown(Nothing)
                    AddIn.OnDisconnection(Extensibility.ext_DisconnectMode.ext_dm_HostShutdown, Nothing)
                    Console.WriteLine("command bars: " & String.Join(", ", App.CommandBars.Cast(Of CommandBar)().Select(Function(b) b.Name & " [" & String.Join(", ", b.Controls.Cast(Of CommandBarControl)().Select(Function(c) c.Caption)) & "]")))
                    Application.Exit()
                    Return
                Case Else
                    Console.WriteLine("unknown command: " & Parts(0))
                    Return
            End Select
            Console.WriteLine("ok " & Line.Trim())
        Catch ex As Exception
            Console.WriteLine("error: " & If(ex.InnerException, ex).Message)
        End Try
    End Sub

    Private Sub Click(ByVal Id As String)
        If Ribbon IsNot Nothing Then
            Dim Message = Ribbon.Click(Id)
            If Message IsNot Nothing Then Console.WriteLine(Message)
            Return
        End If
        Dim Control = BarControls().FirstOrDefault(Function(c) If(c.Caption, "").Replace("&", "") = Id OrElse c.TooltipText = Id OrElse c.DescriptionText = Id)
        If Control Is Nothing Then
            Console.WriteLine("no control " & Id)
        ElseIf Not Control.Enabled Then
            Console.WriteLine(Id & " is disabled")
        Else
            Control.Execute()
        End If
    End Sub

    ''' <summary>Every button of the add-in's toolbar and of its menu under the worksheet menu bar.</summary>
    Private Function BarControls() As List(Of CommandBarControl)
        Dim Result As New List(Of CommandBarControl)
        Dim Walk As Action(Of CommandBarControls) = Nothing
        Walk = Sub(Controls)
                   For Each Control As CommandBarControl In Controls
                       If TypeOf Control Is CommandBarPopup Then Walk(CType(Control, CommandBarPopup).Controls) Else Result.Add(Control)
                   Next
               End Sub
        For Each Bar As CommandBar In App.CommandBars
            Walk(Bar.Controls)
        Next
        Return Result
    End Function

    Private Sub Buttons()
        If Ribbon IsNot Nothing Then
            For Each Entry In Ribbon.Enabled.Where(Function(e) Ribbon.Controls.First(Function(c) c.GetAttribute("id") = e.Key).HasAttribute("getEnabled"))
                Console.WriteLine("  " & Entry.Key & If(Entry.Value, " enabled", " disabled"))
            Next
        Else
            For Each Bar As CommandBar In App.CommandBars
                Console.WriteLine("  [" & Bar.Name & "]")
            Next
            For Each Control In BarControls()
                Console.WriteLine("  " & If(Control.Caption, Control.TooltipText) & If(Control.Enabled, " enabled", " disabled"))
            Next
        End If
    End Sub

    ''' <summary>Values of the used range, row by row, as address=value.</summary>
    Private Sub Show(ByVal SheetName As String)
        If App.ActiveWorkbook Is Nothing Then
            Console.WriteLine("no workbook")
            Return
        End If
        Dim Sheet As Excel.Worksheet = If(SheetName = "", App.ActiveSheet, App.Worksheets(SheetName))
        Dim Used = Sheet.UsedRange
        Console.WriteLine("[" & App.ActiveWorkbook.Name & "] " & Sheet.Name & If(Sheet.Visible = Excel.XlSheetVisibility.xlSheetVisible, "", " (hidden)") &
                          "; sheets: " & String.Join(", ", App.Worksheets.Cast(Of Excel.Worksheet)().Select(Function(s) s.Name)) &
                          "; selection: " & App.ActiveSheet.Name & "!" & App.Selection.Address().Replace("$", ""))
        For Row As Integer = Used.Row To Used.Row + Used.Rows.Count - 1
            Dim Cells As New List(Of String)
            For Column As Integer = Used.Column To Used.Column + Used.Columns.Count - 1
                Dim Cell As Excel.Range = Sheet.Cells(Row, Column)
                If Cell.Value IsNot Nothing Then Cells.Add(Cell.Address().Replace("$", "") & "=" & CStr(Cell.Value).Replace(vbLf, "\n") & If(CBool(Cell.Font.Bold), "*", ""))
            Next
            If Cells.Count > 0 Then Console.WriteLine("  " & String.Join("  ", Cells))
        Next
    End Sub

    Private Focused As Form

    ''' <summary>
    ''' Gives a window the focus as a desktop's window manager would; Mono raises Activated only
    ''' through one, and there is none on the display here.
    ''' </summary>
    Private Sub Focus(ByVal Form As Form)
        If Form Is Nothing OrElse Form Is Focused Then Return
        Focused = Form
        RaiseActivated(Form)
    End Sub

    Public Sub RaiseActivated(ByVal Form As Form)
        GetType(Form).GetMethod("OnActivated", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Form, New Object() {EventArgs.Empty})
    End Sub

    ''' <summary>The text of a message box (Mono keeps it in a field); Nothing for other windows.</summary>
    Public Function MessageText(ByVal Form As Form) As String
        Dim Field = Form.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        Return If(Field Is Nothing, Nothing, CStr(Field.GetValue(Form)))
    End Function

    ''' <summary>The window the user works in: the newest visible one, which gets the focus.</summary>
    Private Function TopForm() As Form
        Dim Top = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f.Visible)
        Focus(Top)
        Return Top
    End Function

    Private Function AllControls(ByVal Parent As Control) As IEnumerable(Of Control)
        Return Parent.Controls.Cast(Of Control)().SelectMany(Function(c) {c}.Concat(AllControls(c)))
    End Function

    ''' <summary>The open windows, and the controls of the top one.</summary>
    Private Sub Forms()
        For Each Form As Form In Application.OpenForms
            If Form.Visible Then Console.WriteLine("  form " & Form.Name & ": " & Form.Text)
        Next
        Dim Top = TopForm()
        If Top Is Nothing Then Return
        Dim Number As Integer = 0
        For Each Control In AllControls(Top).Where(Function(c) c.Visible)
            Number += 1
            Dim Items = ""
            If TypeOf Control Is ListControl Then
                Dim List As IEnumerable = CType(Control, Object).Items
                Items = " {" & String.Join("; ", List.Cast(Of Object)().Select(Function(i) i.ToString())) & "}"
            ElseIf TypeOf Control Is StatusStrip Then
                Items = " {" & String.Join("; ", CType(Control, StatusStrip).Items.Cast(Of ToolStripItem)().Select(Function(i) i.Text)) & "}"
            ElseIf TypeOf Control Is CheckBox OrElse TypeOf Control Is RadioButton Then
                Items = If(CType(Control, Object).Checked, " [x]", " [ ]")
            ElseIf TypeOf Control Is DataGridView Then
                For Each Row As DataGridViewRow In CType(Control, DataGridView).Rows.Cast(Of DataGridViewRow)().Where(Function(r) r.Visible)
                    Items &= vbLf & "      " & String.Join(" | ", Row.Cells.Cast(Of DataGridViewCell)().Select(Function(c) CStr(If(c.Value, ""))))
                Next
            End If
            Console.WriteLine("    #" & Number & " " & Control.GetType().Name & " " & Control.Name & ": " & Control.Text.Replace(vbCr, "").Replace(vbLf, "\n") & Items)
        Next
    End Sub

    ''' <summary>Clicks the button of the top window whose caption is Caption, or any control (a label too) by name or #N.</summary>
    Private Sub Press(ByVal Caption As String)
        Dim Top = TopForm()
        Dim Button As Control = If(Top Is Nothing, Nothing, AllControls(Top).OfType(Of ButtonBase)().FirstOrDefault(Function(b) String.Equals(b.Text.Replace("&", ""), Caption, StringComparison.OrdinalIgnoreCase)))
        If Button Is Nothing Then Button = VisibleControl(Top, Caption)
        If Not Button.Enabled Then Throw New ArgumentException(Caption & " is disabled")
        If TypeOf Button Is CheckBox Then
            CType(Button, CheckBox).Checked = Not CType(Button, CheckBox).Checked
        ElseIf TypeOf Button Is RadioButton Then
            CType(Button, RadioButton).Checked = True
        ElseIf TypeOf Button Is Button Then
            CType(Button, Button).PerformClick()
        Else
            GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Button, New Object() {EventArgs.Empty})
        End If
    End Sub

    ''' <summary>A visible control of the window by name, or by #N as "forms" numbers them.</summary>
    Private Function VisibleControl(ByVal Top As Form, ByVal Name As String) As Control
        Dim Visible = If(Top Is Nothing, New List(Of Control), AllControls(Top).Where(Function(c) c.Visible).ToList())
        Dim Target = Visible.FirstOrDefault(Function(c) c.Name = Name OrElse "#" & (Visible.IndexOf(c) + 1) = Name)
        If Target Is Nothing Then Throw New ArgumentException("no control " & Name)
        Return Target
    End Function

    ''' <summary>Double-clicks row N (from 1, as "forms" lists them) of the top window's grid: the click selects it first.</summary>
    Private Sub DoubleClickRow(ByVal Row As Integer)
        Dim Grid = AllControls(TopForm()).OfType(Of DataGridView)().First()
        Dim Target = Grid.Rows.Cast(Of DataGridViewRow)().Where(Function(r) r.Visible).ElementAt(Row - 1)
        Grid.ClearSelection()
        Target.Selected = True
        GetType(DataGridView).GetMethod("OnCellDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Grid, New Object() {New DataGridViewCellEventArgs(0, Target.Index)})
    End Sub

    ''' <summary>"type NAME TEXT" or "type #N TEXT" (N as "forms" numbers them): sets the text of a box, or picks the item of a list, in the top window.</summary>
    Private Sub TypeInto(ByVal Argument As String)
        Dim NameAndText = Argument.Split(New Char() {" "c}, 2)
        Dim Text = If(NameAndText.Length > 1, NameAndText(1), "")
        Dim Target = VisibleControl(TopForm(), NameAndText(0))
        If TypeOf Target Is ListBox Then
            Dim List = CType(Target, ListBox)
            List.SelectedIndex = List.Items.IndexOf(List.Items.Cast(Of Object)().First(Function(i) i.ToString() = Text))
        Else
            Target.Text = Text
        End If
    End Sub
End Module
