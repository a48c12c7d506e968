' Collects a test plan sheet name, a UCDB file path and two colors for an import, and hands them
' back to the caller once they have been checked. On load, the private fields and controls are
' seeded from global defaults and a generated name. OK validates the inputs, copies the control
' values into the fields, sets the accepted flag and closes the form. The read-only properties
' return the stored values only after that flag is set, so a caller should check Ok first. Every
' handler that could fail sends its exception to a shared handler with a message specific to this
' form.
#Region "Imports"
Option Explicit On
Option Strict On

Imports System.IO
Imports System.Math
Imports Microsoft.Office
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports CyroNex.ExcelObjectsHandlers


#End Region

#Region "ImportTPForm"
<System.Runtime.InteropServices.ComVisibleAttribute(False)> _
Partial Friend Class ImportTPForm
    ''' <summary>
    ''' These hold the values accepted on OK; they are filled from the controls only when validation
    ''' passes, not on every edit.
    ''' </summary>
    Private _TestPlanSheetName As String
    Private _UCDBFilePath As String
    ''' <summary>
    ''' Set only after all inputs are accepted; every result property except Ok checks it before
    ''' returning data.
    ''' </summary>
    Private _OkPressed As Boolean
    Private _ColorOne As Color
    Private _ColorTwo As Color
    Public Sub New()


        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub
    Private Sub ReportError(ByVal ErrorMsg As String)
        ErrorStatusLabel.Text = ErrorMsg
    End Sub
    ''' <summary>
    ''' Clears the box on each key press; the chosen color is kept in BackColor, not in Text.
    ''' </summary>
    Private Sub ColorOneTextBox_KeyPressed(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles ColorOneTextBox.KeyPress
        Try
            ColorOneTextBox.Text = ""
        Catch ex As Exception
            ExceptionHandler.HandleException(ex, MsgErrorHandler.GetErrorMsg(MsgErrorHandler.ErrorMsgEnum.import_TP_dialog_exception))
        End Try
    End Sub
    Private Sub ColorTwoTextBox_KeyPressed(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles ColorTwoTextBox.KeyPress
        Try
            ColorTwoTextBox.Text = ""
        Catch ex As Exception
            ExceptionHandler.HandleException(ex, MsgErrorHandler.GetErrorMsg(MsgErrorHandler.ErrorMsgEnum.import_TP_dialog_exception))
        End Try
    End Sub
    Private Sub ColorOneButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ColorOneButton.Click
        Try
            ' The current back color is passed as the starting selection, and the returned color
            ' replaces it; OK later reads it from BackColor.
            ColorOneTextBox.BackColor = GUISupport.SelectColor(ColorOneTextBox.BackColor)

        Catch ex As Exception
            ExceptionHandler.HandleException(ex, MsgErrorHandler.GetErrorMsg(MsgErrorHandler.ErrorMsgEnum.import_TP_dialog_exception))
        End Try
    End Sub

    Private Sub ColorTwoButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ColorTwoButton.Click
        Try
            ColorTwoTextBox.BackColor = GUISupport.SelectColor(ColorTwoTextBox.BackColor)

        Catch ex As Exception
            ExceptionHandler.HandleException(ex, MsgErrorHandler.GetErrorMsg(MsgErrorHandler.ErrorMsgEnum.import_TP_dialog_exception))
        End Try
    End Sub

    Private Sub ImportTPForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Resetting here means a form instance that is shown again does not report an earlier
            ' acceptance.
            _OkPressed = False
            _ColorOne = AddInGlobalVariables.ColorOneDefault
            _ColorTwo = AddInGlobalVariables.ColorTwoDefault
            ' The generated name is both stored and shown, but whatever is in the text box at OK
            ' time replaces it.
            _TestPlanSheetName = GUISupport.NewTPName
            TPNameTextBox.Text = _TestPlanSheetName
            UCDBFilePathTextBox.Text = ""
            ColorOneTextBox.BackColor = AddInGlobalVariables.ColorOneDefault
            ColorTwoTextBox.BackColor = AddInGlobalVariables.ColorTwoDefault
        Catch ex As Exception
            ExceptionHandler.HandleException(ex, MsgErrorHandler.GetErrorMsg(MsgErrorHandler.ErrorMsgEnum.import_TP_dialog_exception))
        End Try
    End Sub

    Private Sub OkButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OkButton.Click
        Try
            ' The checks run in order (name, then path, then existence), and the first failure
            ' shows a message and leaves the form open with the flag still false.
            If TPNameTextBox.Text = "" Then
                MsgBox(MsgErrorHandler.GetErrorMsg(MsgErrorHandler.ErrorMsgEnum.invalid_test_plan_name), MsgBoxStyle.Critical, MsgErrorHandler.GetErrorTitle(MsgErrorHandler.ErrorMsgTitleEnum.Invalid_Value))
                Exit Sub
            ElseIf UCDBFilePathTextBox.Text = "" Then
                MsgBox(MsgErrorHandler.GetErrorMsg(MsgErrorHandler.ErrorMsgEnum.invalid_ucdb_file_path), MsgBoxStyle.Critical, MsgErrorHandler.GetErrorTitle(MsgErrorHandler.ErrorMsgTitleEnum.Invalid_Value))
                Exit Sub
            ElseIf Not File.Exists(UCDBFilePathTextBox.Text) Then
                MsgBox(MsgErrorHandler.GetErrorMsg(MsgErrorHandler.ErrorMsgEnum.file_does_not_exist, UCDBFilePathTextBox.Text), MsgBoxStyle.Critical, MsgErrorHandler.GetErrorTitle(MsgErrorHandler.ErrorMsgTitleEnum.Invalid_File))
                Exit Sub
            Else
                _TestPlanSheetName = TPNameTextBox.Text
                _UCDBFilePath = UCDBFilePathTextBox.Text

                _ColorOne = ColorOneTextBox.BackColor
                _ColorTwo = ColorTwoTextBox.BackColor

                ' The flag is set after every field has been copied and before Close, so the
                ' properties never expose a partial result.
                _OkPressed = True
                Me.Close()
            End If
        Catch ex As Exception
            ExceptionHandler.HandleException(ex, MsgErrorHandler.GetErrorMsg(MsgErrorHandler.ErrorMsgEnum.import_TP_dialog_exception))
        End Try
    End Sub

    Private Sub CancelOpButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CancelOpButton.Click
        Try
            ' Closing without setting the flag makes the properties return Nothing.
            Me.Close()
        Catch ex As Exception
            ExceptionHandler.HandleException(ex, MsgErrorHandler.GetErrorMsg(MsgErrorHandler.ErrorMsgEnum.import_TP_dialog_exception))
        End Try
    End Sub

    Private Sub BrowseButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BrowseButton.Click
        Try
            ' The dialog result overwrites the path box; the filter lists UCDB files first and all
            ' files second.
            UCDBFilePathTextBox.Text = GeneralSupportFunctions.OpenFile("UCDB files (*.ucdb)|*.ucdb|All files (*.*)|*.*")
        Catch ex As Exception
            ExceptionHandler.HandleException(ex, MsgErrorHandler.GetErrorMsg(MsgErrorHandler.ErrorMsgEnum.import_TP_dialog_exception))
        End Try
    End Sub

    Private Sub TPNameTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TPNameTextBox.TextChanged
        ' For example, if the limit were 31, a 32-character name would disable OK and show the
        ' message, and deleting one character would re-enable OK and clear the label. An empty
        ' name passes this check and is rejected only at OK.
        If TPNameTextBox.Text.Length > AddInGlobalVariables.MaximumSheetNameLen Then
            ReportError(MsgErrorHandler.GetErrorMsg(MsgErrorHandler.ErrorMsgEnum.testplan_name_exceeds_MximumSheetNameLen_characters))
            OkButton.Enabled = False
        Else
            OkButton.Enabled = True
            ErrorStatusLabel.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' Returns Nothing for a cancelled or unfinished dialog, so callers must handle a null path.
    ''' </summary>
    Public ReadOnly Property UCDBFileFullPath() As String
        Get
            If _OkPressed Then
                Return _UCDBFilePath
            End If
            Return Nothing
        End Get
    End Property
    Public ReadOnly Property TestPlanName() As String
        Get
            If _OkPressed Then
                Return _TestPlanSheetName
            End If
            Return Nothing
        End Get
    End Property
    ''' <summary>
    ''' For a Color structure, Nothing yields the default empty color, which a caller cannot tell
    ''' apart from a real result without checking Ok.
    ''' </summary>
    Public ReadOnly Property Color1() As Color
        Get
            If _OkPressed Then
                Return _ColorOne
            End If
            Return Nothing
        End Get
    End Property
    Public ReadOnly Property Color2() As Color
        Get
            If _OkPressed Then
                Return _ColorTwo
            End If
            Return Nothing
        End Get
    End Property
    Public ReadOnly Property Ok() As Boolean
        Get
            Return (Me._OkPressed)
        End Get
    End Property
End Class
#End Region
