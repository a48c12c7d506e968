Imports Microsoft.Office.Interop

Module TestplanSupport

    ''' <summary>
    ''' TabNum is 0 for a plan's main sheet and -1 when the stored number could not be read.
    ''' </summary>
    Public Structure TabDataT
        Public TabNum As Integer
        Public TPName As String
    End Structure

    ''' <summary>
    ''' Layout of each details row: column 1 holds the tab's sheet name, column 2 its tab
    ''' number, column 3 the test plan name.
    ''' </summary>
    Private Const LinkDetailsSheetName As String = "_LINK_DETAILS"
    Private Const SheetNameColumn As Integer = 1
    Private Const TabNumColumn As Integer = 2
    Private Const FirstTabColumn As Integer = 3
    Private Const UntabedSheetNameColumn As Integer = 4

    Private Function FindTP_inSheet(ByVal SheetName As String, ByRef StartRow As Long,
                                    ByRef StartColumn As Integer, Optional ByVal ReportError As Boolean = False) As Boolean

        'If we already know where the test plan starts within the sheet then don't search, just check the location in case it has been deleted
        If (AddInGlobalVariables.TPStartRow > 0L) And (AddInGlobalVariables.TPStartColumn > 0) Then
            ' A cached location that no longer holds a header skips the B3 guess and goes
            ' straight to the full scan.
            If IsValidTPStart(AddInGlobalVariables.TPStartRow, AddInGlobalVariables.TPStartColumn, SheetName) = True Then
                StartRow = AddInGlobalVariables.TPStartRow
                StartColumn = AddInGlobalVariables.TPStartColumn
                Return True
            End If
        Else
            'First try a standard location, this is most likely to work
            If IsValidTPStart(DefaultStartRow, DefaultStartColumn, SheetName) Then
                StartRow = DefaultStartRow
                StartColumn = DefaultStartColumn
                Return True
            End If
        End If

        'Now look in a square range widely
        For StartRow = 1 To 40
            For StartColumn = 1 To 25
                If IsValidTPStart(StartRow, StartColumn, SheetName) Then
                    Return True
                End If
            Next
        Next
        If ReportError = True Then
            MsgBox(MsgErrorHandler.GetErrorMsg(MsgErrorHandler.ErrorMsgEnum.can_not_locate_test_plan, SheetName),
                           MsgBoxStyle.Information + MsgBoxStyle.OkOnly, MsgErrorHandler.GetErrorTitle(MsgErrorHandler.ErrorMsgTitleEnum.Testplan_Location_Error))
        End If
        ' The loop counters are the ByRef arguments themselves, so a failed search leaves
        ' StartRow at 41 and StartColumn at 26. LocateTestPlan passes the globals, which then
        ' hold those values.
        Return False
    End Function

    'Given a row, find last column number in the current testplan
    ' returns -1 if an error is found
    Private Function FindLastColumn(ByVal SheetName As String, ByVal StartColumn As Integer, ByVal Row As Long) As Integer
        Dim Column As Integer
        For Column = StartColumn To StartColumn + 200
            ' Comparison with Nothing also matches an empty string, so the first blank header
            ' cell ends the table. The result is -1 when all 201 cells are filled.
            If ExcelObjectsHandlers.GetCellValue(SheetName, Row, Column) = Nothing Then
                Return (Column - 1)
            End If
        Next
        Return -1
    End Function

    'Given a column, find last row number in the current testplan
    ' returns -1 if an error is found
    Private Function FindLastRow(ByVal SheetName As String, ByVal StartRow As Long, ByVal Column As Integer) As Long
        Dim Row As Long
        ' The same rule applies to rows, checking up to 60001 rows from StartRow on.
        For Row = StartRow To StartRow + 60000
            If ExcelObjectsHandlers.GetCellValue(SheetName, Row, Column) = Nothing Then
                Return (Row - 1)
            End If
        Next
        Return -1
    End Function


    Private Function AlternateColor(ByVal Color1 As System.Drawing.Color, ByVal Color2 As System.Drawing.Color, ByVal CurrentColor As System.Drawing.Color) As System.Drawing.Color
        ' Any colour other than Color1, including one matching neither, gives Color1.
        If CurrentColor = Color1 Then
            Return Color2
        Else
            Return Color1
        End If
    End Function

    Private Function IsNumericChar(ByVal ch As Char) As Boolean
        Select Case ch
            Case "0", "1", "2", "3", "4", "5", "6", "7", "8", "9"
                Return True
        End Select
        Return False
    End Function

    Public Function IsValidTPStart(ByVal Row As Long, ByVal Column As Integer, Optional ByVal SheetName As String = Nothing) As Boolean
        Dim CellTopLeft As String
        Dim CellTopRight As String

        ' Nothing or "" selects the active sheet.
        If SheetName = Nothing Then SheetName = ExcelObjectsHandlers.GetActiveSheetName()
        CellTopLeft = ExcelObjectsHandlers.GetCellValue(SheetName, Row, Column)
        CellTopRight = ExcelObjectsHandlers.GetCellValue(SheetName, Row, Column + 1)
        ' Row and Column mark the left cell of the pair. Any of these three header pairs is
        ' accepted as the table's top-left corner.
        If ((CellTopLeft = "#" And CellTopRight = "Section") Or (CellTopLeft = "Section" And CellTopRight = "Title") Or (CellTopLeft = "#" And CellTopRight = "Title")) Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Returns the tail from the Level-th dot on, dot included: "1.2.3" with Level 2 gives
    ''' ".3". Level 0, or more dots than exist, gives Nothing.
    ''' </summary>
    Public Function GetLevelPostFix(ByVal Section As String, ByVal Level As Integer) As String
        Dim StartPosition As Integer
        Dim Times As Integer
        Dim Count As Integer
        StartPosition = 0
        Times = 0

        For Count = 1 To Len(Section)
            If Mid$(Section, Count, 1) = "." Then
                Times = Times + 1
                If Level = Times Then
                    StartPosition = Count
                    Exit For


                End If
            End If
        Next
        If StartPosition = 0 Then
            Return Nothing
        Else
            Return Mid$(Section, StartPosition, Len(Section) - StartPosition + 1)
        End If
    End Function

    'This function scans for the start and end of the testplan
    ' if found then it returns the true and the following:
    ' TPStartRow, TPStartColumn, TPLastRow, TPLastColumn
    ' if not found then a messagebox is optionally displayed

    Public Function LocateTestPlan(ByVal SheetName As String, Optional ByVal ReportError As Boolean = False) As Boolean
        If SheetName = Nothing Then Return False
        If Not ExcelObjectsHandlers.SheetExists(SheetName) Then Return False
        ' The globals are passed ByRef, so a found header location is written straight into
        ' TPStartRow and TPStartColumn, which FindTP_inSheet checks first on its next call.
        If FindTP_inSheet(SheetName, AddInGlobalVariables.TPStartRow, AddInGlobalVariables.TPStartColumn, ReportError) Then
            'Locate Last Column
            AddInGlobalVariables.TPLastColumn = FindLastColumn(SheetName, AddInGlobalVariables.TPStartColumn, AddInGlobalVariables.TPStartRow)
            AddInGlobalVariables.TPLastRow = FindLastRow(SheetName, AddInGlobalVariables.TPStartRow, AddInGlobalVariables.TPStartColumn)
            ' Both ends must be positive. On failure the globals keep what was found,
            ' including -1.
            If AddInGlobalVariables.TPLastColumn > 0 And AddInGlobalVariables.TPLastRow > 0 Then
                Return True
            End If
        End If
        Return False
    End Function


    'Zebra stripes Testplan
    Public Sub AdjustTPFormat()
        Dim SheetName As String
        SheetName = ExcelObjectsHandlers.GetActiveSheetName()

        ' The stripe colours come from the first two header cells. The global table bounds are
        ' used as they stand, so LocateTestPlan must already have run for this sheet.
        AdjustTPFormat(SheetName, _
                       ExcelObjectsHandlers.GetCellColor(SheetName, AddInGlobalVariables.TPStartRow, AddInGlobalVariables.TPStartColumn), _
                        ExcelObjectsHandlers.GetCellColor(SheetName, AddInGlobalVariables.TPStartRow, AddInGlobalVariables.TPStartColumn + 1))
    End Sub

    Public Sub AdjustTPFormat(ByVal SheetName As String)
        AdjustTPFormat(SheetName, _
                       ExcelObjectsHandlers.GetCellColor(SheetName, AddInGlobalVariables.TPStartRow, AddInGlobalVariables.TPStartColumn), _
                        ExcelObjectsHandlers.GetCellColor(SheetName, AddInGlobalVariables.TPStartRow, AddInGlobalVariables.TPStartColumn + 1))
    End Sub


    Public Sub AdjustTPFormat(ByVal SheetName As String, ByVal ColorOne As System.Drawing.Color, ByVal ColorTwo As System.Drawing.Color)
        Dim ColorCurrentRow As System.Drawing.Color
        Dim FirstColumnLetter As String
        Dim LastColumnLetter As String
        Dim ColumnLetter As String
        'Freeze pane code
        Dim CurrentSheet As String
        Dim Column As Integer
        Dim AutoWidth As Boolean

        ' The AutoSizeColumn bit of Settings turns on automatic column widths.
        AutoWidth = (AddInGlobalVariables.Settings And SettingsMask.AutoSizeColumn) > 0

        ' GetColumnString maps 1 to "A", 26 to "Z" and 27 to "AA".
        FirstColumnLetter = GetColumnString(AddInGlobalVariables.TPStartColumn)
        LastColumnLetter = GetColumnString(AddInGlobalVariables.TPLastColumn)

        ExcelObjectsHandlers.SetRangeBorderStyle(ExcelObjectsHandlers.GetRange(SheetName, FirstColumnLetter & AddInGlobalVariables.TPStartRow & ":" & LastColumnLetter & AddInGlobalVariables.TPLastRow))

        'Freeze pane code so titles remain visible
        CurrentSheet = ExcelObjectsHandlers.GetActiveSheetName()
        ' Freeze panes act on the active window, so the target sheet is selected for the
        ' change and the previous sheet is reselected afterwards.
        ExcelObjectsHandlers.SelectSheet(SheetName)
        If Not ExcelObjectsHandlers.GetFreezePane() Then
            ' Freezing at the cell one below and one right of the header corner keeps the
            ' header row and the section column in view. An existing freeze is left as it is.
            ExcelObjectsHandlers.SelectCell(SheetName, AddInGlobalVariables.TPStartRow + 1, AddInGlobalVariables.TPStartColumn + 1)
            ExcelObjectsHandlers.SetFreezePane(True)
        End If
        ExcelObjectsHandlers.SelectSheet(CurrentSheet)

        If AutoWidth = True Then
            ' Autofit runs before the loop, so the width of 50 set for Description and Link
            ' columns overrides it.
            ExcelObjectsHandlers.AutofitColumnRange(ExcelObjectsHandlers.GetColumnsRange(SheetName, FirstColumnLetter & ":" & LastColumnLetter))
        End If

        ColorCurrentRow = ColorOne
        For Column = AddInGlobalVariables.TPStartColumn To AddInGlobalVariables.TPLastColumn
            ColumnLetter = GetColumnString(Column)
            ' Columns alternate, not rows: the first table column gets ColorOne, the next
            ' ColorTwo, and so on.
            ExcelObjectsHandlers.SetRangeInteriorColor(ExcelObjectsHandlers.GetRange(SheetName, ColumnLetter & AddInGlobalVariables.TPStartRow & ":" & ColumnLetter & AddInGlobalVariables.TPLastRow), ColorCurrentRow)
            ColorCurrentRow = AlternateColor(ColorOne, ColorTwo, ColorCurrentRow)
            ' Alignment is set on the whole sheet column, not just the table rows.
            ExcelObjectsHandlers.SetRangeVerticalAlignment(ExcelObjectsHandlers.GetColumnsRange(SheetName, ColumnLetter & ":" & ColumnLetter), Excel.Constants.xlTop)
            If ExcelObjectsHandlers.GetCellValue(SheetName, AddInGlobalVariables.TPStartRow, Column) = "Description" Or ExcelObjectsHandlers.GetCellValue(SheetName, AddInGlobalVariables.TPStartRow, Column) = "Link" Then
                If AutoWidth = True Then
                    ExcelObjectsHandlers.SetColumnWidth(SheetName, Column, 50, True)
                End If
                ExcelObjectsHandlers.SetRangeWrapText(ExcelObjectsHandlers.GetColumnsRange(SheetName, ColumnLetter & ":" & ColumnLetter), True)
            End If
        Next
    End Sub

    'Given a sheet name this will locate the testplan on the sheet, take its last row and then return the first level of its section value
    Public Function GetLastSectioninSheet(ByRef WorkSheetName As String) As String
        Dim StartRow As Long
        Dim StartColumn As Integer
        Dim LastRow As Long
        Dim SectionNum As String
        GetLastSectioninSheet = Nothing
        SectionNum = Nothing
        If WorkSheetName = Nothing Then Exit Function
        If FindTP_inSheet(WorkSheetName, StartRow, StartColumn) = False Then Exit Function
        ' This is the last row of the section column; its first part is returned, e.g. "4"
        ' from "4.2.1".
        LastRow = FindLastRow(WorkSheetName, StartRow, StartColumn)
        SectionNum = GetLevelValue(ExcelObjectsHandlers.GetCellValue(WorkSheetName, LastRow, StartColumn), 1)

        Return SectionNum
    End Function


    ''' <summary>
    ''' Returns the Level-th number, counting from 1: "1.22.3" with Level 2 gives "22". When
    ''' Level is 0 or exceeds the number of parts, the last part is returned; an empty string
    ''' gives "".
    ''' </summary>
    Public Function GetLevelValue(ByVal Section As String, ByVal Level As Integer) As String
        Dim EndPosition As Integer
        Dim StartPosition As Integer
        Dim Count As Integer
        Dim Length As Integer
        Dim Times As Integer
        EndPosition = 0
        StartPosition = 1
        Times = 0
        Length = Len(Section)

        For Count = 0 To Length - 1

            ' Indexing is 0-based here while Mid$ is 1-based, so Count + 2 is the 1-based
            ' position just after this dot.
            If Section(Count) = "." Then
                Times = Times + 1
                If Times = Level Then
                    Exit For
                Else
                    StartPosition = Count + 2
                    EndPosition = 0
                End If
            Else
                EndPosition = EndPosition + 1
            End If


        Next


        Return Mid$(Section, StartPosition, EndPosition)
    End Function

    ''' <summary>
    ''' "1.2.3" gives "1.2". No dot, a dot only at the start, or an empty string gives Nothing.
    ''' </summary>
    Public Function GetParentSection(ByVal Section As String) As String
        Dim Count As Integer
        Dim Length As Integer

        Length = Len(Section)
        For Count = Length - 1 To 0 Step -1
            If Section(Count) = "." Then Exit For
        Next
        If Count <= 0 Then
            Return Nothing
        Else
            Return Mid(Section, 1, Count)
        End If
    End Function

    'take a section number and strip off all but the last section number, for example "1.2.3.44.5" will return "5"
    'if the number passed in is not just all integer sections separated by singular "." then the results will be scewed
    Public Function GetChildSection(ByVal SectionNum As String) As String
        Dim Length As Integer
        Dim SectionIndex As Integer

        Length = Len(SectionNum)
        'Start from the end of the string and work backwards, looking for a "."
        SectionIndex = Length - 1
        Do Until SectionIndex < 0
            If SectionNum(SectionIndex) = "." Then Exit Do
            SectionIndex = SectionIndex - 1
        Loop
        ' With no dot, SectionIndex ends at -1 and the Else branch takes Length characters
        ' from position 1, which is the whole string. With "1.2.3.44.5" the last dot is at
        ' index 8, so Mid(…, 10, 1) returns "5".
        If SectionIndex = 0 Then
            'Only found a "." at the start of the string, something has gone wrong
            Return SectionNum
        Else
            'We have found a ".", and the child number to the end of that section number
            Return Mid(SectionNum, SectionIndex + 2, Length - SectionIndex - 1)
        End If
    End Function

    ''' <summary>
    ''' Parts are counted as dots plus one, on the trimmed string. The result is -1 when the
    ''' text is not a section number.
    ''' </summary>
    Public Function GetNumberLevels(ByVal SectionNum As String) As Integer
        Dim count As Integer
        Dim ch As Char

        If IsSectionNumber(SectionNum) = False Then Return -1

        count = 1 'if length is zero then count should be 1 so rather than test the length, start with the count at 1
        For Index = 0 To Len(SectionNum) - 1
            ch = SectionNum(Index)
            If ch = "." Then count = count + 1

        Next
        Return count
    End Function

    ''' <summary>
    ''' ByRef: leading and trailing spaces are removed from the caller's variable, even when the
    ''' result is False. Valid means digits separated by single dots, such as "1.2.10". Input
    ''' like "", "1..2", ".1", "1." or anything holding other characters fails.
    ''' </summary>
    Public Function IsSectionNumber(ByRef SectionNum As String) As Boolean
        If String.IsNullOrEmpty(SectionNum) Or SectionNum = DeletionMark Or SectionNum = CommentChar Then
            Return False

        End If
        While SectionNum(0) = " "
            SectionNum = SectionNum.Remove(0, 1)
            If String.IsNullOrEmpty(SectionNum) Then
                Exit While
            End If
        End While
        If String.IsNullOrEmpty(SectionNum) Then
            Return False
        End If
        While SectionNum(SectionNum.Length - 1) = " "
            SectionNum = SectionNum.Remove(SectionNum.Length - 1)
            If String.IsNullOrEmpty(SectionNum) Then
                Exit While
            End If
        End While
        If String.IsNullOrEmpty(SectionNum) Then
            Return False
        End If


        If (SectionNum(SectionNum.Length - 1) = "." Or SectionNum(0) = ".") Then
            Return False
        End If


        Dim dotFlag As Boolean = False
        Dim ch As Char
        For Index As Integer = 0 To SectionNum.Length - 1
            ch = SectionNum(Index)
            Select Case ch
                Case "0", "1", "2", "3", "4", "5", "6", "7", "8", "9"
                    dotFlag = False
                Case "."
                    If dotFlag = True Then Return False
                    dotFlag = True
                Case Else
                    Return False

            End Select

        Next
        If SectionNum(SectionNum.Length - 1) = "." Then
            Return False
        End If
        Return True

    End Function

    'If the _LINK_DETAILS sheet holds something other than a number in its tab number column, three columns are inserted before column 1
    Public Sub FixDetailsSheet()
        Dim FirstVal As String
        Dim DummyVal As Integer
        Dim Col As Integer
        If ExcelObjectsHandlers.SheetExists(LinkDetailsSheetName) Then
            FirstVal = ExcelObjectsHandlers.GetCellValue(LinkDetailsSheetName, 1, TabNumColumn)
            If Not String.IsNullOrEmpty(FirstVal) Then
                ' The shift moves the old columns to D onward and leaves column 2 blank, so a
                ' later call finds nothing to fix and inserts no more columns.
                If Not Integer.TryParse(FirstVal, DummyVal) Then
                    For Col = 1 To 3
                        ExcelObjectsHandlers.InsertColumn(LinkDetailsSheetName, 1)
                    Next
                End If
            End If
        End If
    End Sub

    'goes to _LINK_DETAILS sheet
    'finds the sheet name and returns its tab details
    'TPname is the sheet name of the Testplan on its tab in the excel workbook
    'TabNum is zero if table is the main one otherwise the number of additional tabs. If zero then TPName is returned in TabName
    Public Function GetTabDetails(ByVal SheetName As String) As TabDataT
        Dim Row As Long
        Dim CellRead As String
        Dim TabData As TabDataT

        Row = 1
        If ExcelObjectsHandlers.SheetExists(LinkDetailsSheetName) Then
            ' Rows are read until the first blank sheet name, so entries after a gap are never
            ' found. With duplicate names the first row wins.
            Do
                CellRead = ExcelObjectsHandlers.GetCellValue(LinkDetailsSheetName, Row, SheetNameColumn)
                If CellRead = SheetName Then
                    TabData.TPName = ExcelObjectsHandlers.GetCellValue(LinkDetailsSheetName, Row, FirstTabColumn)
                    Try
                        TabData.TabNum = Integer.Parse(ExcelObjectsHandlers.GetCellValue(LinkDetailsSheetName, Row, TabNumColumn))
                    Catch ex As Exception
                        ' A tab number that cannot be parsed yields -1, while TPName keeps the
                        ' value read.
                        TabData.TabNum = -1
                    End Try
                    Return TabData
                End If
                Row = Row + 1
            Loop Until String.IsNullOrEmpty(CellRead)
        End If

        'If we got here, then we did not find the sheet, so assume it's a main one (i.e. TabNum = 0) with no corresponding TPName
        TabData.TPName = SheetName
        TabData.TabNum = 0
        Return TabData

    End Function

    Public Function GetTabName(ByVal TabData As TabDataT) As String
        Dim Row As Long
        Dim CellTabName As String
        Dim CellSheetName As String
        Dim CellNum As Integer

        Row = 1
        ' Tab 0 is the main sheet, whose name is the plan name itself, so no lookup is needed.
        If TabData.TabNum = 0 Then
            Return TabData.TPName
        ElseIf ExcelObjectsHandlers.SheetExists(LinkDetailsSheetName) Then
            Do
                CellSheetName = ExcelObjectsHandlers.GetCellValue(LinkDetailsSheetName, Row, FirstTabColumn)
                Try
                    CellNum = Integer.Parse(ExcelObjectsHandlers.GetCellValue(LinkDetailsSheetName, Row, TabNumColumn))
                    If CellSheetName = TabData.TPName AndAlso CellNum = TabData.TabNum Then
                        CellTabName = ExcelObjectsHandlers.GetCellValue(LinkDetailsSheetName, Row, SheetNameColumn)
                        Return CellTabName
                    End If
                Catch ex As Exception
                    'Do nothing, this probably means that the cell contains something weird so we just keep going for the end
                Finally
                    ' Row advances in Finally, so a row whose tab number does not parse is
                    ' skipped and the loop still reaches the blank that ends it.
                    Row = Row + 1
                End Try
            Loop Until String.IsNullOrEmpty(CellSheetName)
        End If

        Return Nothing
    End Function

    'Add _LINK_DETAILS as first sheet
    Public Sub AddTabEntry(ByVal NewTabpName As String, ByVal TabNum As Integer, ByVal TPName As String)
        Dim Row As Long
        Dim CellTestPlanName As String

        Row = 1
        If ExcelObjectsHandlers.SheetExists(LinkDetailsSheetName) Then
            'Find where to insert this tp record
            CellTestPlanName = ExcelObjectsHandlers.GetCellValue(LinkDetailsSheetName, Row, FirstTabColumn)
            ' The new entry goes in the first row with a blank plan name; a newly added
            ' details sheet starts at row 1. No duplicate check is made, so a repeated call
            ' adds a second row, and lookups return the first.
            Do Until String.IsNullOrEmpty(CellTestPlanName)
                Row = Row + 1
                CellTestPlanName = ExcelObjectsHandlers.GetCellValue(LinkDetailsSheetName, Row, FirstTabColumn)
            Loop
        Else
            ExcelObjectsHandlers.AddSheet(LinkDetailsSheetName, True)
        End If
        ExcelObjectsHandlers.SetCellValue(LinkDetailsSheetName, Row, SheetNameColumn, NewTabpName)
        ExcelObjectsHandlers.SetCellValue(LinkDetailsSheetName, Row, TabNumColumn, TabNum.ToString)
        ExcelObjectsHandlers.SetCellValue(LinkDetailsSheetName, Row, FirstTabColumn, TPName)
    End Sub

    'Given a section number and its level, step Increment sections of the same level up or down from RowNum
    Public Function NavigateSection(ByVal SheetName As String, ByVal SectionNum As String, ByVal SectionLevel As Integer, ByVal RowNum As Long, ByVal Increment As Integer) As String
        Dim CurrentSectionNum As String
        Dim CurrentSectionLevel As Integer
        Dim Row As Long
        Dim RowStep As Long
        Dim RowLimit As Long
        Dim Count As Integer

        If IsSectionNumber(SectionNum) = False Then Return Nothing

        'If active sheet not TP sheet then attempt to locate TP there
        If ExcelObjectsHandlers.GetActiveSheetName() <> SheetName Then
            If LocateTestPlan(SheetName, False) = False Then Return Nothing
        End If

        If Increment < 0 Then
            ' Searching upward stops at the first row under the header.
            RowLimit = AddInGlobalVariables.TPStartRow + 1
            RowStep = RowNum - 1
            Row = -1
        ElseIf Increment > 0 Then
            RowLimit = AddInGlobalVariables.TPLastRow
            RowStep = RowNum + 1
            Row = 1
        Else
            Return Nothing
        End If

        Count = 0
        ' The Step is read from Row once, before Row becomes the loop counter, so the -1 or 1
        ' stored in Row above sets the direction and the counter then starts at RowStep.
        For Row = RowStep To RowLimit Step Row
            CurrentSectionNum = ExcelObjectsHandlers.GetCellValue(SheetName, Row, AddInGlobalVariables.TPStartColumn)
            CurrentSectionLevel = GetNumberLevels(CurrentSectionNum)
            ' GetNumberLevels gives -1 for a blank or non-section cell, which is below any
            ' SectionLevel, so a blank row ends the search just as a parent section does.
            ' Deeper rows are passed over. For example, from 2.1 with Increment 2 over rows
            ' 2.1.1, 2.2 and 2.3, the result is 2.3.
            If CurrentSectionLevel = SectionLevel Then
                Count = Count + 1
                If Math.Abs(Increment) = Count Then
                    Return CurrentSectionNum
                End If
            ElseIf CurrentSectionLevel < SectionLevel Then
                Exit For    'Went up one so we are done
            End If
        Next

        Return Nothing
    End Function


    'given a section number return the prefix of that number
    Public Function GetLevelPreFix(ByVal Section As String, ByVal Level As Integer) As String
        Dim EndPosition As Integer
        Dim Count As Integer
        Dim Length As Integer
        Dim Times As Integer
        Dim Found As Boolean

        EndPosition = 0
        Times = 0
        Length = Len(Section)

        For Count = 1 To Length
            If Mid$(Section, Count, 1) = "." Then
                EndPosition = EndPosition + 1
                If Level = EndPosition Then
                    Found = True
                    Exit For
                End If

            Else
                Times = Times + 1
            End If

        Next
        ' The result is the text before the Level-th dot: "1.2.3" with Level 2 gives "1.2",
        ' with Level 1 gives "1". Too few dots gives Nothing.
        If Found Then
            Return Mid(Section, 1, Count - 1)
        Else
            Return Nothing
        End If
    End Function

    'given a sheetname and a column name find the column number, return -1 if not found
    Public Function FindColumnNumber(ByVal WorkSheetName As String, ByVal ColumnName As String, ByVal Row As Long) As Integer
        Dim Column As Integer
        For Column = 1 To 210
            ' The header match ignores case and searches columns 1 to 210 of Row; the first
            ' match wins.
            If LCase(ExcelObjectsHandlers.GetCellValue(WorkSheetName, Row, Column)) = LCase(ColumnName) Then Return Column
        Next
        Return -1
    End Function

    Public Function GetRowString(ByVal RowNumber As Long) As String
        If RowNumber < 1 Then Return InvalidRowOrColumn
        ' The number is converted to String implicitly.
        Return RowNumber
    End Function

    Public Function GetColumnString(ByVal ColumnNumber As Integer) As String
        Dim Remainder As Integer
        Dim Quotant As Integer
        Dim ColumnString As String
        ColumnString = Nothing
        If ColumnNumber < 1 Then Return InvalidRowOrColumn
        ' Bijective base 26, subtracting one before each division because there is no zero
        ' letter: 28 gives "AB", 26 gives "Z", 702 gives "ZZ".
        Quotant = ColumnNumber
        Do
            Quotant = Quotant - 1
            Remainder = Quotant Mod 26
            Quotant = Quotant \ 26
            ColumnString = Chr(65 + Remainder) + ColumnString
        Loop Until Quotant <= 0

        Return ColumnString
    End Function

    Public Function GetColumnNum(ByVal ColumnStr As String) As Integer
        Dim ColNum As Integer
        Dim Multiplier As Integer
        Dim ThePart As Integer
        Dim Count As Integer
        ColNum = 0
        Multiplier = 1
        ThePart = 0

        ' Inverse of GetColumnString for uppercase letters: "AB" is 1*26 + 2 = 28. Any other
        ' character gives -1; an empty string gives 0.
        For Count = ColumnStr.Length - 1 To 0 Step -1
            ThePart = Asc(ColumnStr(Count)) - Asc("A") + 1
            If ThePart < 1 Or ThePart > 26 Then Return -1
            ColNum = ColNum + ThePart * Multiplier
            Multiplier = Multiplier * 26
        Next
        Return ColNum
    End Function

End Module
