Partial Class SettingsEditorForm
    Inherits CyroNex.CustomizedForm

    Friend WithEvents ValidationGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents NonInterActiveRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents InteractiveValidationRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents CoverageGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents CodeCoverageCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents AssertionCoverageCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents FunctionalCoverageCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents CancelOpButton As System.Windows.Forms.Button
    Friend WithEvents OkButton As System.Windows.Forms.Button
    Friend WithEvents OthersGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents AutoSizeColumnCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents xml2ucdb As System.Windows.Forms.GroupBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents CreateCoverageItemCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents XMLPathBrowseButton As System.Windows.Forms.Button
    Friend WithEvents XMLPathTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents INIPathBrowseButton As System.Windows.Forms.Button
    Friend WithEvents INIPathTextBox As System.Windows.Forms.TextBox
    Friend WithEvents RuleGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents RuleComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents AddOptionsTextBox As System.Windows.Forms.TextBox
    Friend WithEvents TpTitleCheckBox As System.Windows.Forms.CheckBox

    Private Sub InitializeComponent()
        Me.ValidationGroupBox = New System.Windows.Forms.GroupBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.NonInterActiveRadioButton = New System.Windows.Forms.RadioButton
        Me.InteractiveValidationRadioButton = New System.Windows.Forms.RadioButton
        Me.CoverageGroupBox = New System.Windows.Forms.GroupBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.CodeCoverageCheckBox = New System.Windows.Forms.CheckBox
        Me.AssertionCoverageCheckBox = New System.Windows.Forms.CheckBox
        Me.FunctionalCoverageCheckBox = New System.Windows.Forms.CheckBox
        Me.CancelOpButton = New System.Windows.Forms.Button
        Me.OkButton = New System.Windows.Forms.Button
        Me.OthersGroupBox = New System.Windows.Forms.GroupBox
        Me.AutoSizeColumnCheckBox = New System.Windows.Forms.CheckBox
        Me.xml2ucdb = New System.Windows.Forms.GroupBox
        Me.TpTitleCheckBox = New System.Windows.Forms.CheckBox
        Me.AddOptionsTextBox = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.INIPathBrowseButton = New System.Windows.Forms.Button
        Me.INIPathTextBox = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.XMLPathBrowseButton = New System.Windows.Forms.Button
        Me.XMLPathTextBox = New System.Windows.Forms.TextBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.CreateCoverageItemCheckBox = New System.Windows.Forms.CheckBox
        Me.RuleGroupBox = New System.Windows.Forms.GroupBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.RuleComboBox = New System.Windows.Forms.ComboBox
        Me.ValidationGroupBox.SuspendLayout()
        Me.CoverageGroupBox.SuspendLayout()
        Me.OthersGroupBox.SuspendLayout()
        Me.xml2ucdb.SuspendLayout()
        Me.RuleGroupBox.SuspendLayout()
        Me.SuspendLayout()
        '
        'ValidationGroupBox
        '
        Me.ValidationGroupBox.Controls.Add(Me.Label2)
        Me.ValidationGroupBox.Controls.Add(Me.NonInterActiveRadioButton)
        Me.ValidationGroupBox.Controls.Add(Me.InteractiveValidationRadioButton)
        Me.ValidationGroupBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ValidationGroupBox.Location = New System.Drawing.Point(10, 12)
        Me.ValidationGroupBox.Name = "ValidationGroupBox"
        Me.ValidationGroupBox.Size = New System.Drawing.Size(364, 70)
        Me.ValidationGroupBox.TabIndex = 1
        Me.ValidationGroupBox.TabStop = False
        Me.ValidationGroupBox.Text = "Validation"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(6, 21)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(31, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Type"
        '
        'NonInterActiveRadioButton
        '
        Me.NonInterActiveRadioButton.AutoSize = True
        Me.NonInterActiveRadioButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NonInterActiveRadioButton.Location = New System.Drawing.Point(186, 44)
        Me.NonInterActiveRadioButton.Name = "NonInterActiveRadioButton"
        Me.NonInterActiveRadioButton.Size = New System.Drawing.Size(147, 17)
        Me.NonInterActiveRadioButton.TabIndex = 1
        Me.NonInterActiveRadioButton.TabStop = True
        Me.NonInterActiveRadioButton.Text = "Non-Interactive Validation"
        Me.NonInterActiveRadioButton.UseVisualStyleBackColor = True
        '
        'InteractiveValidationRadioButton
        '
        Me.InteractiveValidationRadioButton.AutoSize = True
        Me.InteractiveValidationRadioButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.InteractiveValidationRadioButton.Location = New System.Drawing.Point(186, 21)
        Me.InteractiveValidationRadioButton.Name = "InteractiveValidationRadioButton"
        Me.InteractiveValidationRadioButton.Size = New System.Drawing.Size(124, 17)
        Me.InteractiveValidationRadioButton.TabIndex = 0
        Me.InteractiveValidationRadioButton.TabStop = True
        Me.InteractiveValidationRadioButton.Text = "Interactive Validation"
        Me.InteractiveValidationRadioButton.UseVisualStyleBackColor = True
        '
        'CoverageGroupBox
        '
        Me.CoverageGroupBox.Controls.Add(Me.Label4)
        Me.CoverageGroupBox.Controls.Add(Me.Label3)
        Me.CoverageGroupBox.Controls.Add(Me.Label1)
        Me.CoverageGroupBox.Controls.Add(Me.CodeCoverageCheckBox)
        Me.CoverageGroupBox.Controls.Add(Me.AssertionCoverageCheckBox)
        Me.CoverageGroupBox.Controls.Add(Me.FunctionalCoverageCheckBox)
        Me.CoverageGroupBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CoverageGroupBox.Location = New System.Drawing.Point(10, 89)
        Me.CoverageGroupBox.Name = "CoverageGroupBox"
        Me.CoverageGroupBox.Size = New System.Drawing.Size(364, 90)
        Me.CoverageGroupBox.TabIndex = 2
        Me.CoverageGroupBox.TabStop = False
        Me.CoverageGroupBox.Text = "Coverage"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(5, 56)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(31, 13)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "Type"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(5, 37)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(53, 13)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "Coverage"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(6, 17)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(48, 13)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Imported"
        '
        'CodeCoverageCheckBox
        '
        Me.CodeCoverageCheckBox.AutoSize = True
        Me.CodeCoverageCheckBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CodeCoverageCheckBox.Location = New System.Drawing.Point(186, 67)
        Me.CodeCoverageCheckBox.Name = "CodeCoverageCheckBox"
        Me.CodeCoverageCheckBox.Size = New System.Drawing.Size(100, 17)
        Me.CodeCoverageCheckBox.TabIndex = 2
        Me.CodeCoverageCheckBox.Text = "Code Coverage"
        Me.CodeCoverageCheckBox.UseVisualStyleBackColor = True
        '
        'AssertionCoverageCheckBox
        '
        Me.AssertionCoverageCheckBox.AutoSize = True
        Me.AssertionCoverageCheckBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AssertionCoverageCheckBox.Location = New System.Drawing.Point(186, 44)
        Me.AssertionCoverageCheckBox.Name = "AssertionCoverageCheckBox"
        Me.AssertionCoverageCheckBox.Size = New System.Drawing.Size(118, 17)
        Me.AssertionCoverageCheckBox.TabIndex = 1
        Me.AssertionCoverageCheckBox.Text = "Assertion Coverage"
        Me.AssertionCoverageCheckBox.UseVisualStyleBackColor = True
        '
        'FunctionalCoverageCheckBox
        '
        Me.FunctionalCoverageCheckBox.AutoSize = True
        Me.FunctionalCoverageCheckBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FunctionalCoverageCheckBox.Location = New System.Drawing.Point(186, 21)
        Me.FunctionalCoverageCheckBox.Name = "FunctionalCoverageCheckBox"
        Me.FunctionalCoverageCheckBox.Size = New System.Drawing.Size(124, 17)
        Me.FunctionalCoverageCheckBox.TabIndex = 0
        Me.FunctionalCoverageCheckBox.Text = "Functional Coverage"
        Me.FunctionalCoverageCheckBox.UseVisualStyleBackColor = True
        '
        'CancelOpButton
        '
        Me.CancelOpButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CancelOpButton.Location = New System.Drawing.Point(326, 551)
        Me.CancelOpButton.Name = "CancelOpButton"
        Me.CancelOpButton.Size = New System.Drawing.Size(48, 25)
        Me.CancelOpButton.TabIndex = 1
        Me.CancelOpButton.Text = "Cancel"
        Me.CancelOpButton.UseVisualStyleBackColor = True
        '
        'OkButton
        '
        Me.OkButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OkButton.Location = New System.Drawing.Point(272, 551)
        Me.OkButton.Name = "OkButton"
        Me.OkButton.Size = New System.Drawing.Size(48, 25)
        Me.OkButton.TabIndex = 0
        Me.OkButton.Text = "Ok"
        Me.OkButton.UseVisualStyleBackColor = True
        '
        'OthersGroupBox
        '
        Me.OthersGroupBox.Controls.Add(Me.AutoSizeColumnCheckBox)
        Me.OthersGroupBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OthersGroupBox.Location = New System.Drawing.Point(10, 499)
        Me.OthersGroupBox.Name = "OthersGroupBox"
        Me.OthersGroupBox.Size = New System.Drawing.Size(364, 44)
        Me.OthersGroupBox.TabIndex = 5
        Me.OthersGroupBox.TabStop = False
        Me.OthersGroupBox.Text = "Others"
        '
        'AutoSizeColumnCheckBox
        '
        Me.AutoSizeColumnCheckBox.AutoSize = True
        Me.AutoSizeColumnCheckBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AutoSizeColumnCheckBox.Location = New System.Drawing.Point(8, 21)
        Me.AutoSizeColumnCheckBox.Name = "AutoSizeColumnCheckBox"
        Me.AutoSizeColumnCheckBox.Size = New System.Drawing.Size(201, 17)
        Me.AutoSizeColumnCheckBox.TabIndex = 0
        Me.AutoSizeColumnCheckBox.Text = "Allow the Add-In to Auto Size Column"
        Me.AutoSizeColumnCheckBox.UseVisualStyleBackColor = True
        '
        'xml2ucdb
        '
        Me.xml2ucdb.Controls.Add(Me.TpTitleCheckBox)
        Me.xml2ucdb.Controls.Add(Me.AddOptionsTextBox)
        Me.xml2ucdb.Controls.Add(Me.Label6)
        Me.xml2ucdb.Controls.Add(Me.INIPathBrowseButton)
        Me.xml2ucdb.Controls.Add(Me.INIPathTextBox)
        Me.xml2ucdb.Controls.Add(Me.Label5)
        Me.xml2ucdb.Controls.Add(Me.XMLPathBrowseButton)
        Me.xml2ucdb.Controls.Add(Me.XMLPathTextBox)
        Me.xml2ucdb.Controls.Add(Me.Label7)
        Me.xml2ucdb.Controls.Add(Me.CreateCoverageItemCheckBox)
        Me.xml2ucdb.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.xml2ucdb.Location = New System.Drawing.Point(10, 185)
        Me.xml2ucdb.Name = "xml2ucdb"
        Me.xml2ucdb.Size = New System.Drawing.Size(364, 257)
        Me.xml2ucdb.TabIndex = 6
        Me.xml2ucdb.TabStop = False
        Me.xml2ucdb.Text = "xml2ucdb"
        '
        'TpTitleCheckBox
        '
        Me.TpTitleCheckBox.AutoSize = True
        Me.TpTitleCheckBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TpTitleCheckBox.Location = New System.Drawing.Point(9, 44)
        Me.TpTitleCheckBox.Name = "TpTitleCheckBox"
        Me.TpTitleCheckBox.Size = New System.Drawing.Size(203, 17)
        Me.TpTitleCheckBox.TabIndex = 10
        Me.TpTitleCheckBox.Text = "Use Spreadsheet title as testplan title."
        Me.TpTitleCheckBox.UseVisualStyleBackColor = True
        '
        'AddOptionsTextBox
        '
        Me.AddOptionsTextBox.Location = New System.Drawing.Point(9, 181)
        Me.AddOptionsTextBox.Multiline = True
        Me.AddOptionsTextBox.Name = "AddOptionsTextBox"
        Me.AddOptionsTextBox.Size = New System.Drawing.Size(349, 67)
        Me.AddOptionsTextBox.TabIndex = 9
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(9, 161)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(92, 13)
        Me.Label6.TabIndex = 8
        Me.Label6.Text = "Additional Options"
        '
        'INIPathBrowseButton
        '
        Me.INIPathBrowseButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.INIPathBrowseButton.Location = New System.Drawing.Point(304, 134)
        Me.INIPathBrowseButton.Name = "INIPathBrowseButton"
        Me.INIPathBrowseButton.Size = New System.Drawing.Size(54, 25)
        Me.INIPathBrowseButton.TabIndex = 7
        Me.INIPathBrowseButton.Text = "Browse"
        Me.INIPathBrowseButton.UseVisualStyleBackColor = True
        '
        'INIPathTextBox
        '
        Me.INIPathTextBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.INIPathTextBox.Location = New System.Drawing.Point(9, 134)
        Me.INIPathTextBox.Name = "INIPathTextBox"
        Me.INIPathTextBox.Size = New System.Drawing.Size(289, 20)
        Me.INIPathTextBox.TabIndex = 6
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(9, 115)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(234, 13)
        Me.Label5.TabIndex = 5
        Me.Label5.Text = "Path to alternative XML2UCDB configuration file"
        '
        'XMLPathBrowseButton
        '
        Me.XMLPathBrowseButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.XMLPathBrowseButton.Location = New System.Drawing.Point(304, 85)
        Me.XMLPathBrowseButton.Name = "XMLPathBrowseButton"
        Me.XMLPathBrowseButton.Size = New System.Drawing.Size(54, 25)
        Me.XMLPathBrowseButton.TabIndex = 3
        Me.XMLPathBrowseButton.Text = "Browse"
        Me.XMLPathBrowseButton.UseVisualStyleBackColor = True
        '
        'XMLPathTextBox
        '
        Me.XMLPathTextBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.XMLPathTextBox.Location = New System.Drawing.Point(9, 88)
        Me.XMLPathTextBox.Name = "XMLPathTextBox"
        Me.XMLPathTextBox.Size = New System.Drawing.Size(289, 20)
        Me.XMLPathTextBox.TabIndex = 2
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(9, 68)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(93, 13)
        Me.Label7.TabIndex = 4
        Me.Label7.Text = "Path to XML Input"
        '
        'CreateCoverageItemCheckBox
        '
        Me.CreateCoverageItemCheckBox.AutoSize = True
        Me.CreateCoverageItemCheckBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CreateCoverageItemCheckBox.Location = New System.Drawing.Point(9, 21)
        Me.CreateCoverageItemCheckBox.Name = "CreateCoverageItemCheckBox"
        Me.CreateCoverageItemCheckBox.Size = New System.Drawing.Size(281, 17)
        Me.CreateCoverageItemCheckBox.TabIndex = 0
        Me.CreateCoverageItemCheckBox.Text = "Create generic coverage item for unimplemented links."
        Me.CreateCoverageItemCheckBox.UseVisualStyleBackColor = True
        '
        'RuleGroupBox
        '
        Me.RuleGroupBox.Controls.Add(Me.Label8)
        Me.RuleGroupBox.Controls.Add(Me.RuleComboBox)
        Me.RuleGroupBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RuleGroupBox.Location = New System.Drawing.Point(10, 449)
        Me.RuleGroupBox.Name = "RuleGroupBox"
        Me.RuleGroupBox.Size = New System.Drawing.Size(364, 44)
        Me.RuleGroupBox.TabIndex = 5
        Me.RuleGroupBox.TabStop = False
        Me.RuleGroupBox.Text = "Rule"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(6, 17)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(102, 13)
        Me.Label8.TabIndex = 4
        Me.Label8.Text = "Rule Syntax Version"
        '
        'RuleComboBox
        '
        Me.RuleComboBox.FormattingEnabled = True
        Me.RuleComboBox.Items.AddRange(New Object() {"10.2", "10.3"})
        Me.RuleComboBox.Location = New System.Drawing.Point(114, 14)
        Me.RuleComboBox.Name = "RuleComboBox"
        Me.RuleComboBox.Size = New System.Drawing.Size(244, 21)
        Me.RuleComboBox.TabIndex = 1
        '
        'SettingsEditorForm
        '
        Me.Icon = New System.Drawing.Icon(AddInGlobalVariables.DalrefenQIconPath)
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(386, 588)
        Me.Controls.Add(Me.xml2ucdb)
        Me.Controls.Add(Me.OthersGroupBox)
        Me.Controls.Add(Me.OkButton)
        Me.Controls.Add(Me.CancelOpButton)
        Me.Controls.Add(Me.CoverageGroupBox)
        Me.Controls.Add(Me.ValidationGroupBox)
        Me.Controls.Add(Me.RuleGroupBox)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "SettingsEditorForm"
        Me.Text = "Settings"
        Me.ValidationGroupBox.ResumeLayout(False)
        Me.ValidationGroupBox.PerformLayout()
        Me.CoverageGroupBox.ResumeLayout(False)
        Me.CoverageGroupBox.PerformLayout()
        Me.OthersGroupBox.ResumeLayout(False)
        Me.OthersGroupBox.PerformLayout()
        Me.xml2ucdb.ResumeLayout(False)
        Me.xml2ucdb.PerformLayout()
        Me.RuleGroupBox.ResumeLayout(False)
        Me.RuleGroupBox.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
End Class
