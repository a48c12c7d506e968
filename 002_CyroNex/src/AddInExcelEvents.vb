' Refreshes the add-in's button enable state whenever Excel raises a sheet or workbook event, and
' runs ribbon or toolbar commands by control Id. The module flag EnableExcelEventsHandler gates
' the event path. It is cleared while a command runs and set again only after the command
' finishes, or, when the command leaves a form open, after its forms close. AddExcelEventsHandler
' attaches the handlers, but they do nothing until SetEnableExcelEventHandlerValue(True) is
' called.
Imports Microsoft.Office.Interop
Imports CyroNex.GeneralSupportFunctions
Imports CyroNex.TestplanSupport

Module AddInExcelEvents
    ''' <summary>
    ''' Starts False, so no event refreshes buttons until the flag is set explicitly.
    ''' </summary>
    Private EnableExcelEventsHandler As Boolean

    ''' <summary>
    ''' ClosingEvent goes through as the second argument of UpdateAddInButtonsEnable, and only
    ''' WorkbookBeforeClose passes True.
    ''' </summary>
    Private Sub SheetEvents(Optional ByVal ClosingEvent As Boolean = False)
        If EnableExcelEventsHandler = True Then
            ' Clearing the flag before the refresh turns any Excel event raised during
            ' UpdateAddInButtonsEnable into a no-op, so SheetEvents cannot re-enter itself.
            EnableExcelEventsHandler = False
            UpdateAddInButtonsEnable(False, ClosingEvent)
            EnableExcelEventsHandler = True
        End If
    End Sub

    Private Sub SheetActivate(ByVal Sh As Excel.Worksheet)
        SheetEvents()
    End Sub

    Private Sub SheetSelectionChange(ByVal Sh As Excel.Worksheet, ByVal NewSelection As Excel.Range)
        SheetEvents()
    End Sub

    Private Sub SheetChange(ByVal Sheet As Excel.Worksheet, ByVal ChangeRange As Excel.Range)
        SheetEvents()
    End Sub

    Private Sub WorkbookOpen(ByVal NewWorkbook As Excel.Workbook)
        ' FixDetailsSheet sits outside the flag check, so it runs for every opened workbook even
        ' while events are disabled.
        FixDetailsSheet()
        SheetEvents()
    End Sub

    Private Sub WorkbookBeforeClose(ByVal Workbook As Excel.Workbook, ByRef CancelOp As Boolean)
        ' CancelOp is left unchanged, so the close goes ahead.
        SheetEvents(True)
    End Sub

    ''' <summary>
    ''' Refreshes the buttons while the flag is still False, so events raised by the refresh are
    ''' ignored, and only then re-enables event handling.
    ''' </summary>
    Private Sub UpdateButtonsAndExcelEvents()
        UpdateAddInButtonsEnable(False, False)
        SetEnableExcelEventHandlerValue(True)
    End Sub

    ''' <summary>
    ''' ControlString is the ribbon control Id, which Connect.TabEventsHandler passes in. An Id
    ''' matching no Case still gets the disable, refresh and re-enable bracketing.
    ''' </summary>
    Public Sub AddInButtonClicked(ByVal ControlString As String)
        SetEnableExcelEventHandlerValue(False)
        UpdateAddInButtonsEnable(True, False)

        CustomizedForm.ExcuteOnClose(Nothing)
        DisableCopyCutMode()

        Select Case ControlString
            Case "NewTPButton"
                CreateNewTestPlanEvent()
            Case "FromTPUCDBButton"
                CreateTPFromUCDBEvent()
            Case "toXMLButton"
                ExportToXMLEvent()
            Case "toUCDBButton"
                ExportToUCDBEvent()
            Case "AnnotateButton"
                AnnotateCovereageEvent()
            Case "RemoveButton"
                RemoveCoverageEvent()
            Case "CreateLinkButton"
                CreateUCDBLinkEvent()
            Case "RemoveLinkButton"
                RemoveUCDBLinkEvent()
            Case "ValidateButton"
                ValidateTestPlanEvent()
            Case "HelpButton"
                HelpEvent()
            Case "SettingsButton"
                SettingsEvent()
            Case "InsertSectionButton"
                InsertSectionEvent()
            Case "InsertSubSectionButton"
                InsertSubSectionEvent()
            Case "DeleteSectionButton"
                DeleteSectionEvent()
            Case "SectionUpButton"
                MoveSectionUpEvent()
            Case "SectionDownButton"
                MoveSectionDownEvent()
            Case "InsertUserColumnButton"
                InsertColumnEvent()
            Case "DeleteUserColumnButton"
                DeleteColumnEvent()
            Case "AddTabButton"
                AddNewTabEvent()
            Case "AddLinkButton"
                AddLinkEntryEvent()
            Case "FormatTestplanButton"
                FormatTPEvent()
        End Select

        EnableCopyCutMode()
        ' While a form stays shown, event handling stays off and UpdateButtonsAndExcelEvents is
        ' handed to ExcuteOnClose. Otherwise it runs at once.
        If CustomizedForm.IsThereShownForms() = True Then
            CustomizedForm.ExcuteOnClose(AddressOf UpdateButtonsAndExcelEvents)
        Else
            UpdateButtonsAndExcelEvents()
        End If
    End Sub

    ''' <summary>
    ''' Hooks the Application's sheet and workbook events to the handlers above.
    ''' </summary>
    Public Sub AddExcelEventsHandler()
        AddHandler ExcelApplication.SheetActivate, AddressOf SheetActivate
        AddHandler ExcelApplication.SheetSelectionChange, AddressOf SheetSelectionChange
        AddHandler ExcelApplication.SheetChange, AddressOf SheetChange
        AddHandler ExcelApplication.WorkbookOpen, AddressOf WorkbookOpen
        AddHandler ExcelApplication.WorkbookBeforeClose, AddressOf WorkbookBeforeClose
    End Sub

    Public Sub SetEnableExcelEventHandlerValue(ByVal NewValue As Boolean)
        EnableExcelEventsHandler = NewValue
    End Sub
End Module
