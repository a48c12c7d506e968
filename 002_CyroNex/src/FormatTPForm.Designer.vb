Partial Class FormatTPForm
    Inherits CyroNex.CustomizedForm

#Region "Form level member variables"
    Friend WithEvents StartColumnTextBox As System.Windows.Forms.TextBox
    Friend WithEvents StartRowTextBox As System.Windows.Forms.TextBox
    Friend WithEvents LastRowTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents CancelOPButton As System.Windows.Forms.Button
    Friend WithEvents OkButton As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents LastColumnTextBox As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents ColorTwoButton As System.Windows.Forms.Button
    Friend WithEvents ColorOneButton As System.Windows.Forms.Button
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents ColorOneTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ColorTwoTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ColorTwoPickUpButton As System.Windows.Forms.Button
    Friend WithEvents ColorOnePickUpButton As System.Windows.Forms.Button
    Friend WithEvents StartColumnPickUpButton As System.Windows.Forms.Button
    Friend WithEvents StartRowPickUpButton As System.Windows.Forms.Button
    Friend WithEvents LastColumnPickUpButton As System.Windows.Forms.Button
    Friend WithEvents LastRowPickUpButton As System.Windows.Forms.Button
#End Region

#Region "Form level functions"
    Private Sub InitializeComponent()
        Me.StartColumnTextBox = New System.Windows.Forms.TextBox
        Me.StartRowTextBox = New System.Windows.Forms.TextBox
        Me.LastRowTextBox = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.CancelOPButton = New System.Windows.Forms.Button
        Me.OkButton = New System.Windows.Forms.Button
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.LastRowPickUpButton = New System.Windows.Forms.Button
        Me.StartRowPickUpButton = New System.Windows.Forms.Button
        Me.LastColumnPickUpButton = New System.Windows.Forms.Button
        Me.StartColumnPickUpButton = New System.Windows.Forms.Button
        Me.Label4 = New System.Windows.Forms.Label
        Me.LastColumnTextBox = New System.Windows.Forms.TextBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.ColorTwoPickUpButton = New System.Windows.Forms.Button
        Me.ColorOnePickUpButton = New System.Windows.Forms.Button
        Me.ColorTwoTextBox = New System.Windows.Forms.TextBox
        Me.ColorOneTextBox = New System.Windows.Forms.TextBox
        Me.ColorTwoButton = New System.Windows.Forms.Button
        Me.ColorOneButton = New System.Windows.Forms.Button
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'StartColumnTextBox
        '
        Me.StartColumnTextBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.StartColumnTextBox.Location = New System.Drawing.Point(135, 21)
        Me.StartColumnTextBox.Margin = New System.Windows.Forms.Padding(2)
        Me.StartColumnTextBox.Name = "StartColumnTextBox"
        Me.StartColumnTextBox.Size = New System.Drawing.Size(39, 20)
        Me.StartColumnTextBox.TabIndex = 0
        '
        'StartRowTextBox
        '
        Me.StartRowTextBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.StartRowTextBox.Location = New System.Drawing.Point(135, 77)
        Me.StartRowTextBox.Margin = New System.Windows.Forms.Padding(2)
        Me.StartRowTextBox.Name = "StartRowTextBox"
        Me.StartRowTextBox.Size = New System.Drawing.Size(39, 20)
        Me.StartRowTextBox.TabIndex = 4
        '
        'LastRowTextBox
        '
        Me.LastRowTextBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LastRowTextBox.Location = New System.Drawing.Point(136, 105)
        Me.LastRowTextBox.Margin = New System.Windows.Forms.Padding(2)
        Me.LastRowTextBox.Name = "LastRowTextBox"
        Me.LastRowTextBox.Size = New System.Drawing.Size(39, 20)
        Me.LastRowTextBox.TabIndex = 6
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(5, 80)
        Me.Label1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(54, 13)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Start Row"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(5, 108)
        Me.Label2.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(52, 13)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Last Row"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(5, 24)
        Me.Label3.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(97, 13)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "Start Column Letter"
        '
        'CancelOPButton
        '
        Me.CancelOPButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CancelOPButton.Location = New System.Drawing.Point(417, 161)
        Me.CancelOPButton.Margin = New System.Windows.Forms.Padding(2)
        Me.CancelOPButton.Name = "CancelOPButton"
        Me.CancelOPButton.Size = New System.Drawing.Size(65, 25)
        Me.CancelOPButton.TabIndex = 1
        Me.CancelOPButton.Text = "Cancel"
        Me.CancelOPButton.UseVisualStyleBackColor = True
        '
        'OkButton
        '
        Me.OkButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OkButton.Location = New System.Drawing.Point(348, 161)
        Me.OkButton.Margin = New System.Windows.Forms.Padding(2)
        Me.OkButton.Name = "OkButton"
        Me.OkButton.Size = New System.Drawing.Size(65, 25)
        Me.OkButton.TabIndex = 0
        Me.OkButton.Text = "Ok"
        Me.OkButton.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.LastRowPickUpButton)
        Me.GroupBox1.Controls.Add(Me.StartRowPickUpButton)
        Me.GroupBox1.Controls.Add(Me.LastColumnPickUpButton)
        Me.GroupBox1.Controls.Add(Me.StartColumnPickUpButton)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.LastColumnTextBox)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.StartColumnTextBox)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.StartRowTextBox)
        Me.GroupBox1.Controls.Add(Me.LastRowTextBox)
        Me.GroupBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(12, 49)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(251, 133)
        Me.GroupBox1.TabIndex = 6
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Testplan Location"
        '
        'LastRowPickUpButton
        '
        Me.LastRowPickUpButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LastRowPickUpButton.Location = New System.Drawing.Point(180, 103)
        Me.LastRowPickUpButton.Name = "LastRowPickUpButton"
        Me.LastRowPickUpButton.Size = New System.Drawing.Size(65, 22)
        Me.LastRowPickUpButton.TabIndex = 7
        Me.LastRowPickUpButton.Text = "Detect"
        Me.LastRowPickUpButton.UseVisualStyleBackColor = True
        '
        'StartRowPickUpButton
        '
        Me.StartRowPickUpButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.StartRowPickUpButton.Location = New System.Drawing.Point(180, 75)
        Me.StartRowPickUpButton.Name = "StartRowPickUpButton"
        Me.StartRowPickUpButton.Size = New System.Drawing.Size(65, 22)
        Me.StartRowPickUpButton.TabIndex = 5
        Me.StartRowPickUpButton.Text = "Detect"
        Me.StartRowPickUpButton.UseVisualStyleBackColor = True
        '
        'LastColumnPickUpButton
        '
        Me.LastColumnPickUpButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LastColumnPickUpButton.Location = New System.Drawing.Point(180, 47)
        Me.LastColumnPickUpButton.Name = "LastColumnPickUpButton"
        Me.LastColumnPickUpButton.Size = New System.Drawing.Size(65, 22)
        Me.LastColumnPickUpButton.TabIndex = 3
        Me.LastColumnPickUpButton.Text = "Detect"
        Me.LastColumnPickUpButton.UseVisualStyleBackColor = True
        '
        'StartColumnPickUpButton
        '
        Me.StartColumnPickUpButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.StartColumnPickUpButton.Location = New System.Drawing.Point(180, 19)
        Me.StartColumnPickUpButton.Name = "StartColumnPickUpButton"
        Me.StartColumnPickUpButton.Size = New System.Drawing.Size(65, 22)
        Me.StartColumnPickUpButton.TabIndex = 1
        Me.StartColumnPickUpButton.Text = "Detect"
        Me.StartColumnPickUpButton.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(5, 52)
        Me.Label4.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(95, 13)
        Me.Label4.TabIndex = 7
        Me.Label4.Text = "Last Column Letter"
        '
        'LastColumnTextBox
        '
        Me.LastColumnTextBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LastColumnTextBox.Location = New System.Drawing.Point(135, 49)
        Me.LastColumnTextBox.Margin = New System.Windows.Forms.Padding(2)
        Me.LastColumnTextBox.Name = "LastColumnTextBox"
        Me.LastColumnTextBox.Size = New System.Drawing.Size(39, 20)
        Me.LastColumnTextBox.TabIndex = 2
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.ColorTwoPickUpButton)
        Me.GroupBox2.Controls.Add(Me.ColorOnePickUpButton)
        Me.GroupBox2.Controls.Add(Me.ColorTwoTextBox)
        Me.GroupBox2.Controls.Add(Me.ColorOneTextBox)
        Me.GroupBox2.Controls.Add(Me.ColorTwoButton)
        Me.GroupBox2.Controls.Add(Me.ColorOneButton)
        Me.GroupBox2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox2.Location = New System.Drawing.Point(269, 49)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(212, 107)
        Me.GroupBox2.TabIndex = 7
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Color"
        '
        'ColorTwoPickUpButton
        '
        Me.ColorTwoPickUpButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ColorTwoPickUpButton.Location = New System.Drawing.Point(139, 62)
        Me.ColorTwoPickUpButton.Name = "ColorTwoPickUpButton"
        Me.ColorTwoPickUpButton.Size = New System.Drawing.Size(65, 35)
        Me.ColorTwoPickUpButton.TabIndex = 3
        Me.ColorTwoPickUpButton.Text = "Detect"
        Me.ColorTwoPickUpButton.UseVisualStyleBackColor = True
        '
        'ColorOnePickUpButton
        '
        Me.ColorOnePickUpButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ColorOnePickUpButton.Location = New System.Drawing.Point(139, 21)
        Me.ColorOnePickUpButton.Name = "ColorOnePickUpButton"
        Me.ColorOnePickUpButton.Size = New System.Drawing.Size(65, 35)
        Me.ColorOnePickUpButton.TabIndex = 2
        Me.ColorOnePickUpButton.Text = "Detect"
        Me.ColorOnePickUpButton.UseVisualStyleBackColor = True
        '
        'ColorTwoTextBox
        '
        Me.ColorTwoTextBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ColorTwoTextBox.Location = New System.Drawing.Point(77, 62)
        Me.ColorTwoTextBox.Multiline = True
        Me.ColorTwoTextBox.Name = "ColorTwoTextBox"
        Me.ColorTwoTextBox.Size = New System.Drawing.Size(56, 35)
        Me.ColorTwoTextBox.TabIndex = 3
        '
        'ColorOneTextBox
        '
        Me.ColorOneTextBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ColorOneTextBox.Location = New System.Drawing.Point(77, 21)
        Me.ColorOneTextBox.Multiline = True
        Me.ColorOneTextBox.Name = "ColorOneTextBox"
        Me.ColorOneTextBox.Size = New System.Drawing.Size(56, 35)
        Me.ColorOneTextBox.TabIndex = 3
        '
        'ColorTwoButton
        '
        Me.ColorTwoButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ColorTwoButton.Location = New System.Drawing.Point(6, 62)
        Me.ColorTwoButton.Name = "ColorTwoButton"
        Me.ColorTwoButton.Size = New System.Drawing.Size(65, 35)
        Me.ColorTwoButton.TabIndex = 1
        Me.ColorTwoButton.Text = "Color 2"
        Me.ColorTwoButton.UseVisualStyleBackColor = True
        '
        'ColorOneButton
        '
        Me.ColorOneButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ColorOneButton.Location = New System.Drawing.Point(6, 21)
        Me.ColorOneButton.Name = "ColorOneButton"
        Me.ColorOneButton.Size = New System.Drawing.Size(65, 35)
        Me.ColorOneButton.TabIndex = 0
        Me.ColorOneButton.Text = "Color 1"
        Me.ColorOneButton.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(12, 9)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(307, 13)
        Me.Label5.TabIndex = 8
        Me.Label5.Text = "To detect testplan, first column must be section number column."
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(12, 31)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(258, 13)
        Me.Label6.TabIndex = 9
        Me.Label6.Text = "Second Column must be Section Name/Title Column."
        '
        'FormatTPForm
        '
        Me.Icon = New System.Drawing.Icon(CyroNex.AddInGlobalVariables.DalrefenQIconPath)
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(493, 197)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.OkButton)
        Me.Controls.Add(Me.CancelOPButton)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.MaximizeBox = False
        Me.Name = "FormatTPForm"
        Me.Text = "Format Testplan"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region
End Class
