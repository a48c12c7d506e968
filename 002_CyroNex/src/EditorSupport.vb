Module EditorSupport

    ' Structure definition
    Private Structure SecLoc
        ' Start and end location of the selected section
        Dim SecStart, SecEnd As Long
    End Structure


    Private Sub UpdateSwapedSectionNumber(ByVal SheetName As String, ByVal SectionLoc As EditorSupport.SecLoc, ByVal NewSectionNum As String, _
                                          ByVal SectionLevel As Integer)
        ' ------------  Local variables ---------------
        Dim CurSectionNum As String


        For RowItr As Integer = SectionLoc.SecStart To SectionLoc.SecEnd
            CurSectionNum = GetCellValue(SheetName, RowItr, TPStartColumn)
            ' Each row's number gets NewSectionNum as its new prefix, and the rest comes from
            ' GetLevelPostFix of the old number for SectionLevel.
            SetCellValue(SheetName, RowItr, TPStartColumn, "'" & NewSectionNum & GetLevelPostFix(CurSectionNum, SectionLevel))
        Next RowItr

    End Sub

    ' This function is used to locate the start and end of a section within the testplan sheet. If the passed section number
    ' can not be found, this function returns a start and end location with both values equal to -1. If it is able to find
    ' the section start; correspond to the passed section number, but it can not locate the end of it, then it returns the
    ' location of the end of the testplan.
    Private Function LocateSection(ByVal SheetName As String, ByVal SectionNumber As String) As EditorSupport.SecLoc
        ' --------------- Local variables ---------------
        Dim CurrentLevel, ReqLevel As Integer
        ' SecStart and SecEnd are inclusive row numbers, and -1 means not found.
        Dim SectionLoc As EditorSupport.SecLoc

        SectionLoc.SecStart = -1
        SectionLoc.SecEnd = -1
        ReqLevel = GetNumberLevels(SectionNumber)

        ' -------------- Start the search for the start of the required section -------------
        For RowItr As Long = TPStartRow + 1 To TPLastRow
            ' The equality test runs first, so if the number appears again before an end is found,
            ' the later row becomes the start.
            If (GetCellValue(SheetName, RowItr, TPStartColumn) = SectionNumber) Then
                ' We found the start of the section
                SectionLoc.SecStart = RowItr
            ElseIf (SectionLoc.SecStart <> -1) Then
                ' Now try to locate the end of the selected section
                CurrentLevel = GetNumberLevels(GetCellValue(SheetName, RowItr, TPStartColumn))
                ' SecEnd is the row before the first row at the same or a higher level, inclusive.
                ' Example: "2.3" at row 10, "2.3.1" at 11 and "2.4" at 12 give 10 to 11.
                If (CurrentLevel <= ReqLevel) Then
                    ' We found the end of the section
                    SectionLoc.SecEnd = RowItr - 1
                    Exit For
                End If
            End If
        Next RowItr

        ' A section that runs to the bottom ends at TPLastRow; a section that is not found keeps
        ' both values at -1.
        If (SectionLoc.SecStart <> -1) And (SectionLoc.SecEnd = -1) Then SectionLoc.SecEnd = TPLastRow
        Return (SectionLoc)
    End Function

    ' This function is used to check if all section in the sub section tree, which has its root defined in the MarkedRows array
    ' which is the first section in this array, there are no sections into this tree that are not belong to the SelectedRows list;
    ' which is corresponding to the sections that are marked by the user explicitely and also should not be empty as it implicitily
    ' assume that we are working on a section included in the selection list. If there is one sub-section to the tree failed to 
    ' pass the above test, then this function should add all sections belong to this tree to the MarkedRow list.In other word, 
    ' This function returns true if all sub-section within the range defined by MarkedRows is selected; which implicitely means
    ' that MarkRows holds a sub-section tree otherwise, this function assume that we are working with a single section.
    ' The above assumption means that when the user select a sub-section tree, he is actually select all subsection of that
    ' tree not only a subset of it.
    Private Function IsAllSubSectionSelected(ByVal SheetName As String, ByRef MarkedRows() As Long, ByRef SelectedRows() As Long) As Boolean
        ' ------------------------- Local variables --------------------
        Dim CurrentLevel As Integer
        Dim CurrentSectionNumber As String
        Dim Result As Boolean
        Dim Found As Boolean
        Dim SecLevel As Integer
        Dim index As Integer

        ' --------------- Main body implementation ---------------------
        CurrentSectionNumber = GetCellValue(SheetName, MarkedRows(0), TPStartColumn)
        SecLevel = GetNumberLevels(CurrentSectionNumber)

        Result = True
        ' A subtree is every row deeper than MarkedRows(0), up to the first row at its level or
        ' above.
        For RowItr As Long = MarkedRows(0) + 1 To TPLastRow
            ' Search for all members of the sub_section tree
            CurrentSectionNumber = GetCellValue(SheetName, RowItr, TPStartColumn)
            CurrentLevel = GetNumberLevels(CurrentSectionNumber)

            If (CurrentLevel <= SecLevel) Then Exit For

            ' The current row is a member of the sub-session tree. Let us check if it is marked by the
            ' user explicitely or not. If not, then we will add it to the MarkedRow list array and signal
            ' to the caller routine that there is a sub-session which is not included in the list using
            ' the return value of the function.
            AddToLongDynamicArray(RowItr, MarkedRows)
            ' Every subtree row is appended to MarkedRows whether it is selected or not. On return
            ' the array holds the whole subtree in row order, and its last entry is the subtree's
            ' last row.
            Found = False
            ' SelectedRows must not be Nothing here.
            For index = 0 To UBound(SelectedRows)
                If (SelectedRows(index) = RowItr) Then
                    Found = True
                    Exit For
                End If
            Next index
            ' Result only ever turns False, and there is no early exit, because the remaining
            ' subtree rows must still be appended.
            If (Not Found) Then Result = False
        Next RowItr

        Return (Result)
    End Function

    ' This function is used to mark all sections that we are required to delete, so they are
    ' easy to find by the number update function of the section, by setting the first column
    ' of all these sections to the letter d.
    Private Sub MarkSections(ByVal SheetName As String, ByRef MarkedRows() As Long)

        For SelectItr As Integer = 0 To UBound(MarkedRows)
            ' DeleteSections removes exactly the rows whose number column reads d.
            SetCellValue(SheetName, MarkedRows(SelectItr), TPStartColumn, DeletionMark)
        Next SelectItr

    End Sub

    ' This function is used to update the section number of the testplan after adding a new section by
    ' increasing all sections located after the new section by an increment value which is in our case
    ' always +, -1. Beside the global parameters, the function needs the following arguments:
    ' 1. Starting row: Indicate the starting row for the section number update
    ' 2. Ending row: Indicate the Ending row for the section number update
    ' 3. Updated Section Number: Which is the section number which their children number need to be updated.
    ' This is usuall the added or deleted section number or its parents number.
    ' 4. Updated section level: Which is the level of the section number that is inerted or deleted. 
    ' This means that all section with this level need to be modified. For instance, the deletion of a section
    ' with number 2.3.2, will resulted in modifing all sections with number 2.3.1, 2.3.3, 2.3.4, etc. This is done
    ' by increasing each last digit in the section number of the related section. If the level of such a section is
    ' larger than this number then only update the level different than this number part of the section. For example,
    ' if the deleted section has a parent number of 2.3 then we will update all first level sub-sections which means
    ' update all sections with number X, all second level sub-sections  X.Y, all third level X.Y.Z and update the last 
    ' digit in all sections.
    ' 5. Increment: To specify if the section number will be incremented or decremented in case of deletion.
    ' 6. SheetName: Should indicate the current sheet name.
    Private Sub UpdateSectionNumbers(ByVal SheetName As String, ByVal StartingRow As Long, ByVal EndingRow As Long, _
                                     ByVal UpdatedSectionNumber As String, ByVal UpdatedSectionLevel As Integer, ByVal Increment As Integer)
        ' ------- Local variables -------
        Dim CurrentLevel As Integer
        Dim SectionNum, CurrentSheetName As String
        Dim IsFirstSheet As Boolean
        Dim CurRow As Long
        Dim TabData As TestplanSupport.TabDataT

        TabData = GetTabDetails(SheetName)
        ' CurrentSheetName moves to each following tab when level-1 numbers change.
        CurrentSheetName = SheetName
        SectionNum = UpdatedSectionNumber
        CurrentLevel = UpdatedSectionLevel

        ' ---------------- Main body implementation ---------------------------
        IsFirstSheet = True
