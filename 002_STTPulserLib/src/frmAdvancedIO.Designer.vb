<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAdvancedIO
#Region "Windows Form Designer generated code "
    <System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        DoubleBufferedDGV(grdInstructions, True)
        grdInstructions.AutoGenerateColumns = False
    End Sub
    'Form overrides dispose to clean up the component list.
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
    Public WithEvents cmdSaveResults As System.Windows.Forms.Button
    Public WithEvents chkRepeat As System.Windows.Forms.CheckBox
    Public WithEvents cmdRun As System.Windows.Forms.Button
    Public WithEvents cmdClose As System.Windows.Forms.Button
    Public WithEvents cmdInsert As System.Windows.Forms.Button
    Public WithEvents cmdRemove As System.Windows.Forms.Button
    Public WithEvents cmdAdd As System.Windows.Forms.Button
    Public cmdlgOpen As System.Windows.Forms.OpenFileDialog
    Public cmdlgSave As System.Windows.Forms.SaveFileDialog
    Public WithEvents flst As System.Windows.Forms.ListBox
    Public WithEvents cmdSaveAs As System.Windows.Forms.Button
    Public WithEvents cmdSave As System.Windows.Forms.Button
    Public WithEvents cmdOpen As System.Windows.Forms.Button
    Public WithEvents lstResult As System.Windows.Forms.ListBox
    Public WithEvents grdInstructions As System.Windows.Forms.DataGridView
    Public WithEvents lblExeTime As System.Windows.Forms.Label
    Public WithEvents lblCapExeTime As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAdvancedIO))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmdSaveResults = New System.Windows.Forms.Button()
        Me.chkRepeat = New System.Windows.Forms.CheckBox()
        Me.cmdRun = New System.Windows.Forms.Button()
        Me.cmdClose = New System.Windows.Forms.Button()
        Me.cmdInsert = New System.Windows.Forms.Button()
        Me.cmdRemove = New System.Windows.Forms.Button()
        Me.cmdAdd = New System.Windows.Forms.Button()
        Me.cmdlgOpen = New System.Windows.Forms.OpenFileDialog()
        Me.cmdlgSave = New System.Windows.Forms.SaveFileDialog()
        Me.flst = New System.Windows.Forms.ListBox()
        Me.cmdSaveAs = New System.Windows.Forms.Button()
        Me.cmdSave = New System.Windows.Forms.Button()
        Me.cmdOpen = New System.Windows.Forms.Button()
        Me.lstResult = New System.Windows.Forms.ListBox()
        Me.grdInstructions = New System.Windows.Forms.DataGridView()
        Me.lblExeTime = New System.Windows.Forms.Label()
        Me.lblCapExeTime = New System.Windows.Forms.Label()
        CType(Me.grdInstructions, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmdSaveResults
        '
        Me.cmdSaveResults.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdSaveResults.BackColor = System.Drawing.SystemColors.Control
        Me.cmdSaveResults.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdSaveResults.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSaveResults.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdSaveResults.Location = New System.Drawing.Point(365, 404)
        Me.cmdSaveResults.Name = "cmdSaveResults"
        Me.cmdSaveResults.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdSaveResults.Size = New System.Drawing.Size(105, 21)
        Me.cmdSaveResults.TabIndex = 7
        Me.cmdSaveResults.Text = "Save Results"
        Me.cmdSaveResults.UseVisualStyleBackColor = True
        '
        'chkRepeat
        '
        Me.chkRepeat.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkRepeat.BackColor = System.Drawing.SystemColors.Control
        Me.chkRepeat.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkRepeat.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkRepeat.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkRepeat.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkRepeat.Location = New System.Drawing.Point(404, 279)
        Me.chkRepeat.Name = "chkRepeat"
        Me.chkRepeat.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkRepeat.Size = New System.Drawing.Size(125, 15)
        Me.chkRepeat.TabIndex = 13
        Me.chkRepeat.Text = "Repeat"
        Me.chkRepeat.UseVisualStyleBackColor = False
        '
        'cmdRun
        '
        Me.cmdRun.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdRun.BackColor = System.Drawing.SystemColors.Control
        Me.cmdRun.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdRun.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdRun.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdRun.Location = New System.Drawing.Point(406, 255)
        Me.cmdRun.Name = "cmdRun"
        Me.cmdRun.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdRun.Size = New System.Drawing.Size(125, 23)
        Me.cmdRun.TabIndex = 3
        Me.cmdRun.Text = "Run"
        Me.cmdRun.UseVisualStyleBackColor = True
        '
        'cmdClose
        '
        Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClose.BackColor = System.Drawing.SystemColors.Control
        Me.cmdClose.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdClose.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdClose.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdClose.Location = New System.Drawing.Point(546, 390)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdClose.Size = New System.Drawing.Size(111, 35)
        Me.cmdClose.TabIndex = 8
        Me.cmdClose.Text = "Close"
        Me.cmdClose.UseVisualStyleBackColor = True
        '
        'cmdInsert
        '
        Me.cmdInsert.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdInsert.BackColor = System.Drawing.SystemColors.Control
        Me.cmdInsert.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdInsert.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdInsert.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdInsert.Location = New System.Drawing.Point(130, 255)
        Me.cmdInsert.Name = "cmdInsert"
        Me.cmdInsert.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdInsert.Size = New System.Drawing.Size(125, 23)
        Me.cmdInsert.TabIndex = 1
        Me.cmdInsert.Text = "Insert"
        Me.cmdInsert.UseVisualStyleBackColor = True
        '
        'cmdRemove
        '
        Me.cmdRemove.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdRemove.BackColor = System.Drawing.SystemColors.Control
        Me.cmdRemove.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdRemove.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdRemove.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdRemove.Location = New System.Drawing.Point(258, 255)
        Me.cmdRemove.Name = "cmdRemove"
        Me.cmdRemove.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdRemove.Size = New System.Drawing.Size(125, 23)
        Me.cmdRemove.TabIndex = 2
        Me.cmdRemove.Text = "Remove"
        Me.cmdRemove.UseVisualStyleBackColor = True
        '
        'cmdAdd
        '
        Me.cmdAdd.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdAdd.BackColor = System.Drawing.SystemColors.Control
        Me.cmdAdd.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdAdd.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAdd.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAdd.Location = New System.Drawing.Point(2, 255)
        Me.cmdAdd.Name = "cmdAdd"
        Me.cmdAdd.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdAdd.Size = New System.Drawing.Size(125, 23)
        Me.cmdAdd.TabIndex = 0
        Me.cmdAdd.Text = "Add"
        Me.cmdAdd.UseVisualStyleBackColor = True
        '
        'cmdlgOpen
        '
        Me.cmdlgOpen.Filter = "*.CSV| *.CSV"
        '
        'cmdlgSave
        '
        Me.cmdlgSave.Filter = "*.CSV| *.CSV"
        '
        'flst
        '
        Me.flst.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.flst.ItemHeight = 14
        Me.flst.Location = New System.Drawing.Point(534, 31)
        Me.flst.Name = "flst"
        Me.flst.Size = New System.Drawing.Size(123, 172)
        Me.flst.TabIndex = 14
        '
        'cmdSaveAs
        '
        Me.cmdSaveAs.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdSaveAs.BackColor = System.Drawing.SystemColors.Control
        Me.cmdSaveAs.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdSaveAs.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSaveAs.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdSaveAs.Location = New System.Drawing.Point(534, 230)
        Me.cmdSaveAs.Name = "cmdSaveAs"
        Me.cmdSaveAs.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdSaveAs.Size = New System.Drawing.Size(123, 21)
        Me.cmdSaveAs.TabIndex = 6
        Me.cmdSaveAs.Text = "Save As"
        Me.cmdSaveAs.UseVisualStyleBackColor = True
        '
        'cmdSave
        '
        Me.cmdSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdSave.BackColor = System.Drawing.SystemColors.Control
        Me.cmdSave.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdSave.Enabled = False
        Me.cmdSave.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSave.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdSave.Location = New System.Drawing.Point(534, 207)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdSave.Size = New System.Drawing.Size(123, 21)
        Me.cmdSave.TabIndex = 5
        Me.cmdSave.Text = "Save"
        Me.cmdSave.UseVisualStyleBackColor = True
        '
        'cmdOpen
        '
        Me.cmdOpen.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOpen.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOpen.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOpen.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOpen.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOpen.Location = New System.Drawing.Point(534, 4)
        Me.cmdOpen.Name = "cmdOpen"
        Me.cmdOpen.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOpen.Size = New System.Drawing.Size(123, 21)
        Me.cmdOpen.TabIndex = 4
        Me.cmdOpen.Text = "Change Folder"
        Me.cmdOpen.UseVisualStyleBackColor = True
        '
        'lstResult
        '
        Me.lstResult.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lstResult.BackColor = System.Drawing.SystemColors.Window
        Me.lstResult.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstResult.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstResult.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstResult.ItemHeight = 14
        Me.lstResult.Location = New System.Drawing.Point(2, 281)
        Me.lstResult.Name = "lstResult"
        Me.lstResult.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstResult.Size = New System.Drawing.Size(357, 144)
        Me.lstResult.TabIndex = 9
        '
        'grdInstructions
        '
        Me.grdInstructions.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grdInstructions.Location = New System.Drawing.Point(2, 4)
        Me.grdInstructions.Name = "grdInstructions"
        Me.grdInstructions.Size = New System.Drawing.Size(529, 248)
        Me.grdInstructions.TabIndex = 14
        '
        'lblExeTime
        '
        Me.lblExeTime.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblExeTime.BackColor = System.Drawing.SystemColors.Window
        Me.lblExeTime.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblExeTime.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblExeTime.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblExeTime.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblExeTime.Location = New System.Drawing.Point(454, 295)
        Me.lblExeTime.Name = "lblExeTime"
        Me.lblExeTime.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblExeTime.Size = New System.Drawing.Size(75, 19)
        Me.lblExeTime.TabIndex = 12
        '
        'lblCapExeTime
        '
        Me.lblCapExeTime.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblCapExeTime.AutoSize = True
        Me.lblCapExeTime.BackColor = System.Drawing.SystemColors.Control
        Me.lblCapExeTime.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCapExeTime.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCapExeTime.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCapExeTime.Location = New System.Drawing.Point(404, 297)
        Me.lblCapExeTime.Name = "lblCapExeTime"
        Me.lblCapExeTime.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCapExeTime.Size = New System.Drawing.Size(55, 14)
        Me.lblCapExeTime.TabIndex = 11
        Me.lblCapExeTime.Text = "Time (mS)"
        '
        'frmAdvancedIO
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(664, 433)
        Me.Controls.Add(Me.cmdSaveResults)
        Me.Controls.Add(Me.chkRepeat)
        Me.Controls.Add(Me.cmdRun)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.cmdInsert)
        Me.Controls.Add(Me.cmdRemove)
        Me.Controls.Add(Me.cmdAdd)
        Me.Controls.Add(Me.flst)
        Me.Controls.Add(Me.cmdSaveAs)
        Me.Controls.Add(Me.cmdSave)
        Me.Controls.Add(Me.cmdOpen)
        Me.Controls.Add(Me.lstResult)
        Me.Controls.Add(Me.grdInstructions)
        Me.Controls.Add(Me.lblExeTime)
        Me.Controls.Add(Me.lblCapExeTime)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(4, 23)
        Me.Name = "frmAdvancedIO"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text = "Advanced I/O"
        CType(Me.grdInstructions, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region
End Class
