''' <summary>
''' Dialog that asks for a column name and reports whether the user confirmed it. Each Load clears
''' the text box and the stored result. OK stores the entered text and sets the confirmed flag
''' before closing, while Cancel only closes. Callers should check OkPressed first, since
''' NewColumnName returns Nothing unless OK was pressed.
''' </summary>
<System.Runtime.InteropServices.ComVisible(False)> _
Friend Class NewColumnNameForm
    Inherits CustomizedForm

    'Variables
    Private _NewColumnName As String
    Private _OkPressed As Boolean

    'Methods
#Region "Methods"
    Public Sub New() 
        ' This call is required by the designer.
        InitializeComponent()
    End Sub

    Private Sub ColumnNameForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ColumnNameTextBox.Text = Nothing
        _NewColumnName = Nothing
        _OkPressed = False
    End Sub

    Private Sub CancelOpButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelOpButton.Click
        'Hide form
        Me.Close()
    End Sub

    Private Sub OkButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OkButton.Click
        Try
            ' An empty or Nothing entry becomes "-", so a confirmed result is never empty.
            If String.IsNullOrEmpty(ColumnNameTextBox.Text) Then
                _NewColumnName = "-"
            Else
                _NewColumnName = ColumnNameTextBox.Text
            End If
            _OkPressed = True

            'Hide form
            Me.Close()

        Catch ex As Exception

        End Try

    End Sub

    Public ReadOnly Property NewColumnName() As String
        Get
            ' Cancel does not clear _NewColumnName, so this flag check is what keeps an
            ' unconfirmed value from being returned.
            If _OkPressed Then
                Return _NewColumnName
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
#End Region

End Class
