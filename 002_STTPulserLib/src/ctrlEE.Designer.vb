<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctrlEE
    Inherits System.Windows.Forms.UserControl
#Region "Windows Form Designer generated code "
	'UserControl overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Friend WithEvents cmdBackupAll As System.Windows.Forms.Button
	Friend WithEvents btnEERead As System.Windows.Forms.Button
	Friend WithEvents btnCopy As System.Windows.Forms.Button
	Friend WithEvents cmdEraseEE As System.Windows.Forms.Button
	Friend WithEvents btnEEWrite As System.Windows.Forms.Button
	Friend WithEvents cmdEEBackup As System.Windows.Forms.Button
	Friend WithEvents chkEEFile As System.Windows.Forms.CheckBox
	Friend WithEvents cmbEEPROM As System.Windows.Forms.ComboBox
	Friend WithEvents grpEE As System.Windows.Forms.GroupBox
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.btnCopy = New System.Windows.Forms.Button()
        Me.grpEE = New System.Windows.Forms.GroupBox()
        Me.grdEEPROM = New System.Windows.Forms.DataGridView()
        Me.clmField = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.clmWrite = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.clmRead = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.cmdBackupAll = New System.Windows.Forms.Button()
        Me.btnEERead = New System.Windows.Forms.Button()
        Me.cmdEraseEE = New System.Windows.Forms.Button()
        Me.btnEEWrite = New System.Windows.Forms.Button()
        Me.cmdEEBackup = New System.Windows.Forms.Button()
        Me.chkEEFile = New System.Windows.Forms.CheckBox()
        Me.cmbEEPROM = New System.Windows.Forms.ComboBox()
        Me.grpEE.SuspendLayout()
        CType(Me.grdEEPROM, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnCopy
        '
        Me.btnCopy.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.btnCopy.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnCopy.Location = New System.Drawing.Point(195, 399)
        Me.btnCopy.Name = "btnCopy"
        Me.btnCopy.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnCopy.Size = New System.Drawing.Size(41, 25)
        Me.btnCopy.TabIndex = 3
        Me.btnCopy.TabStop = False
        Me.btnCopy.Text = "<--"
        Me.ToolTip1.SetToolTip(Me.btnCopy, "Copy Read to Write Column")
        Me.btnCopy.UseVisualStyleBackColor = True
        '
        'grpEE
        '
        Me.grpEE.Controls.Add(Me.grdEEPROM)
        Me.grpEE.Controls.Add(Me.cmdBackupAll)
        Me.grpEE.Controls.Add(Me.btnEERead)
        Me.grpEE.Controls.Add(Me.btnCopy)
        Me.grpEE.Controls.Add(Me.cmdEraseEE)
        Me.grpEE.Controls.Add(Me.btnEEWrite)
        Me.grpEE.Controls.Add(Me.cmdEEBackup)
        Me.grpEE.Controls.Add(Me.chkEEFile)
        Me.grpEE.Controls.Add(Me.cmbEEPROM)
        Me.grpEE.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpEE.Location = New System.Drawing.Point(0, 0)
        Me.grpEE.Name = "grpEE"
        Me.grpEE.Padding = New System.Windows.Forms.Padding(0)
        Me.grpEE.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.grpEE.Size = New System.Drawing.Size(308, 454)
        Me.grpEE.TabIndex = 0
        Me.grpEE.TabStop = False
        Me.grpEE.Text = "EEPROM"
        '
        'grdEEPROM
        '
        Me.grdEEPROM.AllowUserToAddRows = False
        Me.grdEEPROM.AllowUserToDeleteRows = False
        Me.grdEEPROM.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grdEEPROM.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdEEPROM.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.clmField, Me.clmWrite, Me.clmRead})
        Me.grdEEPROM.Location = New System.Drawing.Point(6, 37)
        Me.grdEEPROM.Name = "grdEEPROM"
        Me.grdEEPROM.RowHeadersVisible = False
        Me.grdEEPROM.RowTemplate.Height = 18
        Me.grdEEPROM.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.grdEEPROM.Size = New System.Drawing.Size(294, 356)
        Me.grdEEPROM.TabIndex = 30
        '
        'clmField
        '
        Me.clmField.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.clmField.DataPropertyName = "Field"
        Me.clmField.FillWeight = 50.0!
        Me.clmField.HeaderText = "Field"
        Me.clmField.Name = "clmField"
        Me.clmField.ReadOnly = True
        Me.clmField.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'clmWrite
        '
        Me.clmWrite.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.clmWrite.DataPropertyName = "Write"
        Me.clmWrite.FillWeight = 25.0!
        Me.clmWrite.HeaderText = "Write"
        Me.clmWrite.Name = "clmWrite"
        Me.clmWrite.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'clmRead
        '
        Me.clmRead.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.clmRead.DataPropertyName = "Read"
        Me.clmRead.FillWeight = 25.0!
        Me.clmRead.HeaderText = "Read"
        Me.clmRead.Name = "clmRead"
        Me.clmRead.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'cmdBackupAll
        '
        Me.cmdBackupAll.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.cmdBackupAll.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdBackupAll.Location = New System.Drawing.Point(5, 421)
        Me.cmdBackupAll.Name = "cmdBackupAll"
        Me.cmdBackupAll.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdBackupAll.Size = New System.Drawing.Size(67, 25)
        Me.cmdBackupAll.TabIndex = 1
        Me.cmdBackupAll.Text = "Backup All"
        Me.cmdBackupAll.UseVisualStyleBackColor = True
        '
        'btnEERead
        '
        Me.btnEERead.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.btnEERead.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnEERead.Location = New System.Drawing.Point(235, 399)
        Me.btnEERead.Name = "btnEERead"
        Me.btnEERead.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnEERead.Size = New System.Drawing.Size(67, 25)
        Me.btnEERead.TabIndex = 2
        Me.btnEERead.Text = "Read"
        Me.btnEERead.UseVisualStyleBackColor = True
        '
        'cmdEraseEE
        '
        Me.cmdEraseEE.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.cmdEraseEE.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdEraseEE.Location = New System.Drawing.Point(129, 425)
        Me.cmdEraseEE.Name = "cmdEraseEE"
        Me.cmdEraseEE.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdEraseEE.Size = New System.Drawing.Size(99, 25)
        Me.cmdEraseEE.TabIndex = 7
        Me.cmdEraseEE.Text = "Erase EE"
        Me.cmdEraseEE.UseVisualStyleBackColor = True
        '
        'btnEEWrite
        '
        Me.btnEEWrite.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.btnEEWrite.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnEEWrite.Location = New System.Drawing.Point(129, 399)
        Me.btnEEWrite.Name = "btnEEWrite"
        Me.btnEEWrite.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnEEWrite.Size = New System.Drawing.Size(67, 25)
        Me.btnEEWrite.TabIndex = 6
        Me.btnEEWrite.Text = "Write"
        Me.btnEEWrite.UseVisualStyleBackColor = True
        '
        'cmdEEBackup
        '
        Me.cmdEEBackup.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.cmdEEBackup.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdEEBackup.Location = New System.Drawing.Point(5, 397)
        Me.cmdEEBackup.Name = "cmdEEBackup"
        Me.cmdEEBackup.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdEEBackup.Size = New System.Drawing.Size(67, 25)
        Me.cmdEEBackup.TabIndex = 5
        Me.cmdEEBackup.Text = "Backup"
        Me.cmdEEBackup.UseVisualStyleBackColor = True
        '
        'chkEEFile
        '
        Me.chkEEFile.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.chkEEFile.BackColor = System.Drawing.SystemColors.Control
        Me.chkEEFile.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkEEFile.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkEEFile.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkEEFile.Location = New System.Drawing.Point(81, 405)
        Me.chkEEFile.Name = "chkEEFile"
        Me.chkEEFile.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkEEFile.Size = New System.Drawing.Size(42, 19)
        Me.chkEEFile.TabIndex = 4
        Me.chkEEFile.Text = "File"
        Me.chkEEFile.UseVisualStyleBackColor = False
        '
        'cmbEEPROM
        '
        Me.cmbEEPROM.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbEEPROM.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbEEPROM.Location = New System.Drawing.Point(6, 14)
        Me.cmbEEPROM.Name = "cmbEEPROM"
        Me.cmbEEPROM.Size = New System.Drawing.Size(294, 22)
        Me.cmbEEPROM.TabIndex = 9
        '
        'ctrlEE
        '
        Me.Controls.Add(Me.grpEE)
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "ctrlEE"
        Me.Size = New System.Drawing.Size(308, 454)
        Me.grpEE.ResumeLayout(False)
        CType(Me.grdEEPROM, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents grdEEPROM As System.Windows.Forms.DataGridView
    Friend WithEvents clmField As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents clmWrite As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents clmRead As System.Windows.Forms.DataGridViewTextBoxColumn
#End Region
End Class
