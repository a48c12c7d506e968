Partial Class ValidationReportForm
    Inherits CustomizedForm

    Friend WithEvents InfoLabel As System.Windows.Forms.Label
    Friend WithEvents ErrorLabel As System.Windows.Forms.Label
    Friend WithEvents WarningLabel As System.Windows.Forms.Label
    Friend WithEvents DisplayInfoTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ErrWarnDataGridView As System.Windows.Forms.DataGridView
    Friend WithEvents ReValidateButton As System.Windows.Forms.Button
    Friend WithEvents ValidationFormStatusStrip As System.Windows.Forms.StatusStrip
    Friend WithEvents ValidationStatusLabel As System.Windows.Forms.ToolStripStatusLabel

    Private Sub InitializeComponent()
        Dim DataGridViewCellStyleOne As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyleTwo As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.InfoLabel = New System.Windows.Forms.Label
        Me.ErrorLabel = New System.Windows.Forms.Label
        Me.WarningLabel = New System.Windows.Forms.Label
        Me.DisplayInfoTextBox = New System.Windows.Forms.TextBox
        Me.ErrWarnDataGridView = New System.Windows.Forms.DataGridView
        Me.ReValidateButton = New System.Windows.Forms.Button
        Me.ValidationFormStatusStrip = New System.Windows.Forms.StatusStrip
        Me.ValidationStatusLabel = New System.Windows.Forms.ToolStripStatusLabel
        Me.Type = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Number = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Description = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.SheetName = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Row = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column = New System.Windows.Forms.DataGridViewTextBoxColumn
        CType(Me.ErrWarnDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ValidationFormStatusStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        'InfoLabel
        '
        Me.InfoLabel.AutoSize = True
        Me.InfoLabel.BackColor = System.Drawing.SystemColors.Control
        Me.InfoLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.InfoLabel.Location = New System.Drawing.Point(9, 17)
        Me.InfoLabel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.InfoLabel.Name = "InfoLabel"
        Me.InfoLabel.Size = New System.Drawing.Size(25, 13)
        Me.InfoLabel.TabIndex = 0
        Me.InfoLabel.Text = "Info"
        '
        'ErrorLabel
        '
        Me.ErrorLabel.AutoSize = True
        Me.ErrorLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ErrorLabel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ErrorLabel.Location = New System.Drawing.Point(56, 17)
        Me.ErrorLabel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.ErrorLabel.Name = "ErrorLabel"
        Me.ErrorLabel.Size = New System.Drawing.Size(34, 13)
        Me.ErrorLabel.TabIndex = 1
        Me.ErrorLabel.Text = "Errors"
        '
        'WarningLabel
        '
        Me.WarningLabel.AutoSize = True
        Me.WarningLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.WarningLabel.Location = New System.Drawing.Point(112, 17)
        Me.WarningLabel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.WarningLabel.Name = "WarningLabel"
        Me.WarningLabel.Size = New System.Drawing.Size(52, 13)
        Me.WarningLabel.TabIndex = 2
        Me.WarningLabel.Text = "Warnings"
        '
        'DisplayInfoTextBox
        '
        Me.DisplayInfoTextBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DisplayInfoTextBox.Location = New System.Drawing.Point(9, 42)
        Me.DisplayInfoTextBox.Margin = New System.Windows.Forms.Padding(2)
        Me.DisplayInfoTextBox.Multiline = True
        Me.DisplayInfoTextBox.Name = "DisplayInfoTextBox"
        Me.DisplayInfoTextBox.ReadOnly = True
        Me.DisplayInfoTextBox.Size = New System.Drawing.Size(566, 331)
        Me.DisplayInfoTextBox.TabIndex = 3
        Me.DisplayInfoTextBox.Visible = False
        '
        'ErrWarnDataGridView
        '
        Me.ErrWarnDataGridView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ErrWarnDataGridView.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.DisplayedCellsExceptHeaders
        Me.ErrWarnDataGridView.BackgroundColor = System.Drawing.SystemColors.ButtonHighlight
        DataGridViewCellStyleOne.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyleOne.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyleOne.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyleOne.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyleOne.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyleOne.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyleOne.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ErrWarnDataGridView.ColumnHeadersDefaultCellStyle = DataGridViewCellStyleOne
        Me.ErrWarnDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.ErrWarnDataGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Type, Me.Number, Me.Description, Me.SheetName, Me.Row, Me.Column})
        DataGridViewCellStyleTwo.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyleTwo.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyleTwo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyleTwo.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyleTwo.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyleTwo.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyleTwo.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.ErrWarnDataGridView.DefaultCellStyle = DataGridViewCellStyleTwo
        Me.ErrWarnDataGridView.Location = New System.Drawing.Point(10, 43)
        Me.ErrWarnDataGridView.Name = "ErrWarnDataGridView"
        Me.ErrWarnDataGridView.ReadOnly = True
        Me.ErrWarnDataGridView.RowHeadersVisible = False
        Me.ErrWarnDataGridView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.ErrWarnDataGridView.ShowCellErrors = False
        Me.ErrWarnDataGridView.Size = New System.Drawing.Size(658, 332)
        Me.ErrWarnDataGridView.TabIndex = 3
        '
        'ReValidateButton
        '
        Me.ReValidateButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ReValidateButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ReValidateButton.Location = New System.Drawing.Point(433, 12)
        Me.ReValidateButton.Name = "ReValidateButton"
        Me.ReValidateButton.Size = New System.Drawing.Size(234, 25)
        Me.ReValidateButton.TabIndex = 4
        Me.ReValidateButton.Text = "Start Validation"
        Me.ReValidateButton.UseVisualStyleBackColor = True
        '
        'ValidationFormStatusStrip
        '
        Me.ValidationFormStatusStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ValidationStatusLabel})
        Me.ValidationFormStatusStrip.Location = New System.Drawing.Point(0, 380)
        Me.ValidationFormStatusStrip.Name = "ValidationFormStatusStrip"
        Me.ValidationFormStatusStrip.Size = New System.Drawing.Size(677, 22)
        Me.ValidationFormStatusStrip.TabIndex = 6
        Me.ValidationFormStatusStrip.Text = "StatusStrip1"
        '
        'ValidationStatusLabel
        '
        Me.ValidationStatusLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ValidationStatusLabel.Name = "ValidationStatusLabel"
        Me.ValidationStatusLabel.Size = New System.Drawing.Size(34, 17)
        Me.ValidationStatusLabel.Text = "label"
        '
        'Type
        '
        Me.Type.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.Type.Frozen = True
        Me.Type.HeaderText = ""
        Me.Type.MinimumWidth = 40
        Me.Type.Name = "Type"
        Me.Type.ReadOnly = True
        Me.Type.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Type.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Type.ToolTipText = "Error Or Warning"
        Me.Type.Width = 40
        '
        'Number
        '
        Me.Number.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.Number.Frozen = True
        Me.Number.HeaderText = "#"
        Me.Number.MinimumWidth = 30
        Me.Number.Name = "Number"
        Me.Number.ReadOnly = True
        Me.Number.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Number.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Number.ToolTipText = "Number of the Error or Warning"
        Me.Number.Width = 30
        '
        'Description
        '
        Me.Description.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.Description.HeaderText = "Description"
        Me.Description.MinimumWidth = 400
        Me.Description.Name = "Description"
        Me.Description.ReadOnly = True
        Me.Description.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.Description.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Description.ToolTipText = "Error Or Warning Discription"
        Me.Description.Width = 400
        '
        'SheetName
        '
        Me.SheetName.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.SheetName.HeaderText = "Sheet Name"
        Me.SheetName.MinimumWidth = 100
        Me.SheetName.Name = "SheetName"
        Me.SheetName.ReadOnly = True
        Me.SheetName.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.SheetName.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.SheetName.ToolTipText = "The name of the sheet where the error appears"
        '
        'Row
        '
        Me.Row.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.Row.HeaderText = "Row"
        Me.Row.MinimumWidth = 35
        Me.Row.Name = "Row"
        Me.Row.ReadOnly = True
        Me.Row.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Row.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Row.ToolTipText = "Error Or Warning Row"
        Me.Row.Width = 35
        '
        'Column
        '
        Me.Column.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.Column.HeaderText = "Column"
        Me.Column.MinimumWidth = 50
        Me.Column.Name = "Column"
        Me.Column.ReadOnly = True
        Me.Column.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Column.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column.ToolTipText = "Error Or Warning Columns"
        Me.Column.Width = 50
        '
        'ValidationReportForm
        '
        Me.Icon = New System.Drawing.Icon(AddInGlobalVariables.DalrefenQIconPath)
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(677, 402)
        Me.Controls.Add(Me.ValidationFormStatusStrip)
        Me.Controls.Add(Me.ReValidateButton)
        Me.Controls.Add(Me.ErrWarnDataGridView)
        Me.Controls.Add(Me.DisplayInfoTextBox)
        Me.Controls.Add(Me.WarningLabel)
        Me.Controls.Add(Me.ErrorLabel)
        Me.Controls.Add(Me.InfoLabel)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.Name = "ValidationReportForm"
        Me.Text = "Validation Log"
        CType(Me.ErrWarnDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ValidationFormStatusStrip.ResumeLayout(False)
        Me.ValidationFormStatusStrip.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Type As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Number As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Description As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SheetName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Row As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
