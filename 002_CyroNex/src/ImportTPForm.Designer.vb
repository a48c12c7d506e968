Partial Friend Class ImportTPForm
    Inherits CustomizedForm

    Friend WithEvents ColorGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents ColorTwoTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ColorTwoButton As System.Windows.Forms.Button
    Friend WithEvents ColorOneTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ColorOneButton As System.Windows.Forms.Button
    Friend WithEvents TPNameGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents TPNameLabel As System.Windows.Forms.Label
    Friend WithEvents TPNameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents CancelOpButton As System.Windows.Forms.Button
    Friend WithEvents OkButton As System.Windows.Forms.Button
    Friend WithEvents UCDBFileInfoGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents BrowseButton As System.Windows.Forms.Button
    Friend WithEvents UCDBFilePathTextBox As System.Windows.Forms.TextBox
    Private Sub InitializeComponent()
        Me.ColorGroupBox = New System.Windows.Forms.GroupBox
        Me.ColorTwoTextBox = New System.Windows.Forms.TextBox
        Me.ColorTwoButton = New System.Windows.Forms.Button
        Me.ColorOneTextBox = New System.Windows.Forms.TextBox
        Me.ColorOneButton = New System.Windows.Forms.Button
        Me.TPNameGroupBox = New System.Windows.Forms.GroupBox
        Me.TPNameLabel = New System.Windows.Forms.Label
        Me.TPNameTextBox = New System.Windows.Forms.TextBox
        Me.CancelOpButton = New System.Windows.Forms.Button
        Me.OkButton = New System.Windows.Forms.Button
        Me.UCDBFileInfoGroupBox = New System.Windows.Forms.GroupBox
        Me.BrowseButton = New System.Windows.Forms.Button
        Me.UCDBFilePathTextBox = New System.Windows.Forms.TextBox
        Me.ImportStatusStrip = New System.Windows.Forms.StatusStrip
        Me.ErrorStatusLabel = New System.Windows.Forms.ToolStripStatusLabel
        Me.ColorGroupBox.SuspendLayout()
        Me.TPNameGroupBox.SuspendLayout()
        Me.UCDBFileInfoGroupBox.SuspendLayout()
        Me.ImportStatusStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        'ColorGroupBox
        '
        Me.ColorGroupBox.Controls.Add(Me.ColorTwoTextBox)
        Me.ColorGroupBox.Controls.Add(Me.ColorTwoButton)
        Me.ColorGroupBox.Controls.Add(Me.ColorOneTextBox)
        Me.ColorGroupBox.Controls.Add(Me.ColorOneButton)
        Me.ColorGroupBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ColorGroupBox.Location = New System.Drawing.Point(254, 11)
        Me.ColorGroupBox.Margin = New System.Windows.Forms.Padding(2)
        Me.ColorGroupBox.Name = "ColorGroupBox"
        Me.ColorGroupBox.Padding = New System.Windows.Forms.Padding(2)
        Me.ColorGroupBox.Size = New System.Drawing.Size(221, 65)
        Me.ColorGroupBox.TabIndex = 18
        Me.ColorGroupBox.TabStop = False
        Me.ColorGroupBox.Text = "Colors"
        '
        'ColorTwoTextBox
        '
        Me.ColorTwoTextBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ColorTwoTextBox.Location = New System.Drawing.Point(183, 20)
        Me.ColorTwoTextBox.Margin = New System.Windows.Forms.Padding(2)
        Me.ColorTwoTextBox.Multiline = True
        Me.ColorTwoTextBox.Name = "ColorTwoTextBox"
        Me.ColorTwoTextBox.Size = New System.Drawing.Size(31, 37)
        Me.ColorTwoTextBox.TabIndex = 9
        '
        'ColorTwoButton
        '
        Me.ColorTwoButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ColorTwoButton.Location = New System.Drawing.Point(114, 20)
        Me.ColorTwoButton.Margin = New System.Windows.Forms.Padding(2)
        Me.ColorTwoButton.Name = "ColorTwoButton"
        Me.ColorTwoButton.Size = New System.Drawing.Size(65, 37)
        Me.ColorTwoButton.TabIndex = 1
        Me.ColorTwoButton.Text = "Color 2"
        Me.ColorTwoButton.UseVisualStyleBackColor = True
        '
        'ColorOneTextBox
        '
        Me.ColorOneTextBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ColorOneTextBox.Location = New System.Drawing.Point(79, 20)
        Me.ColorOneTextBox.Margin = New System.Windows.Forms.Padding(2)
        Me.ColorOneTextBox.Multiline = True
        Me.ColorOneTextBox.Name = "ColorOneTextBox"
        Me.ColorOneTextBox.Size = New System.Drawing.Size(31, 37)
        Me.ColorOneTextBox.TabIndex = 7
        '
        'ColorOneButton
        '
        Me.ColorOneButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ColorOneButton.Location = New System.Drawing.Point(10, 20)
        Me.ColorOneButton.Margin = New System.Windows.Forms.Padding(2)
        Me.ColorOneButton.Name = "ColorOneButton"
        Me.ColorOneButton.Size = New System.Drawing.Size(65, 37)
        Me.ColorOneButton.TabIndex = 0
        Me.ColorOneButton.Text = "Color 1"
        Me.ColorOneButton.UseVisualStyleBackColor = True
        '
        'TPNameGroupBox
        '
        Me.TPNameGroupBox.Controls.Add(Me.TPNameLabel)
        Me.TPNameGroupBox.Controls.Add(Me.TPNameTextBox)
        Me.TPNameGroupBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TPNameGroupBox.Location = New System.Drawing.Point(9, 10)
        Me.TPNameGroupBox.Margin = New System.Windows.Forms.Padding(2)
        Me.TPNameGroupBox.Name = "TPNameGroupBox"
        Me.TPNameGroupBox.Padding = New System.Windows.Forms.Padding(2)
        Me.TPNameGroupBox.Size = New System.Drawing.Size(241, 65)
        Me.TPNameGroupBox.TabIndex = 17
        Me.TPNameGroupBox.TabStop = False
        Me.TPNameGroupBox.Text = "Name"
        '
        'TPNameLabel
        '
        Me.TPNameLabel.AutoSize = True
        Me.TPNameLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TPNameLabel.Location = New System.Drawing.Point(4, 31)
        Me.TPNameLabel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.TPNameLabel.Name = "TPNameLabel"
        Me.TPNameLabel.Size = New System.Drawing.Size(79, 13)
        Me.TPNameLabel.TabIndex = 1
        Me.TPNameLabel.Text = "Testplan Name"
        '
        'TPNameTextBox
        '
        Me.TPNameTextBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TPNameTextBox.Location = New System.Drawing.Point(109, 28)
        Me.TPNameTextBox.Margin = New System.Windows.Forms.Padding(2)
        Me.TPNameTextBox.Name = "TPNameTextBox"
        Me.TPNameTextBox.Size = New System.Drawing.Size(128, 20)
        Me.TPNameTextBox.TabIndex = 0
        '
        'CancelOpButton
        '
        Me.CancelOpButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CancelOpButton.Location = New System.Drawing.Point(410, 141)
        Me.CancelOpButton.Margin = New System.Windows.Forms.Padding(2)
        Me.CancelOpButton.Name = "CancelOpButton"
        Me.CancelOpButton.Size = New System.Drawing.Size(65, 25)
        Me.CancelOpButton.TabIndex = 1
        Me.CancelOpButton.Text = "Cancel"
        Me.CancelOpButton.UseVisualStyleBackColor = True
        '
        'OkButton
        '
        Me.OkButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OkButton.Location = New System.Drawing.Point(341, 141)
        Me.OkButton.Margin = New System.Windows.Forms.Padding(2)
        Me.OkButton.Name = "OkButton"
        Me.OkButton.Size = New System.Drawing.Size(65, 25)
        Me.OkButton.TabIndex = 0
        Me.OkButton.Text = "Ok"
        Me.OkButton.UseVisualStyleBackColor = True
        '
        'UCDBFileInfoGroupBox
        '
        Me.UCDBFileInfoGroupBox.Controls.Add(Me.BrowseButton)
        Me.UCDBFileInfoGroupBox.Controls.Add(Me.UCDBFilePathTextBox)
        Me.UCDBFileInfoGroupBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UCDBFileInfoGroupBox.Location = New System.Drawing.Point(9, 80)
        Me.UCDBFileInfoGroupBox.Margin = New System.Windows.Forms.Padding(2)
        Me.UCDBFileInfoGroupBox.Name = "UCDBFileInfoGroupBox"
        Me.UCDBFileInfoGroupBox.Padding = New System.Windows.Forms.Padding(2)
        Me.UCDBFileInfoGroupBox.Size = New System.Drawing.Size(466, 57)
        Me.UCDBFileInfoGroupBox.TabIndex = 21
        Me.UCDBFileInfoGroupBox.TabStop = False
        Me.UCDBFileInfoGroupBox.Text = "UCDB File"
        '
        'BrowseButton
        '
        Me.BrowseButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BrowseButton.Location = New System.Drawing.Point(397, 24)
        Me.BrowseButton.Margin = New System.Windows.Forms.Padding(2)
        Me.BrowseButton.Name = "BrowseButton"
        Me.BrowseButton.Size = New System.Drawing.Size(65, 25)
        Me.BrowseButton.TabIndex = 0
        Me.BrowseButton.Text = "Browse"
        Me.BrowseButton.UseVisualStyleBackColor = True
        '
        'UCDBFilePathTextBox
        '
        Me.UCDBFilePathTextBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UCDBFilePathTextBox.Location = New System.Drawing.Point(7, 27)
        Me.UCDBFilePathTextBox.Margin = New System.Windows.Forms.Padding(2)
        Me.UCDBFilePathTextBox.Name = "UCDBFilePathTextBox"
        Me.UCDBFilePathTextBox.Size = New System.Drawing.Size(386, 20)
        Me.UCDBFilePathTextBox.TabIndex = 0
        '
        'ImportStatusStrip
        '
        Me.ImportStatusStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ErrorStatusLabel})
        Me.ImportStatusStrip.Location = New System.Drawing.Point(0, 170)
        Me.ImportStatusStrip.Name = "ImportStatusStrip"
        Me.ImportStatusStrip.Size = New System.Drawing.Size(486, 22)
        Me.ImportStatusStrip.TabIndex = 22
        Me.ImportStatusStrip.Text = "StatusStrip1"
        '
        'ErrorStatusLabel
        '
        Me.ErrorStatusLabel.Name = "ErrorStatusLabel"
        Me.ErrorStatusLabel.Size = New System.Drawing.Size(0, 17)
        '
        'ImportTPForm
        '
        Me.Icon = New System.Drawing.Icon(AddInGlobalVariables.DalrefenQIconPath)
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(486, 192)
        Me.Controls.Add(Me.ImportStatusStrip)
        Me.Controls.Add(Me.UCDBFileInfoGroupBox)
        Me.Controls.Add(Me.OkButton)
        Me.Controls.Add(Me.CancelOpButton)
        Me.Controls.Add(Me.ColorGroupBox)
        Me.Controls.Add(Me.TPNameGroupBox)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.MaximizeBox = False
        Me.Name = "ImportTPForm"
        Me.Text = "Enter TestPlan Details"
        Me.ColorGroupBox.ResumeLayout(False)
        Me.ColorGroupBox.PerformLayout()
        Me.TPNameGroupBox.ResumeLayout(False)
        Me.TPNameGroupBox.PerformLayout()
        Me.UCDBFileInfoGroupBox.ResumeLayout(False)
        Me.UCDBFileInfoGroupBox.PerformLayout()
        Me.ImportStatusStrip.ResumeLayout(False)
        Me.ImportStatusStrip.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ImportStatusStrip As System.Windows.Forms.StatusStrip
    Friend WithEvents ErrorStatusLabel As System.Windows.Forms.ToolStripStatusLabel
End Class
