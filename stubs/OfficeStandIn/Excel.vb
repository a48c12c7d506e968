' Stand-in for Excel's object model (Microsoft.Office.Interop.Excel). Excel is the host program
' and cannot be had here, so this is a small in-memory workbook that behaves as the add-in
' expects Excel to, with only the members the add-in and the host stand-in call.
Imports System.Globalization
Imports System.IO

Namespace Microsoft.Office.Interop.Excel

    Public Enum XlReferenceStyle
        xlA1 = 1
        xlR1C1 = -4150
    End Enum

    Public Enum XlSheetVisibility
        xlSheetVisible = -1
        xlSheetHidden = 0
        xlSheetVeryHidden = 2
    End Enum

    Public Enum XlPasteType
        xlPasteAll = -4104
    End Enum

    Public Enum XlMousePointer
        xlDefault = -4143
        xlWait = 2
    End Enum

    Public Enum XlBordersIndex
        xlEdgeLeft = 7
        xlEdgeTop = 8
        xlEdgeBottom = 9
        xlEdgeRight = 10
        xlInsideVertical = 11
        xlInsideHorizontal = 12
    End Enum

    Public Enum XlLineStyle
        xlContinuous = 1
    End Enum

    Public Enum XlBorderWeight
        xlThin = 2
    End Enum

    Public Enum XlColorIndex
        xlColorIndexAutomatic = -4105
        xlColorIndexNone = -4142
    End Enum

    Public Enum Constants
        xlAutomatic = -4105
        xlTop = -4160
    End Enum

    Public Class Application
        Public Event SheetActivate(ByVal Sh As Object)
        Public Event SheetSelectionChange(ByVal Sh As Object, ByVal Target As Range)
        Public Event SheetChange(ByVal Sh As Object, ByVal Target As Range)
        Public Event WorkbookOpen(ByVal Wb As Workbook)
        Public Event WorkbookBeforeClose(ByVal Wb As Workbook, ByRef Cancel As Boolean)

        ''' <summary>
        ''' Version is a settable property with a fixed default in this stub. In Excel it is
        ''' read-only and reports the version of the running Excel.
        ''' </summary>
        Public Property Version As String = "12.0"
        Public Property SheetsInNewWorkbook As Integer = 1
        Public Property DisplayAlerts As Boolean = True
        Public Property ScreenUpdating As Boolean = True
        Public Property Cursor As XlMousePointer = XlMousePointer.xlDefault
        Public ReadOnly Property CommandBars As New Microsoft.Office.Core.CommandBars()
        Public ReadOnly Property Workbooks As Workbooks
        Friend ActiveBook As Workbook
        Friend Clipboard As Range

        Public Sub New()
            Workbooks = New Workbooks(Me)
        End Sub

        Public Property CutCopyMode As Object
            Get
                ' In Excel, CutCopyMode reads False, xlCopy or xlCut. This stub returns only True
                ' or False, with no difference between copy and cut.
                Return Clipboard IsNot Nothing
            End Get
            Set(ByVal value As Object)
                If Not CBool(value) Then Clipboard = Nothing
            End Set
        End Property

        Public ReadOnly Property ActiveWorkbook As Workbook
            Get
                Return ActiveBook
            End Get
        End Property

        Public ReadOnly Property ActiveSheet As Object
            Get
                Return If(ActiveBook Is Nothing, Nothing, ActiveBook.ActiveSheet)
            End Get
        End Property

        Public ReadOnly Property ActiveWindow As Window
            Get
                Return If(ActiveBook Is Nothing, Nothing, New Window(ActiveBook))
            End Get
        End Property

        Public ReadOnly Property Selection As Object
            Get
                Return If(ActiveBook Is Nothing, Nothing, ActiveBook.ActiveSheet.SelectedRange)
            End Get
        End Property

        Public ReadOnly Property Sheets As Sheets
            Get
                Return ActiveBook.Sheets
            End Get
        End Property

        Public ReadOnly Property Worksheets As Sheets
            Get
                Return ActiveBook.Sheets
            End Get
        End Property

        Public ReadOnly Property Cells As Range
            Get
                Return ActiveBook.ActiveSheet.Cells
            End Get
        End Property

        Public ReadOnly Property Rows As Range
            Get
                Return ActiveBook.ActiveSheet.Rows
            End Get
        End Property

        Public ReadOnly Property Columns As Range
            Get
                Return ActiveBook.ActiveSheet.Columns
            End Get
        End Property

        Friend Sub OnSheetActivate(ByVal Sh As Worksheet)
            RaiseEvent SheetActivate(Sh)
        End Sub

        Friend Sub OnSelectionChange(ByVal Sh As Worksheet, ByVal Target As Range)
            RaiseEvent SheetSelectionChange(Sh, Target)
        End Sub

        Friend Sub OnSheetChange(ByVal Sh As Worksheet, ByVal Target As Range)
            RaiseEvent SheetChange(Sh, Target)
        End Sub

        Friend Sub OnWorkbookOpen(ByVal Wb As Workbook)
            RaiseEvent WorkbookOpen(Wb)
        End Sub

        Friend Function OnWorkbookBeforeClose(ByVal Wb As Workbook) As Boolean
            Dim Cancel As Boolean = False
            RaiseEvent WorkbookBeforeClose(Wb, Cancel)
            Return Cancel
        End Function
    End Class

    Public Class Window
        Private ReadOnly Book As Workbook

        Friend Sub New(ByVal Book As Workbook)
            Me.Book = Book
        End Sub

        ''' <summary>Kept per sheet: the active sheet's frozen state.</summary>
        Public Property FreezePanes As Boolean
            Get
                Return Book.ActiveSheet.Frozen
            End Get
            Set(ByVal value As Boolean)
                ' Only an on/off flag is kept per sheet. Excel freezes the panes at a split
                ' position taken from the active cell, and this stub does not record that
                ' position.
                Book.ActiveSheet.Frozen = value
            End Set
        End Property
    End Class

    Public Class Workbooks
        Private ReadOnly App As Application
        Friend ReadOnly Books As New List(Of Workbook)
        Private Counter As Integer

        Friend Sub New(ByVal App As Application)
            Me.App = App
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return Books.Count
            End Get
        End Property

        ''' <summary>A new workbook of SheetsInNewWorkbook sheets, made the active one.</summary>
        Public Function Add(Optional ByVal Template As Object = Nothing) As Workbook
            ' Template is ignored, so a new workbook always gets blank worksheets. Excel bases the
            ' new workbook on a template file or sheet type when one is given.
            Counter += 1
            Dim Book As New Workbook(App, "Book" & Counter)
            For Index As Integer = 1 To Math.Max(1, App.SheetsInNewWorkbook)
                Book.Sheets.AddSheet(Nothing, Nothing)
            Next
            Book.ActiveSheet = Book.Sheets.List(0)
            Books.Add(Book)
            Book.Activate()
            Return Book
        End Function

        ''' <summary>Reads a workbook saved by Workbook.SaveAs and raises WorkbookOpen.</summary>
        Public Function Open(ByVal Filename As String) As Workbook
            ' Only the tab-separated text that SaveAs here writes can be read, not Excel workbook
            ' files. None of Excel's other Open arguments are taken.
            Dim Book As New Workbook(App, Path.GetFileName(Filename))
            Book.FullName = Path.GetFullPath(Filename)
            Book.Load(Filename)
            Books.Add(Book)
            Book.Activate()
            App.OnWorkbookOpen(Book)
            Return Book
        End Function

        Friend Sub Remove(ByVal Book As Workbook)
            Books.Remove(Book)
            If App.ActiveBook Is Book Then
                App.ActiveBook = Nothing
                If Books.Count > 0 Then Books(Books.Count - 1).Activate()
            End If
        End Sub
    End Class

    Public Class Workbook
        Friend ReadOnly App As Application
        Public Property Name As String
        Public Property FullName As String
        Public ReadOnly Property Sheets As Sheets
        Friend ActiveSheet As Worksheet
        Friend SheetCounter As Integer

        Friend Sub New(ByVal App As Application, ByVal Name As String)
            Me.App = App
            Me.Name = Name
            Me.FullName = Name
            Sheets = New Sheets(Me)
        End Sub

        Public ReadOnly Property Path As String
            Get
                Return If(FullName = Name, "", System.IO.Path.GetDirectoryName(FullName))
            End Get
        End Property

        Public Sub Activate()
            If App.ActiveBook Is Me Then Return
            App.ActiveBook = Me
            App.OnSheetActivate(ActiveSheet)
        End Sub

        Public Sub Close(Optional ByVal SaveChanges As Object = Nothing)
            ' SaveChanges is ignored, and nothing is saved or asked on close. In Excel, True saves
            ' the workbook, and an omitted value may prompt when the workbook has unsaved changes.
            If App.OnWorkbookBeforeClose(Me) Then Return
            App.Workbooks.Remove(Me)
        End Sub

        ''' <summary>
        ''' Plain text: a "sheet" line per sheet (name, visibility, frozen), then its "width"
        ''' and "cell" lines (row, column, bold, colour, kind, value). Tabs, line feeds and
        ''' backslashes in text are escaped.
        ''' </summary>
        Public Sub SaveAs(ByVal Filename As String)
            ' Writes this stub's own text format whatever the file extension. Excel writes a
            ' workbook file in the format named by FileFormat or by the extension.
            Using Writer As New StreamWriter(Filename)
                For Each Sheet As Worksheet In Sheets.List
                    Writer.WriteLine(String.Join(vbTab, "sheet", Escape(Sheet.Name), CInt(Sheet.Visible), Sheet.Frozen))
                    For Each Width In Sheet.Widths
                        Writer.WriteLine(String.Join(vbTab, "width", Width.Key, Width.Value.ToString(CultureInfo.InvariantCulture)))
                    Next
                    For Each Entry In Sheet.Data.OrderBy(Function(e) e.Key)
                        Dim Cell = Entry.Value
                        Dim Kind As String = If(TypeOf Cell.Value Is Double, "n", If(Cell.Value Is Nothing, "e", "s"))
                        Dim Text As String = If(TypeOf Cell.Value Is Double, CDbl(Cell.Value).ToString("R", CultureInfo.InvariantCulture), CStr(Cell.Value))
                        Writer.WriteLine(String.Join(vbTab, "cell", Worksheet.KeyRow(Entry.Key), Worksheet.KeyColumn(Entry.Key), Cell.Bold, If(Cell.Color.HasValue, Cell.Color.Value.ToString(), ""), Kind, Escape(Text)))
                    Next
                Next
            End Using
            FullName = System.IO.Path.GetFullPath(Filename)
            Name = System.IO.Path.GetFileName(Filename)
        End Sub

        Friend Sub Load(ByVal Filename As String)
            Dim Sheet As Worksheet = Nothing
            For Each Line As String In File.ReadAllLines(Filename)
                Dim Fields() As String = Line.Split(CChar(vbTab))
                Select Case Fields(0)
                    Case "sheet"
                        Sheet = Sheets.AddSheet(Unescape(Fields(1)), Nothing)
                        Sheet.Visible = CType(CInt(Fields(2)), XlSheetVisibility)
                        Sheet.Frozen = Boolean.Parse(Fields(3))
                        If ActiveSheet Is Nothing And Sheet.Visible = XlSheetVisibility.xlSheetVisible Then ActiveSheet = Sheet
                    Case "width"
                        Sheet.Widths(CInt(Fields(1))) = Double.Parse(Fields(2), CultureInfo.InvariantCulture)
                    Case "cell"
                        Dim Cell = Sheet.GetCell(CLng(Fields(1)), CInt(Fields(2)), True)
                        Cell.Bold = Boolean.Parse(Fields(3))
                        If Fields(4) <> "" Then Cell.Color = CInt(Fields(4))
                        If Fields(5) = "n" Then
                            Cell.Value = Double.Parse(Fields(6), CultureInfo.InvariantCulture)
                        ElseIf Fields(5) = "s" Then
                            Cell.Value = Unescape(Fields(6))
                        End If
                End Select
            Next
            If ActiveSheet Is Nothing Then ActiveSheet = Sheets.List(0)
        End Sub

        Private Shared Function Escape(ByVal Text As String) As String
            Return If(Text, "").Replace("\", "\\").Replace(vbTab, "\t").Replace(vbLf, "\n").Replace(vbCr, "\r")
        End Function

        Private Shared Function Unescape(ByVal Text As String) As String
            Dim Result As New System.Text.StringBuilder()
            Dim Index As Integer = 0
            While Index < Text.Length
                If Text(Index) = "\"c AndAlso Index + 1 < Text.Length Then
                    Index += 1
                    Select Case Text(Index)
                        Case "t"c : Result.Append(vbTab)
                        Case "n"c : Result.Append(vbLf)
                        Case "r"c : Result.Append(vbCr)
                        Case Else : Result.Append(Text(Index))
                    End Select
                Else
                    Result.Append(Text(Index))
                End If
                Index += 1
            End While
            Return Result.ToString()
        End Function
    End Class

    Public Class Sheets
        Implements IEnumerable
        Private ReadOnly Book As Workbook
        Friend ReadOnly List As New List(Of Worksheet)

        Friend Sub New(ByVal Book As Workbook)
            Me.Book = Book
        End Sub

        ''' <summary>By 1-based number or by name without regard to case; a missing name throws.</summary>
        Default Public ReadOnly Property Item(ByVal Index As Object) As Object
            Get
                If TypeOf Index Is String Then
                    Dim Found = Find(CStr(Index))
                    If Found Is Nothing Then Throw New ArgumentException("Subscript out of range: " & CStr(Index))
                    Return Found
                End If
                Return List(CInt(Index) - 1)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return List.Count
            End Get
        End Property

        ''' <summary>A new sheet before the active one, made active.</summary>
        Public Function Add(Optional ByVal Before As Object = Nothing, Optional ByVal After As Object = Nothing, Optional ByVal Count As Object = Nothing, Optional ByVal Type As Object = Nothing) As Object
            ' Before, After, Count and Type are all ignored, so one sheet always goes before the
            ' active one. Excel places the sheet by Before or After and adds Count sheets.
            Dim Sheet = AddSheet(Nothing, Book.ActiveSheet)
            Sheet.Activate()
            Return Sheet
        End Function

        Friend Function Find(ByVal Name As String) As Worksheet
            Return List.FirstOrDefault(Function(s) String.Equals(s.Name, Name, StringComparison.OrdinalIgnoreCase))
        End Function

        Friend Function AddSheet(ByVal Name As String, ByVal Before As Worksheet) As Worksheet
            If Name Is Nothing Then
                Do
                    Book.SheetCounter += 1
                    Name = "Sheet" & Book.SheetCounter
                Loop While Find(Name) IsNot Nothing
            End If
            Dim Sheet As New Worksheet(Book, Name)
            If Before Is Nothing Then List.Add(Sheet) Else List.Insert(List.IndexOf(Before), Sheet)
            Return Sheet
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return List.ToList().GetEnumerator()
        End Function
    End Class

    Friend Class CellData
        Public Value As Object
        Public Bold As Boolean
        Public Color As Integer?
    End Class

    Public Class Worksheet
        Friend Const MaxRow As Long = 1048576
        Friend Const MaxColumn As Integer = 16384
        Friend ReadOnly Book As Workbook
        Private SheetName As String
        Friend ReadOnly Data As New Dictionary(Of Long, CellData)
        Friend ReadOnly Widths As New Dictionary(Of Integer, Double)
        ''' <summary>Formats the add-in only sets (borders, wrap, alignment, autofit), kept by address.</summary>
        Friend ReadOnly StoredFormats As New Dictionary(Of String, Object)
        Friend Frozen As Boolean
        Friend SelectedRange As Range
        Private Visibility As XlSheetVisibility = XlSheetVisibility.xlSheetVisible

        ''' <summary>Hiding the active sheet activates the next visible one, as in Excel.</summary>
        Public Property Visible As XlSheetVisibility
            Get
                Return Visibility
            End Get
            Set(ByVal value As XlSheetVisibility)
                Visibility = value
                If value <> XlSheetVisibility.xlSheetVisible AndAlso Book.ActiveSheet Is Me Then ActivateNeighbour(Book.Sheets.List.IndexOf(Me))
            End Set
        End Property

        Private Sub ActivateNeighbour(ByVal Index As Integer)
            Dim Shown = Book.Sheets.List.Where(Function(s) s IsNot Me AndAlso s.Visible = XlSheetVisibility.xlSheetVisible).ToList()
            If Shown.Count = 0 Then Return
            Dim NextSheet = Shown.FirstOrDefault(Function(s) Book.Sheets.List.IndexOf(s) >= Index)
            If NextSheet Is Nothing Then NextSheet = Shown.Last()
            NextSheet.Activate()
        End Sub

        Friend Sub New(ByVal Book As Workbook, ByVal Name As String)
            Me.Book = Book
            SheetName = Name
            SelectedRange = New Range(Me, 1, 1, 1, 1)
        End Sub

        Friend Shared Function Key(ByVal Row As Long, ByVal Column As Integer) As Long
            Return Row * 32768L + Column
        End Function

        Friend Shared Function KeyRow(ByVal K As Long) As Long
            Return K \ 32768L
        End Function

        Friend Shared Function KeyColumn(ByVal K As Long) As Integer
            Return CInt(K Mod 32768L)
        End Function

        Friend Function GetCell(ByVal Row As Long, ByVal Column As Integer, ByVal Create As Boolean) As CellData
            Dim Cell As CellData = Nothing
            If Not Data.TryGetValue(Key(Row, Column), Cell) AndAlso Create Then
                Cell = New CellData()
                Data(Key(Row, Column)) = Cell
            End If
            Return Cell
        End Function

        ''' <summary>Unique in the workbook without regard to case, at most 31 characters, none of : \ / ? * [ ].</summary>
        Public Property Name As String
            Get
                Return SheetName
            End Get
            Set(ByVal value As String)
                Dim Other = Book.Sheets.Find(value)
                If String.IsNullOrEmpty(value) OrElse value.Length > 31 OrElse value.IndexOfAny(":\/?*[]".ToCharArray()) >= 0 OrElse (Other IsNot Nothing AndAlso Other IsNot Me) Then
                    Throw New ArgumentException("Cannot rename a sheet to " & value)
                End If
                SheetName = value
            End Set
        End Property

        Public ReadOnly Property Cells As Range
            Get
                Return New Range(Me, 1, 1, MaxRow, MaxColumn)
            End Get
        End Property

        Public ReadOnly Property Rows As Range
            Get
                Return New Range(Me, 1, 1, MaxRow, MaxColumn, RangeMode.Rows)
            End Get
        End Property

        Public ReadOnly Property Columns As Range
            Get
                Return New Range(Me, 1, 1, MaxRow, MaxColumn, RangeMode.Columns)
            End Get
        End Property

        Public ReadOnly Property Range(ByVal Cell1 As Object, Optional ByVal Cell2 As Object = Nothing) As Range
            Get
                Dim Result = Range.Parse(Me, CStr(Cell1))
                If Cell2 IsNot Nothing Then
                    Dim Other = Range.Parse(Me, CStr(Cell2))
                    Result = New Range(Me, Math.Min(Result.Row, Other.Row), Math.Min(Result.Column, Other.Column), Math.Max(Result.LastRow, Other.LastRow), Math.Max(Result.LastColumn, Other.LastColumn))
                End If
                Return Result
            End Get
        End Property

        ''' <summary>The bounds of the cells that hold a value or a format.</summary>
        Public ReadOnly Property UsedRange As Range
            Get
                If Data.Count = 0 Then Return New Range(Me, 1, 1, 1, 1)
                Return New Range(Me, Data.Keys.Min(Function(k) KeyRow(k)), Data.Keys.Min(Function(k) KeyColumn(k)), Data.Keys.Max(Function(k) KeyRow(k)), Data.Keys.Max(Function(k) KeyColumn(k)))
            End Get
        End Property

        Public Sub Activate()
            If Book.App.ActiveBook IsNot Book Then Book.App.ActiveBook = Book
            If Book.ActiveSheet Is Me Then Return
            Book.ActiveSheet = Me
            Book.App.OnSheetActivate(Me)
        End Sub

        Public Sub [Select](Optional ByVal Replace As Object = Nothing)
            ' Replace is ignored, so sheets are never grouped. In Excel, Replace set to False adds
            ' the sheet to the current selection.
            Activate()
        End Sub

        ''' <summary>Removes the sheet; the last visible sheet of a workbook cannot go.</summary>
        Public Sub Delete()
            ' No confirmation is asked and DisplayAlerts is not read. Excel may prompt before
            ' deleting a sheet while alerts are on.
            If Book.Sheets.List.Where(Function(s) s IsNot Me AndAlso s.Visible = XlSheetVisibility.xlSheetVisible).Count = 0 Then
                Throw New InvalidOperationException("A workbook must contain at least one visible worksheet.")
            End If
            Dim Index = Book.Sheets.List.IndexOf(Me)
            Book.Sheets.List.Remove(Me)
            If Book.ActiveSheet Is Me Then ActivateNeighbour(Index)
        End Sub

        Friend Function ColumnWidth(ByVal Column As Integer) As Double
            Dim Width As Double = 8.43
            Widths.TryGetValue(Column, Width)
            Return Width
        End Function

        ''' <summary>Moves the cells (and column widths) at or beyond From by Count rows or columns; a negative Count deletes.</summary>
        Friend Sub Shift(ByVal ByRows As Boolean, ByVal From As Long, ByVal Count As Long)
            Dim Moved As New Dictionary(Of Long, CellData)
            For Each Entry In Data
                Dim R = KeyRow(Entry.Key), C = CLng(KeyColumn(Entry.Key))
                Dim Position = If(ByRows, R, C)
                If Position >= From Then
                    If Count < 0 AndAlso Position < From - Count Then Continue For
                    Position += Count
                End If
                If ByRows Then R = Position Else C = Position
                Moved(Key(R, CInt(C))) = Entry.Value
            Next
            Data.Clear()
            For Each Entry In Moved
                Data(Entry.Key) = Entry.Value
            Next
            If Not ByRows Then
                Dim MovedWidths = Widths.Where(Function(w) w.Key < From OrElse (Count > 0 OrElse w.Key >= From - Count)).ToDictionary(Function(w) If(w.Key >= From, CInt(w.Key + Count), w.Key), Function(w) w.Value)
                Widths.Clear()
                For Each Entry In MovedWidths
                    Widths(Entry.Key) = Entry.Value
                Next
            End If
            Book.App.OnSheetChange(Me, If(ByRows, New Range(Me, From, 1, From, MaxColumn), New Range(Me, 1, CInt(From), MaxRow, CInt(From))))
        End Sub
    End Class

    Public Enum RangeMode
        Cells
        Rows
        Columns
    End Enum

    Public Class Range
        Friend ReadOnly Sheet As Worksheet
        ''' <summary>Each area as row1, column1, row2, column2.</summary>
        Friend ReadOnly Parts As List(Of Long())
        Friend ReadOnly Mode As RangeMode

        Friend Sub New(ByVal Sheet As Worksheet, ByVal Row1 As Long, ByVal Column1 As Long, ByVal Row2 As Long, ByVal Column2 As Long, Optional ByVal Mode As RangeMode = RangeMode.Cells)
            Me.New(Sheet, New List(Of Long()) From {New Long() {Row1, Column1, Row2, Column2}}, Mode)
        End Sub

        Friend Sub New(ByVal Sheet As Worksheet, ByVal Parts As List(Of Long()), ByVal Mode As RangeMode)
            Me.Sheet = Sheet
            Me.Parts = Parts
            Me.Mode = Mode
        End Sub

        Private ReadOnly Property App As Application
            Get
                Return Sheet.Book.App
            End Get
        End Property

        Friend ReadOnly Property LastRow As Long
            Get
                Return Parts(0)(2)
            End Get
        End Property

        Friend ReadOnly Property LastColumn As Integer
            Get
                Return CInt(Parts(0)(3))
            End Get
        End Property

        ''' <summary>A1 references: B3, B3:D5, B:C, 3:5, and areas joined by commas.</summary>
        Friend Shared Function Parse(ByVal Sheet As Worksheet, ByVal Address As String) As Range
            Dim Parts As New List(Of Long())
            ' Only A1 references to cells, rows and columns are read. Excel also takes defined
            ' names and sheet-qualified references such as Sheet1!A1, which this parser rejects.
            For Each Area As String In Address.Replace("$", "").Split(","c)
                Dim Sides = Area.Trim().ToUpperInvariant().Split(":"c)
                Dim First = ParseCell(Sides(0)), Last = ParseCell(Sides(Sides.Length - 1))
                Dim Part As Long() = {First(0), First(1), Last(0), Last(1)}
                If First(0) = 0 Then Part(0) = 1 : Part(2) = Worksheet.MaxRow
                If First(1) = 0 Then Part(1) = 1 : Part(3) = Worksheet.MaxColumn
                Parts.Add(Part)
            Next
            Return New Range(Sheet, Parts, RangeMode.Cells)
        End Function

        ''' <summary>Row and column of one side of a reference; 0 where the side leaves it out.</summary>
        Private Shared Function ParseCell(ByVal Text As String) As Long()
            Dim Column As Long = 0, Row As Long = 0
            For Each Ch As Char In Text
                If Char.IsLetter(Ch) Then
                    Column = Column * 26 + (AscW(Ch) - AscW("A"c) + 1)
                ElseIf Char.IsDigit(Ch) Then
                    Row = Row * 10 + (AscW(Ch) - AscW("0"c))
                Else
                    Throw New ArgumentException("Bad reference " & Text)
                End If
            Next
            Return New Long() {Row, Column}
        End Function

        Friend Shared Function ColumnLetters(ByVal Column As Long) As String
            Dim Letters As String = ""
            While Column > 0
                Column -= 1
                Letters = ChrW(AscW("A"c) + CInt(Column Mod 26)) & Letters
                Column \= 26
            End While
            Return Letters
        End Function

        Public ReadOnly Property Address(Optional ByVal RowAbsolute As Object = True, Optional ByVal ColumnAbsolute As Object = True, Optional ByVal ReferenceStyle As XlReferenceStyle = XlReferenceStyle.xlA1, Optional ByVal External As Object = Nothing, Optional ByVal RelativeTo As Object = Nothing) As String
            Get
                ' All five arguments are ignored, and the result is always absolute A1 text. Excel
                ' honours the relative, R1C1 and external forms.
                Dim Areas As New List(Of String)
                For Each P In Parts
                    If P(1) = 1 And P(3) = Worksheet.MaxColumn Then
                        Areas.Add("$" & P(0) & ":$" & P(2))
                    ElseIf P(0) = 1 And P(2) = Worksheet.MaxRow Then
                        Areas.Add("$" & ColumnLetters(P(1)) & ":$" & ColumnLetters(P(3)))
                    ElseIf P(0) = P(2) And P(1) = P(3) Then
                        Areas.Add("$" & ColumnLetters(P(1)) & "$" & P(0))
                    Else
                        Areas.Add("$" & ColumnLetters(P(1)) & "$" & P(0) & ":$" & ColumnLetters(P(3)) & "$" & P(2))
                    End If
                Next
                Return String.Join(",", Areas)
            End Get
        End Property

        Public ReadOnly Property Row As Integer
            Get
                Return CInt(Parts(0)(0))
            End Get
        End Property

        Public ReadOnly Property Column As Integer
            Get
                Return CInt(Parts(0)(1))
            End Get
        End Property

        Public ReadOnly Property EntireRow As Range
            Get
                Return New Range(Sheet, Parts.Select(Function(p) New Long() {p(0), 1, p(2), Worksheet.MaxColumn}).ToList(), RangeMode.Rows)
            End Get
        End Property

        Public ReadOnly Property EntireColumn As Range
            Get
                Return New Range(Sheet, Parts.Select(Function(p) New Long() {1, p(1), Worksheet.MaxRow, p(3)}).ToList(), RangeMode.Columns)
            End Get
        End Property

        Public ReadOnly Property Rows As Range
            Get
                Return New Range(Sheet, Parts, RangeMode.Rows)
            End Get
        End Property

        Public ReadOnly Property Columns As Range
            Get
                Return New Range(Sheet, Parts, RangeMode.Columns)
            End Get
        End Property

        Public ReadOnly Property Areas As Areas
            Get
                Return New Areas(Parts.Select(Function(p) New Range(Sheet, p(0), p(1), p(2), p(3))).ToList())
            End Get
        End Property

        ''' <summary>Rows, columns or cells of the first area, as the range was reached.</summary>
        Public ReadOnly Property Count As Integer
            Get
                Dim P = Parts(0)
                Select Case Mode
                    Case RangeMode.Rows : Return CInt(P(2) - P(0) + 1)
                    Case RangeMode.Columns : Return CInt(P(3) - P(1) + 1)
                    Case Else : Return CInt((P(2) - P(0) + 1) * (P(3) - P(1) + 1))
                End Select
            End Get
        End Property

        ''' <summary>
        ''' Rows(n) or Rows("5:7"), Columns(n) or Columns("C:D"), Cells(row, column): relative to
        ''' the top-left of the range.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal RowIndex As Object, Optional ByVal ColumnIndex As Object = Nothing) As Range
            Get
                Dim P = Parts(0)
                If TypeOf RowIndex Is String Then
                    Dim Area = Parse(Sheet, CStr(RowIndex)).Parts(0)
                    If Mode = RangeMode.Rows Then Return New Range(Sheet, P(0) + Area(0) - 1, P(1), P(0) + Area(2) - 1, P(3), RangeMode.Rows)
                    If Mode = RangeMode.Columns Then Return New Range(Sheet, P(0), P(1) + Area(1) - 1, P(2), P(1) + Area(3) - 1, RangeMode.Columns)
                    Return New Range(Sheet, P(0) + Area(0) - 1, P(1) + Area(1) - 1, P(0) + Area(2) - 1, P(1) + Area(3) - 1)
                End If
                Dim Index = CLng(RowIndex)
                Select Case Mode
                    Case RangeMode.Rows
                        Return New Range(Sheet, P(0) + Index - 1, P(1), P(0) + Index - 1, P(3))
                    Case RangeMode.Columns
                        Return New Range(Sheet, P(0), P(1) + Index - 1, P(2), P(1) + Index - 1)
                    Case Else
                        If ColumnIndex Is Nothing Then
                            Dim Width = P(3) - P(1) + 1
                            Return New Range(Sheet, P(0) + (Index - 1) \ Width, P(1) + (Index - 1) Mod Width, P(0) + (Index - 1) \ Width, P(1) + (Index - 1) Mod Width)
                        End If
                        Return New Range(Sheet, P(0) + Index - 1, P(1) + CLng(ColumnIndex) - 1, P(0) + Index - 1, P(1) + CLng(ColumnIndex) - 1)
                End Select
            End Get
        End Property

        ''' <summary>Every cell position of the range; only for ranges small enough to list.</summary>
        Private Iterator Function Positions() As IEnumerable(Of Long())
            For Each P In Parts
                For R As Long = P(0) To P(2)
                    For C As Long = P(1) To P(3)
                        Yield New Long() {R, C}
                    Next
                Next
            Next
        End Function

        Private ReadOnly Property IsSmall As Boolean
            Get
                Return Parts.Sum(Function(p) (p(2) - p(0) + 1) * (p(3) - p(1) + 1)) <= 200000
            End Get
        End Property

        Friend Function Contains(ByVal R As Long, ByVal C As Long) As Boolean
            Return Parts.Any(Function(p) R >= p(0) And R <= p(2) And C >= p(1) And C <= p(3))
        End Function

        ''' <summary>
        ''' Empty is Nothing. Text set with a leading apostrophe is kept as text without it, other
        ''' text that reads as a number becomes a Double, and "" empties the cell.
        ''' </summary>
        Public Property Value(Optional ByVal RangeValueDataType As Object = Nothing) As Object
            Get
                ' Only the top-left cell is read. Excel returns a two-dimensional array for a
                ' range of several cells.
                Dim Cell = Sheet.GetCell(Row, Column, False)
                Return If(Cell Is Nothing, Nothing, Cell.Value)
            End Get
            Set(ByVal NewValue As Object)
                ' Text starting with "=" is kept as text, not a formula, and dates and percentages
                ' are not recognised. An array is stored whole in each cell, where Excel spreads
                ' its elements over the cells.
                Dim Stored As Object = NewValue
                If TypeOf NewValue Is String Then
                    Dim Text = CStr(NewValue)
                    Dim Number As Double
                    If Text = "" Then
                        Stored = Nothing
                    ElseIf Text.StartsWith("'") Then
                        Stored = Text.Substring(1)
                    ElseIf Double.TryParse(Text, NumberStyles.Float, CultureInfo.InvariantCulture, Number) Then
                        Stored = Number
                    End If
                End If
                For Each Pos In Positions()
                    Sheet.GetCell(Pos(0), CInt(Pos(1)), True).Value = Stored
                Next
                App.OnSheetChange(Sheet, Me)
            End Set
        End Property

        Public ReadOnly Property Font As Font
            Get
                Return New Font(Me)
            End Get
        End Property

        Public ReadOnly Property Interior As Interior
            Get
                Return New Interior(Me)
            End Get
        End Property

        Public ReadOnly Property Borders(ByVal Index As XlBordersIndex) As Border
            Get
                Return New Border(Me, Index)
            End Get
        End Property

        Friend Sub SetFormat(ByVal Setter As Action(Of CellData), ByVal Name As String, ByVal NewValue As Object)
            If IsSmall And Setter IsNot Nothing Then
                For Each Pos In Positions()
                    Setter(Sheet.GetCell(Pos(0), CInt(Pos(1)), True))
                Next
            Else
                ' A range of more than 200000 cells only records the format by address, and its
                ' cells never show it. For example, Font.Bold set on column A (1048576 cells) then
                ' reads False for A1 here, while Excel applies the format to every cell.
                Sheet.StoredFormats(Address() & "|" & Name) = NewValue
            End If
        End Sub

        Public WriteOnly Property WrapText As Object
            Set(ByVal value As Object)
                ' WrapText and VerticalAlignment are write-only here and are never applied to
                ' cells. In Excel they are readable properties of the range.
                SetFormat(Nothing, "WrapText", value)
            End Set
        End Property

        Public WriteOnly Property VerticalAlignment As Object
            Set(ByVal value As Object)
                SetFormat(Nothing, "VerticalAlignment", value)
            End Set
        End Property

        Public Property ColumnWidth As Object
            Get
                ' Gives the width of the first column. Excel gives Null when the columns of the
                ' range differ in width.
                Return Sheet.ColumnWidth(Column)
            End Get
            Set(ByVal value As Object)
                For C As Integer = Column To LastColumn
                    Sheet.Widths(C) = CDbl(value)
                Next
            End Set
        End Property

        ''' <summary>Widths from the longest text of each column (its longest line).</summary>
        Public Sub AutoFit()
            For C As Integer = Column To LastColumn
                Dim Longest As Integer = 0
                For Each Entry In Sheet.Data
                    If Worksheet.KeyColumn(Entry.Key) = C AndAlso Entry.Value.Value IsNot Nothing Then
                        ' Widths come from character counts of the stored text. Excel measures the
                        ' rendered text in the cell's font.
                        Longest = Math.Max(Longest, CStr(Entry.Value.Value).Split(CChar(vbLf)).Max(Function(l) l.Length))
                    End If
                Next
                Sheet.Widths(C) = Math.Max(8.43, Math.Min(255, Longest + 1))
            Next
        End Sub

        Public Sub [Select]()
            If Sheet.Book.ActiveSheet IsNot Sheet Or App.ActiveBook IsNot Sheet.Book Then
                Throw New InvalidOperationException("Select method of Range class failed")
            End If
            Sheet.SelectedRange = New Range(Sheet, Parts, RangeMode.Cells)
            App.OnSelectionChange(Sheet, Sheet.SelectedRange)
        End Sub

        Private ReadOnly Property IsWholeRows As Boolean
            Get
                Return Parts(0)(1) = 1 And Parts(0)(3) = Worksheet.MaxColumn
            End Get
        End Property

        Private ReadOnly Property IsWholeColumns As Boolean
            Get
                Return Parts(0)(0) = 1 And Parts(0)(2) = Worksheet.MaxRow
            End Get
        End Property

        ''' <summary>Inserts whole rows or columns (as many as the range spans) and shifts the rest.</summary>
        Public Function Insert(Optional ByVal Shift As Object = Nothing, Optional ByVal CopyOrigin As Object = Nothing) As Object
            If IsWholeRows Then
                Sheet.Shift(True, Row, LastRow - Row + 1)
            ElseIf IsWholeColumns Then
                Sheet.Shift(False, Column, LastColumn - Column + 1)
            Else
                ' Shift and CopyOrigin are ignored, and only whole rows or columns move. Excel
                ' also inserts cells into part of a row, shifting the rest right or down.
                Throw New NotSupportedException("Insert of part of a row")
            End If
            Return True
        End Function

        Public Function Delete(Optional ByVal Shift As Object = Nothing) As Object
            If IsWholeRows Then
                Sheet.Shift(True, Row, -(LastRow - Row + 1))
            ElseIf IsWholeColumns Then
                Sheet.Shift(False, Column, -(LastColumn - Column + 1))
            Else
                ' Deleting part of a row is refused here. Excel removes such cells and shifts the
                ' rest left or up.
                Throw New NotSupportedException("Delete of part of a row")
            End If
            Return True
        End Function

        Public Function Clear() As Object
            For Each K In Sheet.Data.Keys.ToList()
                If Contains(Worksheet.KeyRow(K), Worksheet.KeyColumn(K)) Then Sheet.Data.Remove(K)
            Next
            App.OnSheetChange(Sheet, Me)
            Return True
        End Function

        Public Function Copy(Optional ByVal Destination As Object = Nothing) As Object
            ' Destination is ignored, and nothing reaches the system clipboard. Excel copies
            ' straight into Destination when one is given.
            App.Clipboard = Me
            Return True
        End Function

        ''' <summary>Values and formats of the copied range, with this cell as its top-left.</summary>
        Public Function PasteSpecial(Optional ByVal Paste As XlPasteType = XlPasteType.xlPasteAll, Optional ByVal Operation As Object = Nothing, Optional ByVal SkipBlanks As Object = Nothing, Optional ByVal Transpose As Object = Nothing) As Object
            ' Paste, Operation, SkipBlanks and Transpose are ignored, so values, bold and fill
            ' colour are always pasted as they are. Excel pastes only what these arguments select.
            Dim Source = App.Clipboard
            If Source Is Nothing Then Throw New InvalidOperationException("Nothing to paste")
            Dim P = Source.Parts(0)
            Dim Copies As New List(Of KeyValuePair(Of Long, CellData))
            For Each Entry In Source.Sheet.Data
                Dim R = Worksheet.KeyRow(Entry.Key), C = Worksheet.KeyColumn(Entry.Key)
                If Source.Contains(R, C) Then
                    Copies.Add(New KeyValuePair(Of Long, CellData)(Worksheet.Key(R - P(0) + Row, CInt(C - P(1) + Column)), New CellData With {.Value = Entry.Value.Value, .Bold = Entry.Value.Bold, .Color = Entry.Value.Color}))
                End If
            Next
            Dim Target As New Range(Sheet, Row, Column, Row + P(2) - P(0), Column + P(3) - P(1))
            For Each K In Sheet.Data.Keys.ToList()
                If Target.Contains(Worksheet.KeyRow(K), Worksheet.KeyColumn(K)) Then Sheet.Data.Remove(K)
            Next
            For Each Entry In Copies
                Sheet.Data(Entry.Key) = Entry.Value
            Next
            App.OnSheetChange(Sheet, Target)
            Return True
        End Function
    End Class

    Public Class Areas
        Private ReadOnly List As List(Of Range)

        Friend Sub New(ByVal List As List(Of Range))
            Me.List = List
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return List.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Index As Integer) As Range
            Get
                Return List(Index - 1)
            End Get
        End Property
    End Class

    Public Class Font
        Private ReadOnly Target As Range

        Friend Sub New(ByVal Target As Range)
            Me.Target = Target
        End Sub

        Public Property Bold As Object
            Get
                Dim Cell = Target.Sheet.GetCell(Target.Row, Target.Column, False)
                ' Gives the state of the top-left cell only. Excel gives Null when the range mixes
                ' bold and plain cells.
                Return Cell IsNot Nothing AndAlso Cell.Bold
            End Get
            Set(ByVal value As Object)
                Target.SetFormat(Sub(c) c.Bold = CBool(value), "Bold", value)
            End Set
        End Property
    End Class

    Public Class Interior
        Private ReadOnly Target As Range

        Friend Sub New(ByVal Target As Range)
            Me.Target = Target
        End Sub

        ''' <summary>Excel's BGR number (red + green * 256 + blue * 65536); white when unset.</summary>
        Public Property Color As Object
            Get
                Dim Cell = Target.Sheet.GetCell(Target.Row, Target.Column, False)
                Return CDbl(If(Cell Is Nothing OrElse Not Cell.Color.HasValue, 16777215, Cell.Color.Value))
            End Get
            Set(ByVal value As Object)
                Target.SetFormat(Sub(c) c.Color = CInt(value), "Color", value)
            End Set
        End Property
    End Class

    Public Class Border
        Private ReadOnly Target As Range
        Private ReadOnly Index As XlBordersIndex

        Friend Sub New(ByVal Target As Range, ByVal Index As XlBordersIndex)
            Me.Target = Target
            Me.Index = Index
        End Sub

        Public WriteOnly Property LineStyle As Object
            Set(ByVal value As Object)
                ' Border settings are only recorded by address and cannot be read back. Excel's
                ' border properties are readable and are drawn on the cells.
                Target.SetFormat(Nothing, "Border" & CInt(Index) & "LineStyle", value)
            End Set
        End Property

        Public WriteOnly Property Weight As Object
            Set(ByVal value As Object)
                Target.SetFormat(Nothing, "Border" & CInt(Index) & "Weight", value)
            End Set
        End Property

        Public WriteOnly Property ColorIndex As Object
            Set(ByVal value As Object)
                Target.SetFormat(Nothing, "Border" & CInt(Index) & "ColorIndex", value)
            End Set
        End Property
    End Class
End Namespace
