''' <summary>
''' Maps numeric codes to the text shown in message boxes. GetErrorMsg picks a message body by
''' ErrorMsgEnum value and inserts caller strings from AdditionalMessage1 and AdditionalMessage2,
''' while GetErrorTitle picks a caption by ErrorMsgTitleEnum value. Nothing links a message number
''' to a title number, so each caller chooses both, as HandleException does with exception_error and
''' Exception_Error. Neither function keeps state between calls; apart from the arguments, only
''' MaximumSheetNameLen, read from outside this module, changes the output. Values with no Case come
''' back as "Error".
''' </summary>
Module MsgErrorHandler

    ''' <summary>
    ''' Members have fixed integer values. GetErrorMsg has a Case for each of 0 to 63, and any other
    ''' integer cast to this type gets "Error". A new member needs its own Case.
    ''' </summary>
    Public Enum ErrorMsgEnum As Integer
        ''' <summary>
        ''' Case labels in GetErrorMsg name members, so matching is by value: if two members shared
        ''' a number, the first Case listed for either would catch both.
        ''' </summary>
        can_not_locate_test_plan = 0
        row_selection_not_allowed = 1
        column_selection_not_allowed = 2
        row_selection_out_of_test_plan_range = 3
        column_selection_out_of_test_plan_range = 4
        only_single_cell_selection_allowed = 5
        title_row_selection_not_allowed = 6
        check_selection = 7
        link_column_not_found = 8
        type_column_not_found = 9
        link_column_not_selected = 10
        no_UCDBfile_associated_with_test_plan = 11
        fatal_error = 12
        can_not_move_last_section_down = 13
        can_not_move_first_section_up = 14
        can_not_determine_new_section_number = 15
        operation_aborted = 16
        can_not_add_duplicate_columns = 17
        can_not_delete_TP_title_row = 18
        ask_to_delete_subsection = 19
        can_not_find_swaping_section = 20
        can_not_determine_swaping_section_loc = 21
        swaping_section_operation_failed = 22
        excel_Object_error = 23
        status_bar_error = 24
        invalid_numerics_value = 25
        invalid_new_column_name = 26
        new_colum_dialog_exception = 27
        adjust_dialog_exception = 28
        create_TP_Dialog_exception = 29
        enter_text_into_color_box = 30
        no_item_selected_list_box = 31
        can_not_move_title_section_up_down = 32
        can_not_replace_section_column = 33
        can_not_move_last_list_element_down = 34
        import_TP_dialog_exception = 35
        invalid_test_plan_name = 36
        invalid_ucdb_file_path = 37
        file_does_not_exist = 38
        settings_dialog_exception = 39
        link_dialog_exception = 40
        rule_dialog_exception = 41
        validation_form_exception = 42
        failed_to_register_assembly = 43
        no_testplan_in_ucdbfile = 44
        can_not_extract_testplan_data_from_ucdb = 45
        can_not_export_testplan_xml = 46
        sheet_exist_overwrite = 47
        failed_to_add_new_workbook = 48
        failed_to_run_ucdb_data_reader_executable = 49
        cell_value_text_exceeds_excel_limit = 50
        can_not_locate_coverage_object_column = 51
        no_workbook_opened = 52
        failed_to_extract_coverage_info_from_ucdbfile = 53
        show_bins_ignored_can_not_locate_ucdb_file = 54
        show_bins_ignored_no_scope_selected = 55
        show_bins_ignored_full_path_must_be_selected = 56
        binlinking_dialog_exception = 57
        can_not_locate_xml2ucdb_exe_file = 58
        thread_already_active = 59
        thread_main_function_not_set = 60
        testplan_name_exceeds_MximumSheetNameLen_characters = 61
        failed_to_run_executable = 62
        ''' <summary>
        ''' This is the message body HandleException uses when it is called without AdditionalMsg.
        ''' </summary>
        exception_error = 63
    End Enum

    ''' <summary>
    ''' GetErrorTitle has a Case for each of 0 to 19. Any other integer gets "Error".
    ''' </summary>
    Public Enum ErrorMsgTitleEnum As Integer
        Invalid_Selection = 0
        Add_Link_Failed = 1
        Section_movement_Error = 2
        Invalid_Section_Number = 3
        Duplicate_Column_Error = 4
        Command_Ignored = 5
        Subsection_Deletion = 6
        Testplan_Location_Error = 7
        Operation_Failed = 8
        Invalid_Value = 9
        Invalid_File = 10
        Registration_Failed = 11
        Import_Testplan_Failure = 12
        UCDB_Data_Extraction_Error = 13
        Export_Testplan_Failure = 14
        Sheet_Already_Exist = 15
        Coverage_Removal_Error = 16
        Coverage_Annotation_Error = 17
        Thread_Error = 18
        ''' <summary>
        ''' HandleException always asks for this caption, whatever message text it shows.
        ''' </summary>
        Exception_Error = 19
    End Enum

    ' ======================================================================================================
    '   DESCRIPTION:
    '       - Returns the error message text of a given error number
    '
    ' ======================================================================================================
    Public Function GetErrorMsg(ByVal MsgNumber As ErrorMsgEnum, Optional ByVal AdditionalMessage1 As String = Nothing, Optional ByVal AdditionalMessage2 As String = Nothing, Optional ByVal AdditionalMessage3 As String = Nothing) As String
        ' Declared without a value and assigned only in the four Cases that build text in steps:
        ' can_not_locate_test_plan, fatal_error, can_not_add_duplicate_columns and
        ' excel_Object_error.
        Dim ErrMsg As String

        ' Each Case either returns directly or sets ErrMsg and falls through to the final Return
        ' ErrMsg. A new Case that does neither returns Nothing.
        Select Case MsgNumber
            ' Built in three steps that all stay in ErrMsg and leave through the final Return
            ' ErrMsg: the base sentence, then the sheet-name ending or a bare period, then the
            ' hint lines.
            Case ErrorMsgEnum.can_not_locate_test_plan
                ErrMsg = "Not able to detect the test plan table"
                ' For Strings, VB's = and <> treat Nothing and "" as equal, so an empty
                ' AdditionalMessage1 counts as absent here and in the other Nothing tests. With
                ' "Sheet1" the first line reads "Not able to detect the test plan table in
                ' 'Sheet1' Sheet."
                If AdditionalMessage1 <> Nothing Then
                    ErrMsg = ErrMsg & " in '" & AdditionalMessage1 & "' Sheet."
                Else
                    ErrMsg &= "."
                End If
                ' The hint lines are appended after a vbCrLf, whether or not a sheet name was
                ' given.
                ErrMsg &= vbCrLf & "Hints:" & vbCrLf & "To detect the test plan, the first cell in the title row must be with in first 10 rows and 10 columns in the sheet." & vbCrLf & "Furthermore, the value of the first cell must be '#' or 'Section' " & vbCrLf & "and the value of the second cell must be either 'Section' or 'Title'"
            ' With a name such as "TP1" the text is "No UCDB File Associated with 'TP1' Test
            ' Plan". Nothing or "" takes the early Return with the generic wording, so the second
            ' Return never gets an empty name.
            Case ErrorMsgEnum.no_UCDBfile_associated_with_test_plan
                If AdditionalMessage1 = Nothing Then
                    Return "No UCDB File Associated with the current Test Plan"
                End If
                Return "No UCDB File Associated with '" & AdditionalMessage1 & "' Test Plan"
            ' This Case and most of those below return fixed text and ignore every
            ' AdditionalMessage argument.
            Case ErrorMsgEnum.row_selection_not_allowed
                Return "Row Selection is not allowed."
            Case ErrorMsgEnum.column_selection_not_allowed
                Return "Column Selection is not allowed."
            Case ErrorMsgEnum.check_selection
                Return "Check Selected Cells."
            Case ErrorMsgEnum.row_selection_out_of_test_plan_range
                Return "Selected Row out of Test Plan Range."
            Case ErrorMsgEnum.column_selection_out_of_test_plan_range
                Return "Selected Column out of Test Plan Range."
            Case ErrorMsgEnum.link_column_not_found
                Return "Can't locate 'Link' column."
            Case ErrorMsgEnum.type_column_not_found
                Return "Can't locate 'Type' column."
            Case ErrorMsgEnum.only_single_cell_selection_allowed
                Return "Only Single Cell Selection is allowed"
            Case ErrorMsgEnum.title_row_selection_not_allowed
                Return "Title Row Selection is not allowed"
            Case ErrorMsgEnum.link_column_not_selected
                Return "Selected Cell Column doen't match link column."
            Case ErrorMsgEnum.fatal_error
                ' Without AdditionalMessage1 the text is just "Fatal Error.". Otherwise the
                ' caller's phrase goes in unchanged after "while".
                ErrMsg = "Fatal Error"
                ' For example, "saving" gives "Fatal Error while saving."
                If AdditionalMessage1 = Nothing Then
                    ErrMsg &= "."
                Else
                    ErrMsg = ErrMsg & " while " & AdditionalMessage1 & "."
                End If
            Case ErrorMsgEnum.can_not_move_first_section_up
                Return "Can't move section up because it is the first section of its hierarchy"
            Case ErrorMsgEnum.can_not_move_last_section_down
                Return "Can't move section down because it is the last section of its hierarchy"
            Case ErrorMsgEnum.can_not_determine_new_section_number
                Return "Can't determine new section number."
            Case ErrorMsgEnum.operation_aborted
                Return "Operation aborted"
            Case ErrorMsgEnum.can_not_add_duplicate_columns
                ' The base text ends in a space so either ending can be added directly. Without a
                ' name the result is "Can't add this column because there is already a column with
                ' the same name", with no closing period.
                ErrMsg = "Can't add this column because there is already a column "
                ' For example, "Status" gives "Can't add this column because there is already a
                ' column named 'Status'."
                If AdditionalMessage1 = Nothing Then
                    ErrMsg &= "with the same name"
                Else
                    ErrMsg = ErrMsg & "named '" & AdditionalMessage1 & "'."
                End If
            Case ErrorMsgEnum.can_not_delete_TP_title_row
                Return "Can not delete title Row." & vbCrLf & "Ignore Delete Command for this row."
            Case ErrorMsgEnum.ask_to_delete_subsection
                ' & turns Nothing into "", so a missing section name gives "Section '' has Sub
                ' Sections ...".
                Return "Section '" & AdditionalMessage1 & "' has Sub Sections which are not selected to be deleted." & vbCrLf & "Do you want to delete it?"
            Case ErrorMsgEnum.can_not_find_swaping_section
                Return "Can't find valid swapping section."
            Case ErrorMsgEnum.can_not_determine_swaping_section_loc
                Return "Can't determine the start/end rows of the swaping section"
            Case ErrorMsgEnum.swaping_section_operation_failed
                Return "Swaping Section Operation Failed"
            Case ErrorMsgEnum.excel_Object_error
                ' With "reading cells" the result is "Excel Object Error while reading cells",
                ' with no trailing period. With Nothing or "" it is "Excel Object Error.".
                ErrMsg = "Excel Object Error"
                If AdditionalMessage1 <> Nothing Then
                    ErrMsg = ErrMsg & " while " & AdditionalMessage1
                Else
                    ErrMsg &= "."
                End If
            Case ErrorMsgEnum.status_bar_error
                Return "Error raised while editing the status bar"
            Case ErrorMsgEnum.invalid_numerics_value
                ' AdditionalMessage1 is quoted as given, with no Nothing test. "abc" gives "Value
                ' 'abc' is an invalid numeric value." and Nothing gives "Value '' is an invalid
                ' numeric value.".
                Return "Value '" & AdditionalMessage1 & "' is an invalid numeric value."
            Case ErrorMsgEnum.invalid_new_column_name
                Return "New column name is invalid."
            Case ErrorMsgEnum.new_colum_dialog_exception
                Return "Error in the New Column Dialog."
            Case ErrorMsgEnum.adjust_dialog_exception
                Return "Error in the Adjust Testplan Dialog"
            Case ErrorMsgEnum.create_TP_Dialog_exception
                Return "Error in the Create Testplan Dialog"
            Case ErrorMsgEnum.enter_text_into_color_box
                Return "Error: Can not enter text to Color TextBoxes"
            Case ErrorMsgEnum.no_item_selected_list_box
                Return "Error: No Item in the listbox selected"
            Case ErrorMsgEnum.can_not_move_title_section_up_down
                Return "Error: Can not move Section/Title up or down"
            Case ErrorMsgEnum.can_not_replace_section_column
                Return "Error: Can not replace Section/Title Column"
            Case ErrorMsgEnum.can_not_move_last_list_element_down
                Return "Error: Can not move the last element downwards"
            Case ErrorMsgEnum.import_TP_dialog_exception
                Return "Error in the Import Testplan Dialog."
            Case ErrorMsgEnum.invalid_test_plan_name
                Return "Testplan name is not valid."
            Case ErrorMsgEnum.invalid_ucdb_file_path
                Return "UCDB File Path is invalid."
            Case ErrorMsgEnum.file_does_not_exist
                ' The file name is quoted as passed. "a.ucdb" gives "File 'a.ucdb' does not exist.
                ' Choose another file.", and Nothing leaves empty quotes.
                Return "File '" & AdditionalMessage1 & "' does not exist. Choose another file."
            Case ErrorMsgEnum.settings_dialog_exception
                Return "Error in the Settings Dialog."
            Case ErrorMsgEnum.binlinking_dialog_exception
                Return "Error in the Bin Linking Dialog."
            Case ErrorMsgEnum.link_dialog_exception
                Return "Error in the UCDB Link Dialog."
            Case ErrorMsgEnum.rule_dialog_exception
                Return "Error in the UCDB Rule Dialog."
            Case ErrorMsgEnum.validation_form_exception
                Return "Error in the Validation Report Form"
            Case ErrorMsgEnum.failed_to_register_assembly
                ' Two fixed lines separated by vbCrLf; no caller strings are used.
                Return "Could not registered the Assembly File using .Net RegAsm tool." & vbCrLf & "The Add In may not work properly."
            Case ErrorMsgEnum.no_testplan_in_ucdbfile
                ' AdditionalMessage2 goes on its own line. When it is Nothing, the text ends with
                ' the line break.
                Return "No test Plan found in this ucdb file '" & AdditionalMessage1 & "'." & vbCrLf & AdditionalMessage2
            Case ErrorMsgEnum.can_not_extract_testplan_data_from_ucdb
                Return "Can not Extract Testplan Data from UCDB File."
            Case ErrorMsgEnum.can_not_export_testplan_xml
                Return "Can not export Testplan to XML."
            Case ErrorMsgEnum.sheet_exist_overwrite
                ' Worded as a question. "TP1" gives "A sheet named 'TP1' already exists, would you
                ' like to overwrite?".
                Return "A sheet named '" & AdditionalMessage1 & "' already exists, would you like to overwrite?"
            Case ErrorMsgEnum.failed_to_add_new_workbook
                Return "Failed to add new Workbook into Excel."
            Case ErrorMsgEnum.failed_to_run_ucdb_data_reader_executable
                Return "Failed to run ucdb Data Reader Executable."
            Case ErrorMsgEnum.cell_value_text_exceeds_excel_limit
                ' IsNullOrEmpty treats Nothing and "" alike, matching the = Nothing tests above.
                If String.IsNullOrEmpty(AdditionalMessage1) Then
                    Return "Cell Value exceeds Excel character limit."
                End If
                ' AdditionalMessage1 is placed unchanged after a line break, so a multi-line list
                ' of cells keeps its layout.
                Return "The following cells exceeded maximum number of characters in an excel cell: " & vbCrLf & AdditionalMessage1
            Case ErrorMsgEnum.can_not_locate_coverage_object_column
                Return "Can't locate 'Coverage' and 'Objects' Columns"
            Case ErrorMsgEnum.no_workbook_opened
                Return "There isn't any workbook opened. Can't complete operation."
            Case ErrorMsgEnum.failed_to_extract_coverage_info_from_ucdbfile
                ' Uses the same two-line layout as no_testplan_in_ucdbfile: the file name is
                ' quoted on the first line and AdditionalMessage2 stands alone on the second,
                ' which stays empty when it is Nothing.
                Return "No Coverage Information fount in the UCDB file '" & AdditionalMessage1 & "'." & vbCrLf & AdditionalMessage2
            Case ErrorMsgEnum.show_bins_ignored_can_not_locate_ucdb_file
                Return "Command Ignored. Can't locate UCDB file."
            Case ErrorMsgEnum.show_bins_ignored_no_scope_selected
                Return "Command Ignored. No scope selected."
            Case ErrorMsgEnum.show_bins_ignored_full_path_must_be_selected
                Return "Command Ignored. Full path box must be checked."
            Case ErrorMsgEnum.can_not_locate_xml2ucdb_exe_file
                Return "Can't locate xml2ucdb.exe file for the selected ucdb version. Try re-installing the Add In or select another version."
            Case ErrorMsgEnum.failed_to_run_executable
                ' Unlike the file and thread messages, the program name is not quoted. "xml2ucdb"
                ' gives "Failed to run xml2ucdb application. If you are running Windows Vista, "
                ' followed by a line break and the UAC advice.
                Return "Failed to run " & AdditionalMessage1 & " application. If you are running Windows Vista, " & vbCrLf & "try to turn off User Account Control (UAC), restart your computer and rerun the application."
            Case ErrorMsgEnum.thread_already_active
                ' Thread messages quote the name. "Loader" gives "Thread 'Loader' is already
                ' active.", and thread_main_function_not_set below follows the same pattern.
                Return "Thread '" & AdditionalMessage1 & "' is already active."
            Case ErrorMsgEnum.thread_main_function_not_set
                Return "Thread '" & AdditionalMessage1 & "' main function is not set."
            Case ErrorMsgEnum.testplan_name_exceeds_MximumSheetNameLen_characters
                ' MaximumSheetNameLen is read each time the message is built, so the text follows
                ' its current value.
                Return "Testplan Name exceeds " & CStr(MaximumSheetNameLen) & " characters."
            ' This message and ErrorMsgTitleEnum.Exception_Error both produce "Internal Error".
            Case ErrorMsgEnum.exception_error
                Return "Internal Error"
            Case Else
                ' This Return leaves the function before the final Return ErrMsg, so ErrMsg, which
                ' is never assigned on this path, is not returned.
                Return "Error"
        End Select

        ' Only the four step-built Cases reach this line. Every other Case, including Case Else,
        ' has already returned.
        Return ErrMsg
    End Function

    ' ======================================================================================================
    '   DESCRIPTION:
    '       - Returns the error title text of a given title number
    '
    ' ======================================================================================================
    Public Function GetErrorTitle(ByVal ErrTitleNumber As ErrorMsgTitleEnum) As String
        ' Several titles differ from their member names. For example, Section_movement_Error gives
        ' "Invalid Section Movement", Registration_Failed gives "Registration Error" and
        ' Thread_Error gives "Customized Thread Error".
        Select Case ErrTitleNumber
            ' Each Case returns at once, so there is no fall-through and no shared variable,
            ' unlike GetErrorMsg.
            Case ErrorMsgTitleEnum.Invalid_Selection
                Return "Invalid Selection"
            Case ErrorMsgTitleEnum.Add_Link_Failed
                Return "Add Link Failed"
            Case ErrorMsgTitleEnum.Section_movement_Error
                Return "Invalid Section Movement"
            Case ErrorMsgTitleEnum.Invalid_Section_Number
                Return "Invalid Section Number"
            Case ErrorMsgTitleEnum.Duplicate_Column_Error
                Return "Duplicate Column Error"
            Case ErrorMsgTitleEnum.Command_Ignored
                Return "Command Ignored"
            Case ErrorMsgTitleEnum.Subsection_Deletion
                Return "Subsections Deletion"
            Case ErrorMsgTitleEnum.Testplan_Location_Error
                Return "TestPlan Location Error"
            Case ErrorMsgTitleEnum.Operation_Failed
                Return "Operation Failed"
            Case ErrorMsgTitleEnum.Invalid_Value
                Return "Invalid Value"
            Case ErrorMsgTitleEnum.Invalid_File
                Return "Invalid File"
            Case ErrorMsgTitleEnum.Registration_Failed
                Return "Registration Error"
            Case ErrorMsgTitleEnum.Import_Testplan_Failure
                Return "Import Testplan Failure"
            Case ErrorMsgTitleEnum.UCDB_Data_Extraction_Error
                Return "UCDB Data Extraction Error"
            Case ErrorMsgTitleEnum.Export_Testplan_Failure
                Return "Export Testplan Failure"
            Case ErrorMsgTitleEnum.Sheet_Already_Exist
                Return "Sheet Already Exist"
            Case ErrorMsgTitleEnum.Coverage_Removal_Error
                Return "Coverage Removal Error"
            Case ErrorMsgTitleEnum.Coverage_Annotation_Error
                Return "Coverage Annotation Error"
            Case ErrorMsgTitleEnum.Thread_Error
                Return "Customized Thread Error"
            Case ErrorMsgTitleEnum.Exception_Error
                ' With no AdditionalMsg, HandleException therefore shows this caption over a body
                ' whose first line is the same words, followed by ex.Message.
                Return "Internal Error"
            Case Else
                Return "Error"
        End Select
    End Function

End Module
