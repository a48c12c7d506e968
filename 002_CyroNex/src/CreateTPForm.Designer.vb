Imports System.Windows.Forms
Partial Class CreateTPForm
    Inherits CustomizedForm

    Private Sub InitializeComponent()
        Me.TPNameTextBox = New System.Windows.Forms.TextBox()
        Me.TPNameLabel = New System.Windows.Forms.Label()
        Me.OkButton = New System.Windows.Forms.Button()
        Me.ExColumnsListBox = New System.Windows.Forms.ListBox()
        Me.TPColumnsListBox = New System.Windows.Forms.ListBox()
        Me.ColorOneButton = New System.Windows.Forms.Button()
        Me.ColorOneTextBox = New System.Windows.Forms.TextBox()
        Me.ColorTwoTextBox = New System.Windows.Forms.TextBox()
        Me.ColorTwoButton = New System.Windows.Forms.Button()
        Me.AddColumnButton = New System.Windows.Forms.Button()
        Me.RemoveColumnButton = New System.Windows.Forms.Button()
        Me.UpColumnOrderButton = New System.Windows.Forms.Button()
        Me.DownColumnOrderButton = New System.Windows.Forms.Button()
        Me.CreateNewColumnButton = New System.Windows.Forms.Button()
        Me.TPNameGroupBox = New System.Windows.Forms.GroupBox()
        Me.ColorGroupBox = New System.Windows.Forms.GroupBox()
        Me.ColumnsGroupBox = New System.Windows.Forms.GroupBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.CancelOpButton = New System.Windows.Forms.Button()
        Me.CreateTPStatusStrip = New System.Windows.Forms.StatusStrip()
        Me.ErrorLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ErrorLabelTimer = New System.Timers.Timer()
        Me.TPNameGroupBox.SuspendLayout()
        Me.ColorGroupBox.SuspendLayout()
        Me.ColumnsGroupBox.SuspendLayout()
        Me.CreateTPStatusStrip.SuspendLayout()
        CType(Me.ErrorLabelTimer, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TPNameTextBox
        '
        Me.TPNameTextBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TPNameTextBox.Location = New System.Drawing.Point(115, 30)
        Me.TPNameTextBox.Margin = New System.Windows.Forms.Padding(2)
        Me.TPNameTextBox.Name = "TPNameTextBox"
        Me.TPNameTextBox.Size = New System.Drawing.Size(140, 20)
        Me.TPNameTextBox.TabIndex = 0
        '
        'TPNameLabel
        '
        Me.TPNameLabel.AutoSize = True
        Me.TPNameLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TPNameLabel.Location = New System.Drawing.Point(4, 33)
        Me.TPNameLabel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.TPNameLabel.Name = "TPNameLabel"
        Me.TPNameLabel.Size = New System.Drawing.Size(79, 13)
        Me.TPNameLabel.TabIndex = 1
        Me.TPNameLabel.Text = "Testplan Name"
        '
        'OkButton
        '
        Me.OkButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OkButton.Location = New System.Drawing.Point(363, 353)
        Me.OkButton.Margin = New System.Windows.Forms.Padding(2)
        Me.OkButton.Name = "OkButton"
        Me.OkButton.Size = New System.Drawing.Size(65, 25)
        Me.OkButton.TabIndex = 0
        Me.OkButton.Text = "Ok"
        Me.OkButton.UseVisualStyleBackColor = True
        '
        'ExColumnsListBox
        '
        Me.ExColumnsListBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ExColumnsListBox.FormattingEnabled = True
        Me.ExColumnsListBox.HorizontalScrollbar = True
        Me.ExColumnsListBox.Location = New System.Drawing.Point(4, 38)
        Me.ExColumnsListBox.Margin = New System.Windows.Forms.Padding(2)
        Me.ExColumnsListBox.Name = "ExColumnsListBox"
        Me.ExColumnsListBox.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.ExColumnsListBox.Size = New System.Drawing.Size(206, 225)
        Me.ExColumnsListBox.TabIndex = 0
        '
        'TPColumnsListBox
        '
        Me.TPColumnsListBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TPColumnsListBox.FormattingEnabled = True
        Me.TPColumnsListBox.HorizontalScrollbar = True
        Me.TPColumnsListBox.Location = New System.Drawing.Point(281, 38)
        Me.TPColumnsListBox.Margin = New System.Windows.Forms.Padding(2)
        Me.TPColumnsListBox.Name = "TPColumnsListBox"
        Me.TPColumnsListBox.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.TPColumnsListBox.Size = New System.Drawing.Size(205, 225)
        Me.TPColumnsListBox.TabIndex = 6
        '
        'ColorOneButton
        '
        Me.ColorOneButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ColorOneButton.Location = New System.Drawing.Point(4, 20)
        Me.ColorOneButton.Margin = New System.Windows.Forms.Padding(2)
        Me.ColorOneButton.Name = "ColorOneButton"
        Me.ColorOneButton.Size = New System.Drawing.Size(68, 37)
        Me.ColorOneButton.TabIndex = 0
        Me.ColorOneButton.Text = "Color 1"
        Me.ColorOneButton.UseVisualStyleBackColor = True
        '
        'ColorOneTextBox
        '
        Me.ColorOneTextBox.Location = New System.Drawing.Point(76, 20)
        Me.ColorOneTextBox.Margin = New System.Windows.Forms.Padding(2)
        Me.ColorOneTextBox.Multiline = True
        Me.ColorOneTextBox.Name = "ColorOneTextBox"
        Me.ColorOneTextBox.ReadOnly = True
        Me.ColorOneTextBox.Size = New System.Drawing.Size(31, 37)
        Me.ColorOneTextBox.TabIndex = 7
        '
        'ColorTwoTextBox
        '
        Me.ColorTwoTextBox.Location = New System.Drawing.Point(193, 20)
        Me.ColorTwoTextBox.Margin = New System.Windows.Forms.Padding(2)
        Me.ColorTwoTextBox.Multiline = True
        Me.ColorTwoTextBox.Name = "ColorTwoTextBox"
        Me.ColorTwoTextBox.ReadOnly = True
        Me.ColorTwoTextBox.Size = New System.Drawing.Size(31, 37)
        Me.ColorTwoTextBox.TabIndex = 9
        '
        'ColorTwoButton
        '
        Me.ColorTwoButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ColorTwoButton.Location = New System.Drawing.Point(121, 20)
        Me.ColorTwoButton.Margin = New System.Windows.Forms.Padding(2)
        Me.ColorTwoButton.Name = "ColorTwoButton"
        Me.ColorTwoButton.Size = New System.Drawing.Size(68, 37)
        Me.ColorTwoButton.TabIndex = 1
        Me.ColorTwoButton.Text = "Color 2"
        Me.ColorTwoButton.UseVisualStyleBackColor = True
        '
        'AddColumnButton
        '
        Me.AddColumnButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AddColumnButton.Location = New System.Drawing.Point(214, 38)
        Me.AddColumnButton.Margin = New System.Windows.Forms.Padding(2)
        Me.AddColumnButton.Name = "AddColumnButton"
        Me.AddColumnButton.Size = New System.Drawing.Size(63, 35)
        Me.AddColumnButton.TabIndex = 1
        Me.AddColumnButton.Text = "--->"
        Me.AddColumnButton.UseVisualStyleBackColor = True
        '
        'RemoveColumnButton
        '
        Me.RemoveColumnButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RemoveColumnButton.Location = New System.Drawing.Point(214, 77)
        Me.RemoveColumnButton.Margin = New System.Windows.Forms.Padding(2)
        Me.RemoveColumnButton.Name = "RemoveColumnButton"
        Me.RemoveColumnButton.Size = New System.Drawing.Size(63, 35)
        Me.RemoveColumnButton.TabIndex = 2
        Me.RemoveColumnButton.Text = "<---"
        Me.RemoveColumnButton.UseVisualStyleBackColor = True
        '
        'UpColumnOrderButton
        '
        Me.UpColumnOrderButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UpColumnOrderButton.Location = New System.Drawing.Point(214, 116)
        Me.UpColumnOrderButton.Margin = New System.Windows.Forms.Padding(2)
        Me.UpColumnOrderButton.Name = "UpColumnOrderButton"
        Me.UpColumnOrderButton.Size = New System.Drawing.Size(63, 35)
        Me.UpColumnOrderButton.TabIndex = 3
        Me.UpColumnOrderButton.Text = "Up"
        Me.UpColumnOrderButton.UseVisualStyleBackColor = True
        '
        'DownColumnOrderButton
        '
        Me.DownColumnOrderButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DownColumnOrderButton.Location = New System.Drawing.Point(214, 155)
        Me.DownColumnOrderButton.Margin = New System.Windows.Forms.Padding(2)
        Me.DownColumnOrderButton.Name = "DownColumnOrderButton"
        Me.DownColumnOrderButton.Size = New System.Drawing.Size(63, 35)
        Me.DownColumnOrderButton.TabIndex = 4
        Me.DownColumnOrderButton.Text = "Down"
        Me.DownColumnOrderButton.UseVisualStyleBackColor = True
        '
        'CreateNewColumnButton
        '
        Me.CreateNewColumnButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CreateNewColumnButton.Location = New System.Drawing.Point(214, 194)
        Me.CreateNewColumnButton.Margin = New System.Windows.Forms.Padding(2)
        Me.CreateNewColumnButton.Name = "CreateNewColumnButton"
        Me.CreateNewColumnButton.Size = New System.Drawing.Size(63, 69)
        Me.CreateNewColumnButton.TabIndex = 5
        Me.CreateNewColumnButton.Text = "Create New Column"
        Me.CreateNewColumnButton.UseVisualStyleBackColor = True
        '
        'TPNameGroupBox
        '
        Me.TPNameGroupBox.Controls.Add(Me.TPNameLabel)
        Me.TPNameGroupBox.Controls.Add(Me.TPNameTextBox)
        Me.TPNameGroupBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TPNameGroupBox.Location = New System.Drawing.Point(8, 5)
        Me.TPNameGroupBox.Margin = New System.Windows.Forms.Padding(2)
        Me.TPNameGroupBox.Name = "TPNameGroupBox"
        Me.TPNameGroupBox.Padding = New System.Windows.Forms.Padding(2)
        Me.TPNameGroupBox.Size = New System.Drawing.Size(259, 65)
        Me.TPNameGroupBox.TabIndex = 15
        Me.TPNameGroupBox.TabStop = False
        Me.TPNameGroupBox.Text = "Name"
        '
        'ColorGroupBox
        '
        Me.ColorGroupBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ColorGroupBox.Controls.Add(Me.ColorTwoTextBox)
        Me.ColorGroupBox.Controls.Add(Me.ColorTwoButton)
        Me.ColorGroupBox.Controls.Add(Me.ColorOneTextBox)
        Me.ColorGroupBox.Controls.Add(Me.ColorOneButton)
        Me.ColorGroupBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ColorGroupBox.Location = New System.Drawing.Point(271, 5)
        Me.ColorGroupBox.Margin = New System.Windows.Forms.Padding(2)
        Me.ColorGroupBox.Name = "ColorGroupBox"
        Me.ColorGroupBox.Padding = New System.Windows.Forms.Padding(2)
        Me.ColorGroupBox.Size = New System.Drawing.Size(228, 65)
        Me.ColorGroupBox.TabIndex = 16
        Me.ColorGroupBox.TabStop = False
        Me.ColorGroupBox.Text = "Colors"
        '
        'ColumnsGroupBox
        '
        Me.ColumnsGroupBox.Controls.Add(Me.Label2)
        Me.ColumnsGroupBox.Controls.Add(Me.Label1)
        Me.ColumnsGroupBox.Controls.Add(Me.CreateNewColumnButton)
        Me.ColumnsGroupBox.Controls.Add(Me.DownColumnOrderButton)
        Me.ColumnsGroupBox.Controls.Add(Me.UpColumnOrderButton)
        Me.ColumnsGroupBox.Controls.Add(Me.RemoveColumnButton)
        Me.ColumnsGroupBox.Controls.Add(Me.AddColumnButton)
        Me.ColumnsGroupBox.Controls.Add(Me.TPColumnsListBox)
        Me.ColumnsGroupBox.Controls.Add(Me.ExColumnsListBox)
        Me.ColumnsGroupBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ColumnsGroupBox.Location = New System.Drawing.Point(9, 75)
        Me.ColumnsGroupBox.Margin = New System.Windows.Forms.Padding(2)
        Me.ColumnsGroupBox.Name = "ColumnsGroupBox"
        Me.ColumnsGroupBox.Padding = New System.Windows.Forms.Padding(2)
        Me.ColumnsGroupBox.Size = New System.Drawing.Size(490, 274)
        Me.ColumnsGroupBox.TabIndex = 17
        Me.ColumnsGroupBox.TabStop = False
        Me.ColumnsGroupBox.Text = "Testplan Columns"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(278, 15)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(125, 13)
        Me.Label2.TabIndex = 12
        Me.Label2.Text = "Testplan Column Names:"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(5, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(97, 13)
        Me.Label1.TabIndex = 11
        Me.Label1.Text = "Excluded Columns:"
        '
        'CancelOpButton
        '
        Me.CancelOpButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CancelOpButton.Location = New System.Drawing.Point(432, 353)
        Me.CancelOpButton.Margin = New System.Windows.Forms.Padding(2)
        Me.CancelOpButton.Name = "CancelOpButton"
        Me.CancelOpButton.Size = New System.Drawing.Size(65, 25)
        Me.CancelOpButton.TabIndex = 1
        Me.CancelOpButton.Text = "Cancel"
        Me.CancelOpButton.UseVisualStyleBackColor = True
        '
        'CreateTPStatusStrip
        '
        Me.CreateTPStatusStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ErrorLabel})
        Me.CreateTPStatusStrip.Location = New System.Drawing.Point(0, 384)
        Me.CreateTPStatusStrip.Name = "CreateTPStatusStrip"
        Me.CreateTPStatusStrip.Padding = New System.Windows.Forms.Padding(1, 0, 10, 0)
        Me.CreateTPStatusStrip.Size = New System.Drawing.Size(508, 22)
        Me.CreateTPStatusStrip.TabIndex = 19
        Me.CreateTPStatusStrip.Text = "StatusStrip1"
        '
        'ErrorLabel
        '
        Me.ErrorLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ErrorLabel.Name = "ErrorLabel"
        Me.ErrorLabel.Size = New System.Drawing.Size(125, 17)
        Me.ErrorLabel.Text = "Error Reporting Label"
        '
        'CreateTPForm
        '
        Me.Icon = New System.Drawing.Icon(AddInGlobalVariables.DalrefenQIconPath)
        '
        'ErrorLabelTimer
        '
        Me.ErrorLabelTimer.Interval = 20000.0R
        Me.ErrorLabelTimer.SynchronizingObject = Me
        '
        'CreateTPForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(508, 406)
        Me.Controls.Add(Me.CreateTPStatusStrip)
        Me.Controls.Add(Me.CancelOpButton)
        Me.Controls.Add(Me.ColumnsGroupBox)
        Me.Controls.Add(Me.ColorGroupBox)
        Me.Controls.Add(Me.TPNameGroupBox)
        Me.Controls.Add(Me.OkButton)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.MaximizeBox = False
        Me.Name = "CreateTPForm"
        Me.Text = "Enter Testplan Details"
        Me.TPNameGroupBox.ResumeLayout(False)
        Me.TPNameGroupBox.PerformLayout()
        Me.ColorGroupBox.ResumeLayout(False)
        Me.ColorGroupBox.PerformLayout()
        Me.ColumnsGroupBox.ResumeLayout(False)
        Me.ColumnsGroupBox.PerformLayout()
        Me.CreateTPStatusStrip.ResumeLayout(False)
        Me.CreateTPStatusStrip.PerformLayout()
        CType(Me.ErrorLabelTimer, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents TPNameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents TPNameLabel As System.Windows.Forms.Label
    Friend WithEvents OkButton As System.Windows.Forms.Button
    Friend WithEvents ExColumnsListBox As System.Windows.Forms.ListBox
    Friend WithEvents TPColumnsListBox As System.Windows.Forms.ListBox
    Friend WithEvents ColorOneButton As System.Windows.Forms.Button
    Friend WithEvents ColorOneTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ColorTwoTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ColorTwoButton As System.Windows.Forms.Button
    Friend WithEvents AddColumnButton As System.Windows.Forms.Button
    Friend WithEvents RemoveColumnButton As System.Windows.Forms.Button
    Friend WithEvents UpColumnOrderButton As System.Windows.Forms.Button
    Friend WithEvents DownColumnOrderButton As System.Windows.Forms.Button
    Friend WithEvents CreateNewColumnButton As System.Windows.Forms.Button
    Friend WithEvents TPNameGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents ColorGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents ColumnsGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents CancelOpButton As System.Windows.Forms.Button
    Friend WithEvents CreateTPStatusStrip As System.Windows.Forms.StatusStrip
    Friend WithEvents ErrorLabel As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ErrorLabelTimer As System.Timers.Timer
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
End Class
