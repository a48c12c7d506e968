''' <summary>
''' Handlers for test plan editing commands on the active Excel sheet: inserting and deleting
''' sections, subsections and coverage columns, moving sections, adding a new test plan tab, and
''' opening the link-entry and formatting forms. Most handlers follow the same order: turn screen
''' updating off, confirm with LocateTestPlan that the active sheet is a test plan, check the
''' selection against the shared bounds TPStartRow, TPLastRow, TPStartColumn and TPLastColumn, and
''' then pass the sheet name and position to a worker routine. A bad selection shows an information
''' box and returns. Other exceptions go to HandleException with a message naming the operation.
''' Each Finally block turns screen updating back on, and it still runs when Exit Sub leaves the Try
''' early.
''' </summary>
Module EditorEvents

    Public Sub InsertSectionEvent()
        Try
            Dim sheetName As String

            sheetName = GetActiveSheetName()
            SetExcelScreenUpdating(False)

            'make sure this is a testplan tab
            If LocateTestPlan(sheetName, True) = False Then Exit Sub
            ' The accepted range is TPStartRow through TPLastRow inclusive, so the header row can
            ' be chosen here, unlike in the subsection and move handlers, which need a row below
            ' TPStartRow.
            If SelectedRow < 1 Or SelectedRow < TPStartRow Or SelectedRow > TPLastRow Then
                MsgBox(MsgErrorHandler.GetErrorMsg(MsgErrorHandler.ErrorMsgEnum.check_selection) & vbNewLine & "Hints" & vbNewLine & MsgErrorHandler.GetErrorMsg(MsgErrorHandler.ErrorMsgEnum.column_selection_not_allowed) & vbNewLine & MsgErrorHandler.GetErrorMsg(MsgErrorHandler.ErrorMsgEnum.row_selection_out_of_test_plan_range), MsgBoxStyle.Information, MsgErrorHandler.GetErrorTitle(MsgErrorHandler.ErrorMsgTitleEnum.Invalid_Selection))
                Exit Sub
            End If
            'check is the insertion is done in row which is under subsection level
            If GetCellValue(sheetName, SelectedRow, TPStartColumn) = CommentChar Then Exit Sub
            AddSection(sheetName, SelectedRow)

        Catch ex As Exception
            HandleException(ex, MsgErrorHandler.GetErrorMsg(MsgErrorHandler.ErrorMsgEnum.fatal_error, "row Insertion"))
        Finally
            SetExcelScreenUpdating(True)
        End Try
    End Sub


    Public Sub AddLinkEntryEvent()
        Try
            ' Show opens the form modelessly, so this handler returns at once and any error raised
            ' later inside the form is not caught by this Try.
            Dim UniformEntryForm As New UCDBLinkForm
            UniformEntryForm.Show()
        Catch ex As Exception
            HandleException(ex, MsgErrorHandler.GetErrorMsg(MsgErrorHandler.ErrorMsgEnum.fatal_error, "link entry addition"))
        End Try
    End Sub


    Public Sub AddNewTabEvent()
        Try
            ' Screen updating is turned off before the test plan check, and Finally restores it on
            ' every exit path.
            SetExcelScreenUpdating(False)
            Dim sheetName As String
            Dim NewSheetName As String = Nothing
            Dim MaxSection As String = Nothing

            sheetName = GetActiveSheetName()
            'make sure this is a testplan tab
            If LocateTestPlan(sheetName, True) = False Then Exit Sub

            NewSheetName = NewTabNameFunction()
            ' An empty or cancelled name leaves the workbook unchanged.
            If String.IsNullOrEmpty(NewSheetName) Then Exit Sub

            Dim TabDetails As TabDataT = GetTabDetails(sheetName)
            ' Starting from the active tab's number, this counts upward until GetTabName finds no
            ' tab. For example, if the active tab is 2 and tab 3 exists but tab 4 does not, TabNum
            ' ends at 4.
            Do
                TabDetails.TabNum = TabDetails.TabNum + 1
            Loop While Not String.IsNullOrEmpty(GetTabName(TabDetails))

            'add new sheet
            AddSheet(NewSheetName)

            'get max section number on the row
            AddTabEntry(NewSheetName, TabDetails.TabNum, TabDetails.TPName)
            ' Stepping back one gives the last existing tab, which is 3 in the example. Its
            ' highest section number plus one becomes the first section number on the new sheet,
            ' so numbering continues across tabs.
            TabDetails.TabNum = TabDetails.TabNum - 1
            MaxSection = GetLastSectioninSheet(GetTabName(TabDetails)) + 1

            'copy testplan template evaluate data
            Dim col As Integer
            ' Only the header row is copied from the current sheet, with values and bold state
            ' taken column by column across the test plan's column range.
            For col = TPStartColumn To TPLastColumn
                SetCellValue(NewSheetName, TPStartRow, col, GetCellValue(sheetName, TPStartRow, col))
                SetCellFontBold(NewSheetName, TPStartRow, col, IsCellFontBold(sheetName, TPStartRow, col))
            Next

            ' TPLastRow is shared state. It is reset to the header row so the new sheet counts as
            ' having no body rows before its first section row is inserted under the header.
            TPLastRow = TPStartRow
            InsertTPRow(NewSheetName, TPStartRow + 1, MaxSection)

            'adjust formats
            AdjustTPFormat(NewSheetName, GetCellColor(sheetName, TPStartRow, TPStartColumn), GetCellColor(sheetName, TPStartRow, TPStartColumn + 1))
            SelectCell(NewSheetName, TPStartRow + 1, TPStartColumn + 1)

        Catch ex As Exception
            HandleException(ex, MsgErrorHandler.GetErrorMsg(MsgErrorHandler.ErrorMsgEnum.fatal_error, "tab addition"))
        Finally
            SetExcelScreenUpdating(True)
        End Try
    End Sub


    Public Sub DeleteColumnEvent()
        Try
            Dim ColumnsToDelete() As Integer
            SetExcelScreenUpdating(False)

            'make sure this is a testplan tab
            If LocateTestPlan(GetActiveSheetName(), True) = False Then Exit Sub

            ' GetSelectedColumns returns Nothing when no valid column is selected, and that case
            ' produces the invalid-selection message.
            ColumnsToDelete = GetSelectedColumns()
            If ColumnsToDelete Is Nothing Then
                MsgBox(MsgErrorHandler.GetErrorMsg(MsgErrorHandler.ErrorMsgEnum.check_selection) _
                & vbNewLine & "Hints: " & vbNewLine & MsgErrorHandler.GetErrorMsg(MsgErrorHandler.ErrorMsgEnum.column_selection_not_allowed) & vbNewLine & MsgErrorHandler.GetErrorMsg(MsgErrorHandler.ErrorMsgEnum.column_selection_out_of_test_plan_range), MsgBoxStyle.Information, MsgErrorHandler.GetErrorTitle(MsgErrorHandler.ErrorMsgTitleEnum.Invalid_Selection))
                Exit Sub
            End If
            'delete selected TP columns
            DeleteTPColumns(GetActiveSheetName(), ColumnsToDelete)
        Catch ex As Exception
            HandleException(ex, MsgErrorHandler.GetErrorMsg(MsgErrorHandler.ErrorMsgEnum.fatal_error, "column deletion"))
        Finally
            SetExcelScreenUpdating(True)
        End Try
    End Sub

    Public Sub DeleteSectionEvent()
        Try
            Dim RowsToDelete() As Long
            SetExcelScreenUpdating(False)

            'make sure this is a testplan tab
            If LocateTestPlan(GetActiveSheetName(), True) = False Then Exit Sub
            ' The returned row numbers are sorted in ascending order before deletion, so
            ' DeleteSections always receives them in increasing order, whatever order they were
            ' selected in.
            RowsToDelete = GetSelectedRows()
            If RowsToDelete Is Nothing Then
                MsgBox(MsgErrorHandler.GetErrorMsg(MsgErrorHandler.ErrorMsgEnum.check_selection) _
                & vbNewLine & "Hints: " & vbNewLine & MsgErrorHandler.GetErrorMsg(MsgErrorHandler.ErrorMsgEnum.row_selection_not_allowed) & vbNewLine & _
                MsgErrorHandler.GetErrorMsg(MsgErrorHandler.ErrorMsgEnum.row_selection_out_of_test_plan_range), MsgBoxStyle.Information, MsgErrorHandler.GetErrorTitle(MsgErrorHandler.ErrorMsgTitleEnum.Invalid_Selection))
                Exit Sub
            End If
            'delete selected TP rows
            Array.Sort(RowsToDelete)
            DeleteSections(GetActiveSheetName(), RowsToDelete)
        Catch ex As Exception
            HandleException(ex, MsgErrorHandler.GetErrorMsg(MsgErrorHandler.ErrorMsgEnum.fatal_error, "section deletion"))
        Finally
            SetExcelScreenUpdating(True)
        End Try
    End Sub


    Public Sub InsertColumnEvent()
        Try
            'this is to insert a coverage class
            Dim ColName As String = Nothing, ColNum As Integer = -1
            'make sure this is a testplan tab
            If LocateTestPlan(GetActiveSheetName(), True) = False Then Exit Sub

            ' The selection is checked before screen updating is turned off, so the name prompt
            ' below appears with the screen still updating.
            ColNum = GetSelectedColumn()
            If ColNum < 0 Or ColNum < TPStartColumn Or ColNum > TPLastColumn Then
                MsgBox(MsgErrorHandler.GetErrorMsg(MsgErrorHandler.ErrorMsgEnum.check_selection) & vbNewLine & _
                "Hints: " & vbNewLine & MsgErrorHandler.GetErrorMsg(MsgErrorHandler.ErrorMsgEnum.column_selection_not_allowed) & vbNewLine & MsgErrorHandler.GetErrorMsg(MsgErrorHandler.ErrorMsgEnum.column_selection_out_of_test_plan_range), MsgBoxStyle.Information, MsgErrorHandler.GetErrorTitle(MsgErrorHandler.ErrorMsgTitleEnum.Invalid_Selection))
                Exit Sub
            End If
            'column will be added at the right of  selected column
            If ColNum = TPStartColumn Then ' if selected column is the first
                ColNum = TPStartColumn + 2
            Else ' if selected column not first
                ColNum = ColNum + 1
            End If

            ColName = NewColumnNameFunction()
            SetExcelScreenUpdating(False)

            ' The column is inserted on the active sheet under the name entered by the user.
            InsertTPColumn(GetActiveSheetName(), ColName, ColNum, True)
        Catch ex As Exception
            HandleException(ex, MsgErrorHandler.GetErrorMsg(MsgErrorHandler.ErrorMsgEnum.fatal_error, "column Insertion"))
        Finally
            SetExcelScreenUpdating(True)
        End Try
    End Sub

    Public Sub InsertSubSectionEvent()
        Try
            SetExcelScreenUpdating(False)
            Dim sheetName As String

            'make sure this is a testplan tab
            sheetName = GetActiveSheetName()
            If LocateTestPlan(sheetName, True) = False Then Exit Sub

            Dim RowNum As Long = -1

            RowNum = GetSelectedRow()
            ' The row must be strictly below the header row TPStartRow and no lower than
            ' TPLastRow.
            If RowNum < 1 Or RowNum <= TPStartRow Or RowNum > TPLastRow Then
                MsgBox(MsgErrorHandler.GetErrorMsg(MsgErrorHandler.ErrorMsgEnum.check_selection) & _
                vbNewLine & "Hints: " & vbNewLine & MsgErrorHandler.GetErrorMsg(MsgErrorHandler.ErrorMsgEnum.column_selection_not_allowed), MsgBoxStyle.Information, MsgErrorHandler.GetErrorTitle(MsgErrorHandler.ErrorMsgTitleEnum.Invalid_Selection))
                Exit Sub
            End If

            'check is the insertion is done in row which is under subsection level
            If GetCellValue(sheetName, RowNum, TPStartColumn) = CommentChar Then Exit Sub

            AddSubSection(GetActiveSheetName(), RowNum)
        Catch ex As Exception
            HandleException(ex, MsgErrorHandler.GetErrorMsg(MsgErrorHandler.ErrorMsgEnum.fatal_error, "subsection Insertion"))
        Finally
            SetExcelScreenUpdating(True)
        End Try
    End Sub

    Public Sub MoveSectionDownEvent()

        Try
            Dim sheetName As String
            Dim RowNum As Long
            Dim sectionName As String
            Dim TargetSectionName As String
            SetExcelScreenUpdating(False)

            'make sure this is a testplan tab
            sheetName = GetActiveSheetName()
            If LocateTestPlan(sheetName, True) = False Then Exit Sub
            RowNum = GetSelectedRow()
            If RowNum < 1 Or RowNum <= TPStartRow Or RowNum > TPLastRow Then
                MsgBox(MsgErrorHandler.GetErrorMsg(MsgErrorHandler.ErrorMsgEnum.check_selection) & vbNewLine & _
                "Hints: " & vbNewLine & MsgErrorHandler.GetErrorMsg(MsgErrorHandler.ErrorMsgEnum.row_selection_not_allowed) & vbNewLine & MsgErrorHandler.GetErrorMsg(MsgErrorHandler.ErrorMsgEnum.row_selection_out_of_test_plan_range), MsgBoxStyle.Information, MsgErrorHandler.GetErrorTitle(MsgErrorHandler.ErrorMsgTitleEnum.Invalid_Selection))
                Exit Sub
            End If
            'get selection
            sectionName = GetCellValue(sheetName, RowNum, TPStartColumn)
            ' NavigateSection looks for the next section at the same numbering depth, with 1 as
            ' the direction argument. It returns Nothing when the selected section is the last
            ' one, which triggers the message below.
            TargetSectionName = NavigateSection(sheetName, sectionName, GetNumberLevels(sectionName), RowNum, 1)
            If TargetSectionName = Nothing Then
                MsgBox(MsgErrorHandler.GetErrorMsg(MsgErrorHandler.ErrorMsgEnum.can_not_move_last_section_down), MsgBoxStyle.Information, MsgErrorHandler.GetErrorTitle(MsgErrorHandler.ErrorMsgTitleEnum.Section_movement_Error))
                Exit Sub
            End If
            ' Moving down is done by moving the following section one step upward. The selected
            ' section's name is passed as the final argument, and False is passed in place of the
            ' True used by MoveSectionUpEvent.
            MoveSectionOneStepUpward(GetActiveSheetName(), TargetSectionName, False, sectionName)
        Catch ex As Exception
            HandleException(ex, MsgErrorHandler.GetErrorMsg(MsgErrorHandler.ErrorMsgEnum.fatal_error, "moving section down"))
        Finally
            SetExcelScreenUpdating(True)
        End Try
    End Sub

    Public Sub MoveSectionUpEvent()
        Try
            Dim sheetName As String
            Dim RowNum As Long

            sheetName = GetActiveSheetName()
            SetExcelScreenUpdating(False)

            'make sure this is a testplan tab
            If LocateTestPlan(GetActiveSheetName(), True) = False Then Exit Sub
            RowNum = GetSelectedRow()
            If RowNum < 1 Or RowNum <= TPStartRow Or RowNum > TPLastRow Then
                MsgBox(MsgErrorHandler.GetErrorMsg(MsgErrorHandler.ErrorMsgEnum.check_selection) & vbNewLine & "Hints: " & vbNewLine & MsgErrorHandler.GetErrorMsg(MsgErrorHandler.ErrorMsgEnum.row_selection_not_allowed) & vbNewLine & MsgErrorHandler.GetErrorMsg(MsgErrorHandler.ErrorMsgEnum.row_selection_out_of_test_plan_range), MsgBoxStyle.Information, MsgErrorHandler.GetErrorTitle(MsgErrorHandler.ErrorMsgTitleEnum.Invalid_Selection))
                Exit Sub
            End If
            ' The section name is read from the first test plan column of the selected row and
            ' moved one step upward. Nothing is passed where the move-down handler passes the name
            ' of its selected section.
            MoveSectionOneStepUpward(sheetName, GetCellValue(sheetName, RowNum, TPStartColumn), True, Nothing)

        Catch ex As Exception
            HandleException(ex, MsgErrorHandler.GetErrorMsg(MsgErrorHandler.ErrorMsgEnum.fatal_error, "moving section up"))
        Finally
            SetExcelScreenUpdating(True)
        End Try
    End Sub

    Public Sub FormatTPEvent()
        ' The form is created before the Try, but it is shown only when a workbook is open.
        ' Otherwise a no-workbook message appears.
        Dim FormatTPF As New FormatTPForm
        Try
            If IsThereAWorkBook() Then
                FormatTPF.Show()
            Else
                MsgBox(MsgErrorHandler.GetErrorMsg(MsgErrorHandler.ErrorMsgEnum.no_workbook_opened), MsgBoxStyle.Information, MsgErrorHandler.GetErrorTitle(MsgErrorHandler.ErrorMsgTitleEnum.Operation_Failed))
            End If

        Catch ex As Exception
            HandleException(ex, MsgErrorHandler.GetErrorMsg(MsgErrorHandler.ErrorMsgEnum.fatal_error, "testplan adjustment"))
        End Try
    End Sub

End Module
