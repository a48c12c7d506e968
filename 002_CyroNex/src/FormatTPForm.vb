Imports Microsoft.Office.Interop

<System.Runtime.InteropServices.ComVisible(False)> _
Friend Class FormatTPForm
    Inherits CyroNex.CustomizedForm

#Region "Class level functions"
    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Fills the bound and colour boxes from the active sheet when a plan start is found in the
    ''' top-left 25 by 25 cells. Otherwise it leaves them unchanged.
    ''' </summary>
    Private Sub AutoTPDetection()
        Dim CellValue As String
        Dim SearchDone As Boolean = False
        Dim DetectedStartRow As Long
        Dim DetectedStartCol As Integer
        Dim DetectedLastRow As Long = 0
        Dim DetectedLastCol As Integer = 0
        Dim ConsecutiveEmptyCellCount As Integer
        Dim EmptyTitleCellCount As Integer
        Dim TPStartColor As Color
        Dim TwoSectionsColor As Color
        Dim RowCount As Long
        Dim ColCount As Integer

        ' To start testplan detection, first need to find the start cell of testplan.
        ' 25 rows is enough to cover the blank space at the start of testplan

        For RowCount = 1 To 25
            ' Scans row by row within the top-left 25 by 25 block, so the first match in the
            ' lowest row wins.
            For ColCount = 1 To 25
                'If the cell value is equal to testplan column title, then the start of testplan is detected.
                If TestplanSupport.IsValidTPStart(RowCount, ColCount, _
                                                  ExcelObjectsHandlers.GetActiveSheetName() _
                                                ) = True Then
                    DetectedStartRow = RowCount
                    DetectedStartCol = ColCount
                    SearchDone = True
                    Exit For
                End If
            Next
            ' Exit For above leaves only the inner loop, so the flag ends the outer one.
            If SearchDone = True Then Exit For
        Next

        ' If cannot detect the start cell of testplan that mach our rule, exit the auto detection
        ' and leave it to the user

        If SearchDone = False Then
            ' The text boxes stay blank and the colours keep the defaults set in Load, for the
            ' user to fill in.
            Exit Sub
        End If

        ' Get the start cell color and second column color for non-question categorized cells
        TPStartColor = ExcelObjectsHandlers.GetCellColor(ExcelObjectsHandlers.GetActiveSheetName(), _
                                                               DetectedStartRow, DetectedStartCol)

        TwoSectionsColor = ExcelObjectsHandlers.GetCellColor(ExcelObjectsHandlers.GetActiveSheetName(), _
                                                               DetectedStartRow, DetectedStartCol + 1)

        ' Then detect the end row.
        ' Testplan could have merge testplan in middle or bottom
        ' To find the end row, it can not just search for the first consecutive empty cell

        ' To be consistent, after detecting the row boundary based on first column,
        ' column boundary is always detected based on first row

        '8/24 change, now codes can detect merged testplans in the lower right corner
        SearchDone = False
        RowCount = DetectedStartRow + 1
        DetectedLastRow = DetectedStartRow
        ConsecutiveEmptyCellCount = 0
        ' Ends after 11 consecutive empty cells in the first column, so gaps of up to 10 blank
        ' rows stay inside the plan. For example, rows 5 to 20 filled and 21 to 31 empty stop the
        ' scan at 31, with the last row 20.
        Do Until SearchDone = True
            CellValue = ExcelObjectsHandlers.GetCellValue(ExcelObjectsHandlers.GetActiveSheetName(), _
                                                              RowCount, DetectedStartCol)

            If (String.IsNullOrEmpty(CellValue) = True) Then
                ConsecutiveEmptyCellCount += 1
                If ConsecutiveEmptyCellCount > 10 Then
                    SearchDone = True
                End If
            Else
                ConsecutiveEmptyCellCount = 0
                DetectedLastRow = RowCount
            End If
            RowCount += 1
        Loop

        SearchDone = False
        ColCount = DetectedStartCol

        ' As in the row scan, a filled cell resets this count, so the scan ends at the eleventh
        ' empty header cell in a row.
        Do Until SearchDone = True
            CellValue = ExcelObjectsHandlers.GetCellValue(ExcelObjectsHandlers.GetActiveSheetName(), _
                                                              DetectedStartRow, ColCount)

            If (String.IsNullOrEmpty(CellValue) = True) Then

                EmptyTitleCellCount += 1
                If EmptyTitleCellCount > 10 Then
                    SearchDone = True
                End If
            Else
                EmptyTitleCellCount = 0
                DetectedLastCol = ColCount
            End If
            ColCount += 1
        Loop

        ' Testplan part is detected, now update the testplan column and row textbox value
        StartColumnTextBox.Text = TestplanSupport.GetColumnString(DetectedStartCol)
        ' Converts a column number to its letters, e.g. 3 gives "C" and 28 gives "AB", as
        ' GetColumnNum reads them back.
        LastColumnTextBox.Text = TestplanSupport.GetColumnString(DetectedLastCol)
        StartRowTextBox.Text = DetectedStartRow
        LastRowTextBox.Text = DetectedLastRow

        ' Update color textbox value, auto detection only detect testplan with only two horizontal color
        If TPStartColor <> TwoSectionsColor Then
            ColorOneTextBox.BackColor = TPStartColor
            ColorTwoTextBox.BackColor = TwoSectionsColor
        End If

    End Sub

    ''' <summary>
    ''' Shows a message and returns False when the text is not numeric.
    ''' </summary>
    Private Function CheckNumericValue(ByVal Value As String) As Boolean
        If IsNumeric(Value) = False Then
            MsgBox(MsgErrorHandler.GetErrorMsg(MsgErrorHandler.ErrorMsgEnum.invalid_numerics_value, Value), _
                   MsgBoxStyle.Information, _
                   MsgErrorHandler.GetErrorTitle(MsgErrorHandler.ErrorMsgTitleEnum.Invalid_Value))
            Return False
        Else
            Return True
        End If
    End Function

    Private Function GetColumnNum(ByVal TextBoxVal As String) As Integer
        If IsNumeric(TextBoxVal) = True Then
            Return Integer.Parse(TextBoxVal)
        Else
            ' Letters in either case, so "c" gives 3 and "AB" gives 28. An empty box throws here,
            ' and OkButton_Click's Catch reports it.
            Return TestplanSupport.GetColumnNum(UCase(TextBoxVal(0) & TextBoxVal.Substring(1)))
        End If

    End Function

#End Region

#Region "Form level events"
    Private Sub ColorOneButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ColorOneButton.Click
        Try
            ColorOneTextBox.BackColor = GUISupport.SelectColor(ColorOneTextBox.BackColor)
        Catch ex As Exception
            ExceptionHandler.HandleException(ex, MsgErrorHandler.GetErrorMsg(MsgErrorHandler.ErrorMsgEnum.adjust_dialog_exception))
        End Try

    End Sub

    Private Sub ColorTwoButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ColorTwoButton.Click
        Try
            ColorTwoTextBox.BackColor = GUISupport.SelectColor(ColorTwoTextBox.BackColor)
        Catch ex As Exception
            ExceptionHandler.HandleException(ex, MsgErrorHandler.GetErrorMsg(MsgErrorHandler.ErrorMsgEnum.adjust_dialog_exception))
        End Try

    End Sub

    Private Sub OkButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OkButton.Click
        Dim ActiveSheet As String
        Dim TestCellText As String
        Dim GoalColumn As Integer = 0
        Dim FieldName As String
        Dim WeightColumn As Integer = 0
        Dim Col As Long
        Dim Row As Long
        Try
            ActiveSheet = ExcelObjectsHandlers.GetActiveSheetName()
            ' Both row boxes are checked before screen updating is switched off. Exit Try still
            ' runs Finally.
            If CheckNumericValue(StartRowTextBox.Text) = False Then Exit Try
            If CheckNumericValue(LastRowTextBox.Text) = False Then Exit Try

            ExcelObjectsHandlers.SetExcelScreenUpdating(False)

            AddInGlobalVariables.TPStartColumn = GetColumnNum(StartColumnTextBox.Text)
            AddInGlobalVariables.TPLastColumn = GetColumnNum(LastColumnTextBox.Text)
            AddInGlobalVariables.TPStartRow = Long.Parse(StartRowTextBox.Text)
            AddInGlobalVariables.TPLastRow = Long.Parse(LastRowTextBox.Text)
            'Check goal, weight column exist.
            For Col = AddInGlobalVariables.TPStartColumn To AddInGlobalVariables.TPLastColumn
                ' Lower-casing makes header matching case-insensitive, so "Goal" matches "goal".
                TestCellText = LCase(ExcelObjectsHandlers.GetCellValue(ActiveSheet, _
                                                                 AddInGlobalVariables.TPStartRow, _
                                                                 Col))

                ' Do not set font bold for - cell since this is default setting for dash
                If String.IsNullOrEmpty(TestCellText) = True Then
                    ExcelObjectsHandlers.SetCellValue(ActiveSheet, AddInGlobalVariables.TPStartRow, Col, "-")
                    ' Do not bold the coverage cell since it easy mislead uers to think it is the sign of category
                ElseIf (TestCellText = "coverage") OrElse _
                        (TestCellText = "objects") Then
                    ExcelObjectsHandlers.SetCellFontBold(ActiveSheet, AddInGlobalVariables.TPStartRow, Col, _
                                                         False)
                Else
                    ExcelObjectsHandlers.SetCellFontBold(ActiveSheet, AddInGlobalVariables.TPStartRow, Col, _
                                                         True)
                    ' If a header repeats, the rightmost column wins. A value of 0 means the
                    ' column is absent, and its default below is skipped.
                    If TestCellText = "goal" Then GoalColumn = Col
                    If TestCellText = "weight" Then WeightColumn = Col
                End If
            Next

            ' After format testplan, testplan will have correct formatting.
            For Row = AddInGlobalVariables.TPStartRow + 1 To AddInGlobalVariables.TPLastRow
                FieldName = ExcelObjectsHandlers.GetCellValue(ActiveSheet, _
                                                              Row, _
                                                              AddInGlobalVariables.TPStartColumn)

                ' Add single quote in front of field value so number entered as string format
                If String.IsNullOrEmpty(FieldName) = True Then
                    ' An empty first-column cell gets "!". A filled one is prefixed with an
                    ' apostrophe so Excel stores it as text, e.g. "1.10" is not turned into 1.1.
                    ExcelObjectsHandlers.SetCellValue(ActiveSheet, Row, AddInGlobalVariables.TPStartColumn, AddInGlobalVariables.CommentChar)
                Else
                    ExcelObjectsHandlers.SetCellValue(ActiveSheet, Row, AddInGlobalVariables.TPStartColumn, _
                                                      "'" & FieldName)
                End If
                'Add default goal number.
                If (GoalColumn > 0) AndAlso (String.IsNullOrEmpty(ExcelObjectsHandlers.GetCellValue(ActiveSheet, Row, GoalColumn))) Then
                    ' Only empty cells get defaults (goal 100, weight 1), so existing values are
                    ' kept.
                    ExcelObjectsHandlers.SetCellValue(ActiveSheet, Row, GoalColumn, CStr(AddInGlobalVariables.DefaultGoalValues))
                End If
                'Add default weight number.
                If (WeightColumn > 0) AndAlso (String.IsNullOrEmpty(ExcelObjectsHandlers.GetCellValue(ActiveSheet, Row, WeightColumn))) Then
                    ExcelObjectsHandlers.SetCellValue(ActiveSheet, Row, WeightColumn, CStr(AddInGlobalVariables.DefaultWeightValues))
                End If
            Next

            ' Switch of freeze pane
            ExcelObjectsHandlers.SetFreezePane(False)

            TestplanSupport.AdjustTPFormat(ExcelObjectsHandlers.GetActiveSheetName(), _
                                           ColorOneTextBox.BackColor, _
                                           ColorTwoTextBox.BackColor)
            ' The dialog closes only when every step succeeded. After an error it stays open for
            ' another try.
            Me.Close()
        Catch ex As Exception
            ExceptionHandler.HandleException(ex, MsgErrorHandler.GetErrorMsg(MsgErrorHandler.ErrorMsgEnum.adjust_dialog_exception))
        Finally
            ' Restores screen updating after success, Exit Try or an exception.
            ExcelObjectsHandlers.SetExcelScreenUpdating(True)
        End Try

    End Sub

    Private Sub AdjustTPForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            StartColumnTextBox.Text = ""
            LastColumnTextBox.Text = ""
            StartRowTextBox.Text = ""
            LastRowTextBox.Text = ""
            ' Defaults are set before detection, so they remain when detection finds nothing or
            ' sees a single colour.
            ColorOneTextBox.BackColor = AddInGlobalVariables.ColorOneDefault
            ColorTwoTextBox.BackColor = AddInGlobalVariables.ColorTwoDefault

            AutoTPDetection()
        Catch ex As Exception
            ExceptionHandler.HandleException(ex, MsgErrorHandler.GetErrorMsg(MsgErrorHandler.ErrorMsgEnum.adjust_dialog_exception))

        End Try

    End Sub

    Private Sub CancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelOPButton.Click
        Me.Close()
    End Sub

    Private Sub ColorOneTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ColorOneTextBox.TextChanged
        ' These boxes only display a colour, so any typed text is cleared at once.
        ColorOneTextBox.Text = ""
    End Sub

    Private Sub ColorTwoTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ColorTwoTextBox.TextChanged
        ColorTwoTextBox.Text = ""
    End Sub

    Private Sub StartColumnPickUpButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles StartColumnPickUpButton.Click

        StartColumnTextBox.Text = TestplanSupport.GetColumnString(ExcelObjectsHandlers.GetSelection().Column)
    End Sub

    Private Sub LastColumnPickUpButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles LastColumnPickUpButton.Click

        LastColumnTextBox.Text = TestplanSupport.GetColumnString(ExcelObjectsHandlers.GetSelection().Column)
    End Sub

    Private Sub StartRowPickUpButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles StartRowPickUpButton.Click

        ' For a multi-cell selection, Row is the top row of the range.
        StartRowTextBox.Text = ExcelObjectsHandlers.GetSelection().Row
    End Sub

    Private Sub LastRowPickUpButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles LastRowPickUpButton.Click

        LastRowTextBox.Text = ExcelObjectsHandlers.GetSelection().Row
    End Sub

    Private Sub ColorOnePickUpButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles ColorOnePickUpButton.Click

        Dim SelectedCell As Excel.Range

        SelectedCell = ExcelObjectsHandlers.GetSelection()
        ' The colour is read from the top-left cell of the selection.
        ColorOneTextBox.BackColor = ExcelObjectsHandlers.GetCellColor(ExcelObjectsHandlers.GetActiveSheetName(), _
                                                                  SelectedCell.Row, SelectedCell.Column)
    End Sub

    Private Sub ColorTwoPickUpButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles ColorTwoPickUpButton.Click

        Dim SelectedCell As Excel.Range

        SelectedCell = ExcelObjectsHandlers.GetSelection()
        ColorTwoTextBox.BackColor = ExcelObjectsHandlers.GetCellColor(ExcelObjectsHandlers.GetActiveSheetName(), _
                                                                  SelectedCell.Row, SelectedCell.Column)
    End Sub
#End Region
End Class
