<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class ctrlReg
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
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
    Friend WithEvents txtWriteReg As System.Windows.Forms.TextBox
    Friend WithEvents cmdWriteReg As System.Windows.Forms.Button
    Friend WithEvents cmbRegisterSelect As System.Windows.Forms.ComboBox
    Friend WithEvents cmdRegisterRefresh As System.Windows.Forms.Button
    Friend WithEvents cmdRegisterSet As System.Windows.Forms.Button
    Friend WithEvents chkRegImage As System.Windows.Forms.CheckBox
    Friend WithEvents chkSetMultiple As System.Windows.Forms.CheckBox
    Friend WithEvents lblCalReadReg As System.Windows.Forms.Label
    Friend WithEvents lblValRead As System.Windows.Forms.Label
    Friend WithEvents lblBitDescription As System.Windows.Forms.Label
    Friend WithEvents Frame1 As System.Windows.Forms.GroupBox
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Frame1 = New System.Windows.Forms.GroupBox()
        Me.grdFECtlReg = New System.Windows.Forms.DataGridView()
        Me.txtWriteReg = New System.Windows.Forms.TextBox()
        Me.cmdWriteReg = New System.Windows.Forms.Button()
        Me.cmbRegisterSelect = New System.Windows.Forms.ComboBox()
        Me.cmdRegisterRefresh = New System.Windows.Forms.Button()
        Me.cmdRegisterSet = New System.Windows.Forms.Button()
        Me.chkRegImage = New System.Windows.Forms.CheckBox()
        Me.chkSetMultiple = New System.Windows.Forms.CheckBox()
        Me.lblCalReadReg = New System.Windows.Forms.Label()
        Me.lblValRead = New System.Windows.Forms.Label()
        Me.lblBitDescription = New System.Windows.Forms.Label()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.WR = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.colRD = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.Frame1.SuspendLayout()
        CType(Me.grdFECtlReg, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.SystemColors.Control
        Me.Frame1.Controls.Add(Me.grdFECtlReg)
        Me.Frame1.Controls.Add(Me.txtWriteReg)
        Me.Frame1.Controls.Add(Me.cmdWriteReg)
        Me.Frame1.Controls.Add(Me.cmbRegisterSelect)
        Me.Frame1.Controls.Add(Me.cmdRegisterRefresh)
        Me.Frame1.Controls.Add(Me.cmdRegisterSet)
        Me.Frame1.Controls.Add(Me.chkRegImage)
        Me.Frame1.Controls.Add(Me.chkSetMultiple)
        Me.Frame1.Controls.Add(Me.lblCalReadReg)
        Me.Frame1.Controls.Add(Me.lblValRead)
        Me.Frame1.Controls.Add(Me.lblBitDescription)
        Me.Frame1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Frame1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame1.Location = New System.Drawing.Point(0, 0)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(200, 449)
        Me.Frame1.TabIndex = 0
        Me.Frame1.TabStop = False
        Me.Frame1.Text = "Register Set Menu"
        '
        'grdFECtlReg
        '
        Me.grdFECtlReg.AllowUserToAddRows = False
        Me.grdFECtlReg.AllowUserToDeleteRows = False
        Me.grdFECtlReg.AllowUserToResizeColumns = False
        Me.grdFECtlReg.AllowUserToResizeRows = False
        Me.grdFECtlReg.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.grdFECtlReg.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdFECtlReg.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colName, Me.WR, Me.colRD})
        Me.grdFECtlReg.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.grdFECtlReg.Location = New System.Drawing.Point(6, 80)
        Me.grdFECtlReg.Name = "grdFECtlReg"
        Me.grdFECtlReg.RowHeadersVisible = False
        Me.grdFECtlReg.RowTemplate.Height = 20
        Me.grdFECtlReg.Size = New System.Drawing.Size(189, 296)
        Me.grdFECtlReg.TabIndex = 117
        '
        'txtWriteReg
        '
        Me.txtWriteReg.AcceptsReturn = True
        Me.txtWriteReg.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.txtWriteReg.BackColor = System.Drawing.SystemColors.Window
        Me.txtWriteReg.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtWriteReg.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtWriteReg.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtWriteReg.Location = New System.Drawing.Point(165, 422)
        Me.txtWriteReg.MaxLength = 0
        Me.txtWriteReg.Name = "txtWriteReg"
        Me.txtWriteReg.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtWriteReg.Size = New System.Drawing.Size(31, 20)
        Me.txtWriteReg.TabIndex = 11
        Me.txtWriteReg.Text = "0000"
        '
        'cmdWriteReg
        '
        Me.cmdWriteReg.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.cmdWriteReg.BackColor = System.Drawing.SystemColors.Control
        Me.cmdWriteReg.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdWriteReg.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdWriteReg.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdWriteReg.Location = New System.Drawing.Point(101, 422)
        Me.cmdWriteReg.Name = "cmdWriteReg"
        Me.cmdWriteReg.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdWriteReg.Size = New System.Drawing.Size(61, 19)
        Me.cmdWriteReg.TabIndex = 10
        Me.cmdWriteReg.Text = "Write"
        Me.cmdWriteReg.UseVisualStyleBackColor = True
        '
        'cmbRegisterSelect
        '
        Me.cmbRegisterSelect.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbRegisterSelect.BackColor = System.Drawing.SystemColors.Window
        Me.cmbRegisterSelect.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbRegisterSelect.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbRegisterSelect.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbRegisterSelect.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbRegisterSelect.Location = New System.Drawing.Point(6, 14)
        Me.cmbRegisterSelect.Name = "cmbRegisterSelect"
        Me.cmbRegisterSelect.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbRegisterSelect.Size = New System.Drawing.Size(191, 22)
        Me.cmbRegisterSelect.TabIndex = 5
        '
        'cmdRegisterRefresh
        '
        Me.cmdRegisterRefresh.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.cmdRegisterRefresh.BackColor = System.Drawing.SystemColors.Control
        Me.cmdRegisterRefresh.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdRegisterRefresh.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdRegisterRefresh.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdRegisterRefresh.Location = New System.Drawing.Point(101, 378)
        Me.cmdRegisterRefresh.Name = "cmdRegisterRefresh"
        Me.cmdRegisterRefresh.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdRegisterRefresh.Size = New System.Drawing.Size(95, 27)
        Me.cmdRegisterRefresh.TabIndex = 4
        Me.cmdRegisterRefresh.Text = "REFRESH"
        Me.cmdRegisterRefresh.UseVisualStyleBackColor = True
        '
        'cmdRegisterSet
        '
        Me.cmdRegisterSet.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.cmdRegisterSet.BackColor = System.Drawing.SystemColors.Control
        Me.cmdRegisterSet.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdRegisterSet.Enabled = False
        Me.cmdRegisterSet.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdRegisterSet.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdRegisterSet.Location = New System.Drawing.Point(5, 378)
        Me.cmdRegisterSet.Name = "cmdRegisterSet"
        Me.cmdRegisterSet.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdRegisterSet.Size = New System.Drawing.Size(95, 27)
        Me.cmdRegisterSet.TabIndex = 3
        Me.cmdRegisterSet.Text = "SET"
        Me.cmdRegisterSet.UseVisualStyleBackColor = True
        '
        'chkRegImage
        '
        Me.chkRegImage.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.chkRegImage.BackColor = System.Drawing.SystemColors.Control
        Me.chkRegImage.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkRegImage.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkRegImage.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkRegImage.Location = New System.Drawing.Point(5, 408)
        Me.chkRegImage.Name = "chkRegImage"
        Me.chkRegImage.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkRegImage.Size = New System.Drawing.Size(91, 17)
        Me.chkRegImage.TabIndex = 2
        Me.chkRegImage.Text = "Use RegImage"
        Me.chkRegImage.UseVisualStyleBackColor = False
        '
        'chkSetMultiple
        '
        Me.chkSetMultiple.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.chkSetMultiple.BackColor = System.Drawing.SystemColors.Control
        Me.chkSetMultiple.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkSetMultiple.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkSetMultiple.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkSetMultiple.Location = New System.Drawing.Point(5, 424)
        Me.chkSetMultiple.Name = "chkSetMultiple"
        Me.chkSetMultiple.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkSetMultiple.Size = New System.Drawing.Size(91, 17)
        Me.chkSetMultiple.TabIndex = 1
        Me.chkSetMultiple.Text = "Set Multiple"
        Me.chkSetMultiple.UseVisualStyleBackColor = False
        '
        'lblCalReadReg
        '
        Me.lblCalReadReg.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.lblCalReadReg.AutoSize = True
        Me.lblCalReadReg.BackColor = System.Drawing.SystemColors.Control
        Me.lblCalReadReg.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCalReadReg.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCalReadReg.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCalReadReg.Location = New System.Drawing.Point(103, 408)
        Me.lblCalReadReg.Name = "lblCalReadReg"
        Me.lblCalReadReg.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCalReadReg.Size = New System.Drawing.Size(61, 14)
        Me.lblCalReadReg.TabIndex = 9
        Me.lblCalReadReg.Text = "Read (hex)"
        '
        'lblValRead
        '
        Me.lblValRead.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.lblValRead.BackColor = System.Drawing.SystemColors.Window
        Me.lblValRead.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblValRead.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblValRead.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblValRead.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblValRead.Location = New System.Drawing.Point(165, 406)
        Me.lblValRead.Name = "lblValRead"
        Me.lblValRead.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblValRead.Size = New System.Drawing.Size(31, 15)
        Me.lblValRead.TabIndex = 8
        Me.lblValRead.Text = "8888"
        '
        'lblBitDescription
        '
        Me.lblBitDescription.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblBitDescription.BackColor = System.Drawing.SystemColors.Window
        Me.lblBitDescription.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblBitDescription.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblBitDescription.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBitDescription.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblBitDescription.Location = New System.Drawing.Point(6, 38)
        Me.lblBitDescription.Name = "lblBitDescription"
        Me.lblBitDescription.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblBitDescription.Size = New System.Drawing.Size(191, 39)
        Me.lblBitDescription.TabIndex = 7
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DataGridViewTextBoxColumn1.DataPropertyName = "BitName"
        Me.DataGridViewTextBoxColumn1.HeaderText = "Name"
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.ReadOnly = True
        '
        'colName
        '
        Me.colName.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.colName.DataPropertyName = "BitName"
        Me.colName.HeaderText = "Name"
        Me.colName.Name = "colName"
        Me.colName.ReadOnly = True
        Me.colName.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'WR
        '
        Me.WR.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader
        Me.WR.DataPropertyName = "Wr"
        Me.WR.HeaderText = "WR"
        Me.WR.Name = "WR"
        Me.WR.Width = 30
        '
        'colRD
        '
        Me.colRD.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader
        Me.colRD.DataPropertyName = "RD"
        Me.colRD.HeaderText = "RD"
        Me.colRD.Name = "colRD"
        Me.colRD.Width = 27
        '
        'ctrlReg
        '
        Me.Controls.Add(Me.Frame1)
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "ctrlReg"
        Me.Size = New System.Drawing.Size(200, 449)
        Me.Frame1.ResumeLayout(False)
        Me.Frame1.PerformLayout()
        CType(Me.grdFECtlReg, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents grdFECtlReg As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents WR As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents colRD As System.Windows.Forms.DataGridViewCheckBoxColumn
End Class
