Imports Microsoft.Office.Core
''' <summary>
''' Module-level WithEvents fields keep the menu buttons referenced, so their Handles clauses keep
''' receiving Click events while the add-in runs.
''' </summary>
Module DalrefenMenu
    ' Excel Add in buttons related code

#Region "Dalrefen Menu"

    ' The Export to XML Button on the Dalrefen Menu.
    Private WithEvents ExportToXMLButton As CommandBarButton
    ' The Export to UCDB Button on the Dalrefen Menu.
    Private WithEvents ExportToUCDBButton As CommandBarButton
    ' The New Testplan Button on the Dalrefen Menu.
    Private WithEvents CreateNewTestPlanButton As CommandBarButton
    ' The Create TestPlan from UCDB file Button on the Dalrefen Menu.
    Private WithEvents CreateTestPlanFromUCDBButton As CommandBarButton
    ' The Annotate with Coverage data Button on the Dalrefen Menu.
    Private WithEvents AnnotateCoverageButton As CommandBarButton
    ' The remove coverage data Button on the Dalrefen Menu.
    Private WithEvents RemoveCoverageButton As CommandBarButton
    ' The create link to UCDB data association Button on the Dalrefen Menu.
    Private WithEvents CreateUCDBLinksButton As CommandBarButton
    ' The remove link to UCDB data association Button on the Dalrefen Menu.
    Private WithEvents RemoveUCDBLinksButton As CommandBarButton
    ' The testplan validity Button on the Dalrefen Menu.
    Private WithEvents ValidateTestPlanButton As CommandBarButton
    ' The Dalrefen Testplan Editor Help Button on the Dalrefen Menu.
    Private WithEvents DalrefenHelpButton As CommandBarButton
    ' The Dalrefen Testplan Editor Settings Button on the Dalrefen Menu.
    Private WithEvents DalrefenSettingsButton As CommandBarButton

    ' Handles the Click events for the buttons on the Dalrefen Menu.
    Private Sub CreateNewTestPlanButton_Click(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean) _
        Handles CreateNewTestPlanButton.Click
        ' Each handler only forwards a fixed key string to AddInButtonClicked, and that string
        ' must match the key it expects. CancelDefault is left unchanged.
        AddInButtonClicked("NewTPButton")
    End Sub

    Private Sub ExportToXMLButton_Click(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean) _
        Handles ExportToXMLButton.Click
        AddInButtonClicked("toXMLButton")
    End Sub

    Private Sub ExportToUCDBButton_Click(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean) _
        Handles ExportToUCDBButton.Click
        AddInButtonClicked("toUCDBButton")
    End Sub

    Private Sub AnnotateCoverageButton_Click(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean) _
        Handles AnnotateCoverageButton.Click
        AddInButtonClicked("AnnotateButton")
    End Sub

    Private Sub RemoveCoverageButton_Click(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean) _
        Handles RemoveCoverageButton.Click
        AddInButtonClicked("RemoveButton")
    End Sub

    Private Sub CreateUCDBLinksButton_Click(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean) _
        Handles CreateUCDBLinksButton.Click
        AddInButtonClicked("CreateLinkButton")
    End Sub

    Private Sub RemoveUCDBLinksButton_Click(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean) _
        Handles RemoveUCDBLinksButton.Click
        AddInButtonClicked("RemoveLinkButton")
    End Sub

    Private Sub ValidateTestPlanButton_Click(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean) _
         Handles ValidateTestPlanButton.Click
        AddInButtonClicked("ValidateButton")
    End Sub

    Private Sub DalrefenHelpButton_Click(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean) _
         Handles DalrefenHelpButton.Click
        AddInButtonClicked("HelpButton")
    End Sub

    Private Sub DalrefenSettingsButton_Click(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean) _
         Handles DalrefenSettingsButton.Click
        AddInButtonClicked("SettingsButton")
    End Sub

    ' Handles the Click events for the Button, when adding data from a TestPlan UCDB.
    Private Sub CreateTestPlanFromUCDBButton_Click(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean) _
        Handles CreateTestPlanFromUCDBButton.Click
        AddInButtonClicked("FromTPUCDBButton")
    End Sub

    ' Adds the Add in populated Dalrefen Menu.
    Public Sub AddDalrefenMenu()

        ' Each call adds another DalrefenVM popup to the Worksheet Menu Bar. A second call makes a
        ' duplicate menu, and the WithEvents fields then point only at the newest buttons.
        Dim CreateTPMenu As CommandBarPopup
        Dim CreateCoverageMenu As CommandBarPopup
        Dim CreateLinksMenu As CommandBarPopup
        Dim DalrefenMainMenu As CommandBarPopup

        ' Add Dalrefen Main Variable Menu.
        DalrefenMainMenu = CType(ExcelApplication.CommandBars.Item(WorksheetMenuBarName).Controls.Add( _
            Type:=MsoControlType.msoControlPopup), CommandBarPopup)
        With DalrefenMainMenu
            ' The ampersand marks the next letter as the menu's keyboard access key, so this menu
            ' is reached with V.
            .Caption = DalrefenMenuName
            .TooltipText = "Dalrefen Testplan Tracking Utility Menu."
            ' The size is copied from the "Dalrefen Toolbar" command bar, so that toolbar must
            ' already exist when this menu is built.
            .Height = ExcelApplication.CommandBars(DalrefenCommandBarName).Height
            .Width = ExcelApplication.CommandBars(DalrefenCommandBarName).Width
        End With
        ' Add Create TP Variable Menu.
        CreateTPMenu = CType(DalrefenMainMenu.Controls.Add(Type:=MsoControlType.msoControlPopup), CommandBarPopup)
        With CreateTPMenu
            .Caption = "&Create TestPlan"
            ' Assigning the WithEvents field here is what connects this button to its Click
            ' handler above.
            CreateNewTestPlanButton = CType(.Controls.Add(Type:=MsoControlType.msoControlButton),  _
                CommandBarButton)
            With CreateNewTestPlanButton
                .Caption = "New"
                .DescriptionText = "Create A New Testplan..."
            End With
            CreateTestPlanFromUCDBButton = CType(.Controls.Add( _
                Type:=MsoControlType.msoControlButton), CommandBarButton)
            With CreateTestPlanFromUCDBButton
                .Caption = "From TestPlan UCDB"
                .DescriptionText = "Import a testplan from a UCDB file."
            End With
        End With
        ' Add Coverage Data Variable Menu.
        CreateCoverageMenu = CType(DalrefenMainMenu.Controls.Add(Type:=MsoControlType.msoControlPopup), CommandBarPopup)
        With CreateCoverageMenu
            .Caption = "&Coverage Data"
            AnnotateCoverageButton = CType(.Controls.Add(Type:=MsoControlType.msoControlButton),  _
                CommandBarButton)
            With AnnotateCoverageButton
                .Caption = "Annotate"
                .DescriptionText = "Anotate Coverage from a UCDB..."
            End With
            RemoveCoverageButton = CType(.Controls.Add(Type:=MsoControlType.msoControlButton),  _
                CommandBarButton)
            With RemoveCoverageButton
                .Caption = "Remove"
                .DescriptionText = "Remove the anotated Coverage from Spreadsheet"
            End With
        End With
        ' Add Create UCDB Links Variable Menu.
        CreateLinksMenu = CType(DalrefenMainMenu.Controls.Add(Type:=MsoControlType.msoControlPopup), CommandBarPopup)
        With CreateLinksMenu
            .Caption = "&Manage UCDB Links"
            CreateUCDBLinksButton = CType(.Controls.Add(Type:=MsoControlType.msoControlButton),  _
                CommandBarButton)
            With CreateUCDBLinksButton
                .Caption = "Create"
                .DescriptionText = "Create the Link data association"
            End With
            RemoveUCDBLinksButton = CType(.Controls.Add(Type:=MsoControlType.msoControlButton),  _
                CommandBarButton)
            With RemoveUCDBLinksButton
                .Caption = "Remove"
                .DescriptionText = "Remove the Link data association"
            End With
        End With
        'Add Validate testplan button.
        ValidateTestPlanButton = CType(DalrefenMainMenu.Controls.Add(Type:=MsoControlType.msoControlButton),  _
            CommandBarButton)
        With ValidateTestPlanButton
            .Caption = "&Validate Testplan"
            .DescriptionText = "Validate Testplan Syntax"
        End With
        ' Add Save/Export  Variable Menu.
        Dim TPExportMenu As CommandBarPopup
        TPExportMenu = CType(DalrefenMainMenu.Controls.Add(Type:=MsoControlType.msoControlPopup), CommandBarPopup)
        With TPExportMenu
            ' The backslash is shown literally in the caption.
            .Caption = "&Save\Export TestPlan"
            ExportToXMLButton = CType(.Controls.Add(Type:=MsoControlType.msoControlButton),  _
                CommandBarButton)
            With ExportToXMLButton
                .Caption = "to XML"
                .DescriptionText = "Exports the Testplan to XML, for import to Dalrefen VM."
            End With

            ExportToUCDBButton = CType(.Controls.Add(Type:=MsoControlType.msoControlButton),  _
                CommandBarButton)
            With ExportToUCDBButton
                .Caption = "to UCDB"
                .DescriptionText = "Exports the Testplan to XML, and creates a UCDB file."
            End With
        End With
        ' Add Test Plan Editor Help Button.
        DalrefenHelpButton = CType(DalrefenMainMenu.Controls.Add(Type:=MsoControlType.msoControlButton),  _
            CommandBarButton)
        With DalrefenHelpButton
            .Caption = "&Help..."
            ' BeginGroup draws a separator above Help, setting Help and Settings apart from the
            ' testplan commands.
            .BeginGroup = True
            .DescriptionText = "Dalrefen Testplan Editor Help"
        End With
        ' Add Test Plan Editor Settings Button.
        DalrefenSettingsButton = CType(DalrefenMainMenu.Controls.Add(Type:=MsoControlType.msoControlButton),  _
            CommandBarButton)
        With DalrefenSettingsButton
            .Caption = "&Dalrefen Testplan Editor Settings..."
            .DescriptionText = "Dalrefen Testplan Tracker Settings"
        End With
    End Sub
    ' Update the Enable state of the Menu buttons.
    Public Sub UpdateDalrefenMenuButtonsEnable()
        ' Buttons change state only when the "Dalrefen Toolbar" lookup returns an object.
        ' AddDalrefenMenu must have run first, otherwise the button fields are still Nothing.
        If (ExcelApplication.CommandBars.Item(DalrefenCommandBarName) IsNot Nothing) Then
            ' Each button owns one bit of ButtonsEnableFalg, and a nonzero masked result enables
            ' it. The bit, not the call order, decides which button a flag controls. For example,
            ' &H603 enables New, From TestPlan UCDB, Help and Settings, and disables all the
            ' others.
            SetCommandBarButtonEnabledValue(ExportToXMLButton, CBool(ButtonsEnableFalg And ButtonEnableMask.toXMLButton))
            SetCommandBarButtonEnabledValue(ExportToUCDBButton, CBool(ButtonsEnableFalg And ButtonEnableMask.toUCDBButton))
            ' New testplan and From TestPlan UCDB use the two lowest bits, even though their calls
            ' come after the export buttons.
            SetCommandBarButtonEnabledValue(CreateNewTestPlanButton, CBool(ButtonsEnableFalg And ButtonEnableMask.NewTPButton))
            SetCommandBarButtonEnabledValue(CreateTestPlanFromUCDBButton, CBool(ButtonsEnableFalg And ButtonEnableMask.FromTPUCDBButton))
            SetCommandBarButtonEnabledValue(AnnotateCoverageButton, CBool(ButtonsEnableFalg And ButtonEnableMask.AnnotateButton))
            SetCommandBarButtonEnabledValue(RemoveCoverageButton, CBool(ButtonsEnableFalg And ButtonEnableMask.RemoveButton))
            SetCommandBarButtonEnabledValue(CreateUCDBLinksButton, CBool(ButtonsEnableFalg And ButtonEnableMask.CreateLinkButton))
            SetCommandBarButtonEnabledValue(RemoveUCDBLinksButton, CBool(ButtonsEnableFalg And ButtonEnableMask.RemoveLinkButton))
            SetCommandBarButtonEnabledValue(ValidateTestPlanButton, CBool(ButtonsEnableFalg And ButtonEnableMask.ValidateButton))
            ' Help and Settings have their own bits, so even they can be disabled.
            SetCommandBarButtonEnabledValue(DalrefenHelpButton, CBool(ButtonsEnableFalg And ButtonEnableMask.HelpButton))
            SetCommandBarButtonEnabledValue(DalrefenSettingsButton, CBool(ButtonsEnableFalg And ButtonEnableMask.SettingsButton))
        End If
    End Sub
#End Region

End Module
