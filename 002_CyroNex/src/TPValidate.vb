Option Explicit On

Friend Module TPValidate

    ''' <summary>
    ''' One entry per validated sheet. Its arrays run in parallel, so index j in each describes the
    ''' same section.
    ''' </summary>
    Private Structure SheetSectionData
        Public SheetName As String
        Public SectionsName() As String  'Section Names
        Public RowsNum() As Long
        Public SectionsLevel() As Integer
        Public SectionsNum() As String  'Section Numbers

    End Structure

    ''' <summary>
    ''' Abort tells the caller to stop the export; Cont lets it go ahead.
    ''' </summary>
    Public Enum ValidateDialogResult
        Abort
        Cont
    End Enum

    ' bug 329 - add weight & goal validation
    Private Sub ValidateWeightsAndGoals(SheetName As String, ByRef Log As ValidationLog)

        Dim WeightColNum As Integer = FindColumnNumber(SheetName, "Weight", TPStartRow)
        Dim GoalColNum As Integer = FindColumnNumber(SheetName, "Goal", TPStartRow)

        ' Without the column the warning is logged once and no row in this sheet is checked for
        ' weight.
        If WeightColNum = -1 Then
            Log.ReportWarning(SheetName, "Column 'Weight' wasn't found in this sheet." & _
                                    "Default weight value '1' assumed", -1, -1)
        End If

        If GoalColNum = -1 Then
            Log.ReportWarning(SheetName, "Column 'Goal' wasn't found in this sheet." & _
                                    "Default weight value '100' assumed", -1, -1)
        End If

        Dim Row As Long
        ' Only rows whose first cell is a section number carry a weight and goal to check.
        For Row = TPStartRow + 1 To TPLastRow

            Dim CurrCellVal As String = GetCellValue(SheetName, Row, TPStartColumn)
            If Not IsSectionNumber(CurrCellVal) Then
                Continue For
            End If

            If WeightColNum <> -1 Then
                CheckWeightOrGoalValue(Row, WeightColNum, SheetName, "Weight", DefaultWeightValues, Log)
            End If

            If GoalColNum <> -1 Then
                CheckWeightOrGoalValue(Row, GoalColNum, SheetName, "Goal", DefaultGoalValues, Log)
            End If

        Next Row

    End Sub

    ' bug 329 - add weight & goal validation
    Private Sub CheckWeightOrGoalValue(RowPosition As Long, ColumnPosition As Integer, SheetName As String, ValueType As String, _
                                       DefaultValue As Double, ByRef Log As ValidationLog)

        Dim Val As Double

        ' The first column contains "!"
        ' This indicates section should not be reported on. 
        ' This also indicated that line should be ignored
        ' Therefore skipping this line
        Dim FirstCellValue As String = GetCellValue(SheetName, RowPosition, TPStartColumn)
        If FirstCellValue = CommentChar Then
            Exit Sub
        End If

        Dim CellValue As String = GetCellValue(SheetName, RowPosition, ColumnPosition)
        ' Comparing with Nothing is also true for an empty string, so blank cells get the
        ' default-value warning.
        If CellValue = Nothing Then
            ' Cell should not be empty
            Log.ReportWarning(SheetName, "Missing " & ValueType & " value for this section." & _
                "Default " & ValueType & " value '" & DefaultValue & "' assumed", RowPosition, ColumnPosition)
            Exit Sub
        End If

        If Not Double.TryParse(CellValue, Val) Then
            ' Cell value should be convertible to double
            Log.ReportError(SheetName, "Invalid " & ValueType & " value. Only positive double " & _
                            "value is allowed as a valid " & ValueType, RowPosition, ColumnPosition)
            Exit Sub
        End If

        ' Zero passes; only values below zero are rejected.
        If CDbl(CellValue) < 0 Then
            ' Cell value should be positive
            Log.ReportError(SheetName, "Negative " & ValueType & " value. Only positive double " & _
                            "value is allowed as a valid " & ValueType, RowPosition, ColumnPosition)

        End If

    End Sub

    ''' <summary>
    ''' Filled from the first located tab and read by ValidateColumns for every later tab in the
    ''' same run.
    ''' </summary>
    Private ColumnNames() As String
    Private Sub ValidateColumns(SheetName As String, ByRef Log As ValidationLog)


        'Check for same column names in other tabs, without checking number of columns.
        Dim j As Integer = 0
        Dim i As Integer
        Dim CurCell As String
        For i = TPStartColumn To TPLastColumn
            CurCell = GetCellValue(SheetName, TPStartRow, i)
            ' OrElse keeps ColumnNames from being indexed past its end when this sheet has more
            ' columns than the first sheet.
            If j > UBound(ColumnNames) OrElse CurCell <> ColumnNames(j) Then
                Log.ReportError(SheetName, "Column '" & CurCell & "' does not match columns in the first Tabs.", -1, i)
            End If
            j += 1
        Next
        ' If in this sheet have less columns than the first sheet,
        ' then here we could check only the columns in this sheet up
        ' to the point where this sheet has columns
        For j = j To UBound(ColumnNames)
            Log.ReportError(SheetName, "Column '" & ColumnNames(j) & "' in the first Tabs was not found in sheet.", -1, i)
        Next

    End Sub

    Private Sub StoreColumnNames(SheetName As String)

        ' Cleared first because AddToStrDynamicArray appends, and names from an earlier run would
        ' otherwise stay in front.
        ColumnNames = Nothing

        Dim CurCell As String
        Dim i As Integer
        For i = TPStartColumn To TPLastColumn
            CurCell = GetCellValue(SheetName, TPStartRow, i)
            AddToStrDynamicArray(CurCell, ColumnNames)
        Next

    End Sub

    Private Sub HasRepeatedColumns(SheetName As String, ByRef Log As ValidationLog)

        Dim TempCurCell As String
        Dim i, j As Integer

        ' Each column is compared only with the columns to its right. Exit For reports one match
        ' per column, so three equal headers in columns 1, 2, 3 give two errors, at columns 2 and
        ' 3.
        For j = TPStartColumn To TPLastColumn - 1
            TempCurCell = GetCellValue(SheetName, TPStartRow, j)

            For i = j + 1 To TPLastColumn
                If TempCurCell = GetCellValue(SheetName, TPStartRow, i) Then
                    Log.ReportError(SheetName, "Column '" & TempCurCell & _
                             "' is repeated in the this sheet", -1, i)
                    Exit For
                End If
            Next i
        Next j


    End Sub

    Private UCDBFile As String
    Private UCDBLinkValue As Boolean
    Private Sub ValidateUCDBLinks(SheetName As String, ByRef Log As ValidationLog, FirstTab As Boolean)

        Dim LinkContents As String = Nothing
        Dim LinkFiles() As String = Nothing
        Dim Link As String = Nothing
        Dim LinkColNum As Integer
        Dim TypeColNum As Integer
        Dim LinkType As String = Nothing
        Dim TypeContents As String = Nothing
        Dim TypeFiles() As String = Nothing
        Dim CurCell As String

        ' The link record is read once per run, on the first tab, and the module-level values are
        ' kept for the later tabs.
        If FirstTab Then        'initialize for the first tab
            Dim LinkRecord As New UCDBLinkRecord                      ' Get the UCDB link from the database
            LinkRecord.GetUCDBLinkRecord(Log.TestPlanName)
            Log.UCDBFilePath = LinkRecord.UCDBFilePath
            UCDBFile = LinkRecord.LinkDirectory
            UCDBLinkValue = False
        End If

        LinkColNum = FindColumnNumber(SheetName, "Link", TPStartRow)
        TypeColNum = FindColumnNumber(SheetName, "Type", TPStartRow)
        ' With neither column the sheet has no coverage data and is skipped silently; with only
        ' one, a warning is logged and the rows are not checked.
        If LinkColNum < 0 And TypeColNum < 0 Then
            Exit Sub
        End If

        If LinkColNum < 0 And TypeColNum > 0 Then
            Log.ReportWarning(SheetName, "Missing 'Link' Column in Sheet '" & SheetName & "'.", -1, -1)
            Exit Sub
        End If

        If LinkColNum > 0 And TypeColNum < 0 Then
            Log.ReportWarning(SheetName, "Missing 'Type' Column in Sheet '" & SheetName & "'.", -1, -1)
            Exit Sub
        End If

        Dim Row As Long
        For Row = TPStartRow + 1 To TPLastRow
            ' Leading and trailing line feeds and spaces are trimmed before splitting on line
            ' feed, so blank lines at the edges of a cell do not turn into extra entries.
            Dim Separators() As Char = New Char() {Chr(10), " "c}

            CurCell = GetCellValue(SheetName, Row, TPStartColumn)
            If Not IsSectionNumber(CurCell) Then
                Continue For
            End If

            LinkContents = GetCellValue(SheetName, Row, LinkColNum)
            TypeContents = GetCellValue(SheetName, Row, TypeColNum)
            If Not String.IsNullOrEmpty(LinkContents) Then
                LinkContents = LinkContents.Trim(Separators)
            End If

            LinkFiles = GetValuesSepFromString(LinkContents, Chr(10))
            If Not String.IsNullOrEmpty(TypeContents) Then
                TypeContents = TypeContents.Trim(Separators)
            End If
            TypeFiles = GetValuesSepFromString(TypeContents, Chr(10))
            ' A row with neither links nor types has nothing to pair and is accepted.
            If LinkFiles Is Nothing And TypeFiles Is Nothing Then
                Continue For
            End If
            If LinkFiles Is Nothing Or TypeFiles Is Nothing Then
                Log.ReportError(SheetName, "Links and Types don't match.", Row, -1)
                Continue For
            End If
            ' A single type applies to every link; otherwise there must be one type per link. For
            ' example, 3 links with 1 type pass, 3 links with 2 types fail.
            If TypeFiles.Length <> 1 And TypeFiles.Length <> LinkFiles.Length Then
                Log.ReportError(SheetName, "Links and Types don't match.", Row, -1)
                Continue For
            End If
            Dim GoodType As Boolean
            For TypePos = 0 To UBound(TypeFiles)
                GoodType = False
                LinkType = TypeFiles(TypePos).Trim().ToLower()

                ' Types are matched without regard to case against CoverageTypes first, then
                ' against the fixed names below.
                For Counter = 0 To UBound(CoverageTypes)
                    If LinkType = CoverageTypes(Counter).ToLower Then
                        GoodType = True
                        Exit For
                    End If
                Next
                If GoodType Then
                    Continue For
                End If
                If LinkType <> "xml" And LinkType <> "bin" And LinkType <> "tag" And LinkType <> "coveritem" And LinkType <> "rule" Then
                    Log.ReportError(SheetName, "Type '" + TypeFiles(TypePos) + "' is not a valid type.", Row, TypeColNum)

                End If

            Next

            For Counter = 0 To UBound(LinkFiles)
                Link = LinkFiles(Counter)
                If Not TypeFiles.Length = 1 Then

                    If Counter < TypeFiles.Length Then
                        LinkType = TypeFiles(Counter)
                    Else
                        LinkType = Nothing
                        Log.ReportError(SheetName, "Link Number '" + CStr(Counter + 1) + "' does not have a corresponding Type.", Row, TypeColNum)
                    End If
                Else
                    LinkType = TypeFiles(0)
                End If

            Next

        Next

    End Sub

    Private Sub AddToSheetSectionDataArray(SheetName As String, ByRef DynamicArray() As SheetSectionData)

        Dim CurrentArraySize As Integer
        If DynamicArray Is Nothing Then
            CurrentArraySize = 0
        Else
            ' Here we assign the CurrentArraySize to be 1 more than the upper bound
            CurrentArraySize = UBound(DynamicArray) + 1
        End If

        ' The new sheet always lands at the last index; ValidateSectionNamesAndNumbers uses UBound
        ' to find the current sheet's entry.
        ReDim Preserve DynamicArray(CurrentArraySize)
        DynamicArray(CurrentArraySize).SheetName = SheetName

        ' Initializing the values so that when checking if they are nothing in "ValidateSectionNamesAndNumbers"
        ' it returns that they are in-fact nothing as we have not made a call to "REDIM"
        DynamicArray(CurrentArraySize).SectionsName = Nothing
        DynamicArray(CurrentArraySize).RowsNum = Nothing
        DynamicArray(CurrentArraySize).SectionsLevel = Nothing
        DynamicArray(CurrentArraySize).SectionsNum = Nothing

    End Sub

    Private Sub ValidateSectionNamesAndNumbers(SheetName As String, ByRef Log As ValidationLog, IsFirstTab As Boolean)

        'Will use this to store Data for each sheet, so we can compare sections and log existing problems in messages

        Static SheetSectionData() As SheetSectionData = Nothing
        If IsFirstTab Then
            SheetSectionData = Nothing
        End If

        ' Add the SheetName to the SheetSectionData array
        AddToSheetSectionDataArray(SheetName, SheetSectionData)

        Dim SectionNumber As String
        Dim CurrLevel As Integer
        Dim SectionName As String

        Dim Row As Long
        For Row = TPStartRow + 1 To TPLastRow
            Dim SectionNum As String = GetCellValue(SheetName, Row, TPStartColumn)
            If Not IsSectionNumber(SectionNum) Then
                Continue For
            Else
                SectionNumber = SectionNum
            End If
            Dim SectionTitleStartClmn As Integer = TPStartColumn + 1
            SectionName = GetCellValue(SheetName, Row, SectionTitleStartClmn)
            CurrLevel = GetNumberLevels(SectionNumber)

            SectionName = Trim(SectionName)
            If String.IsNullOrEmpty(SectionName) Then
                Log.ReportError(SheetName, "Section doesn't have a title.", Row, SectionTitleStartClmn)
            ElseIf SectionName.Contains("?") OrElse SectionName.Contains("*") Then
                ' Section Name should not have (*,?) 
                Log.ReportWarning(SheetName, "'" & SectionName & "' contains invalid characters (*,?).", Row, SectionTitleStartClmn)
            Else
                'Use an static array to store sections number, rows, and the sheet name. 
                'We will check this array for repeated sections.
                If SheetSectionData Is Nothing Then
                    Continue For
                End If

                ' UlteMate idea for repeated sections across tabs - 
                ' uses SheetSectionData array stores the information of the sections in every sheet that is validated.
                ' MainIdea - SheetSectionData[0]    SheetSectionData[1]     SheetSectionData[2]
                '            Section Info for       Sections info for       Section info for
                '            first sheet            Second Sheet            third Sheet
                ' To find repeated sections across tabs - for every section in the current tab
                ' look for that section in every Section info element of the SheetSectiondata array
                ' DoubleCheck if both sections are under same parent section
                ' After checking for repeated sections across the tabs - add the current section information into the 
                ' SheetSectionData array
                Dim i As Integer
                ' The loop includes the entry for the current sheet (the last one), so repeats
                ' within the same sheet are caught as well as repeats across earlier sheets.
                For i = 0 To UBound(SheetSectionData)
                    ' First check for the repeated sections in this tab

                    'We must check sections levels too. We can't have "1.1 a" and "1.1.1 a" on the same sheet
                    'this rule only apply if we follow a sort of hierarchie on how to name sections on the sheet.
                    If SheetSectionData(i).SectionsName Is Nothing Or _
                        SheetSectionData(i).SectionsLevel Is Nothing Or _
                        SheetSectionData(i).SectionsNum Is Nothing Or _
                        SheetSectionData(i).RowsNum Is Nothing Then

                        ' A sheet with no stored sections yet, including the current sheet before
                        ' its first section, has nothing to compare against.
                        Continue For
                    End If

                    Dim j As Integer
                    For j = 0 To UBound(SheetSectionData(i).SectionsName)
                        ' If repeated with same name, level, point to same parent then report
                        ' Remember to remove heading numbers from the sections names while looking for repeats
                        If SheetSectionData(i).SectionsName(j) = SectionName And _
                            SheetSectionData(i).SectionsLevel(j) = CurrLevel And _
                            GetParentSection(SectionNumber) = GetParentSection(SheetSectionData(i).SectionsNum(j)) Then

                            Log.ReportError(SheetName, "Section Name '" & SectionName & "' " & _
                                    "in sheet '" & SheetSectionData(i).SheetName & "'" & _
                                    "is repeated in sheet '" & SheetName & "'.",
                                        Row, TPStartColumn + 1)

                            ' Stop after the first match so each earlier sheet gives at most one
                            ' name error for this section.
                            Exit For
                        End If
                    Next

                    For j = 0 To UBound(SheetSectionData(i).SectionsNum)

                        If SheetSectionData(i).SectionsNum(j) = SectionNumber Then
                            Log.ReportError(SheetName, "Section Number '" & SectionNumber & "' is sheet " & _
                                        "'" & SheetSectionData(i).SheetName & "'" & _
                                         " repeated in sheet '" & SheetName & "'.", Row, TPStartColumn)
                            ' break from the loop here
                            ' not expecting to see another sec num
                            Exit For
                        End If
                    Next
                Next


                ' Once the sheet has completed checking with all other sheet we continue to 
                ' add the current (SectionName,RowsNum,SectionLevel,SectionNum) into the SheetSectionData array
                AddToStrDynamicArray(SectionName, SheetSectionData(UBound(SheetSectionData)).SectionsName)
                ' The four arrays are appended together so index j refers to the same section in
                ' each of them.
                AddToLongDynamicArray(Row, SheetSectionData(UBound(SheetSectionData)).RowsNum)
                AddToIntDynamicArray(CurrLevel, SheetSectionData(UBound(SheetSectionData)).SectionsLevel)
                AddToStrDynamicArray(SectionNumber, SheetSectionData(UBound(SheetSectionData)).SectionsNum)

            End If
        Next
    End Sub

    ''' <summary>
    ''' Logs the error itself and returns False so the caller can skip the remaining checks for that
    ''' row.
    ''' </summary>
    Private Function CheckParentSection(ChildSectionNum As String, ParentSectionNum As String, _
                                        ByRef Log As ValidationLog, SheetName As String, Row As Long, Column As Integer) As Boolean

        ' CheckParentSection - checks that ParentSectionNum is the ParentSection of the ChildSection.
        If GetParentSection(ChildSectionNum) <> ParentSectionNum Then
            Log.ReportError(SheetName, "Section '" & ChildSectionNum & "' is in wrong order. " & _
                            "Hint: The parent and child section order isn't valid.", Row, Column)
            Return False

        End If

        Return True

    End Function

    Private Sub ValidateSectionOrder(SheetName As String, ByRef log As ValidationLog, FirstTab As Boolean)

        ' These statics keep their values between calls, so the first section of each later tab is
        ' checked against the last section of the tab before it; only the first tab clears them.
        Static PreviousSectionNum As String = Nothing
        Static PreviousSectionLevel As Integer

        Dim CurrSectionNum As String
        Dim CurrSectionLevel As Integer

        If FirstTab Then
            PreviousSectionNum = Nothing
        End If

        Dim Row As Long
        For Row = TPStartRow + 1 To TPLastRow
            CurrSectionNum = GetCellValue(SheetName, Row, TPStartColumn)

            If Not IsSectionNumber(CurrSectionNum) Then

                If Not CurrSectionNum = CommentChar Then
                    'Section levels cannot jump directly from 2 to 1 to 1.x
                    'SectionNum jumps allowed:
                    'If PreviousSectionNum = 1 And CurrSectionNum = 1.1.1 then NOT ok
                    'If PreviousSectionNum = 1.1.1 And CurrSectionNum = 1.2 then OK
                    'if PreviousSectionNum = 1.2 and CurrSectionNum = 2.0 then OK
                    log.ReportError(SheetName, "Invalid Section Number.", Row, TPStartColumn)
                End If
            Else

                CurrSectionLevel = GetNumberLevels(CurrSectionNum)

                ' Also true for an empty string, since VB compares Nothing as "". The first
                ' section after a reset is only level-checked, never order-checked.
                If PreviousSectionNum <> Nothing Then

                    ' SectionCode checks a new section number (say current section number) against the previous numbere 
                    ' Previous section Number                        Current section number
                    '   1.2.2                                          1.2.2.1
                    '   1.2.2                                          1.2.2.a       Both should produce the same effect
                    '   1.2.2                                          1                     OK
                    '   1.2.2                                          1.3                   OK
                    '   1.2.2                                          1.3.a                 OK
                    '   1.2.1.1                                        1.2.2                 Not allowed need to add 1.2.1.2 before starting a new section
                    '   1.2.2                                          1.2.1.1               Not Allowed
                    '   1.2.a                                          1.2.b                 This error should be caught when validating child session 1.2.b
                    '   1.2.b                                          1.2.a                 Not Allowed 1.2.b needs to come after 1.2.a
                    '   1 (or 1.1 .. 1.x) (or 1.1.1 .. 1.1.z)          1.2.4                 Allowed - New branch
                    '   1.2.2                                          Note (must compare
                    '                                                  Section number of levels -
                    '                                                     1 and 1.3 OK
                    '                                                     1.1 and 1.3 Not OK
                    '                                                     1 and 2 OK
                    '                                                     1.2  and 1.3 Maybe (depends
                    '                                                              on depth of previous
                    '                                                              numbers)
                    '                     a                                        New
                    '                     a.a                                      New
                    '                     a                                         b
                    '                     a                                         c
                    '                     a.a                                       b
                    '                     a.a                                       c
                    '                 a.a                                           b.a
                    '                 a.a                                           b.b
                    '                 a.a                                           a.b

                    Dim tempSection As String
                    If CurrSectionLevel > PreviousSectionLevel Then
                        'Example: 1.1, 1.1.1 (New), 1.1.2 (new)


                        tempSection = CurrSectionNum

                        If CurrSectionLevel - PreviousSectionLevel > 1 Then
                            'Example: 1.1, 1.1.1.1 then, 1.1.1 is needed between them
                            tempSection = GetLevelPreFix(CurrSectionNum, PreviousSectionLevel + 1)
                        End If

                        'now we must check tempSection with previous section
                        If Not CheckParentSection(tempSection, PreviousSectionNum, log, SheetName, Row, TPStartColumn) Then
                            ' Skipping here also skips updating the previous section, so the next
                            ' row is compared with the last section that passed, not with this
                            ' rejected one.
                            Continue For
                        End If

                    Else

                        ' Just to send teh errors to identify level of error
                        Dim SecLevelToVal As Integer
                        Dim PrevSection As String
                        If CurrSectionLevel = PreviousSectionLevel Then
                            SecLevelToVal = PreviousSectionLevel
                            PrevSection = PreviousSectionNum
                        Else
                            ' Compare with the previous section cut down to the current level
                            SecLevelToVal = CurrSectionLevel
                            ' Cut the previous number down to the current depth so both share a
                            ' parent. For example, previous 1.2.2 and current 1.3 give PrevSection
                            ' 1.2; parent 1 matches, then 3 must exceed 2.
                            PrevSection = GetLevelPreFix(PreviousSectionNum, CurrSectionLevel)
                        End If
                        ' Check if the ParentSections match
                        ' if CurrSectionLevel <> 1 need to make sure that parentSections match
                        If Not CheckParentSection(CurrSectionNum, GetParentSection(PrevSection), log, SheetName, Row, TPStartColumn) Then

                            ' As above, a rejected row does not become the previous section for
                            ' the next comparison.
                            Continue For
                        End If

                        ' Here currentSectionLevel <> 1 the ParentSections of the current section and previous
                        ' section match.

                        ' Do not proceed till this check is made
                        ' So we are sure that the CurrSectionNum and PrevSection have the same Parent Section
                        ' CheckChildNumbers - To make sure a scenario like below is not catched as error
                        '   1.2.a                                          1.2.b                 This error should be caught when validating child session 1.2.b
                        ' CurrSectionNumArray will have 1.2.b, with the last entry in the array being b - the value we want
                        ' PrevSectionNumArray will have 1.2.a, with the last entry in the array being a - the value we want
                        ' So we take the int value for the comparison and do not attempt at reporting the error for this
                        ' scenario

                        Try

                            ' Equal values also fail, so a repeated number at the same level is
                            ' reported as out of order.
                            If Int(GetChildSection(CurrSectionNum)) <= Int(GetChildSection(PrevSection)) Then

                                log.ReportError(SheetName, "Section '" & CurrSectionNum & "' is in wrong order. " & _
                                "Hint: Sections aren't in an increasing order.", Row, TPStartColumn)
                                Continue For
                            End If
                        Catch ex As Exception
                        End Try


                        ' for the sub sections we just need to take care of the sub Section --
                        ' Done taking care of in the AddBox closing

                    End If

                End If

                PreviousSectionLevel = CurrSectionLevel
                PreviousSectionNum = CurrSectionNum

                ' bug 329 - removed ValidateWeightAndGoal from here.
                ' bug 329 - method added to perform weight and goal validation for section


            End If


        Next

    End Sub

    Private Sub ValidateAndPrintReport(Optional SheetName As String = Nothing, Optional Log As ValidationLog = Nothing)

        ' SheetName = Nothing is also true for an empty string, and with no log there would be
        ' nothing to validate or print.
        If SheetName = Nothing And Log Is Nothing Then
            'Neither sheet nor log were specified. Procedure should return
            Exit Sub
        End If

        Dim FullFileName As String
        FullFileName = SaveFile("Text File (*.txt)|*.txt", 1)

        ' Validation runs and a file is written only when a file name comes back from the save
        ' dialog.
        If Not String.IsNullOrEmpty(FullFileName) Then
            If Log Is Nothing Then
                Log = Validate(SheetName)
            End If

            Log.Print(FullFileName)
            ' Opens the saved report with the program associated with .txt files.
            Process.Start(FullFileName)
        End If
    End Sub

    Public Sub ValidateNonInterActive(SheetName As String)

        ValidateAndPrintReport(SheetName, Nothing)
        UpdateAddInButtonsEnable(False, False)

    End Sub

    Public Sub ValidateInterActive(SheetName As String)

        Dim Log As ValidationLog
        Log = Validate(SheetName)

        ' With a clean log the user is asked first; answering No returns without opening the
        ' report.
        If Log.NumOfErrors = 0 And Log.NumOfWarnings = 0 Then
            If MsgBox("No Errors Or Warnings Detected. Do you still want to to show Validation Report?", _
                         vbYesNo Or vbInformation, "Interactive Validation") = vbNo Then

                Exit Sub

            End If
        End If

        Dim ValidationForm As New ValidationReportForm(Log, SheetName)
        ValidationForm.Show()

    End Sub

    Public Function Validate(SheetName As String) As ValidationLog

        Dim Log As New ValidationLog(Nothing, Nothing, Nothing)
        Dim TabData As TabDataT = GetTabDetails(SheetName)

        Log.TestPlanName = TabData.TPName ' Just initialize the testplan name - Redundant but not creating a new function InitializeLog
        Log.ExcelFilePath = GetActiveWorkBookFullName()
        ' In this function the TestPlanName is passed as the SheetName - because we pass it further back only when we are the first Tab is validated
        SheetName = TabData.TPName
        TabData.TabNum = 0

        Log.SetStartTime()

        Dim FirstTab As Boolean = True
        Do
            Log.AddTab(1)
            ' For the first time we call this function SheetName = "Dalrefen Testplan"
            ' In the next few iteration is will have the different sheet names GetTabName will get the new sheet name.

            If LocateTestPlan(SheetName, False) Then
                ' Check for the columns check the spellings of the first row that should contain headings and compare other
                ' tabs header rows to see if there is an exact match of the header rows. 
                If FirstTab Then
                    ' Store the column names for a later comparison
                    StoreColumnNames(SheetName)
                Else
                    ' For other tabs check if the spellings in the first row matches the first row of the first Tab
                    ValidateColumns(SheetName, Log)
                End If
                ' Check for repeated column names in the tab ...
                HasRepeatedColumns(SheetName, Log)
                ' bug 329 - check for weights and goals validation
                ValidateWeightsAndGoals(SheetName, Log)
                ' Validate the UCDB coverage Links for each Tab
                ValidateUCDBLinks(SheetName, Log, FirstTab)

                ' Both of these reset their static state only when FirstTab is True, so they must
                ' receive the same flag as the calls above.
                ValidateSectionNamesAndNumbers(SheetName, Log, FirstTab)
                ValidateSectionOrder(SheetName, Log, FirstTab)

                ' Cleared only after a tab is located, so if the first tab fails, the next located
                ' tab becomes the baseline for stored column names and for the reset of the
                ' section statics.
                FirstTab = False
            Else
                Log.ReportError(SheetName, "Can't locate testplan in the sheet", -1, -1)
            End If


            TabData.TabNum += 1
            ' The loop ends when GetTabName returns Nothing or an empty string.
            SheetName = GetTabName(TabData)

        Loop While SheetName <> Nothing


        Log.SetEndTime()

        Return Log

    End Function

    ''' <summary>
    ''' Validate the Testplan before exporting it to XML or EXCEL
    ''' </summary>
    ''' <param name="SheetName"></param>
    ''' <param name="ExportFormat"></param> <buglink>311</buglink>
    ''' <returns></returns>
    ''' <remarks>
    ''' Some user wanted to suppress the autopopup of the report if no errors or warning are present.
    ''' So modified the code to check for errors and warning and display otherwise just export the
    ''' sheet direcrtly to XML or EXCEL.
    ''' </remarks>
    Public Function ValidateBeforeExport(SheetName As String, ExportFormat As String) As ValidateDialogResult
        Dim Log As ValidationLog = Validate(SheetName)
        Dim Ans As MsgBoxResult

        'Procedure is to call before exporting to excel or XML
        ' Added Abort feature from front end
        ' bug 311 - modify ValidateBeforeExport
        ' if  there are no errors and warning then export the file to the specified format
        Dim DialogResultForExport As ValidateDialogResult = ValidateDialogResult.Cont
        ' Any warning, not only an error, makes the user confirm the export.
        If Log.NumOfErrors <> 0 Or Log.NumOfWarnings <> 0 Then

            Ans = MsgBox("There are Errors/Warnings with the current TestPlan sheet. " & vbNewLine & _
                "If you want to continue exporting to " & ExportFormat & ", press Yes." & vbNewLine & _
                "If you want to view validation results, press No." & vbNewLine & _
                "To abort operation, press Cancel", _
                vbYesNoCancel Or MsgBoxStyle.Information, "Warning")

            If Ans = MsgBoxResult.Yes Then

                ' Continue -- do nothing as default return value is 1 - Cont

            ElseIf Ans = MsgBoxResult.No Then      'open the validate report form
                ' bug 311 - modify ValidateBeforeExport
                ' Check for settings form to see if interactive validation is set or not
                ' If Interactive validation set then show the report form
                ' otherwise print the report to a file
                If Settings And SettingsMask.InteractiveValidation Then
                    ' The user has checked the interactive validation flag in Settings.
                    Dim ValidationForm As New ValidationReportForm(Log, SheetName)
                    ValidationForm.Show()

                Else
                    ValidateAndPrintReport(Nothing, Log)

                End If

                ' Viewing the report also cancels the export; the user has to export again after
                ' reading it.
                DialogResultForExport = ValidateDialogResult.Abort

            Else        ' User has selected the Abort or Cancel option 
                ' Every answer other than Yes aborts the export.
                DialogResultForExport = ValidateDialogResult.Abort


            End If

        Else
            ' There are no errors or warnings - continue to export
            ' do nothing - return value is 1 - Cont it is set as default - see a few lines above
        End If

        ' Cont unless one of the branches above set Abort.
        Return DialogResultForExport

    End Function

End Module