ProcessAllSheets:
        If (IsFirstSheet) Then
            CurRow = StartingRow
            GoTo ProcessTestplan
        Else
            ' Now we reached the end of the TP after parsing the last testplan we should
            ' return back to the current sheet name
            CurRow = TPStartRow + 1
            ' On later sheets the whole plan is scanned, using the row range LocateTestPlan set
            ' for that sheet.
            EndingRow = TPLastRow
        End If

        ' --------------- Process this testplan -------------------------------------
ProcessTestplan:
        SectionNum = GetCellValue(CurrentSheetName, CurRow, TPStartColumn)
        If (IsSectionNumber(SectionNum)) Then
            CurrentLevel = GetNumberLevels(SectionNum)
            ' With Increment -1, a level-1 row "4" becomes "3"; deeper same-level rows change only
            ' their last part. The leading apostrophe makes Excel keep a value like "2.10" as text
            ' instead of the number 2.1.
            If (CurrentLevel = UpdatedSectionLevel) Then
                ' This is a section with the same level as the inserted section which we need to
                ' increase its number by one. This also means that we need to update all children
                ' number of this section
                If (CurrentLevel = 1) Then
                    ' If the level is 1, then the section number is just an integer, 
                    ' we need to modify the end number in this case
                    SetCellValue(CurrentSheetName, CurRow, TPStartColumn, "'" & CStr(CDbl(SectionNum) + Increment))
                Else
                    ' If it is another level, then we need to modify the last sub-number
                    SetCellValue(CurrentSheetName, CurRow, TPStartColumn, "'" & GetParentSection(SectionNum) & "." & CStr(CDbl(GetChildSection(SectionNum)) + Increment))
                End If
                ' The new value becomes the prefix for the deeper rows that follow, so children of
                ' a renumbered section follow it.
                UpdatedSectionNumber = GetCellValue(CurrentSheetName, CurRow, TPStartColumn)
            ElseIf (CurrentLevel > UpdatedSectionLevel) Then
                SetCellValue(CurrentSheetName, CurRow, TPStartColumn, "'" & UpdatedSectionNumber & GetLevelPostFix(SectionNum, UpdatedSectionLevel))
            Else
                ' A row above the changed level closes the affected range.
                GoTo FinishSheetProcessing
            End If
        End If
        CurRow += 1
        ' A row that is not a section number leaves CurrentLevel at its previous value, so it is
        ' stepped over without ending the walk.
        If (CurrentLevel >= UpdatedSectionLevel And CurRow <= EndingRow) Then GoTo ProcessTestplan

