' Builds a ten-button icon strip on an existing Excel toolbar and sends each button's click to one
' shared dispatcher. AddDalrefenEditorButtons creates the controls and stores them in module-level
' WithEvents fields, which ties each field's Click event to the matching handler below.
' UpdateDalrefenEditorButtonsEnable then reads the shared ButtonsEnableFalg bit set and turns each
' button on or off through its ButtonEnableMask bit. Each click handler passes AddInButtonClicked
' a name equal to the ButtonEnableMask member that governs that button, so one name links an
' action to its enable bit. The buttons must be added before enable updates take effect, since the
' fields hold Nothing until then.
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop


Module DalrefenCommandBar

    ''' <summary>
    ''' Because these fields are WithEvents, assigning a new button to one detaches its Handles
    ''' routine from the previous button and attaches it to the new one. After a second
    ''' AddDalrefenEditorButtons call, clicks on the older duplicate buttons no longer reach the
    ''' handlers here.
    ''' </summary>
    Dim WithEvents InsertSectionButton As CommandBarButton
    Dim WithEvents InsertSubSectionButton As CommandBarButton
    Dim WithEvents DeleteSectionButton As CommandBarButton
    Dim WithEvents InsertColumnButton As CommandBarButton
    Dim WithEvents DeleteColumnButton As CommandBarButton
    Dim WithEvents AddNewTabButton As CommandBarButton
    Dim WithEvents AddLinkEntryButton As CommandBarButton
    Dim WithEvents MoveSectionUpButton As CommandBarButton
    Dim WithEvents MoveSectionDownButton As CommandBarButton
    Dim WithEvents FormatTPButton As CommandBarButton

    ''' <summary>
    ''' Adds ten icon buttons to the existing "Dalrefen Toolbar". Each call adds another full set, and
    ''' the fields then refer only to the newest set.
    ''' </summary>
    Public Sub AddDalrefenEditorButtons()

        Dim DalrefenToolbar As CommandBar
        ' The toolbar is looked up by name rather than created here, so it has to exist already
        ' under DalrefenCommandBarName before this runs.
        DalrefenToolbar = ExcelApplication.CommandBars(DalrefenCommandBarName)

        ' Controls.Add with no Before position appends, so the order of these ten Add calls is the
        ' left-to-right order of the buttons on the toolbar.
        InsertSectionButton = DalrefenToolbar.Controls.Add(Type:=MsoControlType.msoControlButton)
        With InsertSectionButton
            .FaceId = 598
            .TooltipText = "Insert Section"
            .Height = 30
            .Width = 30
            ' With msoButtonIcon only the FaceId picture is drawn, so the tooltip is the only text
            ' label a user sees. Every button shares the same 30 by 30 size.
            .Style = MsoButtonStyle.msoButtonIcon
        End With

        InsertSubSectionButton = DalrefenToolbar.Controls.Add(Type:=MsoControlType.msoControlButton)
        With InsertSubSectionButton
            .FaceId = 600
            .TooltipText = "Insert Sub-Section"
            .Height = 30
            .Width = 30
            .Style = MsoButtonStyle.msoButtonIcon
        End With

        DeleteSectionButton = DalrefenToolbar.Controls.Add(Type:=MsoControlType.msoControlButton)
        With DeleteSectionButton
            .FaceId = 536
            .TooltipText = "Delete Section"
            .Height = 30
            .Width = 30
            .Style = MsoButtonStyle.msoButtonIcon
        End With

        InsertColumnButton = DalrefenToolbar.Controls.Add(Type:=MsoControlType.msoControlButton)
        With InsertColumnButton
            .FaceId = 2162
            .TooltipText = "Insert Column"
            .Height = 30
            .Width = 30
            .Style = MsoButtonStyle.msoButtonIcon
        End With

        DeleteColumnButton = DalrefenToolbar.Controls.Add(Type:=MsoControlType.msoControlButton)
        With DeleteColumnButton
            .FaceId = 2166
            .TooltipText = "Remove Column"
            .Height = 30
            .Width = 30
            .Style = MsoButtonStyle.msoButtonIcon
        End With

        AddNewTabButton = DalrefenToolbar.Controls.Add(Type:=MsoControlType.msoControlButton)
        With AddNewTabButton
            .FaceId = 1021
            .TooltipText = "Add New Tab"
            .Height = 30
            .Width = 30
            .Style = MsoButtonStyle.msoButtonIcon
        End With

        AddLinkEntryButton = DalrefenToolbar.Controls.Add(Type:=MsoControlType.msoControlButton)
        With AddLinkEntryButton
            .FaceId = 3115
            .TooltipText = "Link Entry"
            .Height = 30
            .Width = 30
            .Style = MsoButtonStyle.msoButtonIcon
        End With

        MoveSectionUpButton = DalrefenToolbar.Controls.Add(Type:=MsoControlType.msoControlButton)
        With MoveSectionUpButton
            .FaceId = 38
            .TooltipText = "Move Section Up"
            .Height = 30
            .Width = 30
            .Style = MsoButtonStyle.msoButtonIcon
        End With

        MoveSectionDownButton = DalrefenToolbar.Controls.Add(Type:=MsoControlType.msoControlButton)
        With MoveSectionDownButton
            .FaceId = 40
            .TooltipText = "Move Section Down"
            .Height = 30
            .Width = 30
            .Style = MsoButtonStyle.msoButtonIcon
        End With

        FormatTPButton = DalrefenToolbar.Controls.Add(Type:=MsoControlType.msoControlButton)
        With FormatTPButton
            .FaceId = 964
            .TooltipText = "Format Testplan"
            .Height = 30
            .Width = 30
            .Style = MsoButtonStyle.msoButtonIcon
        End With


    End Sub

    ''' <summary>
    ''' Reapplies all ten enable states from the current ButtonsEnableFalg on every call. It can
    ''' therefore be called again whenever that flag changes, and repeated calls with the same flag
    ''' give the same result.
    ''' </summary>
    Public Sub UpdateDalrefenEditorButtonsEnable()

        ' When the toolbar lookup yields Nothing, no button state is touched. The button fields
        ' are filled only by AddDalrefenEditorButtons, so before that call they are Nothing when
        ' passed below.
        If Not ExcelApplication.CommandBars(DalrefenCommandBarName) Is Nothing Then

            ' Each button is enabled by its own bit of ButtonsEnableFalg, bits 11 to 20. For
            ' example, InsertSectionButton + DeleteSectionButton enables only Insert Section and
            ' Delete Section.
            Call GeneralSupportFunctions.SetCommandBarButtonEnabledValue(InsertSectionButton, (ButtonsEnableFalg And ButtonEnableMask.InsertSectionButton) <> 0)
            Call GeneralSupportFunctions.SetCommandBarButtonEnabledValue(InsertSubSectionButton, (ButtonsEnableFalg And ButtonEnableMask.InsertSubSectionButton) <> 0)
            Call GeneralSupportFunctions.SetCommandBarButtonEnabledValue(DeleteSectionButton, (ButtonsEnableFalg And ButtonEnableMask.DeleteSectionButton) <> 0)
            ' The field is named InsertColumnButton but its bit is InsertUserColumnButton, the
            ' same name its click handler sends. DeleteColumnButton pairs with
            ' DeleteUserColumnButton in the same way.
            Call GeneralSupportFunctions.SetCommandBarButtonEnabledValue(InsertColumnButton, (ButtonsEnableFalg And ButtonEnableMask.InsertUserColumnButton) <> 0)
            Call GeneralSupportFunctions.SetCommandBarButtonEnabledValue(DeleteColumnButton, (ButtonsEnableFalg And ButtonEnableMask.DeleteUserColumnButton) <> 0)
            Call GeneralSupportFunctions.SetCommandBarButtonEnabledValue(AddNewTabButton, (ButtonsEnableFalg And ButtonEnableMask.AddTabButton) <> 0)
            Call GeneralSupportFunctions.SetCommandBarButtonEnabledValue(AddLinkEntryButton, (ButtonsEnableFalg And ButtonEnableMask.AddLinkButton) <> 0)
            ' The Move Up and Move Down bits sit between Delete Section and Insert Column, so the
            ' bit order does not follow the toolbar order.
            Call GeneralSupportFunctions.SetCommandBarButtonEnabledValue(MoveSectionUpButton, (ButtonsEnableFalg And ButtonEnableMask.SectionUpButton) <> 0)
            Call GeneralSupportFunctions.SetCommandBarButtonEnabledValue(MoveSectionDownButton, (ButtonsEnableFalg And ButtonEnableMask.SectionDownButton) <> 0)
            Call GeneralSupportFunctions.SetCommandBarButtonEnabledValue(FormatTPButton, (ButtonsEnableFalg And ButtonEnableMask.FormatTestplanButton) <> 0)

        End If

    End Sub


#Region "Button Click for Dalrefen Editor Toolbar"
    ''' <summary>
    ''' Each handler ignores Ctrl and leaves CancelDefault unchanged, and only forwards a fixed
    ''' action name to AddInButtonClicked. That name is the ButtonEnableMask member for the button,
    ''' not the field name.
    ''' </summary>
    Private Sub InsertSectionButton_Click(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean) Handles InsertSectionButton.Click
        Call AddInButtonClicked("InsertSectionButton")
    End Sub

    Private Sub AddLinkEntryButton_Click(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean) Handles AddLinkEntryButton.Click
        ' "AddLinkButton" here matches the AddLinkButton mask that
        ' UpdateDalrefenEditorButtonsEnable checks for AddLinkEntryButton.
        Call AddInButtonClicked("AddLinkButton")
    End Sub

    Private Sub AddNewTabButton_Click(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean) Handles AddNewTabButton.Click
        Call AddInButtonClicked("AddTabButton")
    End Sub

    Private Sub DeleteColumnButton_Click(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean) Handles DeleteColumnButton.Click
        Call AddInButtonClicked("DeleteUserColumnButton")
    End Sub

    Private Sub DeleteSectionButton_Click(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean) Handles DeleteSectionButton.Click
        Call AddInButtonClicked("DeleteSectionButton")
    End Sub

    Private Sub InsertColumnButton_Click(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean) Handles InsertColumnButton.Click
        Call AddInButtonClicked("InsertUserColumnButton")
    End Sub

    Private Sub InsertSubSectionButton_Click(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean) Handles InsertSubSectionButton.Click
        Call AddInButtonClicked("InsertSubSectionButton")
    End Sub

    Private Sub MoveSectionDownButton_Click(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean) Handles MoveSectionDownButton.Click
        ' The move handlers send "SectionDownButton" and "SectionUpButton", the mask names.
        ' Renaming a mask member without changing these strings would leave the enable bit and the
        ' dispatched name no longer matching.
        Call AddInButtonClicked("SectionDownButton")
    End Sub

    Private Sub MoveSectionUpButton_Click(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean) Handles MoveSectionUpButton.Click
        Call AddInButtonClicked("SectionUpButton")
    End Sub

    Private Sub FormatTPButton_Click(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean) Handles FormatTPButton.Click
        ' As with the other nine handlers, the name sent is the full mask name
        ' FormatTestplanButton, even though the field shortens it and the tooltip words it
        ' differently.
        Call AddInButtonClicked("FormatTestplanButton")
    End Sub
#End Region

End Module
