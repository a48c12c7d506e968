Option Explicit On

Imports Microsoft.Office.Interop
Imports CyroNex.TestplanSupport

Module createTP

    'This subroutine create the title row for the testplan
    Private Sub CreateTitleRow(ByVal SheetName As String, ByRef ColumnNames() As String)
        ' Title cell i goes to column TPStartColumn + i, so with a zero-based array the first name
        ' lands in TPStartColumn.
        Dim ColNameIndex As Integer
        For ColNameIndex = LBound(ColumnNames) To UBound(ColumnNames)
            Call SetCellValue(SheetName, TPStartRow, TPStartColumn + ColNameIndex, ColumnNames(ColNameIndex))
            ' Bold marks a real column title: GetDataFieldsString writes "-" instead of the name
            ' for any title cell that is not bold.
            Call SetCellFontBold(SheetName, TPStartRow, TPStartColumn + ColNameIndex, True)
        Next
    End Sub

    'This subroutine inserts sample data to be removed later
    Private Sub CreateSampleRow(ByVal SheetName As String, ByVal SectionNumber As String, _
                                ByVal SectionTitle As String, InsertionRow As Long)
        Dim ColumnIndex As Integer
        Dim Text As String
        Dim ColumnName As String
        'On the Turkish PC, lCase(I) is different from lCase(i)
        'To solve this problem, the Regional Settings has to be set manually to English
        For ColumnIndex = TPStartColumn To TPLastColumn
            Text = GetCellValue(SheetName, TPStartRow, ColumnIndex)

            If Not (String.IsNullOrEmpty(Text)) Then
                ' Matching is case-insensitive, and only these four columns get sample values;
                ' every other column stays empty.
                ColumnName = Text.ToLower()
                Select Case ColumnName
                    Case "section"
                        Call SetCellValue(SheetName, InsertionRow, ColumnIndex, SectionNumber)

                    Case "title"
                        Call SetCellValue(SheetName, InsertionRow, ColumnIndex, SectionTitle)

                    Case "goal"
                        Call SetCellValue(SheetName, InsertionRow, ColumnIndex, CStr(DefaultGoalValues))

                    Case "weight"
                        Call SetCellValue(SheetName, InsertionRow, ColumnIndex, CStr(DefaultWeightValues))
                End Select
            End If

        Next
    End Sub

    Public Sub CreateNewTestPlan()
        Dim CreateTPForm As New CreateTPForm
        CreateTPForm.ShowDialog()

        ' A cancelled dialog returns before any workbook or sheet is touched.
        If Not (CreateTPForm.OkPressed) Then
            Exit Sub
        End If

        If IsThereAWorkBook() Then 'If there is already a workbook opened
            If SheetExists(CreateTPForm.TestPlanSheetName) Then
                If MsgBox(GetErrorMsg(ErrorMsgEnum.sheet_exist_overwrite, CreateTPForm.TestPlanSheetName), _
                    MsgBoxStyle.YesNo Or MsgBoxStyle.Question, GetErrorTitle(ErrorMsgTitleEnum.Sheet_Already_Exist)) _
                    = MsgBoxResult.No Then 'Give the user the option to delete and replace the sheet
                    Exit Sub
                Else
                    'delete the sheet before creating it again
                    Call DeleteSheetSilently(CreateTPForm.TestPlanSheetName)
                End If
            End If

            ' The old sheet has already been deleted at this point, so the new sheet can take the
            ' same name.
            Call AddSheet(CreateTPForm.TestPlanSheetName, False) 'Add a sheet with the user specified name
        Else
            'If there is no workbook, Add a work book with a single sheet with the user specified sheet name
            If Not (AddNewWorkbookWithSingleSheet(CreateTPForm.TestPlanSheetName)) Then
                'If for some reason we could not add it
                MsgBox(GetErrorMsg(ErrorMsgEnum.failed_to_add_new_workbook), MsgBoxStyle.Information, _
                       GetErrorTitle(ErrorMsgTitleEnum.Operation_Failed))
                Exit Sub
            End If
        End If

        ' The helpers below read these globals, so they must be set before CreateTitleRow runs;
        ' together they put the title row at cell B3.
        TPStartRow = DefaultStartRow
        TPStartColumn = DefaultStartColumn

        'Create title row
        Call CreateTitleRow(CreateTPForm.TestPlanSheetName, CreateTPForm.ColumnsNames)

        ' This must be set before CreateSampleRow, which loops up to TPLastColumn. For example, 6
        ' column names (UBound 5) give 2 + 5 = 7, which is column G.
        TPLastColumn = TPStartColumn + UBound(CreateTPForm.ColumnsNames)

        ' The leading apostrophe makes Excel keep "1.1" as text instead of turning it into a
        ' number.
        Call CreateSampleRow(CreateTPForm.TestPlanSheetName, "'1", _
                             "Section 1", TPStartRow + 1)

        Call CreateSampleRow(CreateTPForm.TestPlanSheetName, "'1.1", _
                             "SubSection 1.1", TPStartRow + 2)

        Call CreateSampleRow(CreateTPForm.TestPlanSheetName, "'2", _
                             "Section 2", TPStartRow + 3)

        'Set the last row
        TPLastRow = TPStartRow + 3

        'Adjust the formatting
        AdjustTPFormat(GetActiveSheetName, CreateTPForm.ColorOne, _
                      CreateTPForm.ColorTwo)

    End Sub
End Module
