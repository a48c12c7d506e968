' Edits the add-in settings held in the shared AddInGlobalVariables fields. On load, the form
' copies the Settings bit flags, three path or option strings and the rule syntax index into its
' controls. OK rebuilds those fields from the controls, writes them to the add-in registry key,
' closes the key, calls AddInManagment.UpdateSettingsVar and closes the form. Cancel and the
' browse buttons write nothing: browsing only changes text boxes, and those values are kept only
' if OK follows. Each handler passes any exception to ExceptionHandler with the
' settings_dialog_exception message.
Imports Microsoft.Win32

<System.Runtime.InteropServices.ComVisible(False)> Partial Friend Class SettingsEditorForm


    '''<summary>
    ''' Settings form cancel button
    '''</summary>
    Private Sub CancelOpButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CancelOpButton.Click
        Try
            ' Closing here discards every edit made in the controls, so the globals and the
            ' registry keep the values shown on load.
            Close()
        Catch ex As Exception
            ExceptionHandler.HandleException(ex, MsgErrorHandler.GetErrorMsg(MsgErrorHandler.ErrorMsgEnum.settings_dialog_exception, Nothing, Nothing, Nothing))
        End Try
    End Sub

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    '''<summary>
    ''' On form load
    '''</summary>
    Private Sub SettingsEditorForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try

            ' The InteractiveValidation bit chooses between the two radio buttons, so exactly one of
            ' them ends up checked.
            If ((AddInGlobalVariables.Settings And SettingsMask.InteractiveValidation) <> 0) Then
                InteractiveValidationRadioButton.Checked = True
            Else
                NonInterActiveRadioButton.Checked = True
            End If
            ' Each check box mirrors one SettingsMask bit. On OK, Settings is rebuilt from these
            ' seven flags alone, so no other bit set in Settings is carried over.
            AssertionCoverageCheckBox.Checked = ((AddInGlobalVariables.Settings And SettingsMask.AssertionCoverage) <> 0)
            FunctionalCoverageCheckBox.Checked = ((AddInGlobalVariables.Settings And SettingsMask.FunctionalCoverage) <> 0)
            CodeCoverageCheckBox.Checked = ((AddInGlobalVariables.Settings And SettingsMask.CodeCoverage) <> 0)
            AutoSizeColumnCheckBox.Checked = ((AddInGlobalVariables.Settings And SettingsMask.AutoSizeColumn) <> 0)
            CreateCoverageItemCheckBox.Checked = ((AddInGlobalVariables.Settings And SettingsMask.CreateCovItem) <> 0)
            TpTitleCheckBox.Checked = ((AddInGlobalVariables.Settings And SettingsMask.TpTitleSpreadsheet) <> 0)

            XMLPathTextBox.Text = AddInGlobalVariables.ChildXMLFilesPath
            INIPathTextBox.Text = AddInGlobalVariables.Customizedxml2ucdbIniFilePath
            AddOptionsTextBox.Text = AddInGlobalVariables.xml2ucdbAddOptions
            ' This assignment comes after the text boxes are filled. If RuleSyntax is not a valid
            ' index into RuleComboBox's items, the exception is reported only after the other
            ' controls already show their values.
            RuleComboBox.SelectedIndex = AddInGlobalVariables.RuleSyntax

        Catch ex As Exception
            ExceptionHandler.HandleException(ex, MsgErrorHandler.GetErrorMsg(MsgErrorHandler.ErrorMsgEnum.settings_dialog_exception, Nothing, Nothing, Nothing))
        End Try
    End Sub

    '''<summary>
    ''' Settings form ok button.
    '''</summary>
    Private Sub OkButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OkButton.Click
        Try
            ' Settings is rebuilt from zero, so each checked box adds its bit exactly once and +=
            ' acts as a bitwise OR. The bits are the SettingsMask ones tested on load. For
            ' example, interactive + functional + auto-size gives 1 + 8 + 16 = 25.
            AddInGlobalVariables.Settings = 0
            If InteractiveValidationRadioButton.Checked Then
                AddInGlobalVariables.Settings += SettingsMask.InteractiveValidation
            End If
            If AssertionCoverageCheckBox.Checked Then
                AddInGlobalVariables.Settings += SettingsMask.AssertionCoverage
            End If
            If FunctionalCoverageCheckBox.Checked Then
                AddInGlobalVariables.Settings += SettingsMask.FunctionalCoverage
            End If
            If CodeCoverageCheckBox.Checked Then
                AddInGlobalVariables.Settings += SettingsMask.CodeCoverage
            End If
            If AutoSizeColumnCheckBox.Checked Then
                AddInGlobalVariables.Settings += SettingsMask.AutoSizeColumn
            End If
            If CreateCoverageItemCheckBox.Checked Then
                AddInGlobalVariables.Settings += SettingsMask.CreateCovItem
            End If
            If TpTitleCheckBox.Checked Then
                AddInGlobalVariables.Settings += SettingsMask.TpTitleSpreadsheet
            End If
            ' The index is stored exactly as selected, and it is -1 if nothing is selected.
            AddInGlobalVariables.RuleSyntax = RuleComboBox.SelectedIndex



            ' The globals are assigned before anything is written to the registry, so the registry
            ' writes below persist the values that are now current.
            AddInGlobalVariables.ChildXMLFilesPath = XMLPathTextBox.Text
            AddInGlobalVariables.Customizedxml2ucdbIniFilePath = INIPathTextBox.Text
            ' Line breaks become spaces so that the options are stored as one line. vbCrLf is
            ' replaced first so that each Windows break yields a single space: "-a" & vbCrLf &
            ' "-b" becomes "-a -b". The vbLf pass then catches bare line feeds.
            AddInGlobalVariables.xml2ucdbAddOptions = AddOptionsTextBox.Text.Replace(vbCrLf, " ").Replace(vbLf, " ")

            ' The key is opened with write access. Settings and RuleSyntax are stored as DWORD
            ' values and the three strings as String values.
            Dim regKey As RegistryKey = AddInManagment.OpenDalrefenAddInReg(True)
            RegistrySupport.SetKeyValue(regKey, AddInGlobalVariables.SettingsValueName, AddInGlobalVariables.Settings, RegistryValueKind.DWord)
            RegistrySupport.SetKeyValue(regKey, AddInGlobalVariables.ChildXMLFilesPathValueName, AddInGlobalVariables.ChildXMLFilesPath, RegistryValueKind.String)
            RegistrySupport.SetKeyValue(regKey, AddInGlobalVariables.xml2ucdbIniFilePathValueName, AddInGlobalVariables.Customizedxml2ucdbIniFilePath, RegistryValueKind.String)
            RegistrySupport.SetKeyValue(regKey, AddInGlobalVariables.RuleSyntaxName, AddInGlobalVariables.RuleSyntax, RegistryValueKind.DWord)
            RegistrySupport.SetKeyValue(regKey, AddInGlobalVariables.AddOptionValueName, AddInGlobalVariables.xml2ucdbAddOptions, RegistryValueKind.String)
            RegistrySupport.CloseRegKey(regKey)
            ' Runs only after all five values are written and the key is closed. If any earlier
            ' step throws, the error is reported and the dialog stays open.
            AddInManagment.UpdateSettingsVar()
            Me.Close()
        Catch ex As Exception
            ExceptionHandler.HandleException(ex, MsgErrorHandler.GetErrorMsg(MsgErrorHandler.ErrorMsgEnum.settings_dialog_exception, Nothing, Nothing, Nothing))
        End Try
    End Sub

    Private Sub XMLPathBrowseButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles XMLPathBrowseButton.Click
        Try
            Dim folderDirBrowser As New FolderBrowserDialog()
            folderDirBrowser.Description = "Select Path to XML files"
            ' When the dialog is cancelled, the text box is left unchanged.
            If (folderDirBrowser.ShowDialog() = DialogResult.OK) Then
                ' Each chosen folder is wrapped in double quotes and appended after a comma, so
                ' the box builds a list. For example, the text "C:\a" with the quotes, followed by
                ' choosing C:\b, becomes "C:\a","C:\b".
                Dim selectedPath As String = """" & folderDirBrowser.SelectedPath & """"
                If (String.IsNullOrEmpty(XMLPathTextBox.Text)) Then
                    XMLPathTextBox.Text = selectedPath
                Else
                    XMLPathTextBox.Text += "," & selectedPath
                End If
            End If
        Catch ex As Exception
            ExceptionHandler.HandleException(ex, MsgErrorHandler.GetErrorMsg(MsgErrorHandler.ErrorMsgEnum.settings_dialog_exception, Nothing, Nothing, Nothing))
        End Try
    End Sub

    Private Sub INIPathBrowseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles INIPathBrowseButton.Click
        Try
            ' Only one INI path is kept, so the value returned by OpenFile replaces the box
            ' content instead of being appended as the XML folders are.
            INIPathTextBox.Text = GeneralSupportFunctions.OpenFile("INI files (*.ini)|*.ini|All files (*.*)|*.*")
        Catch ex As Exception
            ExceptionHandler.HandleException(ex, MsgErrorHandler.GetErrorMsg(MsgErrorHandler.ErrorMsgEnum.settings_dialog_exception, Nothing, Nothing, Nothing))
        End Try
    End Sub


End Class
