' Wraps the Excel application object in AddInGlobalVariables.ExcelApplication with small helpers
' that read and write cells, change the selection, insert and delete rows, columns and sheets, and
' format ranges. Most public routines set the current thread's culture to en-US on entry and
' restore AddInGlobalVariables.OriginalCultureInfo in a Finally block. That way the late-bound
' Excel calls and the value conversions run under US culture, and the add-in's saved culture comes
' back whether the call succeeds or throws. Most failures go to ExceptionHandler.HandleException
' and then become a sentinel result such as Nothing, False, -1 or True. Several routines swallow
' errors without reporting them. DeleteSheetSilently and IsThereAWorkBook have no culture switch.
Imports System.Runtime.InteropServices
Imports System.Threading
Imports System.Globalization
Imports System.Reflection
Imports Microsoft.Office.Interop

''' <summary>
''' Friend, so these helpers are reachable only from inside this assembly; every routine acts on the
''' one shared application object rather than on one passed in.
''' </summary>
Friend Module ExcelObjectsHandlers 

    ' Common support routines
#Region "Support Routines"

    ' Description	:	Verifies that Cell Location is Value
    ' Inputs		:	Row, Column
    ' Outputs		:	Returns True if Row Location and Column Location are Valid Values
    '  Book Page	:	0000
    Private Function ValidCellLoc(ByVal Row As Long, ByVal Column As Integer) As Boolean
        ' Excel rows and columns are 1-based, so both must be positive: (5, 3) passes, while (0,
        ' 3) or (5, 0) fail. And evaluates both sides, which costs nothing here.
        Return (Row > 0) And (Column > 0)
    End Function

    ' Description	:	Verifies that Add location is Valid
    ' Inputs		:	Location
    ' Outputs		:	Returns True Location is Valid Value
    '  Book Page	:	0000
    Private Function ValidRowOrColumnLoc(ByVal Row As Long) As Boolean
        ' Also used for column numbers by SelectColumn and InsertColumn, where the Integer or Long
        ' argument simply lands in this Long parameter.
        Return (Row > 0)
    End Function

    ' Description   :   Sets Current Thread Used to US Culture Info
    ' Inputs        :   None
    ' Outputs       :   Current Thread is Using US Culture
    ' BookPage      :   0000
    Private Sub SetUSCultureInfo()
        ' Changes the culture of the calling thread only, and does so on every call to a public
        ' routine.
        Thread.CurrentThread.CurrentCulture = New CultureInfo("en-US")
    End Sub

    ' Description   :   Resets Current Thread's Culture Info to Local Machine
    ' Inputs        :   None
    ' Outputs       :   Current Thread using Local Machine Settings
    ' BookPage      :   0000
    Private Sub ResetCultureInfo()
        ' Restores the culture saved in AddInGlobalVariables, not whatever the thread had on
        ' entry. So when one routine here calls another (as SetColumnWidth calls
        ' GetActiveSheetName), the rest of the outer routine runs under the saved culture.
        Thread.CurrentThread.CurrentCulture = AddInGlobalVariables.OriginalCultureInfo
    End Sub

#End Region

    ' Public Routines
