' Menu commands for a test-plan workbook, each running one action and passing any exception to
' HandleException. Export commands validate the active sheet, ask for a file and write XML, or
' write a temporary XML file that the selected xml2ucdb tool converts to UCDB. Coverage annotation
' runs the UCDB data reader into a temporary text file, and ParseDataFile hands each record to
' BackAnnCBFunc, which walks the plan's tabs row by row filling the Coverage and Objects columns.
' Removal and link commands act on the test plan behind the active sheet.
Imports Microsoft.Office.Interop.Excel
Imports System.Windows.Forms
Imports Microsoft.Win32
Imports System.Diagnostics
Imports System.Runtime.InteropServices
Imports System.IO

Module MenuEvents

    ''' <summary>
    ''' State carried across successive BackAnnCBFunc calls: the tab and row of the last matched
    ''' test, the two target columns, and the totals from the first record. Searches resume below
    ''' RowIndex, so records must come in the order the tests appear on the tabs.
    ''' </summary>
    Private Structure BackAnnCBDataT
        Public CurrentSheet As String
        Public CoverageColumnPos As Integer
        Public ObjectsColumnPos As Integer
        Public TotalCoverage As String 'Will contain the total coverage '
        Public TotalObjects As String
        Public RowIndex As Long
    End Structure

    ''' <summary>
    ''' Handles one parsed record; True keeps parsing and False stops it, which happens only when a
    ''' following tab cannot be located. Records with fewer than four fields, including empty lines
    ''' the splitter returns as Nothing, are skipped.
    ''' </summary>
    Private Function BackAnnCBFunc(ByRef CBData As BackAnnCBDataT, ByRef CellsValues() As String) As Boolean
        Dim CurentTP As String
        Dim CurentRow As Long
        Dim CurentTestName As String

        If CellsValues Is Nothing OrElse CellsValues.Length < 4 Then
            Return True
        End If

        ' The first usable record supplies the totals from fields 2 and 3; later records name a
        ' test in field 0.
        If (CBData.TotalCoverage Is Nothing) Then
            CBData.TotalCoverage = CellsValues(2)
            CBData.TotalObjects = CellsValues(3)
        Else
            CurentTestName = Nothing
            CurentTP = CBData.CurrentSheet
            CurentRow = CBData.RowIndex
            ' Scans from the row after the last match; e.g. with RowIndex 5 and TPLastRow 7, rows
            ' 6 and 7 are read before moving on to the next tab.
            Do
                CurentRow += 1
                If (CurentRow > TPLastRow) Then
                    Dim TabDetails As New TabDataT

                    TabDetails = GetTabDetails(CurentTP)
                    TabDetails.TabNum = TabDetails.TabNum + 1
                    CurentTP = GetTabName(TabDetails)
                    ' Nothing from GetTabName means every tab has been searched.
                    If (CurentTP Is Nothing) Then
                        Exit Do
                    Else
                        ' The new tab is located before its rows are read and TPLastRow is
                        ' compared again.
                        If (LocateTestPlan(CurentTP, False) <> True) Then
                            Return False
                        End If
                    End If
                    CurentRow = TPStartRow + 1
                End If
                CurentTestName = GetCellValue(CurentTP, CurentRow, TPStartColumn)
            Loop While CurentTestName = CommentChar OrElse CurentTestName <> CellsValues(0)
            ' A match moves the cursor to that row, so the next record searches below it.
            If (CurentTestName = CellsValues(0)) Then
                CBData.CurrentSheet = CurentTP
                CBData.RowIndex = CurentRow
                SetCellValue(CBData.CurrentSheet, CBData.RowIndex, CBData.CoverageColumnPos, CellsValues(2))
                SetCellValue(CBData.CurrentSheet, CBData.RowIndex, CBData.ObjectsColumnPos, CellsValues(3))
            Else
                ' With no match the record is dropped, the cursor stays put, and the original tab
                ' is located again so later searches use its bounds.
                If (CBData.CurrentSheet <> CurentTP) Then
                    LocateTestPlan(CBData.CurrentSheet, False)
                End If
            End If
        End If

        Return True
    End Function

    Sub CreateNewTestPlanEvent()
        Try
            Call CreateNewTestPlan()
        Catch exp As Exception
            HandleException(exp, Nothing)
        End Try
    End Sub

    Sub CreateTPFromUCDBEvent()
        Try
            Call ImportTPFromUCDB()
        Catch exp As Exception
            HandleException(exp, Nothing)
        End Try
    End Sub

    Sub ExportToXMLEvent()
        Try
            Dim TPName As String
            Dim CurentSheet As String

            CurentSheet = GetActiveSheetName()
            If (ValidateBeforeExport(CurentSheet, "XML") = ValidateDialogResult.Abort) Then
                Exit Sub
            End If
            Dim XMLFilePath As String = SaveFile("XML File (*.xml)|*.xml", 1)

            If String.IsNullOrEmpty(XMLFilePath) Then Exit Sub

            TPName = GetTabDetails(CurentSheet).TPName
            ExportToXML(XMLFilePath, TPName, False)
        Catch exp As Exception
            HandleException(exp, Nothing)
        End Try
    End Sub

    Sub ExportToUCDBEvent()
        Dim NewestVer As Integer
        Dim TmpXMLFilePath As String
        Dim CurentSheet As String
        Dim UCDBFilePath As String
        Dim IniFilePath As String
        Dim TPName As String


        Try
            NewestVer = DefaultUCDBVer
            CurentSheet = GetActiveSheetName()

            If (LocateTestPlan(CurentSheet, True) = False) Then
                Exit Sub
            End If

            If (ValidateBeforeExport(CurentSheet, "UCDB") = ValidateDialogResult.Abort) Then
                Exit Sub
            End If

            ' NewestVer enters as the stored default and comes back as the 1-based position of the
            ' chosen filter, one filter per xml2ucdbVersions entry in order.
            UCDBFilePath = SaveFile(FilterStr("UCDB File", ".ucdb", xml2ucdbVersions), NewestVer)
            ' A changed choice is saved to the registry before the empty-path check, so it becomes
            ' the default even when no file name comes back.
            If (NewestVer <> DefaultUCDBVer) Then
                DefaultUCDBVer = NewestVer
                Dim RootKey As RegistryKey = OpenDalrefenAddInReg(True)
                SetKeyValue(RootKey, DefaultUCDBVerValueName, DefaultUCDBVer, RegistryValueKind.DWord)
                CloseRegKey(RootKey)
            End If
            If String.IsNullOrEmpty(UCDBFilePath) Then Exit Sub

            TPName = GetTabDetails(CurentSheet).TPName

            TmpXMLFilePath = TmpPath & "\tmp.xml"
            ' Gives tmp1.xml, tmp2.xml and so on when tmp.xml is taken.
            FileNameAppendNum(TmpXMLFilePath)
            ExportToXML(TmpXMLFilePath, TPName, True)

            If File.Exists(TmpXMLFilePath) = False Then
                MsgBox(GetErrorMsg(ErrorMsgEnum.can_not_export_testplan_xml, Nothing, Nothing, Nothing), MsgBoxStyle.Information, GetErrorTitle(ErrorMsgTitleEnum.Export_Testplan_Failure))
                Exit Sub
            End If

            If String.IsNullOrEmpty(Customizedxml2ucdbIniFilePath) Then
                IniFilePath = Nothing
            Else
                IniFilePath = Customizedxml2ucdbIniFilePath
            End If
            ' NewestVer - 1 turns the filter position into the shared index of xml2ucdbPaths and
            ' xml2ucdbVersions; the second filter uses element 1 of both.
            ExportToUCDB(UCDBFilePath, xml2ucdbPaths(NewestVer - 1), IniFilePath, TmpXMLFilePath, TmpPath, xml2ucdbVersions(NewestVer - 1), TPName)

            If (File.Exists(TmpXMLFilePath)) Then
                File.Delete(TmpXMLFilePath)
            End If
        Catch exp As Exception
            HandleException(exp, Nothing)
        End Try
    End Sub

    Sub AnnotateCovereageEvent()
        Dim outputfile As String = Nothing
        Try
            ' The Finally block turns screen updating back on for every exit, including the early
            ' Exit Sub paths.
            SetExcelScreenUpdating(False)
            Dim ResultStr As String
            Dim TPName As String
            Dim UCDBtFilePath As String
            Dim BackAnnCBData As BackAnnCBDataT
            Dim CurentSheet As String

            CurentSheet = GetActiveSheetName()

            If (LocateTestPlan(CurentSheet, True) = False) Then
                Exit Sub
            End If
            TPName = GetTabDetails(CurentSheet).TPName

            UCDBtFilePath = OpenFile("UCDB files (*.ucdb)|*.ucdb|All files (*.*)|*.*")
            If String.IsNullOrEmpty(UCDBtFilePath) Then Exit Sub

            outputfile = TmpPath & "\CoverageAnnotate.txt"
            ResultStr = CallUCDBData(ucdbDataPath, UCDBtFilePath, outputfile, "-coverage")
            BackAnnCBData.TotalCoverage = Nothing
            BackAnnCBData.TotalObjects = Nothing
            ' Success is judged only by this fixed message in the reader's console text.
            If ResultStr.Contains("Coverage extraction completed successfully.") Then
                BackAnnCBData.CoverageColumnPos = FindColumnNumber(CurentSheet, "Coverage", TPStartRow)
                If (BackAnnCBData.CoverageColumnPos = -1) Then
                    ' A missing header (-1) becomes a new column after TPLastColumn, so plans that
                    ' were never annotated still work.
                    BackAnnCBData.CoverageColumnPos = TPLastColumn + 1
                    InsertTPColumn(TPName, "Coverage", BackAnnCBData.CoverageColumnPos, False)
                End If
                BackAnnCBData.ObjectsColumnPos = FindColumnNumber(CurentSheet, "Objects", TPStartRow)
                If (BackAnnCBData.ObjectsColumnPos = -1) Then
                    BackAnnCBData.ObjectsColumnPos = TPLastColumn + 1
                    InsertTPColumn(TPName, "Objects", BackAnnCBData.ObjectsColumnPos, False)
                End If

                ' Starts at the plan's own tab with RowIndex at the start row; BackAnnCBFunc
                ' increments before reading, so the first row checked is TPStartRow + 1.
                BackAnnCBData.CurrentSheet = TPName
                LocateTestPlan(TPName, False)
                BackAnnCBData.RowIndex = TPStartRow

                Call ParseDataFile(outputfile, AddressOf BackAnnCBFunc, BackAnnCBData)
            Else
                MsgBox(GetErrorMsg(ErrorMsgEnum.failed_to_extract_coverage_info_from_ucdbfile, UCDBtFilePath, ResultStr, Nothing), MsgBoxStyle.Information, GetErrorTitle(ErrorMsgTitleEnum.Coverage_Annotation_Error))
            End If
            ' No totals recorded ends here; VB string comparison also treats an empty total as
            ' Nothing.
            If (BackAnnCBData.TotalCoverage = Nothing) Then
                Exit Sub
            End If
            ' If row 1 already holds anything in either column, a fresh row 1 is inserted so the
            ' totals overwrite nothing.
            If (GetCellValue(TPName, 1, BackAnnCBData.CoverageColumnPos) <> Nothing OrElse GetCellValue(TPName, 1, BackAnnCBData.ObjectsColumnPos) <> Nothing) Then
                InsertRow(TPName, 1)
            End If
            SetCellValue(TPName, 1, BackAnnCBData.CoverageColumnPos, BackAnnCBData.TotalCoverage)
            SetCellValue(TPName, 1, BackAnnCBData.ObjectsColumnPos, BackAnnCBData.TotalObjects)
        Catch exp As Exception
            HandleException(exp, Nothing)
        Finally
            SetExcelScreenUpdating(True)
            If (outputfile IsNot Nothing) Then
                If File.Exists(outputfile) Then
                    File.Delete(outputfile)
                End If
            End If
        End Try
    End Sub

    Sub RemoveCoverageEvent()
        Dim CurrentSheetDetails As TabDataT
        Try
            Dim CoverageColumnPos, ObjectsColumnPos As Integer
            Dim row As Long
            Dim CurentSheet, TPName As String

            ' Exit Sub inside this inner Try still runs the outer Finally, so screen updating is
            ' always restored.
            Try
                SetExcelScreenUpdating(False)
                CurentSheet = GetActiveSheetName()
                CurrentSheetDetails = GetTabDetails(CurentSheet)
                TPName = CurrentSheetDetails.TPName
                ' The plan's named tab counts as TabNum 0; the loop below reaches the others as 1,
                ' 2 and onward.
                CurrentSheetDetails.TabNum = 0
                If (LocateTestPlan(TPName, True) = False) Then
                    Exit Sub
                End If

                ' Columns are found on the active sheet, and the same column numbers are cleared
                ' on every tab.
                CoverageColumnPos = FindColumnNumber(CurentSheet, "Coverage", TPStartRow)
                ObjectsColumnPos = FindColumnNumber(CurentSheet, "Objects", TPStartRow)
                ' Refused only when both are missing; a single -1 column is skipped by the > 0
                ' checks.
                If (CoverageColumnPos = -1 And ObjectsColumnPos = -1) Then
                    MsgBox(GetErrorMsg(ErrorMsgEnum.can_not_locate_coverage_object_column, Nothing, Nothing, Nothing), MsgBoxStyle.Critical, GetErrorTitle(ErrorMsgTitleEnum.Coverage_Removal_Error))
                    Exit Sub
                End If
                While (TPName <> Nothing)
                    ' Rows above TPStartRow + 1 are left untouched.
                    For row = TPStartRow + 1 To TPLastRow
                        If (CoverageColumnPos > 0) Then
                            SetCellValue(TPName, row, CoverageColumnPos, "")
                        End If
                        If (ObjectsColumnPos > 0) Then
                            SetCellValue(TPName, row, ObjectsColumnPos, "")
                        End If
                    Next row
                    CurrentSheetDetails.TabNum += 1
                    TPName = GetTabName(CurrentSheetDetails)
                    ' The loop ends at the first tab that cannot be located or when GetTabName
                    ' returns Nothing.
                    If (Not LocateTestPlan(TPName, False)) Then
                        Exit Sub
                    End If
                End While
            Catch exp As Exception
                HandleException(exp, Nothing)
            End Try
        Finally
            SetExcelScreenUpdating(True)
        End Try
    End Sub

    Sub CreateUCDBLinkEvent()
        Dim LinkJob As New UCDBLinkRecord()

        Try
            Dim CurentSheet As String = GetActiveSheetName()
            If LocateTestPlan(CurentSheet, True) = False Then
                Exit Sub
            End If

            Dim TPName As String = GetTabDetails(CurentSheet).TPName
            ' For an existing link the user is asked first; No keeps it, Yes goes on to the same
            ' AddUCDBLinkRecord call used for an unlinked plan.
            If LinkJob.GetUCDBLinkRecord(TPName) Then
                If (MsgBox("This Test Plan is already linked to: " & vbCrLf & LinkJob.UCDBFilePath & vbCrLf & _
                          "Do you want to remove this link?", MsgBoxStyle.YesNo Or MsgBoxStyle.Information, _
                         "Remove Link Connection") = MsgBoxResult.No) Then
                    Exit Sub
                End If
            End If

            LinkJob.AddUCDBLinkRecord(TPName)
        Catch exp As Exception
            HandleException(exp, Nothing)

        End Try
    End Sub

    Sub RemoveUCDBLinkEvent()
        Try
            UCDBLinkRecord.RemoverUCDBLinkData(GetTabDetails(GetActiveSheetName()).TPName, True)
        Catch exp As Exception
            HandleException(exp, Nothing)
        End Try
    End Sub

    Sub ValidateTestPlanEvent()
        Try
            ' The InteractiveValidation bit of Settings selects interactive validation.
            If ((Settings And SettingsMask.InteractiveValidation) <> 0) Then
                Call ValidateInterActive(GetActiveSheetName())
            Else
                Call ValidateNonInterActive(GetActiveSheetName())
            End If
        Catch exp As Exception
            HandleException(exp, Nothing)
        End Try
    End Sub

    Sub HelpEvent()
        Try
            If (IO.File.Exists(HelpFilePath)) Then
                Process.Start(HelpFilePath)
            Else
                MsgBox("Could not locate help files.", MsgBoxStyle.Information, "Error")
            End If
        Catch exp As Exception
            HandleException(exp, Nothing)
        End Try
    End Sub

    Sub SettingsEvent()
        Try
            Dim SettingsForm As New SettingsEditorForm()
            SettingsForm.ShowDialog()
        Catch exp As Exception
            HandleException(exp, Nothing)
        End Try
    End Sub
End Module