FinishSheetProcessing:
        ' Only top-level numbers run on across plan sheets, so a deeper change stops after the
        ' first sheet and the plan globals never move to another sheet.
        If (UpdatedSectionLevel <> 1) Then Exit Sub
        IsFirstSheet = False
        TabData.TabNum += 1
        CurrentSheetName = GetTabName(TabData)
        If (Not String.IsNullOrEmpty(CurrentSheetName)) Then
            ' The walk stops at the first tab with no name or where LocateTestPlan fails, and
            ' later sheets are left as they are. Otherwise the globals now describe that sheet.
            If LocateTestPlan(CurrentSheetName, False) Then GoTo ProcessAllSheets
        End If

        ' --------------- Exit from the operation -----------------------------
        LocateTestPlan(SheetName, False)

    End Sub

    ' This function used to mark the list of rows; that are delected by the user in the SelectedRows array
    ' as deleted sections by distroying the section number at the first sheet as deleted section and
    ' delete all sub-sections of these sections. Such function will call another fucntion to set the 
    ' section number of the deleted section to the letter d and also call another function
    ' to update the numbers of the remaining section. Finally, the delete section respective number should
    ' also include the input of the user concerning the deletion of the sub-sections.
    ' ****************** Note *****************************
    ' This function assume that the data passed to it, has been validated by the callers fucntions
    ' and assume that the first section is the smallest section number in the selected list of rows.
    Private Sub MarkDeletedTPRows(ByVal SheetName As String, ByVal SelectedRows() As Long)
        ' --------------------------- Local variables ------------------------------
        Dim RowNum As Long
        Dim SectionLevel, UserResponse As Integer
        Dim SectionNum As String
        Dim SelectedSections() As String
        Dim SubSection() As Long

        ' --------------------------- Save the section number of the selected section for future use -------------
        ReDim SelectedSections(UBound(SelectedRows))
        For index As Integer = 0 To UBound(SelectedRows)
            SelectedSections(index) = GetCellValue(SheetName, SelectedRows(index), TPStartColumn)
        Next index

        ' -------------------------- Process each selected section ------------------------- 
        For SelectItr As Integer = 0 To UBound(SelectedRows)
            RowNum = SelectedRows(SelectItr)
            SectionNum = GetCellValue(SheetName, RowNum, TPStartColumn)
            SectionLevel = GetNumberLevels(SectionNum)

            ' ------------- If this is the first row then display an error message indicating
            ' that we can not delete the tile of the testplan -------------------------------
            If (RowNum = TPStartRow) Then
                MsgBox(GetErrorMsg(ErrorMsgEnum.can_not_delete_TP_title_row, Nothing, Nothing, Nothing), MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, _
                       GetErrorTitle(ErrorMsgTitleEnum.Command_Ignored))
                ' Exit For also leaves earlier selections marked, so the caller still deletes
                ' them.
                Exit For
            End If


            ' -------------- Do not process section deleted before -------------------
            If (RowNum < TPStartRow) And (RowNum > TPLastRow) Or (SectionNum = DeletionMark) Then
                ' A row already set to d belonged to an earlier selection's subtree and was
                ' renumbered with it.
                Continue For
            End If

            ' We found a row that still not marked as deleted yet, mark all 
            ' the sub-sections of this section as deleted.
            ReDim SubSection(0)
            SubSection(0) = RowNum
            ' This call also appends every row of the subtree to SubSection, which MarkSections
            ' and the renumber start row depend on, so it must run even when all children are
            ' selected.
            If Not IsAllSubSectionSelected(SheetName, SubSection, SelectedRows) Then
                UserResponse = MsgBox(GetErrorMsg(ErrorMsgEnum.ask_to_delete_subsection, SelectedSections(SelectItr), Nothing, Nothing), _
                                      MsgBoxStyle.Information Or MsgBoxStyle.YesNo, GetErrorTitle(ErrorMsgTitleEnum.Subsection_Deletion))
                ' Answering No stops here, but sections marked in earlier passes keep their d and
                ' their new numbers, and DeleteSections still removes them.
                If (UserResponse = MsgBoxResult.No) Then Exit Sub
            End If
            MarkSections(SheetName, SubSection)

            ' --------------- Update the section number for all remaining rows --------------------
            UpdateSectionNumbers(SheetName, SubSection(UBound(SubSection)) + 1, TPLastRow, "", SectionLevel, -1)

        Next SelectItr

    End Sub

    ' This function inserts a new testplan row at a specific location within the testplan.
    ' The section number is provided by the caller function, the section title is derived
    ' from it, the weight and goal columns get their default values and all other columns
    ' are cleared. This function is used for both Adding a sub-section and section.
    Public Sub InsertTPRow(ByVal SheetName As String, ByVal newRowLoc As Long, ByVal newSectionNumber As String)
        ' ------------ Local variables -----------------
        Dim WeightColNum, GoalColNum As Integer
        Dim ActiveSheetName As String

        ' ------------ Main body implementation ---------------
        ActiveSheetName = GetActiveSheetName()
        WeightColNum = FindColumnNumber(ActiveSheetName, "Weight", TPStartRow)
        GoalColNum = FindColumnNumber(ActiveSheetName, "Goal", TPStartRow)
        InsertRow(SheetName, newRowLoc)

        ' Set the section number of the new row
        SetCellValue(SheetName, newRowLoc, TPStartColumn, "'" & newSectionNumber)

        ' ----------- initialize the section title, the weight to 1 and the goal to 100 ------------------
        SetCellValue(SheetName, newRowLoc, TPStartColumn + 1, "New Section " & newSectionNumber)
        ' The title sits in TPStartColumn+1, so filling starts at +2; every other column gets a
        ' value set and bold cleared.
        For ColNum As Integer = TPStartColumn + 2 To TPLastColumn
            If (ColNum = WeightColNum) Then
                SetCellValue(SheetName, newRowLoc, ColNum, CStr(DefaultWeightValues))
            ElseIf (ColNum = GoalColNum) Then
                SetCellValue(SheetName, newRowLoc, ColNum, CStr(DefaultGoalValues))
            Else
                SetCellValue(SheetName, newRowLoc, ColNum, "")
            End If
            SetCellFontBold(SheetName, newRowLoc, ColNum, False)
        Next ColNum
        ' TPLastRow grows before renumbering so the range covers the row pushed to the bottom.
        ' Renumbering starts one row below the new row, so the new row keeps its number and the
        ' row that held it moves on by one: inserting "2.4" turns the old "2.4" into "2.5".
        TPLastRow += 1

        ' Update all section numbers of the remaining section
        UpdateSectionNumbers(SheetName, newRowLoc + 1, TPLastRow, newSectionNumber, GetNumberLevels(newSectionNumber), 1)

    End Sub

    ' This function is used to add a sub-sectoin to the current testplan section
    ' In addition to the testplan name, the function takes as a parameter a single row located
    ' inside the section. This row is used to locate the place where the new sub-section will
    ' be located. The function also ensures that the operation is valid by checking for the following:
    ' 1. The selected row is not TPStartRow: which is the row containing the testplan title.
    Public Sub AddSubSection(ByVal SheetName As String, ByVal SelectedRow As Long)
        ' -------------- Local variables --------------
        Dim NewSectionNum As String

        ' -------------- Check if this is the row containing the testplan title ------------
        If (SelectedRow = TPStartRow) Then Exit Sub

        ' ------------- Get the new section number and the starting row of the new sub-section ------------
        NewSectionNum = GetCellValue(SheetName, SelectedRow, TPStartColumn) & ".1"
        ' The new child is always .1, placed directly under its parent, and existing children
        ' shift: "3.2.1" becomes "3.2.2".
        InsertTPRow(SheetName, SelectedRow + 1, NewSectionNum)

        ' ---------------- Adjust the format of the testplan -----------------------
        AdjustTPFormat()

        ' --------------- Select the new added row for easy edition --------------------
        SelectCell(SheetName, SelectedRow + 1, TPStartColumn + 1)

    End Sub

    ' This function is used to add a section to the current testplan. In addition to the testplan name,
    ' the function takes as a parameter a single row located inside the section. The location of such a
    ' row will always be assumed to be the location of a section which is located above the inserted 
    ' section (first row of a sub-section tree), unless the user is trying to insert a first level section
    ' or be going to add a new section to an empty sheet. The function also ensures that the operation is 
    ' valid by checking for the following:
    ' 1. The selected row is not TPStartRow: which is the row containing the testplan title.
    Public Sub AddSection(ByVal SheetName As String, ByVal SelectedRow As Long)
        ' ------------ Local variables ---------------
        Dim FirSectionLoc, NewRowLoc As Long
        Dim NewSectionNum, CurSectionNum, SectionNum, LastTestPlanSheet As String
        Dim SectionLevel, CurLevel As Integer
        Dim TabData As TestplanSupport.TabDataT

        ' -------------- This is the first sheet, and need to handle it differently -------------------------
        If (TPStartRow = SelectedRow) Then
            ' On the title row the number continues from the previous tab's last section, or from
            ' "0" when there is no previous tab, which gives "1".
            TabData = GetTabDetails(SheetName)
            TabData.TabNum -= 1
            LastTestPlanSheet = GetTabName(TabData)
            If String.IsNullOrEmpty(LastTestPlanSheet) Then
                CurSectionNum = "0"
            Else
                CurSectionNum = GetLastSectioninSheet(LastTestPlanSheet)
            End If
        Else
            CurSectionNum = GetCellValue(SheetName, SelectedRow, TPStartColumn)
        End If

        ' ---------------- Process with the normal flow --------------------------------------
        SectionLevel = GetNumberLevels(CurSectionNum)

        NewSectionNum = Nothing
        ' As the selected section is part of a sub-section tree, try to locate the end of it
        If (IsSectionNumber(CurSectionNum)) Then
            If (SectionLevel > 1) Then
                NewSectionNum = GetParentSection(CurSectionNum) & "." & CStr(CDbl(GetChildSection(CurSectionNum)) + 1)
            ElseIf (SectionLevel = 1) Then
                ' A Double is assigned to a String here, so "4" becomes "5".
                NewSectionNum = CDbl(CurSectionNum) + 1
            End If
            FirSectionLoc = SelectedRow
            ' This skips the selected section's subtree. The new row goes at the first row at its
            ' level or above, or at TPLastRow+1 when the subtree runs to the bottom.
            Do
                FirSectionLoc += 1
                SectionNum = GetCellValue(SheetName, FirSectionLoc, TPStartColumn)

                ' ------------- Do not change any section level for sections marked by !
                While (SectionNum = CommentChar)
                    FirSectionLoc += 1
                    SectionNum = GetCellValue(SheetName, FirSectionLoc, TPStartColumn)
                End While
                CurLevel = GetNumberLevels(SectionNum)
            Loop While (FirSectionLoc <= TPLastRow) And (CurLevel > SectionLevel)
        End If

        ' ------------- Abort the operation if we can not determine the new section number for the new inserted section ---------
        If String.IsNullOrEmpty(NewSectionNum) Then
            MsgBox(GetErrorMsg(ErrorMsgEnum.can_not_determine_new_section_number, Nothing, Nothing, Nothing) & ControlChars.NewLine & GetErrorMsg(ErrorMsgEnum.operation_aborted, Nothing, Nothing, Nothing), _
                   MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, GetErrorTitle(ErrorMsgTitleEnum.Invalid_Section_Number))
            Exit Sub
        End If

        ' ------------- We found the location of the new added section and its new section number -----------------
        ' Later we will need to update all that sections which are below the added section and have larger or equal number
        ' than that added. We can do that by starting from the last part of the number, for each section that has a larger or equal
        ' level than the current one, we will increment this last digit by 1. 
        NewRowLoc = FirSectionLoc
        InsertTPRow(SheetName, NewRowLoc, NewSectionNum)

        AdjustTPFormat()

        ' -------------- Now select the title column for easy edition ----------------------
        SelectCell(SheetName, NewRowLoc, TPStartColumn + 1)

    End Sub

    ' This sub-rutine is used to delete a set of rows identified by the values of SelectedRows using
    ' the procedures outlined below:
    ' 1. The row holding the testplan title can not be deleted.
    ' 2. The rows will be marked as deleted by setting the value of the section number to d.
    '    This will be done by another function.
    ' 3. All sheets will be processed to update the values of the section number which are after the
    '    deleted one. For each section with a level larger or equal to that deleted, we will decrease by
    '    the following: the last digit for the same level sections, the last digit of the nth - lavel number
    '    for sections with level larger than that deleted one. This will be done by a separate function.
    ' 4. Delete the marked sections.
    Public Sub DeleteSections(ByVal SheetName As String, ByVal SelectedRows() As Long)

        MarkDeletedTPRows(SheetName, SelectedRows)

        ' Now remove the sections marked as deleted by processing the sheet from the bottom to the top
        For RowItr As Long = TPLastRow To TPStartRow + 1 Step -1
            If (GetCellValue(SheetName, RowItr, TPStartColumn) = DeletionMark) Then
                DeleteRow(RowItr)
                TPLastRow -= 1
            End If
        Next RowItr

        AdjustTPFormat()

    End Sub


    ' This function is used to insert a column in the testplan sheet with a column
    ' name specified by the caller and in a specific location specified also by the
    ' caller. The column values will be initialized to empty, however its width
    ' will be adjusted later by AdjustTPFromat function. ColumnPosition should 
    ' only specified by the caller function, incase of Coverage and Comments 
    ' columns as they should be located after all other columns.
    Public Sub InsertTPColumn(ByVal SheetName As String, ByVal ColumnName As String, ByVal ColumnPosition As Integer, Optional ByVal BoldColumnTitle As Boolean = True)
        ' ------------- Local variables -----------------------
        Dim TabData As TestplanSupport.TabDataT

        ' ------------ Ignore invalid input ---------------------
        If (ColumnName = Nothing) Or (SheetName = Nothing) Then Exit Sub

        ' ------------ Check for a valid column name ---------------
        If (ColumnName <> "-") Then
            For ColNum As Integer = TPStartColumn To TPLastColumn
                If (ColumnName = GetCellValue(SheetName, TPStartRow, ColNum)) Then
                    MsgBox(GetErrorMsg(ErrorMsgEnum.can_not_add_duplicate_columns, ColumnName, Nothing, Nothing), MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical, _
                           GetErrorTitle(ErrorMsgTitleEnum.Duplicate_Column_Error))
                    Exit Sub
                End If
            Next ColNum
        End If

        ' ------------- Insert the column in all TP sections --------------------
        TabData = GetTabDetails(SheetName)
        ' The walk starts from tab 0 so every plan sheet gets the column at the same position.
        TabData.TabNum = 0
        SheetName = TabData.TPName

        Do
            If LocateTestPlan(SheetName, False) Then
                ' LocateTestPlan has set the globals for this sheet, so TPLastColumn is raised
                ' once per sheet.
                TPLastColumn += 1
                InsertColumn(SheetName, ColumnPosition)
                SetCellValue(SheetName, TPStartRow, ColumnPosition, ColumnName)
                ' Objects and Coverage titles are never bold, whatever BoldColumnTitle says.
                If (ColumnName = "Objects") OrElse (ColumnName = "Coverage") Then
                    SetCellFontBold(SheetName, TPStartRow, ColumnPosition, False)
                Else
                    SetCellFontBold(SheetName, TPStartRow, ColumnPosition, BoldColumnTitle)
                End If
                AdjustTPFormat(SheetName)
            End If
            ' The loop ends when GetTabName gives Nothing or "". Afterwards the plan globals
            ' describe the last plan located, not the passed sheet.
            TabData.TabNum += 1
            SheetName = GetTabName(TabData)
        Loop While SheetName <> Nothing


    End Sub

    ' This function is used to remove a testplan column from the current testplan.Its input
    ' arguments are the testplan sheet name and an array of column numbers to be deleted.
    ' Its not possible to use a Boolean array of TPStartColumn-TPLastColumn size of the array
    ' as in deleting rows, due to the fact that this method will cause problem because the
    ' row number represent the index in the deletion operation while the column number does not.
    ' Since deleting a column will force all subsequative column in the testplan shift to the 
    ' left by one place. This function will mark the requested column as deleted by seting the
    ' value to d in the first row of the specified column and then remove these marked columns 
    ' starting from right.
    Public Sub DeleteTPColumns(ByVal SheetName As String, ByVal SelectedColumns() As Integer)
        ' --------------------- Local variables -----------------------
        Dim TabData As TestplanSupport.TabDataT

        ' ------------------- Delete all specified sections in all testplans ----------------
        TabData = GetTabDetails(SheetName)
        TabData.TabNum = 0
        SheetName = TabData.TPName

        Do
            If LocateTestPlan(SheetName, False) Then

                ' ----------------- Mark the selected columns as deleted by seting the first row value to d ------
                For index As Integer = 0 To UBound(SelectedColumns)
                    ' The same column numbers are used in every plan, so the plans must share one
                    ' column layout.
                    SetCellValue(SheetName, TPStartRow, SelectedColumns(index), DeletionMark)
                Next index

                ' -------------------- Remove all marked columns -------------
                For ColNum As Integer = TPLastColumn To TPStartColumn Step -1
                    If (GetCellValue(SheetName, TPStartRow, ColNum) = DeletionMark) Then
                        DeleteColumn(SheetName, ColNum)
                        TPLastColumn -= 1
                    End If
                Next ColNum
                AdjustTPFormat(SheetName)
            End If
            TabData.TabNum += 1
            SheetName = GetTabName(TabData)

        Loop While SheetName <> Nothing

    End Sub

    ' This routine is used to do the following: In a given sheet and a given 
    ' section number try to move the section entry up with respect to the
    ' section above it. So in fact two sections will be swapped. To simplfy
    ' the processing here, the function assume that the given PrevSectionNum
    ' is the section number of the section above, unless this parameter is
    ' empty which means that we request the operation from this function 
    ' to determine the section above the current section. This is usually
    ' needed as we can not locate the section number of the section above
    ' the current one as it defined only when the called calls the function
    ' from a loop unless we do such implementation. However, we don't need 
    ' to determine such a section when we are dealing with first lavel sections
    ' which means that we are moving first level sections.
    Public Sub MoveSectionOneStepUpward(ByVal SheetName As String, ByVal SectionNum As String, _
                                        ByVal SelectSection As Boolean, Optional ByVal PrevSectionNum As String = Nothing)
        ' ----------- Local variables --------------
        Dim CurSectionLoc, PrevSectionLoc As EditorSupport.SecLoc
        Dim SectionLevel As Integer
        Dim OpStatus As Boolean
        Dim ColStart, ColEnd As String

        ' ------------- Define the columns range to be used for swaping -----------------
        ColStart = GetColumnString(TPStartColumn)
        ColEnd = GetColumnString(TPLastColumn)

        ' --------------------------- Determine the current and previous section range ------------------------
        CurSectionLoc = LocateSection(SheetName, SectionNum)
        SectionLevel = GetNumberLevels(SectionNum)
        ' --------------- This is only done if the values of PrevSection was not passed by the 
        ' caller function due to the fact that it can not be determined. ---------------------
        If (PrevSectionNum = Nothing) Then
            ' A Nothing result ends the move before any cell has changed.
            PrevSectionNum = NavigateSection(SheetName, SectionNum, SectionLevel, CurSectionLoc.SecStart, -1)
            If (PrevSectionNum = Nothing) Then
                MsgBox(GetErrorMsg(ErrorMsgEnum.can_not_move_first_section_up, Nothing, Nothing, Nothing), MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, _
                       GetErrorTitle(ErrorMsgTitleEnum.Section_movement_Error))
                Exit Sub
            End If
        End If

        PrevSectionLoc = LocateSection(SheetName, PrevSectionNum)
        ' Both ranges must be found before any cell is touched.
        If (CurSectionLoc.SecStart = -1) Or (CurSectionLoc.SecEnd = -1) Or _
            (PrevSectionLoc.SecStart = -1) Or (PrevSectionLoc.SecEnd = -1) Then
            MsgBox(GetErrorMsg(ErrorMsgEnum.can_not_determine_swaping_section_loc, Nothing, Nothing, Nothing), MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, _
                   GetErrorTitle(ErrorMsgTitleEnum.Command_Ignored))
            Exit Sub
        End If

        ' Update the section number of sections to be swaped as the current_section will be placed
        ' before the prev_sections in the testplan
        UpdateSwapedSectionNumber(SheetName, PrevSectionLoc, SectionNum, SectionLevel)
        UpdateSwapedSectionNumber(SheetName, CurSectionLoc, PrevSectionNum, SectionLevel)

        ' --------------------- Cut and paste all sections below the current_section by the length of the prev_section -------------
        OpStatus = True
        ' Swap through scratch rows below the plan. The previous block is parked from TPLastRow+1,
        ' the current block is pasted over the previous start, and the parked rows are pasted
        ' right after it. Example: previous rows 10 to 12 and current rows 13 to 14 leave the
        ' current section at 10 to 11 and the previous one at 12 to 14. The whole span is
        ' rewritten only when the current section starts right after the previous one ends.
        OpStatus = OpStatus And CopyRange(SheetName, ColStart & PrevSectionLoc.SecStart & ":" & ColEnd & PrevSectionLoc.SecEnd)
        OpStatus = OpStatus And PasteRange(SheetName, TPLastRow + 1, TPStartColumn)
        OpStatus = OpStatus And CopyRange(SheetName, ColStart & CurSectionLoc.SecStart & ":" & ColEnd & CurSectionLoc.SecEnd)
        OpStatus = OpStatus And PasteRange(SheetName, PrevSectionLoc.SecStart, TPStartColumn)

        OpStatus = OpStatus And CopyRange(SheetName, ColStart & TPLastRow + 1 & ":" & ColEnd & TPLastRow + 1 + (PrevSectionLoc.SecEnd - PrevSectionLoc.SecStart))
        OpStatus = OpStatus And PasteRange(SheetName, PrevSectionLoc.SecStart + 1 + (CurSectionLoc.SecEnd - CurSectionLoc.SecStart), TPStartColumn)
        ' The scratch rows are cleared so the plan ends at TPLastRow again.
        OpStatus = OpStatus And ClearRange(SheetName, ColStart & TPLastRow + 1 & ":" & ColEnd & TPLastRow + 1 + (PrevSectionLoc.SecEnd - PrevSectionLoc.SecStart))
        If Not OpStatus Then MsgBox(GetErrorMsg(ErrorMsgEnum.swaping_section_operation_failed, Nothing, Nothing, Nothing), MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, _
                                      GetErrorTitle(ErrorMsgTitleEnum.Operation_Failed))

        ' -------------- Set the selection to the moved section or the line after it ------------
        If (SelectSection) Then
            SelectCell(SheetName, PrevSectionLoc.SecStart, TPStartColumn + 1)
        Else
            ' This is where the previous section now starts, one row past the moved block.
            SelectCell(SheetName, PrevSectionLoc.SecStart + 1 + (CurSectionLoc.SecEnd - CurSectionLoc.SecStart), TPStartColumn + 1)
        End If
    End Sub

End Module
