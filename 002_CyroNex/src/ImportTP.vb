Option Explicit On

Imports Microsoft.Office.Interop
Imports System.IO
Imports CyroNex.TestplanSupport

Module ImportTP
    ''' <summary>
    ''' This state is passed ByRef to every callback call, so the row position and column positions
    ''' carry over from one line to the next.
    ''' </summary>
    Private Structure ImportTPCallBackData
        Dim FirstRow As Boolean 'To know if it is the first row for the column names
        Dim SheetName As String 'The sheet name that the testplan should cover
        Dim NumberOfColumns As Integer
        Dim StartColumnIndex As Integer 'To know the testplan start column
        Dim RowIndex As Long 'Keep track of the row locations
        Dim LinkColumnPos As Integer
        Dim TypeColumnPos As Integer
        Dim UnimplColumnPos As Integer
        Dim LinkWeightColumnPos As Integer
        Dim LinkExclColumnPos As Integer
        ''' <summary>
        ''' Cell references are appended with no separator. For example, column 4, row 7 gives "D7",
        ''' since column 4 is "D".
        ''' </summary>
        Dim CellExceededMaxCharCount As String
    End Structure

    ''' <summary>
    ''' Links separated by "}" become one cell with a line break between them, so "a}b" gives "a", a
    ''' line feed, then "b". The result is Nothing when the split yields Nothing.
    ''' </summary>
    Private Function GetLinkCellValue(ByVal ExtractedLinkStr As String) As String
        'Links are separated by }
        Dim LinksList() As String
        LinksList = GetValuesSepFromString(ExtractedLinkStr, "}"c)
        GetLinkCellValue = Nothing

        If LinksList Is Nothing Then
            Exit Function
        End If

        'Add the links separated by enterkey
        Dim LinkIndex As Integer
        For LinkIndex = 0 To LinksList.Length - 1
            If LinkIndex = 0 Then
                GetLinkCellValue = LinksList(LinkIndex)
            Else
                GetLinkCellValue = GetLinkCellValue & vbLf & LinksList(LinkIndex)
            End If
        Next
    End Function

    ''' <summary>
    ''' A space-separated list collapses to one value when all entries are equal: "cov cov" gives
    ''' "cov", while "cov assert" gives the two values on separate lines. The result is Nothing when
    ''' the split yields Nothing.
    ''' </summary>
    Private Function GetTypeCellValue(ByVal ExtractedTypeStr As String) As String
        'In case the values are separated by space
        Dim TypeList() As String
        Dim AllSimilar As Boolean
        Dim TypeIndex As Integer
        Dim FirstType As String
        Dim JoinedTypes As String
        TypeList = GetValuesSepFromString(ExtractedTypeStr, " "c)
        FirstType = Nothing
        JoinedTypes = Nothing

        If TypeList Is Nothing Then
            Exit Function
        End If

        'Add the links separated by enterkey
        For TypeIndex = 0 To TypeList.Length - 1
            If TypeIndex = 0 Then
                AllSimilar = True
                FirstType = TypeList(0)
                JoinedTypes = TypeList(0)
            Else
                AllSimilar = AllSimilar And (FirstType = TypeList(TypeIndex))
                JoinedTypes = JoinedTypes & vbLf & TypeList(TypeIndex)
            End If
        Next
        If AllSimilar Then
            'If all values are identical, then return a single value
            Return FirstType
        End If
        Return JoinedTypes
    End Function

    ''' <summary>
    ''' This returns False only for a header line with no values; every other call writes a row and
    ''' returns True.
    ''' </summary>
    Private Function ImportTestplanCBFunc(ByRef CallBackData As ImportTPCallBackData, _
                                          ByRef AttrCellsValues() As String) As Boolean
        Dim CellIndex As Integer
        Dim ColIndex As Integer
        Dim CheckStr As String

        If CallBackData.FirstRow Then
            'See if no attributes, No need to create entries for Nothings
            If AttrCellsValues Is Nothing Then
                Return False
            End If

            'Also Save the number of columns
            CallBackData.NumberOfColumns = AttrCellsValues.Length()
        End If

        ' ColIndex advances for empty values too, so each value keeps its position relative to
        ' StartColumnIndex.
        ColIndex = CallBackData.StartColumnIndex

        For CellIndex = 0 To AttrCellsValues.Length - 1
            'Import non empty values
            If Not (String.IsNullOrEmpty(AttrCellsValues(CellIndex))) Then 'Ignore empty cell values

                'When reading the first line, i.e. the column names line, then save the following
                'Link, Type, unimplemented, linkweight, linkexclusion used in case assertion
                'or cover directive is defined in the file
                If CallBackData.FirstRow Then
                    ' Title matching is case-insensitive. A column that is never found stays at
                    ' -1, which can never equal a sheet column, so no data cell matches it.
                    CheckStr = AttrCellsValues(CellIndex).ToLower()
                    If CheckStr = "link" Then
                        CallBackData.LinkColumnPos = ColIndex
                    ElseIf CheckStr = "type" Then
                        CallBackData.TypeColumnPos = ColIndex
                    ElseIf CheckStr = "unimplemented" Then
                        CallBackData.UnimplColumnPos = ColIndex
                    ElseIf CheckStr = "linkweight" Then
                        CallBackData.LinkWeightColumnPos = ColIndex
                    ElseIf CheckStr = "linkexclusion" Then
                        CallBackData.LinkExclColumnPos = ColIndex
                    End If
                ElseIf ColIndex = CallBackData.LinkColumnPos OrElse _
                       ColIndex = CallBackData.TypeColumnPos OrElse _
                       ColIndex = CallBackData.UnimplColumnPos OrElse _
                       ColIndex = CallBackData.LinkWeightColumnPos OrElse _
                       ColIndex = CallBackData.LinkExclColumnPos Then

                    'fixing new line separator for excel
                    AttrCellsValues(CellIndex) = AttrCellsValues(CellIndex).Replace("}", _
                                                                       vbLf)
                End If

                ' 32767 characters is the most an Excel cell can hold. Longer values are not
                ' written, and only their cell reference is kept for the report.
                If AttrCellsValues(CellIndex).Length > 32767 Then
                    'Keeping the cell location cell value exceeded the maximum character count
                    CallBackData.CellExceededMaxCharCount = CallBackData.CellExceededMaxCharCount & _
                                                            GetColumnString(ColIndex) & CallBackData.RowIndex
                Else
                    'There is a problem with the the first cell starting with "="
                    'because excel will add a formula, so add an
                    'apostrophe to the start of the value
                    If Not (CallBackData.FirstRow) AndAlso CellIndex = 0 Then
                        ' Only the first value of each data row is prefixed; header cells are
                        ' written as they are.
                        SetCellValue(CallBackData.SheetName, CallBackData.RowIndex, _
                                    ColIndex, "'" & AttrCellsValues(CellIndex))
                    Else
                        SetCellValue(CallBackData.SheetName, CallBackData.RowIndex, _
                                    ColIndex, AttrCellsValues(CellIndex))
                    End If
                End If

                'Format the first line as bold to indicate that these are the column titles
                If CallBackData.FirstRow Then
                    ' Bold titles are what GetDataFieldsString needs to export the column names
                    ' instead of "-".
                    SetCellFontBold(CallBackData.SheetName, CallBackData.RowIndex, ColIndex, True)
                End If
            End If

            'Go to the next column
            ColIndex += 1
        Next CellIndex

        'Increment the row index
        CallBackData.RowIndex += 1
        ' Only the first line passed to the callback is treated as the header row.
        CallBackData.FirstRow = False
        Return True
    End Function

    Public Sub ImportTPFromUCDB()
        Dim ChildXMLfilename As String 'file name of the intermediate xml file
        Dim ACDITUCDBfilename As String 'file name of the UCDB file
        Dim ImportTPForm As New ImportTPForm

        ImportTPForm.ShowDialog()

        ' A cancelled dialog returns before any workbook or sheet is touched.
        If Not (ImportTPForm.Ok) Then
            Exit Sub
        End If


        If IsThereAWorkBook() Then 'If there is already a workbook opened
            If SheetExists(ImportTPForm.TestPlanName) Then
                If MsgBox(GetErrorMsg(ErrorMsgEnum.sheet_exist_overwrite, ImportTPForm.TestPlanName), _
                    MsgBoxStyle.YesNo Or MsgBoxStyle.Question, GetErrorTitle(ErrorMsgTitleEnum.Sheet_Already_Exist)) _
                    = MsgBoxResult.No Then 'Give the user the option to delete and replace the sheet
                    Exit Sub
                Else
                    'delete the sheet before creating it again
                    Call DeleteSheetSilently(ImportTPForm.TestPlanName)
                End If
            End If

            Call AddSheet(ImportTPForm.TestPlanName, False) 'Add a sheet with the user specified name
        Else
            'If there is no workbook, Add a work book with a single sheet with the user specified sheet name
            If Not (AddNewWorkbookWithSingleSheet(ImportTPForm.TestPlanName)) Then
                'If for some reason we could not add it
                MsgBox(GetErrorMsg(ErrorMsgEnum.failed_to_add_new_workbook), MsgBoxStyle.Information, _
                       GetErrorTitle(ErrorMsgTitleEnum.Operation_Failed))
                Exit Sub
            End If
        End If

        'Set the ucdb file name with its full path
        ACDITUCDBfilename = ImportTPForm.UCDBFileFullPath

        'Set the intermediate child xml file full path
        ChildXMLfilename = TmpPath & "\importTP.txt"

        'Call the command on the ucdb, i.e convert ucdb to xml
        Dim ReturnString As String = CallUCDBData(ucdbDataPath, ACDITUCDBfilename, ChildXMLfilename, "-testplan")

        'Handle the returned message if any
        If ReturnString.Contains("Testplan extraction completed successfully.") Then

            'Do not proceed if there is no xml file
            If Not (File.Exists(ChildXMLfilename)) Then
                ' This exit comes before screen updating is turned off, so nothing needs to be
                ' restored.
                MsgBox(GetErrorMsg(ErrorMsgEnum.can_not_extract_testplan_data_from_ucdb), _
                       MsgBoxStyle.Information, GetErrorTitle(ErrorMsgTitleEnum.UCDB_Data_Extraction_Error))
                'return back
                Exit Sub
            End If

            ' Screen updating is turned off while many cells are written; the Finally block below
            ' always turns it back on.
            SetExcelScreenUpdating(False)

            Try

                'Initialize the call back data
                Dim CallBackData As ImportTPCallBackData

                'Initialize the CB data
                CallBackData.FirstRow = True
                CallBackData.SheetName = ImportTPForm.TestPlanName
                CallBackData.NumberOfColumns = -1
                ' B3 is the same origin that CreateNewTestPlan uses for new plans.
                CallBackData.RowIndex = DefaultStartRow
                CallBackData.StartColumnIndex = DefaultStartColumn
                ' -1 marks a column that was not found in the header line.
                CallBackData.LinkColumnPos = -1
                CallBackData.TypeColumnPos = -1
                CallBackData.UnimplColumnPos = -1
                CallBackData.LinkWeightColumnPos = -1
                CallBackData.LinkExclColumnPos = -1
                ' Starting from Nothing lets the first reference be appended as if to an empty
                ' string.
                CallBackData.CellExceededMaxCharCount = Nothing

                'Now parse the data file using the above defined call back routine
                'Routine Parameters are xmlfile, Address of call back routine, and call back
                'routine Parameters (callbackroutine, Parameters)
                Call ParseDataFile(ChildXMLfilename, AddressOf ImportTestplanCBFunc, CallBackData)

                ' Cells that were too long are reported here, after the parse; all the other cells
                ' have already been written.
                If Not (String.IsNullOrEmpty(CallBackData.CellExceededMaxCharCount)) Then
                    MsgBox(GetErrorMsg(ErrorMsgEnum.cell_value_text_exceeds_excel_limit, _
                           CallBackData.CellExceededMaxCharCount), MsgBoxStyle.Information, GetErrorTitle(ErrorMsgTitleEnum.Import_Testplan_Failure))
                End If

                'Adjust the format for the new imported Testplan
                If LocateTestPlan(ImportTPForm.TestPlanName) Then
                    'Adjust the colors and the formatting
                    AdjustTPFormat(GetActiveSheetName, ImportTPForm.Color1, _
                                            ImportTPForm.Color2)
                End If
            Finally 'Making sure that we re-enable the screen update in case there are any errors
                SetExcelScreenUpdating(True)
            End Try
        Else
            ' Success is recognised only by that exact text in the tool output; any other output
            ' is shown to the user.
            MsgBox(GetErrorMsg(ErrorMsgEnum.no_testplan_in_ucdbfile, ImportTPForm.UCDBFileFullPath, ReturnString), _
                   MsgBoxStyle.Information, GetErrorTitle(ErrorMsgTitleEnum.Import_Testplan_Failure))
        End If

        'Delete temporarily generated child xml file
        If File.Exists(ChildXMLfilename) Then
            ' The same fixed temporary file name is reused by every import, so it is removed at
            ' the end of both the success and failure paths.
            File.Delete(ChildXMLfilename)
        End If
    End Sub

End Module
