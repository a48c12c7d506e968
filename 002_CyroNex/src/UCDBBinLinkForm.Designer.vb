Partial Class UCDBBinLinkForm
    Inherits CustomizedForm

    Private WithEvents BinTypeListBox As System.Windows.Forms.ListBox
    Private WithEvents Label1 As System.Windows.Forms.Label
    Private WithEvents BinLinkValuesListBox As System.Windows.Forms.ListBox
    Private WithEvents DoneButton As System.Windows.Forms.Button
    Private WithEvents AddButton As System.Windows.Forms.Button
    Private Label2 As System.Windows.Forms.Label
    Private Label3 As System.Windows.Forms.Label
    Private Label4 As System.Windows.Forms.Label
    Private Label5 As System.Windows.Forms.Label
    Private Label6 As System.Windows.Forms.Label
    Private Label7 As System.Windows.Forms.Label
    Private Label8 As System.Windows.Forms.Label
    Private BinLinkStatusStrip As System.Windows.Forms.StatusStrip
    Private StripStatusLabel As System.Windows.Forms.ToolStripStatusLabel
    Private WithEvents StatusBarLabelTimer As System.Timers.Timer
    Friend WithEvents SearchTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.BinTypeListBox = New System.Windows.Forms.ListBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.BinLinkValuesListBox = New System.Windows.Forms.ListBox()
        Me.DoneButton = New System.Windows.Forms.Button()
        Me.AddButton = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.BinLinkStatusStrip = New System.Windows.Forms.StatusStrip()
        Me.StripStatusLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.StatusBarLabelTimer = New System.Timers.Timer()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.SearchTextBox = New System.Windows.Forms.TextBox()
        Me.BinLinkStatusStrip.SuspendLayout()
        CType(Me.StatusBarLabelTimer, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'BinTypeListBox
        '
        Me.BinTypeListBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BinTypeListBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BinTypeListBox.FormattingEnabled = True
        Me.BinTypeListBox.Location = New System.Drawing.Point(77, 12)
        Me.BinTypeListBox.Name = "BinTypeListBox"
        Me.BinTypeListBox.Size = New System.Drawing.Size(371, 95)
        Me.BinTypeListBox.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(34, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(37, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Select"
        '
        'BinLinkValuesListBox
        '
        Me.BinLinkValuesListBox.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BinLinkValuesListBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BinLinkValuesListBox.FormattingEnabled = True
        Me.BinLinkValuesListBox.HorizontalScrollbar = True
        Me.BinLinkValuesListBox.ItemHeight = 15
        Me.BinLinkValuesListBox.Location = New System.Drawing.Point(77, 141)
        Me.BinLinkValuesListBox.Name = "BinLinkValuesListBox"
        Me.BinLinkValuesListBox.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.BinLinkValuesListBox.Size = New System.Drawing.Size(371, 304)
        Me.BinLinkValuesListBox.TabIndex = 2
        '
        'DoneButton
        '
        Me.DoneButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DoneButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DoneButton.Location = New System.Drawing.Point(392, 453)
        Me.DoneButton.Name = "DoneButton"
        Me.DoneButton.Size = New System.Drawing.Size(65, 23)
        Me.DoneButton.TabIndex = 3
        Me.DoneButton.Text = "Done"
        Me.DoneButton.UseVisualStyleBackColor = True
        '
        'AddButton
        '
        Me.AddButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AddButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AddButton.Location = New System.Drawing.Point(321, 453)
        Me.AddButton.Name = "AddButton"
        Me.AddButton.Size = New System.Drawing.Size(65, 23)
        Me.AddButton.TabIndex = 5
        Me.AddButton.Text = "Add"
        Me.AddButton.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(34, 141)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(32, 13)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "Multi-"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(29, 159)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(37, 13)
        Me.Label3.TabIndex = 7
        Me.Label3.Text = "Select"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(44, 177)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(22, 13)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "Bin"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(39, 195)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(27, 13)
        Me.Label5.TabIndex = 9
        Me.Label5.Text = "Link"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(32, 213)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(34, 13)
        Me.Label6.TabIndex = 10
        Me.Label6.Text = "Value"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(49, 29)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(22, 13)
        Me.Label7.TabIndex = 11
        Me.Label7.Text = "Bin"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(40, 46)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(31, 13)
        Me.Label8.TabIndex = 12
        Me.Label8.Text = "Type"
        '
        'BinLinkStatusStrip
        '
        Me.BinLinkStatusStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StripStatusLabel})
        Me.BinLinkStatusStrip.Location = New System.Drawing.Point(0, 483)
        Me.BinLinkStatusStrip.Name = "BinLinkStatusStrip"
        Me.BinLinkStatusStrip.Size = New System.Drawing.Size(460, 22)
        Me.BinLinkStatusStrip.TabIndex = 13
        Me.BinLinkStatusStrip.Text = "StatusStrip1"
        '
        'StripStatusLabel
        '
        Me.StripStatusLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.StripStatusLabel.Name = "StripStatusLabel"
        Me.StripStatusLabel.Size = New System.Drawing.Size(72, 17)
        Me.StripStatusLabel.Text = "StatusLabel"
        '
        'StatusBarLabelTimer
        '
        Me.StatusBarLabelTimer.AutoReset = False
        Me.StatusBarLabelTimer.Enabled = True
        Me.StatusBarLabelTimer.Interval = 30000.0R
        Me.StatusBarLabelTimer.SynchronizingObject = Me
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(74, 116)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(48, 13)
        Me.Label9.TabIndex = 14
        Me.Label9.Text = "Contains"
        '
        'SearchTextBox
        '
        Me.SearchTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SearchTextBox.Location = New System.Drawing.Point(128, 113)
        Me.SearchTextBox.Name = "SearchTextBox"
        Me.SearchTextBox.Size = New System.Drawing.Size(320, 20)
        Me.SearchTextBox.TabIndex = 15
        '
        'UCDBBinLinkForm
        '
        Me.Icon = New System.Drawing.Icon(AddInGlobalVariables.DalrefenQIconPath)
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(460, 505)
        Me.Controls.Add(Me.SearchTextBox)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.BinLinkStatusStrip)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.AddButton)
        Me.Controls.Add(Me.DoneButton)
        Me.Controls.Add(Me.BinLinkValuesListBox)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.BinTypeListBox)
        Me.Name = "UCDBBinLinkForm"
        Me.Text = "Select Bin Link"
        Me.BinLinkStatusStrip.ResumeLayout(False)
        Me.BinLinkStatusStrip.PerformLayout()
        CType(Me.StatusBarLabelTimer, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