#Region "Public Routines"

    ''' <summary>
    ''' Returns the top row of the selection's first area. A selection made of whole columns has the
    ''' same A1 address as its EntireColumn ("$C:$C" on both sides), so it gives -1, while C5:D7
    ''' gives 5. A selection that is not a Range (for example a shape) makes the cast throw, which
    ''' also gives -1, with nothing reported.
    ''' </summary>
    Public Function GetSelectedRow() As Long
        Try
            SetUSCultureInfo()

            Dim Selection As Excel.Range = CType(AddInGlobalVariables.ExcelApplication.Selection, Excel.Range)

            ' Check if we have a valid selection area
            If (Selection.Address(, , Excel.XlReferenceStyle.xlA1) _
                    <> Selection.EntireColumn.Address(, , Excel.XlReferenceStyle.xlA1)) Then
                ' For a multi-area selection this is the row of the first area only.
                Return Selection.Row()
            Else
                Return -1
            End If
        Catch objException As Exception
            Return -1
        Finally
            ResetCultureInfo()
        End Try
    End Function

    ''' <summary>
    ''' Mirror of GetSelectedRow for columns: whole-row selections, where the address equals the
    ''' EntireRow address, and failed casts both give -1 without a report; B4:D9 gives 2.
    ''' </summary>
    Public Function GetSelectedColumn() As Integer
        Try
            SetUSCultureInfo()

            Dim Selection As Excel.Range = CType(AddInGlobalVariables.ExcelApplication.Selection, Excel.Range)

            ' Check if we have a valid selection area
            If (Selection.Address(, , Excel.XlReferenceStyle.xlA1) _
                    <> Selection.EntireRow.Address(, , Excel.XlReferenceStyle.xlA1)) Then
                Return Selection.Column()
            Else
                Return -1
            End If
        Catch objException As Exception
            Return -1
        Finally
            ResetCultureInfo()
        End Try
    End Function

    ''' <summary>
    ''' Collects the row numbers of every area in a possibly multi-area selection, skipping areas
    ''' that are whole columns. A row is kept only when it lies after TPStartRow and no further than
    ''' TPLastRow. With TPStartRow 3 and TPLastRow 10, selecting A2:A5 yields 4 and 5. When no row
    ''' qualifies, the array is never created and Nothing comes back, the same value returned after
    ''' an error.
    ''' </summary>
    Public Function GetSelectedRows() As Long()
        Try
            SetUSCultureInfo()

            Dim SelectedRowNumber As Long
            Dim RowArray() As Long = Nothing
            ' No explicit cast here; the late-bound Selection is assigned straight to a Range, and
            ' a non-Range selection fails here or at Areas and ends in the silent Nothing return.
            Dim TargetSelection As Excel.Range = AddInGlobalVariables.ExcelApplication.Selection

            ' Check if we have a valid selection area
            For CurrentArea As Integer = 1 To TargetSelection.Areas.Count
                If (TargetSelection.Areas.Item(CurrentArea).Address(, , Excel.XlReferenceStyle.xlA1) _
                        <> TargetSelection.Areas.Item(CurrentArea).EntireColumn.Address(, , Excel.XlReferenceStyle.xlA1)) Then
                    ' Rows.Count is taken per area, so each area contributes its own rows in
                    ' top-to-bottom order, areas in the order Excel lists them.
                    For CurrentRow As Integer = 1 To TargetSelection.Areas.Item(CurrentArea).Rows.Count
                        SelectedRowNumber = TargetSelection.Areas.Item(CurrentArea).Rows.Item(CurrentRow).Row
                        ' Lower bound exclusive, upper bound inclusive: row TPStartRow itself is
                        ' never returned, row TPLastRow is.
                        If (SelectedRowNumber > AddInGlobalVariables.TPStartRow And SelectedRowNumber <= AddInGlobalVariables.TPLastRow) Then
                            AddToLongDynamicArray(SelectedRowNumber, RowArray)
                        End If
                    Next
                End If
            Next

            Return RowArray
        Catch objException As Exception
            Return Nothing
        Finally
            ResetCultureInfo()
        End Try
    End Function

    ''' <summary>
    ''' Column counterpart of GetSelectedRows: areas that are whole rows are skipped. A column is
    ''' kept only when it lies after TPStartColumn + 1 and no further than TPLastColumn. With
    ''' TPStartColumn 2 and TPLastColumn 8, selecting B1:E1 yields 4 and 5. The result is Nothing
    ''' when nothing qualifies or on error.
    ''' </summary>
    Public Function GetSelectedColumns() As Integer()
        Try
            SetUSCultureInfo()

            Dim SelectedColumnNumber As Integer
            Dim TargetSelection As Excel.Range = AddInGlobalVariables.ExcelApplication.Selection
            Dim ColumnArray() As Integer = Nothing

            ' Check if we have a valid selection area
            For CurrentArea As Integer = 1 To TargetSelection.Areas.Count
                If (TargetSelection.Areas.Item(CurrentArea).Address(, , Excel.XlReferenceStyle.xlA1) _
                        <> TargetSelection.Areas.Item(CurrentArea).EntireRow.Address(, , Excel.XlReferenceStyle.xlA1)) Then
                    For CurrentColumn As Integer = 1 To TargetSelection.Areas.Item(CurrentArea).Columns.Count
                        SelectedColumnNumber = TargetSelection.Areas.Item(CurrentArea).Columns.Item(CurrentColumn).Column
                        ' The + 1 pushes the lower bound one column further than the row version
                        ' does, so columns TPStartColumn + 1 and below are all excluded.
                        If (SelectedColumnNumber > AddInGlobalVariables.TPStartColumn + 1 And SelectedColumnNumber <= AddInGlobalVariables.TPLastColumn) Then
                            AddToIntDynamicArray(SelectedColumnNumber, ColumnArray)
                        End If
                    Next
                End If
            Next

            Return ColumnArray
        Catch objException As Exception
            Return Nothing
        Finally
            ResetCultureInfo()
        End Try
    End Function

    ''' <summary>
    ''' Returns Nothing for a non-positive row or column or for a sheet name that is Nothing or
    ''' empty, since VB compares an empty string equal to Nothing. The cell's Value is converted to
    ''' String on return, under en-US culture. A number such as 1.5 therefore comes back as "1.5"
    ''' whatever the machine's locale, and an empty cell comes back as Nothing.
    ''' </summary>
    Public Function GetCellValue(ByVal SheetName As String, ByVal Row As Long, ByVal Column As Integer) As String
        Try
            SetUSCultureInfo()

            If (ValidCellLoc(Row, Column) = True AndAlso (SheetName <> Nothing)) Then
                Return AddInGlobalVariables.ExcelApplication.Sheets(SheetName).Cells(Row, Column).Value
            Else
                Return Nothing
            End If
        Catch objException As Exception
            ExceptionHandler.HandleException(objException, Nothing)
            Return Nothing
        Finally
            ResetCultureInfo()
        End Try
    End Function

    ''' <summary>
    ''' -1 marks a reported failure, such as no workbook being open.
    ''' </summary>
    Public Function GetActiveWorkbookSheetCount() As Integer
        Try
            SetUSCultureInfo()
            Return AddInGlobalVariables.ExcelApplication.ActiveWorkbook.Sheets.Count
        Catch objException As Exception
            ExceptionHandler.HandleException(objException, Nothing)
            Return -1
        Finally
            ResetCultureInfo()
        End Try
    End Function

    ''' <summary>
    ''' SheetNumber is a 1-based position in the Sheets collection, which counts chart sheets as
    ''' well as worksheets; an out-of-range number is reported and gives Nothing.
    ''' </summary>
    Public Function GetSheetName(ByVal SheetNumber As Integer) As String
        Try
            SetUSCultureInfo()
            Return AddInGlobalVariables.ExcelApplication.ActiveWorkbook.Sheets(SheetNumber).Name()
        Catch objException As Exception
            ExceptionHandler.HandleException(objException, Nothing)
            Return Nothing
        Finally
            ResetCultureInfo()
        End Try
    End Function

    ''' <summary>
    ''' This routine has no culture switch and no Catch. An exception from Delete goes straight to
    ''' the caller, after the alerts are turned back on.
    ''' </summary>
    Public Sub DeleteSheetSilently(ByVal SheetName As String)
        ' Turning alerts off suppresses Excel's delete confirmation, so the sheet goes without a
        ' prompt; the Finally turns them back on even when Delete throws.
        AddInGlobalVariables.ExcelApplication.DisplayAlerts = False
        Try
            ' Looks the name up in Worksheets, so a chart sheet of that name is not found.
            AddInGlobalVariables.ExcelApplication.Worksheets(SheetName).Delete()
        Finally
            AddInGlobalVariables.ExcelApplication.DisplayAlerts = True
        End Try
    End Sub

    ''' <summary>
    ''' With a valid location and a sheet name, writes to that sheet. With a Nothing or empty name,
    ''' it writes to Application.Cells, which is the active sheet. False means either a non-positive
    ''' row or column (unreported) or a reported Excel error.
    ''' </summary>
    Public Function SetCellValue(ByVal SheetName As String, ByVal Row As Long, ByVal Column As Integer, ByVal Value As String) As Boolean
        Try
            SetUSCultureInfo()

            If (ValidCellLoc(Row, Column) = True) Then
                If (SheetName <> Nothing) Then
                    CType(AddInGlobalVariables.ExcelApplication.Sheets(SheetName).Cells(Row, Column), Excel.Range).Value = Value
                    Return True
                Else
                    CType(AddInGlobalVariables.ExcelApplication.Cells(Row, Column), Excel.Range).Value = Value
                    Return True
                End If
            Else
                Return False
            End If
        Catch objException As Exception
            ExceptionHandler.HandleException(objException, Nothing)
            Return False
        Finally
            ResetCultureInfo()
        End Try
    End Function

    ''' <summary>
    ''' Invalid coordinates or a missing sheet name make this a silent no-op; an Excel failure to
    ''' select is reported and swallowed.
    ''' </summary>
    Public Sub SelectCell(ByVal SheetName As String, ByVal Row As Long, ByVal Column As Integer)
        Try
            SetUSCultureInfo()
            If (ValidCellLoc(Row, Column) = True AndAlso (SheetName <> Nothing)) Then
                AddInGlobalVariables.ExcelApplication.Sheets(SheetName).Cells(Row, Column).Select()
            End If
        Catch objException As Exception
            ExceptionHandler.HandleException(objException, Nothing)
        Finally
            ResetCultureInfo()
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern as SelectCell for a whole row: a non-positive row or missing sheet name does
    ''' nothing and reports nothing.
    ''' </summary>
    Public Sub SelectRow(ByVal SheetName As String, ByVal Row As Long)
        Try
            SetUSCultureInfo()
            If ValidRowOrColumnLoc(Row) = True AndAlso (SheetName <> Nothing) Then
                AddInGlobalVariables.ExcelApplication.Sheets(SheetName).Rows(Row).Select()
            End If
        Catch objException As Exception
            ExceptionHandler.HandleException(objException, Nothing)
        Finally
            ResetCultureInfo()
        End Try
    End Sub

    ''' <summary>
    ''' Whole-column version; the column number is checked with the same positive-only rule as rows.
    ''' </summary>
    Public Sub SelectColumn(ByVal SheetName As String, ByVal Column As Integer)
        Try
            SetUSCultureInfo()
            If ValidRowOrColumnLoc(Column) = True AndAlso (SheetName <> Nothing) Then
                AddInGlobalVariables.ExcelApplication.Sheets(SheetName).Columns(Column).Select()
            End If
        Catch objException As Exception
            ExceptionHandler.HandleException(objException, Nothing)
        Finally
            ResetCultureInfo()
        End Try
    End Sub

    ''' <summary>
    ''' Nothing marks a reported failure, for example when no workbook is open.
    ''' </summary>
    Public Function GetActiveSheetName() As String
        Try
            SetUSCultureInfo()
            Return AddInGlobalVariables.ExcelApplication.ActiveSheet.Name()
        Catch objException As Exception
            ExceptionHandler.HandleException(objException, Nothing)
            Return Nothing
        Finally
            ResetCultureInfo()
        End Try
    End Function

    ''' <summary>
    ''' Excel refuses duplicate names and names with characters it forbids; that refusal is reported
    ''' and the sheet keeps its old name.
    ''' </summary>
    Public Sub SetActiveSheetName(ByVal NewActiveSheetName As String)
        Try
            SetUSCultureInfo()
            AddInGlobalVariables.ExcelApplication.ActiveSheet.Name() = NewActiveSheetName
        Catch objException As Exception
            ExceptionHandler.HandleException(objException, Nothing)
        Finally
            ResetCultureInfo()
        End Try
    End Sub

    ''' <summary>
    ''' For newRowLoc 5 this builds the range "5:5"; Insert shifts the old row 5 and everything
    ''' below it down by one. False without a report for a non-positive row or missing sheet name.
    ''' </summary>
    Public Function InsertRow(ByVal SheetName As String, ByVal newRowLoc As Long) As Boolean
        Try
            SetUSCultureInfo()

            'Ensure argument values are good.
            If ValidRowOrColumnLoc(newRowLoc) = True AndAlso (SheetName <> Nothing) Then
                AddInGlobalVariables.ExcelApplication.Sheets(SheetName).Rows(newRowLoc & ":" & newRowLoc).Insert()
                Return True
            Else
                Return False
            End If

        Catch objException As Exception
            ExceptionHandler.HandleException(objException, Nothing)
            Return False
        Finally
            ResetCultureInfo()
        End Try
    End Function

    Public Function InsertColumn(ByVal SheetName As String, ByVal newColumnLoc As Long) As Boolean
        ' Column number to letters: 3 gives "C" and 28 gives "AB", so the range string for 3 is
        ' "C:C". It is worked out before the Try and before the location is checked.
        Dim strColName As String = TestplanSupport.GetColumnString(CInt(newColumnLoc))

        ' An argument too large for Integer makes CInt above throw OverflowException before this
        ' Try, so that error reaches the caller unreported and unaffected by the culture switch.
        Try
            SetUSCultureInfo()

            'Ensure argument values are good.
            If ValidRowOrColumnLoc(newColumnLoc) = True AndAlso (SheetName <> Nothing) Then
                ' The inserted column takes the given position and the existing column there moves
                ' one to the right.
                AddInGlobalVariables.ExcelApplication.Sheets(SheetName).Columns(strColName & ":" & strColName).EntireColumn.Insert()
                Return True
            Else
                Return False
            End If

        Catch objException As Exception
            ExceptionHandler.HandleException(objException, Nothing)
            Return False
        Finally
            ResetCultureInfo()
        End Try
    End Function

    ''' <summary>
    ''' Unlike GetSelectedRow, a selection that is not a Range is reported here before Nothing is
    ''' returned.
    ''' </summary>
    Public Function GetSelection() As Excel.Range
        Try
            SetUSCultureInfo()
            Return CType(AddInGlobalVariables.ExcelApplication.Selection, Excel.Range)
        Catch objException As Exception
            ExceptionHandler.HandleException(objException, Nothing)
            Return Nothing
        Finally
            ResetCultureInfo()
        End Try
    End Function

    ''' <summary>
    ''' AreaNumber is 1-based; 0 or a number above the area count returns Nothing without a report.
    ''' Or evaluates both tests, so Areas.Count is read even for AreaNumber 0.
    ''' </summary>
    Public Function GetSelectionArea(ByVal AreaNumber As Integer) As Excel.Range
        Try
            SetUSCultureInfo()
            If (AreaNumber < 1 Or AreaNumber > AddInGlobalVariables.ExcelApplication.Selection.Areas.Count) Then
                Return Nothing
            Else
                Return AddInGlobalVariables.ExcelApplication.Selection.Areas(AreaNumber)
            End If
        Catch objException As Exception
            ExceptionHandler.HandleException(objException, Nothing)
            Return Nothing
        Finally
            ResetCultureInfo()
        End Try
    End Function

    ''' <summary>
    ''' A Nothing or empty sheet name falls back to the active sheet. Widths above 255, Excel's
    ''' column width limit, are capped at 255. With CheckCurrentWidth the column is only ever
    ''' widened: a current width of 30 with NewWidth 20 is left at 30, while NewWidth 40 sets 40.
    ''' Exit Sub and Return inside the Try still run the Finally.
    ''' </summary>
    Public Sub SetColumnWidth(ByVal SheetName As String, ByVal ColumnNumber As Integer, ByVal NewWidth As Integer, _
                                Optional ByVal CheckCurrentWidth As Boolean = False)
        Try
            SetUSCultureInfo()
            If SheetName = Nothing Then SheetName = GetActiveSheetName()
            If NewWidth > 255 Then NewWidth = 255
            ' And does not short-circuit, so the current width is read even when CheckCurrentWidth
            ' is False; a bad sheet name therefore fails here and is reported.
            If CheckCurrentWidth = True And _
                    AddInGlobalVariables.ExcelApplication.Sheets(SheetName).Columns(ColumnNumber).ColumnWidth() > NewWidth Then Exit Sub
            AddInGlobalVariables.ExcelApplication.Sheets(SheetName).Columns(ColumnNumber).ColumnWidth() = NewWidth

            Return
        Catch objException As Exception
            ExceptionHandler.HandleException(objException, Nothing)
        Finally
            ResetCultureInfo()
        End Try
    End Sub

    ''' <summary>
    ''' Active-sheet overload; passing Nothing makes the main overload resolve the active sheet's
    ''' name.
    ''' </summary>
    Public Sub SetColumnWidth(ByVal ColumnNumber As Integer, ByVal NewWidth As Integer, _
                                Optional ByVal CheckCurrentWidth As Boolean = False)
        SetColumnWidth(Nothing, ColumnNumber, NewWidth, CheckCurrentWidth)
    End Sub

    ''' <summary>
    ''' ColumnWidth is a Double and the implicit conversion to Integer rounds to the nearest whole
    ''' number, halves to even: 8.43 gives 8, 10.5 gives 10. -1 marks a reported failure.
    ''' </summary>
    Public Function GetColumnWidth(ByVal SheetName As String, ByVal ColumnNumber As Integer) As Integer
        Try
            SetUSCultureInfo()
            Return AddInGlobalVariables.ExcelApplication.Sheets(SheetName).Columns(ColumnNumber).ColumnWidth()

        Catch objException As Exception
            ExceptionHandler.HandleException(objException, Nothing)
            Return -1
        Finally
            ResetCultureInfo()
        End Try
    End Function

    ''' <summary>
    ''' Sheets.Add places a new sheet in the active workbook and makes it the active sheet, which is
    ''' why the following lines can name and hide it through ActiveSheet. If the rename fails, for
    ''' example because of a duplicate name, the sheet stays with Excel's default name and the error
    ''' is reported.
    ''' </summary>
    Public Sub AddSheet(ByVal SheetName As String, Optional ByVal Invisible As Boolean = False)
        Try
            SetUSCultureInfo()
            AddInGlobalVariables.ExcelApplication.Sheets.Add()
            If SheetName <> Nothing Then
                AddInGlobalVariables.ExcelApplication.ActiveSheet.Name = SheetName
            End If
            If Invisible = True Then
                ' Very hidden sheets do not appear in Excel's Unhide dialog and can only be shown
                ' again from code.
                AddInGlobalVariables.ExcelApplication.ActiveSheet.visible = Excel.XlSheetVisibility.xlSheetVeryHidden
            End If
        Catch objException As Exception
            ExceptionHandler.HandleException(objException, Nothing)
        Finally
            ResetCultureInfo()
        End Try
    End Sub

    ''' <summary>
    ''' Returns the workbook's file name without its folder; Nothing after a reported failure.
    ''' </summary>
    Public Function GetActiveWorkbookName() As String
        Try
            SetUSCultureInfo()
            Return AddInGlobalVariables.ExcelApplication.ActiveWorkbook.Name
        Catch objException As Exception
            ExceptionHandler.HandleException(objException, Nothing)
            Return Nothing
        Finally
            ResetCultureInfo()
        End Try
    End Function

    ''' <summary>
    ''' A Nothing or empty sheet name does nothing. Rows below the deleted one move up by one.
    ''' </summary>
    Public Sub DeleteRow(ByVal SheetName As String, ByVal RowNum As Integer)
        Try
            SetUSCultureInfo()
            If SheetName = Nothing Then Exit Sub
            AddInGlobalVariables.ExcelApplication.Sheets(SheetName).Rows(RowNum).EntireRow.Delete()
            Return
        Catch objException As Exception
            ExceptionHandler.HandleException(objException, Nothing)
        Finally
            ResetCultureInfo()
        End Try
    End Sub

    ''' <summary>
    ''' Acts on the active sheet through Application.Rows.
    ''' </summary>
    Public Sub DeleteRow(ByVal RowNum As Integer)
        Try
            SetUSCultureInfo()
            AddInGlobalVariables.ExcelApplication.Rows(RowNum).EntireRow.Delete()
        Catch objException As Exception
            ExceptionHandler.HandleException(objException, Nothing)
        Finally
            ResetCultureInfo()
        End Try
    End Sub

    ''' <summary>
    ''' A Nothing or empty sheet name does nothing. Columns to the right of the deleted one move
    ''' left by one.
    ''' </summary>
    Public Sub DeleteColumn(ByVal SheetName As String, ByVal ColumnNum As Integer)
        Try
            SetUSCultureInfo()
            If SheetName = Nothing Then Exit Sub
            AddInGlobalVariables.ExcelApplication.Sheets(SheetName).Columns(ColumnNum).EntireColumn.Delete()
            Return
        Catch objException As Exception
            ExceptionHandler.HandleException(objException, Nothing)
        Finally
            ResetCultureInfo()
        End Try
    End Sub

    ''' <summary>
    ''' Acts on the active sheet through Application.Columns.
    ''' </summary>
    Public Sub DeleteColumn(ByVal ColumnNum As Integer)
        Try
            SetUSCultureInfo()
            AddInGlobalVariables.ExcelApplication.Columns(ColumnNum).EntireColumn.Delete()
        Catch objException As Exception
            ExceptionHandler.HandleException(objException, Nothing)
        Finally
            ResetCultureInfo()
        End Try
    End Sub

    ''' <summary>
    ''' Full path including the file name; errors return Nothing without a report. Same result as
    ''' GetWorkbookFullName.
    ''' </summary>
    Public Function GetActiveWorkBookFullName() As String
        Try
            SetUSCultureInfo()
            Return AddInGlobalVariables.ExcelApplication.ActiveWorkbook.FullName
        Catch objException As Exception
            Return Nothing
        Finally
            ResetCultureInfo()
        End Try
    End Function

    ''' <summary>
    ''' Reads the cell's fill as Excel's numeric Interior.Color and hands it to
    ''' ExcelColor2DrawingColor. On any error it returns the default Color structure (Color.Empty)
    ''' without a report.
    ''' </summary>
    Public Function GetCellColor(ByVal SheetName As String, ByVal Row As Long, ByVal Column As Integer) As Drawing.Color
        Try
            SetUSCultureInfo()
            Return ExcelColor2DrawingColor(AddInGlobalVariables.ExcelApplication.Sheets(SheetName).Cells(Row, Column).Interior.Color)
        Catch objException As Exception
            Return Nothing
        Finally
            ResetCultureInfo()
        End Try
    End Function

    Public Sub SetCellColor(ByVal SheetName As String, ByVal Row As Long, ByVal Column As Integer)
        Try
            SetUSCultureInfo()
            ExcelColor2DrawingColor(AddInGlobalVariables.ExcelApplication.Sheets(SheetName).Cells(Row, Column).Interior.Color)
            Return
        Catch objException As Exception
            ExceptionHandler.HandleException(objException, Nothing)
        Finally
            ResetCultureInfo()
        End Try
    End Sub

    ''' <summary>
    ''' Compares names case-insensitively through LCase, so "data" finds a sheet named "DATA". Only
    ''' Worksheets are searched, so chart sheets never match. False is also returned after a
    ''' reported error.
    ''' </summary>
    Public Function SheetExists(ByVal SheetName As String) As Boolean
        Try
            SetUSCultureInfo()

            For Each WorksheetIndex As Excel.Worksheet In AddInGlobalVariables.ExcelApplication.Worksheets
                If LCase(WorksheetIndex.Name) = LCase(SheetName) Then Return True
            Next

            Return False
        Catch objException As Exception
            ExceptionHandler.HandleException(objException, Nothing)
            Return False
        Finally
            ResetCultureInfo()
        End Try
    End Function

    ''' <summary>
    ''' No Try and no culture switch: True only while Excel has an active workbook.
    ''' </summary>
    Public Function IsThereAWorkBook() As Boolean
        Return Not AddInGlobalVariables.ExcelApplication.ActiveWorkbook Is Nothing
    End Function

    ''' <summary>
    ''' Copies the range to the clipboard and leaves Excel in copy mode, ready for PasteRange.
    ''' DisableCopyCutMode ends that mode afterward.
    ''' </summary>
    Public Function CopyRange(ByVal SheetName As String, ByVal RangeString As String) As Boolean
        Try
            SetUSCultureInfo()
            AddInGlobalVariables.ExcelApplication.Sheets(SheetName).Range(RangeString).Copy()
            Return True
        Catch objException As Exception
            ExceptionHandler.HandleException(objException, Nothing)
            Return False
        Finally
            ResetCultureInfo()
        End Try
    End Function

    ''' <summary>
    ''' Pastes whatever is on the clipboard, with formats and formulas (xlPasteAll), using the given
    ''' cell as the top-left corner; it depends on a prior CopyRange or other copy.
    ''' </summary>
    Public Function PasteRange(ByVal SheetName As String, ByVal RowNum As Long, ByVal ColumnNum As Integer) As Boolean
        Try
            SetUSCultureInfo()
            AddInGlobalVariables.ExcelApplication.Sheets(SheetName).Cells(RowNum, ColumnNum).PasteSpecial(Excel.XlPasteType.xlPasteAll)
            Return True
        Catch objException As Exception
            ExceptionHandler.HandleException(objException, Nothing)
            Return False
        Finally
            ResetCultureInfo()
        End Try
    End Function

    ''' <summary>
    ''' Clear removes contents and formatting alike, not values alone.
    ''' </summary>
    Public Function ClearRange(ByVal SheetName As String, ByVal RangeString As String) As Boolean
        Try
            SetUSCultureInfo()
            AddInGlobalVariables.ExcelApplication.Sheets(SheetName).Range(RangeString).Clear()
            Return True
        Catch objException As Exception
            ExceptionHandler.HandleException(objException, Nothing)
            Return False
        Finally
            ResetCultureInfo()
        End Try
    End Function

    ''' <summary>
    ''' Failure is reported with a specific Excel-object message naming sheet selection, unlike the
    ''' generic Nothing passed elsewhere.
    ''' </summary>
    Public Sub SelectSheet(ByVal SheetName As String)
        Try
            SetUSCultureInfo()
            AddInGlobalVariables.ExcelApplication.Sheets(SheetName).Select()
        Catch objException As Exception
            ExceptionHandler.HandleException(objException, _
                MsgErrorHandler.GetErrorMsg(MsgErrorHandler.ErrorMsgEnum.excel_Object_error, "Sheet Selection", Nothing, Nothing))
        Finally
            ResetCultureInfo()
        End Try
    End Sub

    ''' <summary>
    ''' Returns a Range bound to the whole row, so changes made through it apply straight to the
    ''' sheet; Nothing after a reported error.
    ''' </summary>
    Public Function GetRowRange(ByVal SheetName As String, ByVal RowNumber As Long) As Excel.Range
        Try
            SetUSCultureInfo()
            Return AddInGlobalVariables.ExcelApplication.Sheets(SheetName).Rows(RowNumber)
        Catch objException As Exception
            ExceptionHandler.HandleException(objException, Nothing)
            Return Nothing
        Finally
            ResetCultureInfo()
        End Try
    End Function

    ''' <summary>
    ''' Whole-column counterpart of GetRowRange, addressed by number.
    ''' </summary>
    Public Function GetColumnRange(ByVal SheetName As String, ByVal ColumnNumber As Long) As Excel.Range
        Try
            SetUSCultureInfo()
            Return AddInGlobalVariables.ExcelApplication.Sheets(SheetName).Columns(ColumnNumber)
        Catch objException As Exception
            ExceptionHandler.HandleException(objException, Nothing)
            Return Nothing
        Finally
            ResetCultureInfo()
        End Try
    End Function

    ''' <summary>
    ''' Takes a column string such as "C:E" and returns those whole columns.
    ''' </summary>
    Public Function GetColumnsRange(ByVal SheetName As String, ByVal ColumnsRangeString As String) As Excel.Range
        Try
            SetUSCultureInfo()
            Return AddInGlobalVariables.ExcelApplication.Sheets(SheetName).Columns(ColumnsRangeString)
        Catch objException As Exception
            ExceptionHandler.HandleException(objException, Nothing)
            Return Nothing
        Finally
            ResetCultureInfo()
        End Try
    End Function

    ''' <summary>
    ''' The range string is added to the error report so a malformed address can be identified.
    ''' </summary>
    Public Function GetRange(ByVal SheetName As String, ByVal RangeString As String) As Excel.Range
        Try
            SetUSCultureInfo()
            Return AddInGlobalVariables.ExcelApplication.Sheets(SheetName).Range(RangeString)
        Catch objException As Exception
            ExceptionHandler.HandleException(objException, "Range String = " + RangeString)
            Return Nothing
        Finally
            ResetCultureInfo()
        End Try
    End Function

    ''' <summary>
    ''' Reads the freeze state of the active window, not of a named sheet; False after a reported
    ''' failure.
    ''' </summary>
    Public Function GetFreezePane() As Boolean
        Try
            SetUSCultureInfo()
            Return AddInGlobalVariables.ExcelApplication.ActiveWindow.FreezePanes()
        Catch objException As Exception
            ExceptionHandler.HandleException(objException, " retrieving window freeze pane")
            Return False
        Finally
            ResetCultureInfo()
        End Try
    End Function

    Public Sub SetFreezePane(ByVal NewValue As Boolean)
        Try
            SetUSCultureInfo()
            AddInGlobalVariables.ExcelApplication.ActiveWindow.FreezePanes() = NewValue
        Catch objException As Exception
            ExceptionHandler.HandleException(objException, " setting window freeze pane")
        Finally
            ResetCultureInfo()
        End Try
    End Sub

    ''' <summary>
    ''' A failure returns True, so a caller cannot tell an unreadable cell from a bold one.
    ''' </summary>
    Public Function IsCellFontBold(ByVal SheetName As String, ByVal Row As Long, ByVal Column As Integer) As Boolean
        Try
            SetUSCultureInfo()
            Return AddInGlobalVariables.ExcelApplication.Sheets(SheetName).Cells(Row, Column).Font.Bold()
        Catch objException As Exception
            ExceptionHandler.HandleException(objException, Nothing)
            Return True
        Finally
            ResetCultureInfo()
        End Try
    End Function

    Public Sub SetCellFontBold(ByVal SheetName As String, ByVal Row As Long, ByVal Column As Integer, ByVal Bold As Boolean)
        Try
            SetUSCultureInfo()
            AddInGlobalVariables.ExcelApplication.Sheets(SheetName).Cells(Row, Column).Font.Bold() = Bold
        Catch objException As Exception
            ExceptionHandler.HandleException(objException, Nothing)
        Finally
            ResetCultureInfo()
        End Try
    End Sub

    ''' <summary>
    ''' Temporarily sets the number of sheets in new workbooks to 1 so the new workbook starts with
    ''' one sheet, which becomes ActiveSheet and takes SheetName. The Finally puts back the count
    ''' read at the start, even when the add or the rename fails.
    ''' </summary>
    Public Function AddNewWorkbookWithSingleSheet(ByVal SheetName As String) As Boolean
        Dim SheetDefaultCount As Integer
        Try
            SetUSCultureInfo()

            SheetDefaultCount = AddInGlobalVariables.ExcelApplication.SheetsInNewWorkbook
            AddInGlobalVariables.ExcelApplication.SheetsInNewWorkbook = 1
            AddInGlobalVariables.ExcelApplication.Workbooks.Add()
            AddInGlobalVariables.ExcelApplication.ActiveSheet.Name = SheetName
            Return True
        Catch objException As Exception
            ExceptionHandler.HandleException(objException, Nothing)
            Return False
        Finally
            AddInGlobalVariables.ExcelApplication.SheetsInNewWorkbook = SheetDefaultCount
            ResetCultureInfo()
        End Try
    End Function

    ''' <summary>
    ''' Autofits the whole columns the range touches, not only the cells inside the range.
    ''' </summary>
    Public Sub AutofitColumnRange(ByRef TargetRange As Excel.Range)
        Try
            SetUSCultureInfo()
            TargetRange.EntireColumn.AutoFit()
        Catch objException As Exception
            ExceptionHandler.HandleException(objException, Nothing)
        Finally
            ResetCultureInfo()
        End Try
    End Sub

    ''' <summary>
    ''' Applies a thin, continuous, automatic-colour line to all four outer edges and to the inside
    ''' vertical and horizontal lines, giving a full grid.
    ''' </summary>
    Public Sub SetRangeBorderStyle(ByRef TargetRange As Excel.Range)
        Try
            SetUSCultureInfo()

            With TargetRange
                With .Borders(Excel.XlBordersIndex.xlEdgeLeft)
                    .LineStyle = Excel.XlLineStyle.xlContinuous
                    .Weight = Excel.XlBorderWeight.xlThin
                    .ColorIndex = Excel.Constants.xlAutomatic
                End With

                With .Borders(Excel.XlBordersIndex.xlEdgeTop)
                    .LineStyle = Excel.XlLineStyle.xlContinuous
                    .Weight = Excel.XlBorderWeight.xlThin
                    .ColorIndex = Excel.Constants.xlAutomatic
                End With

                With .Borders(Excel.XlBordersIndex.xlEdgeBottom)
                    .LineStyle = Excel.XlLineStyle.xlContinuous
                    .Weight = Excel.XlBorderWeight.xlThin
                    .ColorIndex = Excel.Constants.xlAutomatic
                End With

                With .Borders(Excel.XlBordersIndex.xlEdgeRight)
                    .LineStyle = Excel.XlLineStyle.xlContinuous
                    .Weight = Excel.XlBorderWeight.xlThin
                    .ColorIndex = Excel.Constants.xlAutomatic
                End With

                With .Borders(Excel.XlBordersIndex.xlInsideVertical)
                    .LineStyle = Excel.XlLineStyle.xlContinuous
                    .Weight = Excel.XlBorderWeight.xlThin
                    .ColorIndex = Excel.Constants.xlAutomatic
                End With

                With .Borders(Excel.XlBordersIndex.xlInsideHorizontal)
                    .LineStyle = Excel.XlLineStyle.xlContinuous
                    .Weight = Excel.XlBorderWeight.xlThin
                    .ColorIndex = Excel.Constants.xlAutomatic
                End With
            End With
        Catch objException As Exception
            ExceptionHandler.HandleException(objException, Nothing)
        Finally
            ResetCultureInfo()
        End Try
    End Sub

    ''' <summary>
    ''' Excel expects an OLE colour with red in the low byte, so ToOle converts it:
    ''' Color.FromArgb(0, 0, 255), pure blue, becomes 16711680.
    ''' </summary>
    Public Sub SetRangeInteriorColor(ByRef TargetRange As Excel.Range, ByVal NewColor As Color)
        Try
            SetUSCultureInfo()
            TargetRange.Interior.Color = System.Drawing.ColorTranslator.ToOle(NewColor)
        Catch objException As Exception
            ExceptionHandler.HandleException(objException, Nothing)
        Finally
            ResetCultureInfo()
        End Try
    End Sub

    ''' <summary>
    ''' AlignmentValue is an Excel constant such as xlTop or xlCenter, passed through unchanged.
    ''' </summary>
    Public Sub SetRangeVerticalAlignment(ByRef TargetRange As Excel.Range, ByVal AlignmentValue As Excel.Constants)
        Try
            SetUSCultureInfo()
            TargetRange.VerticalAlignment = AlignmentValue
        Catch objException As Exception
            ExceptionHandler.HandleException(objException, Nothing)
        Finally
            ResetCultureInfo()
        End Try
    End Sub

    Public Sub SetRangeWrapText(ByRef TargetRange As Excel.Range, ByVal NewWrapTextValue As Boolean)
        Try
            SetUSCultureInfo()
            TargetRange.WrapText = NewWrapTextValue
        Catch objException As Exception
            ExceptionHandler.HandleException(objException, Nothing)
        Finally
            ResetCultureInfo()
        End Try
    End Sub

    ''' <summary>
    ''' Returns the folder only; for a workbook never saved Excel gives an empty string.
    ''' </summary>
    Public Function GetActiveWorkbookPath() As String
        Try
            SetUSCultureInfo()
            Return AddInGlobalVariables.ExcelApplication.ActiveWorkbook.Path()
        Catch objException As Exception
            ExceptionHandler.HandleException(objException, Nothing)
            Return Nothing
        Finally
            ResetCultureInfo()
        End Try
    End Function

    ''' <summary>
    ''' For example xlWait during a long operation and xlDefault to restore the normal pointer.
    ''' </summary>
    Public Sub SetCursorShape(ByVal NewCursorShape As Excel.XlMousePointer)
        Try
            SetUSCultureInfo()
            AddInGlobalVariables.ExcelApplication.Cursor() = NewCursorShape
        Catch objException As Exception
            ExceptionHandler.HandleException(objException, Nothing)
        Finally
            ResetCultureInfo()
        End Try
    End Sub

    ''' <summary>
    ''' The Catch has no Return, so after a reported failure the function returns 0, the Integer
    ''' default.
    ''' </summary>
    Public Function GetWorkbookCount() As Integer
        Try
            SetUSCultureInfo()
            Return AddInGlobalVariables.ExcelApplication.Workbooks.Count()
        Catch objException As Exception
            ExceptionHandler.HandleException(objException, Nothing)
        Finally
            ResetCultureInfo()
        End Try
    End Function

    Public Function GetExcelVersion() As Integer
        Try
            SetUSCultureInfo()
            ' The version string is parsed under en-US, so the "." in "11.0" is read as the
            ' decimal separator on any locale; errors return -1 unreported.
            Return CInt(Double.Parse(AddInGlobalVariables.ExcelApplication.Version())) ' e.g., If the Excel version is "11.0", return 11
        Catch objException As Exception
            Return -1
        Finally
            ResetCultureInfo()
        End Try
    End Function

    ''' <summary>
    ''' Turning updating off stops Excel redrawing during bulk edits; callers must turn it back on,
    ''' or the screen stays frozen.
    ''' </summary>
    Public Sub SetExcelScreenUpdating(ByVal NewValue As Boolean)
        Try
            SetUSCultureInfo()
            AddInGlobalVariables.ExcelApplication.ScreenUpdating() = NewValue

        Catch objException As Exception
            ' We cannot call ExceptionHandler here, since in EventHandler's 
            '  ExceptionHandler.HandleException() display an error message. 
            ' HandleException() calls PreExit and PreExit calls this SetExcelScreenUpdating.
        Finally
            ResetCultureInfo()
        End Try
    End Sub

    ''' <summary>
    ''' Same value as GetActiveWorkBookFullName; errors return Nothing unreported.
    ''' </summary>
    Public Function GetWorkbookFullName() As String
        Try
            SetUSCultureInfo()

            Return AddInGlobalVariables.ExcelApplication.ActiveWorkbook.FullName
        Catch objException As Exception
            Return Nothing
        Finally
            ResetCultureInfo()
        End Try
    End Function

    ''' <summary>
    ''' Errors are ignored completely, with no report and no result.
    ''' </summary>
    Public Sub EnableCopyCutMode()
        Try
            SetUSCultureInfo()
            AddInGlobalVariables.ExcelApplication.CutCopyMode() = True
        Catch objException As Exception
        Finally
            ResetCultureInfo()
        End Try
    End Sub

    ''' <summary>
    ''' Setting CutCopyMode to False ends Excel's copy mode after CopyRange and PasteRange; errors
    ''' are ignored without a report.
    ''' </summary>
    Public Sub DisableCopyCutMode()
        Try
            SetUSCultureInfo()
            AddInGlobalVariables.ExcelApplication.CutCopyMode() = False
        Catch objException As Exception
        Finally
            ResetCultureInfo()
        End Try
    End Sub

#End Region

End Module
