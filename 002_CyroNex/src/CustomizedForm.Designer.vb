Partial Public Class CustomizedForm

    Private Sub InitializeComponent()
        Me.SuspendLayout()
        '
        'CustomizedForm
        '
        Me.ClientSize = New System.Drawing.Size(284, 262)
        Me.Name = "CustomizedForm"
        Me.ResumeLayout(False)

    End Sub

End Class
