<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSTTRAMCTRL
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(Disposing)
    End Sub
    Private components As System.ComponentModel.IContainer
    Public WithEvents cmdCalAmp As System.Windows.Forms.Button
    Public WithEvents txtCalAmpG As System.Windows.Forms.TextBox
    Public WithEvents cmdCalibrateVBias As System.Windows.Forms.Button
    Public WithEvents txtPulserVBiasCal As System.Windows.Forms.TextBox
    Public WithEvents lstCalibrateQSTVOffset As System.Windows.Forms.ListBox
    Public WithEvents txtQSTVOffs As System.Windows.Forms.TextBox
    Public WithEvents cmdCalibrateQSTOffs As System.Windows.Forms.Button
    Public ToolTip1 As System.Windows.Forms.ToolTip
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSTTRAMCTRL))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
        Me.txtQSTVOffs = New System.Windows.Forms.TextBox
        Me.txtCalAmpG = New System.Windows.Forms.TextBox
        Me.cmdCalAmp = New System.Windows.Forms.Button
        Me.cmdCalibrateVBias = New System.Windows.Forms.Button
        Me.txtPulserVBiasCal = New System.Windows.Forms.TextBox
        Me.lstCalibrateQSTVOffset = New System.Windows.Forms.ListBox
        Me.cmdCalibrateQSTOffs = New System.Windows.Forms.Button
        Me.cmdAutoCalVOffs = New System.Windows.Forms.Button
        Me.txtAutoCalAt = New System.Windows.Forms.TextBox
        Me.cmbPulserDacCal = New System.Windows.Forms.ComboBox
        Me.txt2PtDACCal = New System.Windows.Forms.TextBox
        Me.cmdCalVDep = New System.Windows.Forms.Button
        Me.cmdCalVAdj = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'txtQSTVOffs
        '
        Me.txtQSTVOffs.AcceptsReturn = True
        Me.txtQSTVOffs.BackColor = System.Drawing.SystemColors.Window
        Me.txtQSTVOffs.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtQSTVOffs.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtQSTVOffs.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtQSTVOffs.Location = New System.Drawing.Point(166, 141)
        Me.txtQSTVOffs.MaxLength = 0
        Me.txtQSTVOffs.Name = "txtQSTVOffs"
        Me.txtQSTVOffs.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtQSTVOffs.Size = New System.Drawing.Size(103, 20)
        Me.txtQSTVOffs.TabIndex = 1
        Me.txtQSTVOffs.Text = "-500;500;10;50"
        Me.ToolTip1.SetToolTip(Me.txtQSTVOffs, "from; to; increment; skip +/- range")
        '
        'txtCalAmpG
        '
        Me.txtCalAmpG.AcceptsReturn = True
        Me.txtCalAmpG.BackColor = System.Drawing.SystemColors.Window
        Me.txtCalAmpG.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtCalAmpG.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCalAmpG.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtCalAmpG.Location = New System.Drawing.Point(166, 232)
        Me.txtCalAmpG.MaxLength = 0
        Me.txtCalAmpG.Name = "txtCalAmpG"
        Me.txtCalAmpG.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtCalAmpG.Size = New System.Drawing.Size(103, 20)
        Me.txtCalAmpG.TabIndex = 5
        Me.txtCalAmpG.Text = "-0.2;0.2;0.01;0.01"
        Me.ToolTip1.SetToolTip(Me.txtCalAmpG, "from ma; to mA; inc (mA); skip range +/-(mA)")
        '
        'cmdCalAmp
        '
        Me.cmdCalAmp.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCalAmp.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCalAmp.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCalAmp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCalAmp.Location = New System.Drawing.Point(4, 227)
        Me.cmdCalAmp.Name = "cmdCalAmp"
        Me.cmdCalAmp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCalAmp.Size = New System.Drawing.Size(156, 27)
        Me.cmdCalAmp.TabIndex = 6
        Me.cmdCalAmp.Text = "Calibrate Amp Gain (@ mA)"
        Me.cmdCalAmp.UseVisualStyleBackColor = True
        '
        'cmdCalibrateVBias
        '
        Me.cmdCalibrateVBias.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCalibrateVBias.Location = New System.Drawing.Point(4, 27)
        Me.cmdCalibrateVBias.Name = "cmdCalibrateVBias"
        Me.cmdCalibrateVBias.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCalibrateVBias.Size = New System.Drawing.Size(156, 27)
        Me.cmdCalibrateVBias.TabIndex = 4
        Me.cmdCalibrateVBias.Text = "Calibrate Pulser Bias (DAC)"
        Me.cmdCalibrateVBias.UseVisualStyleBackColor = True
        '
        'txtPulserVBiasCal
        '
        Me.txtPulserVBiasCal.AcceptsReturn = True
        Me.txtPulserVBiasCal.BackColor = System.Drawing.SystemColors.Window
        Me.txtPulserVBiasCal.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtPulserVBiasCal.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPulserVBiasCal.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtPulserVBiasCal.Location = New System.Drawing.Point(166, 31)
        Me.txtPulserVBiasCal.MaxLength = 0
        Me.txtPulserVBiasCal.Name = "txtPulserVBiasCal"
        Me.txtPulserVBiasCal.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtPulserVBiasCal.Size = New System.Drawing.Size(103, 20)
        Me.txtPulserVBiasCal.TabIndex = 3
        Me.txtPulserVBiasCal.Text = "2000;2100;5"
        '
        'lstCalibrateQSTVOffset
        '
        Me.lstCalibrateQSTVOffset.BackColor = System.Drawing.SystemColors.Window
        Me.lstCalibrateQSTVOffset.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstCalibrateQSTVOffset.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstCalibrateQSTVOffset.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstCalibrateQSTVOffset.ItemHeight = 14
        Me.lstCalibrateQSTVOffset.Location = New System.Drawing.Point(275, 5)
        Me.lstCalibrateQSTVOffset.Name = "lstCalibrateQSTVOffset"
        Me.lstCalibrateQSTVOffset.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstCalibrateQSTVOffset.Size = New System.Drawing.Size(411, 256)
        Me.lstCalibrateQSTVOffset.TabIndex = 2
        '
        'cmdCalibrateQSTOffs
        '
        Me.cmdCalibrateQSTOffs.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCalibrateQSTOffs.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCalibrateQSTOffs.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCalibrateQSTOffs.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCalibrateQSTOffs.Location = New System.Drawing.Point(4, 136)
        Me.cmdCalibrateQSTOffs.Name = "cmdCalibrateQSTOffs"
        Me.cmdCalibrateQSTOffs.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCalibrateQSTOffs.Size = New System.Drawing.Size(156, 27)
        Me.cmdCalibrateQSTOffs.TabIndex = 0
        Me.cmdCalibrateQSTOffs.Text = "Calibrate QST V Offs (mV)"
        Me.cmdCalibrateQSTOffs.UseVisualStyleBackColor = True
        '
        'cmdAutoCalVOffs
        '
        Me.cmdAutoCalVOffs.BackColor = System.Drawing.SystemColors.Control
        Me.cmdAutoCalVOffs.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdAutoCalVOffs.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAutoCalVOffs.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAutoCalVOffs.Location = New System.Drawing.Point(4, 179)
        Me.cmdAutoCalVOffs.Name = "cmdAutoCalVOffs"
        Me.cmdAutoCalVOffs.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdAutoCalVOffs.Size = New System.Drawing.Size(156, 27)
        Me.cmdAutoCalVOffs.TabIndex = 7
        Me.cmdAutoCalVOffs.Text = "Auto Cal V Offs (@ mV)"
        Me.cmdAutoCalVOffs.UseVisualStyleBackColor = True
        '
        'txtAutoCalAt
        '
        Me.txtAutoCalAt.AcceptsReturn = True
        Me.txtAutoCalAt.BackColor = System.Drawing.SystemColors.Window
        Me.txtAutoCalAt.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtAutoCalAt.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtAutoCalAt.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtAutoCalAt.Location = New System.Drawing.Point(166, 182)
        Me.txtAutoCalAt.MaxLength = 0
        Me.txtAutoCalAt.Name = "txtAutoCalAt"
        Me.txtAutoCalAt.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtAutoCalAt.Size = New System.Drawing.Size(103, 20)
        Me.txtAutoCalAt.TabIndex = 5
        Me.txtAutoCalAt.Text = "-40,40"
        '
        'cmbPulserDacCal
        '
        Me.cmbPulserDacCal.FormattingEnabled = True
        Me.cmbPulserDacCal.Items.AddRange(New Object() {"Sense Lines Connected", "Sense Lines Disconnected"})
        Me.cmbPulserDacCal.Location = New System.Drawing.Point(4, 4)
        Me.cmbPulserDacCal.Name = "cmbPulserDacCal"
        Me.cmbPulserDacCal.Size = New System.Drawing.Size(207, 21)
        Me.cmbPulserDacCal.TabIndex = 8
        '
        'txt2PtDACCal
        '
        Me.txt2PtDACCal.Location = New System.Drawing.Point(217, 5)
        Me.txt2PtDACCal.Name = "txt2PtDACCal"
        Me.txt2PtDACCal.Size = New System.Drawing.Size(52, 20)
        Me.txt2PtDACCal.TabIndex = 9
        Me.txt2PtDACCal.Text = "0"
        '
        'cmdCalVDep
        '
        Me.cmdCalVDep.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCalVDep.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCalVDep.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCalVDep.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCalVDep.Location = New System.Drawing.Point(4, 69)
        Me.cmdCalVDep.Name = "cmdCalVDep"
        Me.cmdCalVDep.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCalVDep.Size = New System.Drawing.Size(156, 27)
        Me.cmdCalVDep.TabIndex = 12
        Me.cmdCalVDep.Text = "Calibrate Opamp V Dep"
        Me.cmdCalVDep.UseVisualStyleBackColor = True
        '
        'cmdCalVAdj
        '
        Me.cmdCalVAdj.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCalVAdj.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCalVAdj.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCalVAdj.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCalVAdj.Location = New System.Drawing.Point(4, 102)
        Me.cmdCalVAdj.Name = "cmdCalVAdj"
        Me.cmdCalVAdj.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCalVAdj.Size = New System.Drawing.Size(156, 27)
        Me.cmdCalVAdj.TabIndex = 13
        Me.cmdCalVAdj.Text = "Calibrate Opamp V Adj"
        Me.cmdCalVAdj.UseVisualStyleBackColor = True
        '
        'frmSTTRAMCTRL
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(691, 262)
        Me.Controls.Add(Me.cmdCalVAdj)
        Me.Controls.Add(Me.cmdCalVDep)
        Me.Controls.Add(Me.txt2PtDACCal)
        Me.Controls.Add(Me.cmbPulserDacCal)
        Me.Controls.Add(Me.cmdAutoCalVOffs)
        Me.Controls.Add(Me.cmdCalAmp)
        Me.Controls.Add(Me.txtAutoCalAt)
        Me.Controls.Add(Me.txtCalAmpG)
        Me.Controls.Add(Me.cmdCalibrateVBias)
        Me.Controls.Add(Me.txtPulserVBiasCal)
        Me.Controls.Add(Me.lstCalibrateQSTVOffset)
        Me.Controls.Add(Me.txtQSTVOffs)
        Me.Controls.Add(Me.cmdCalibrateQSTOffs)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(4, 23)
        Me.Name = "frmSTTRAMCTRL"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text = "STTPulser Control Panel"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents cmdAutoCalVOffs As System.Windows.Forms.Button
    Public WithEvents txtAutoCalAt As System.Windows.Forms.TextBox
    Friend WithEvents cmbPulserDacCal As System.Windows.Forms.ComboBox
    Friend WithEvents txt2PtDACCal As System.Windows.Forms.TextBox
    Public WithEvents cmdCalVDep As System.Windows.Forms.Button
    Public WithEvents cmdCalVAdj As System.Windows.Forms.Button
End Class
