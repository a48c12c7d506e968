''' <summary>
''' Dialog that asks for a new tab name and reports whether the user confirmed it. Load and Cancel
''' both reset the stored name and the confirmed flag. OK checks the name's length against
''' AddInGlobalVariables.MaximumSheetNameLen before storing it and closing. NewTabName returns
''' Nothing unless OK succeeded.
''' </summary>
<System.Runtime.InteropServices.ComVisible(False)> _
Friend Class NewTabForm
    Inherits CustomizedForm

    'Variables
    Private _NewTabName As String
    Private _OkPressed As Boolean

    'Methods
    Public Sub New() 
        ' This call is required by the designer.
        InitializeComponent()
    End Sub

    Private Sub CancelOpButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelOpButton.Click
        _NewTabName = Nothing
        _OkPressed = False

        'Hide form
        Me.Close()
    End Sub

    Private Sub OkButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OkButton.Click
        ' Only names longer than the limit are rejected; a name exactly at the limit passes. An
        ' empty name is also accepted here.
        If TabNameTextBox.Text.Length > AddInGlobalVariables.MaximumSheetNameLen Then
            MsgBox(MsgErrorHandler.GetErrorMsg(MsgErrorHandler.ErrorMsgEnum.testplan_name_exceeds_MximumSheetNameLen_characters, Nothing, Nothing, Nothing), _
                   MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical, MsgErrorHandler.GetErrorTitle(MsgErrorHandler.ErrorMsgTitleEnum.Operation_Failed))
            ' Leaving here keeps the dialog open with the text intact, so the user can shorten the
            ' name and try again.
            Exit Sub
        End If

        _NewTabName = TabNameTextBox.Text
        _OkPressed = True

        'Hide form
        Me.Close()
    End Sub

    Public ReadOnly Property NewTabName() As String
        Get
            If _OkPressed Then
                Return _NewTabName
            Else
                Return Nothing
            End If
        End Get
    End Property

    Public ReadOnly Property OkPressed() As Boolean
        Get
            Return _OkPressed
        End Get
    End Property

    ''' <summary>
    ''' Resetting on each Load clears any name and flag left from an earlier showing of the same
    ''' form instance.
    ''' </summary>
    Private Sub NewTabForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        TabNameTextBox.Text = Nothing
        _NewTabName = Nothing
        _OkPressed = False
    End Sub
End Class
