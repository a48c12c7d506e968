' Shows the results of a validation run held in a ValidationLog: either an info text view or a
' grid of errors and warnings that the user can filter and use to jump to the reported cell in
' Excel. The constructor that takes a log stores the log and sheet name, and Load then calls
' UpdateDialogView, which rebuilds the grid and picks the starting mode. UpdateDisplay turns the
' three toggle flags into label colors, control visibility and row visibility. The label click
' handlers flip those flags, and Re-validate replaces the log before rebuilding the view.
<System.Runtime.InteropServices.ComVisible(False)> _
Partial Friend Class ValidationReportForm
    Inherits CustomizedForm

    ''' <summary>
    ''' Label background colors: Gold marks a toggle that is on and the system control color marks
    ''' one that is off; the grid's red and yellow type cells are a separate scheme set in
    ''' AddNewRow.
    ''' </summary>
    Private Shared InactiveColor As Color = Color.FromKnownColor(KnownColor.Control)
    Private Shared ActiveColor As Color = Color.Gold

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Paints a toggle label to match its flag; only BackColor changes, so text and visibility set
    ''' elsewhere stay as they are.
    ''' </summary>
    Private Sub ColorLabel(ByRef CurrentLabel As Label, ByVal LabelBooleanValue As Boolean)
        If LabelBooleanValue = True Then
            CurrentLabel.BackColor = ActiveColor
        Else
            CurrentLabel.BackColor = InactiveColor
        End If
    End Sub

    ''' <summary>
    ''' Applies the current flags to the screen without touching the log, so it is cheap to call
    ''' after every click.
    ''' </summary>
    Private Sub UpdateDisplay()
        ColorLabel(InfoLabel, InfoEnabled)
        ColorLabel(ErrorLabel, ErrorEnabled)
        ColorLabel(WarningLabel, WarningEnabled)
        DisplayInfoTextBox.Visible = InfoEnabled
        ErrWarnDataGridView.Visible = Not InfoEnabled
        If ErrWarnDataGridView.Visible = True Then
            ValidationStatusLabel.Text = "Double Click Error/Warning Row to highlight error location in Excel."
            Dim ColorValue As System.Drawing.Color
            ' Runs from the first row to one before the last, so the final grid row is never shown
            ' or hidden here.
            For Counter As Integer = 0 To ErrWarnDataGridView.Rows.Count - 2
                ColorValue = ErrWarnDataGridView.Item("Type", Counter).Style.BackColor
                ' Row kind is read back from the cell color that AddNewRow set, with red meaning
                ' error and anything else treated as a warning, so the two methods must keep using
                ' the same colors.
                If ColorValue = Color.Red Then
                    ErrWarnDataGridView.Rows(Counter).Visible = ErrorEnabled
                Else
                    ErrWarnDataGridView.Rows(Counter).Visible = WarningEnabled
                End If
            Next
        Else
            ValidationStatusLabel.Text = Nothing
            ' Reached when info mode is on; the hint depends on whether the log holds any errors
            ' or warnings at all.
            If Log.NumOfErrors = 0 And Log.NumOfWarnings = 0 Then
                ValidationStatusLabel.Text = "All validation tests passed."
            Else
                ValidationStatusLabel.Text = "Click Errors or/and Warnings to view details."
            End If
        End If
    End Sub

    ''' <summary>
    ''' ErrOrWarn True marks an error (red) and False a warning (yellow); ErrWarnNumber is the
    ''' entry's 1-based position within its own kind.
    ''' </summary>
    Private Sub AddNewRow(ByVal ErrWarnStruct As ValidationLog.SingleDetailedReport, ByVal ErrWarnNumber As Integer, ByVal ErrOrWarn As Boolean)
        Dim RowNum As Integer
        RowNum = ErrWarnDataGridView.Rows.Add()
        If ErrOrWarn = True Then
            ErrWarnDataGridView.Item("Type", RowNum).Style.BackColor = Color.Red
        Else
            ErrWarnDataGridView.Item("Type", RowNum).Style.BackColor = Color.Yellow
        End If
        ErrWarnDataGridView.Item("Number", RowNum).Value = ErrWarnNumber
        ErrWarnDataGridView.Item("Description", RowNum).Value = ErrWarnStruct.Msg
        ErrWarnDataGridView.Item("SheetName", RowNum).Value = ErrWarnStruct.SheetName
        ' Row and column are stored as display strings; the double-click handler parses them back
        ' with GetRowFormGrid and GetColumnNum.
        ErrWarnDataGridView.Item("Row", RowNum).Value = TestplanSupport.GetRowString(ErrWarnStruct.RowNumber)
        ErrWarnDataGridView.Item("Column", RowNum).Value = TestplanSupport.GetColumnString(ErrWarnStruct.ColumnNumber)
    End Sub

    ''' <summary>
    ''' Errors come first, then warnings, each numbered from 1; for example, 2 errors and 1 warning
    ''' give rows numbered 1 and 2 in red, then 1 in yellow.
    ''' </summary>
    Private Sub PopulateDataGridValue()
        For CurrentError As Integer = 1 To Log.NumOfErrors
            AddNewRow(Log(CurrentError), CurrentError, True)
        Next
        For CurrentWarning As Integer = 1 To Log.NumOfWarnings
            AddNewRow(Log.Warnings(CurrentWarning), CurrentWarning, False)
        Next
    End Sub

    Private Sub UpdateDialogView()
        Try
            ' Clearing first keeps a re-validation from stacking new rows on top of the old ones.
            ErrWarnDataGridView.Rows.Clear()
            DisplayInfoTextBox.Text = Log.GetInfoString()
            ' A clean log opens in info mode with the error and warning labels hidden; otherwise
            ' the form opens on the grid with both filters on.
            If Log.NumOfErrors = 0 And Log.NumOfWarnings = 0 Then
                InfoEnabled = True
                ErrorEnabled = False
                WarningEnabled = False
                ErrorLabel.Visible = False
                WarningLabel.Visible = False
                ErrorLabel.BackColor = InactiveColor
                WarningLabel.BackColor = InactiveColor
            Else
                InfoEnabled = False
                ErrorEnabled = True
                WarningEnabled = True
                ErrorLabel.Visible = True
                WarningLabel.Visible = True
                ErrorLabel.Text = CStr(Log.NumOfErrors) & " Errors"
                WarningLabel.Text = CStr(Log.NumOfWarnings) & " Warnings"
                PopulateDataGridValue()
                ' Drops the grid's default selection, so no row looks picked until the user clicks
                ' one.
                ErrWarnDataGridView.ClearSelection()
            End If
            UpdateDisplay()
        Catch ex As Exception
            ExceptionHandler.HandleException(ex, MsgErrorHandler.GetErrorMsg(MsgErrorHandler.ErrorMsgEnum.validation_form_exception, Nothing, Nothing, Nothing))
        End Try
    End Sub

    ''' <summary>
    ''' Turns a grid row string back into a row number. It returns -1 for the invalid marker, for
    ''' Nothing or an empty string (which VB compares as equal to Nothing), or when parsing throws.
    ''' Int truncates, so "12.7" gives 12.
    ''' </summary>
    Private Function GetRowFormGrid(ByVal CellValue As String) As Integer
        Try
            If (CellValue <> AddInGlobalVariables.InvalidRowOrColumn) And (CellValue <> Nothing) Then
                Return CInt(Int(CellValue))
            Else
                Return -1
            End If
        Catch ex As Exception
            Return -1
        End Try
    End Function

    Private Sub InfoLabel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles InfoLabel.Click
        Try
            ' Turning info on clears both filters. Turning it off leaves them off, so the grid
            ' appears with every row it checks hidden until a filter is clicked.
            InfoEnabled = Not InfoEnabled
            If InfoEnabled = True Then
                ErrorEnabled = False
                WarningEnabled = False
            End If
            UpdateDisplay()
        Catch ex As Exception
            ExceptionHandler.HandleException(ex, MsgErrorHandler.GetErrorMsg(MsgErrorHandler.ErrorMsgEnum.validation_form_exception, Nothing, Nothing, Nothing))
        End Try
    End Sub

    Private Sub ErrorLabel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ErrorLabel.Click
        Try
            ' Turning the error filter on leaves info mode; turning it off does not bring info
            ' mode back.
            ErrorEnabled = Not ErrorEnabled
            If ErrorEnabled = True Then
                InfoEnabled = False
            End If
            UpdateDisplay()
        Catch ex As Exception
            ExceptionHandler.HandleException(ex, MsgErrorHandler.GetErrorMsg(MsgErrorHandler.ErrorMsgEnum.validation_form_exception, Nothing, Nothing, Nothing))
        End Try
    End Sub

    Private Sub WarningLabel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WarningLabel.Click
        Try
            ' Mirrors the error toggle for warnings.
            WarningEnabled = Not WarningEnabled
            If WarningEnabled = True Then
                InfoEnabled = False
            End If
            UpdateDisplay()
        Catch ex As Exception
            ExceptionHandler.HandleException(ex, MsgErrorHandler.GetErrorMsg(MsgErrorHandler.ErrorMsgEnum.validation_form_exception, Nothing, Nothing, Nothing))
        End Try
    End Sub

    Private Sub ValidationReportForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        UpdateDialogView()
    End Sub

    Private Sub ErrWarnDataGridView_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles ErrWarnDataGridView.CellDoubleClick
        Try
            Dim CellRow, CellCol As Integer
            Dim CellValue As String
            ' Uses the first selected row instead of the clicked cell's index; with no selection,
            ' Item(0) throws and the handler below reports it.
            Dim RowIndex As Integer = ErrWarnDataGridView.SelectedRows.Item(0).Index

            Dim sheet As String = CStr(ErrWarnDataGridView.Item("SheetName", RowIndex).Value)
            CellValue = CStr(ErrWarnDataGridView.Item("Row", RowIndex).Value)
            CellRow = GetRowFormGrid(CellValue)
            CellValue = CStr(ErrWarnDataGridView.Item("Column", RowIndex).Value)
            ' Row and column use -1 for "absent"; a value of 0 matches none of the branches below.
            CellCol = TestplanSupport.GetColumnNum(CellValue)

            If (sheet <> Nothing And ExcelObjectsHandlers.SheetExists(sheet)) Then
                ' Activate the requested cell.
                ExcelObjectsHandlers.SelectSheet(sheet)
                ' Both positive selects one cell, a row alone selects the whole row, and a column
                ' alone selects the whole column. For example, row 5 with column -1 calls
                ' SelectRow(sheet, 5). With neither, only the sheet is activated.
                If (CellRow > 0 And CellCol > 0) Then
                    ExcelObjectsHandlers.SelectCell(sheet, CellRow, CellCol)
                ElseIf (CellRow > 0 And CellCol < 0) Then
                    ExcelObjectsHandlers.SelectRow(sheet, CellRow)
                ElseIf (CellCol > 0 And CellRow < 0) Then
                    ExcelObjectsHandlers.SelectColumn(sheet, CellCol)
                End If
            End If
        Catch ex As Exception
            ExceptionHandler.HandleException(ex, MsgErrorHandler.GetErrorMsg(MsgErrorHandler.ErrorMsgEnum.validation_form_exception, Nothing, Nothing, Nothing))
        End Try
    End Sub

    Private Sub ReValidateButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ReValidateButton.Click
        ' Validates the same sheet again and replaces the log that every view method reads;
        ' UpdateDialogView then resets the modes and the grid from the new results.
        Log = TPValidate.Validate(ValidationSheetName)
        UpdateDialogView()
        If Log.NumOfWarnings = 0 And Log.NumOfErrors = 0 Then
            '' Everything is ok.
            MsgBox("All validation tests passed.", MsgBoxStyle.Information, "Validation Succeeded")
        End If
    End Sub

    ''' <summary>
    ''' Set by the constructor and replaced by Re-validate; counts, entries and info text are all
    ''' read from here.
    ''' </summary>
    Private Log As ValidationLog
    Private ValidationSheetName As String
    Public Sub New(ByVal CurrentLog As ValidationLog, ByVal CurrentSheetName As String)
        InitializeComponent()
        Try
            Log = CurrentLog
            ValidationSheetName = CurrentSheetName
            ' Labels the button with the TPName from the sheet's tab details.
            ReValidateButton.Text = "Re-validate " & TestplanSupport.GetTabDetails(CurrentSheetName).TPName
            ' Lets long descriptions wrap inside their cells instead of being cut off.
            ErrWarnDataGridView.DefaultCellStyle.WrapMode = DataGridViewTriState.True
        Catch ex As Exception
            ExceptionHandler.HandleException(ex, MsgErrorHandler.GetErrorMsg(MsgErrorHandler.ErrorMsgEnum.validation_form_exception, Nothing, Nothing, Nothing))
        End Try
    End Sub

    ''' <summary>
    ''' InfoEnabled chooses between the info text and the grid; ErrorEnabled and WarningEnabled show
    ''' or hide red and yellow rows and drive their labels' highlight.
    ''' </summary>
    Private InfoEnabled As Boolean
    Private ErrorEnabled As Boolean
    Private WarningEnabled As Boolean

End Class
