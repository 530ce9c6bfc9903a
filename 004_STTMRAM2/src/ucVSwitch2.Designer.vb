<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucVSwitch2
    Inherits Quasi97.ucGenericTestForm
#Region "Windows Form Designer generated code "

	'UserControl overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		Try
			If Disposing AndAlso components IsNot Nothing Then
				components.Dispose()
			End If
		Finally
			MyBase.Dispose(Disposing)
		End Try
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.pnlParams = New System.Windows.Forms.Panel
        Me.txtDown = New System.Windows.Forms.TextBox
        Me.txtUp = New System.Windows.Forms.TextBox
        Me.lblResolution = New System.Windows.Forms.Label
        Me.txtResolution = New System.Windows.Forms.TextBox
        Me.txtThreshold = New System.Windows.Forms.TextBox
        Me.fmeMeasure = New System.Windows.Forms.GroupBox
        Me.OvalShape1 = New System.Windows.Forms.Label
        Me.ChkBxAutoDetectVBias = New System.Windows.Forms.CheckBox
        Me.TxtBxAutoVBias = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.CmbBoxAutoDetectBy = New System.Windows.Forms.ComboBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.TxtRhResetField = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.ChkBxNormalMTJ = New System.Windows.Forms.CheckBox
        Me.bGetThreshField = New System.Windows.Forms.Button
        Me.lOvThreshDOWNfield = New System.Windows.Forms.Label
        Me.lOvThreshUPfield = New System.Windows.Forms.Label
        Me.tbOvThreshDOWNfield = New System.Windows.Forms.TextBox
        Me.tbOvThreshUPfield = New System.Windows.Forms.TextBox
        Me.lOvThreshDOWN = New System.Windows.Forms.Label
        Me.lOvThreshUP = New System.Windows.Forms.Label
        Me.tbOvThreshDOWN = New System.Windows.Forms.TextBox
        Me.tbOvThreshUP = New System.Windows.Forms.TextBox
        Me.bGetThresh = New System.Windows.Forms.Button
        Me.chbOverrideThresh = New System.Windows.Forms.CheckBox
        Me.txtCycles = New System.Windows.Forms.TextBox
        Me.txtTMR = New System.Windows.Forms.TextBox
        Me.txtHoffs = New System.Windows.Forms.TextBox
        Me.txtBias = New System.Windows.Forms.TextBox
        Me.lblCapCycles = New System.Windows.Forms.Label
        Me.lblCapTMR = New System.Windows.Forms.Label
        Me.lblCapHOffs = New System.Windows.Forms.Label
        Me.lblCapTestBias = New System.Windows.Forms.Label
        Me.fmeSweep = New System.Windows.Forms.GroupBox
        Me.txtInc = New System.Windows.Forms.TextBox
        Me.txtResetField = New System.Windows.Forms.TextBox
        Me.txtPulseON = New System.Windows.Forms.TextBox
        Me.txtTo = New System.Windows.Forms.TextBox
        Me.txtFrom = New System.Windows.Forms.TextBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.lblResetField = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.lblCapTo = New System.Windows.Forms.Label
        Me.lblCapFrom = New System.Windows.Forms.Label
        Me.lblThreshold = New System.Windows.Forms.Label
        Me.txtReportPercentile = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.btnStress = New System.Windows.Forms.Button
        Me.ClsVSwitch2BindingSource = New System.Windows.Forms.BindingSource(Me.components)
        CType(Me.pnlMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlMain.Panel1.SuspendLayout()
        Me.pnlMain.Panel2.SuspendLayout()
        Me.pnlMain.SuspendLayout()
        CType(Me.pnlParamResult, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlParamResult.Panel2.SuspendLayout()
        Me.pnlParamResult.SuspendLayout()
        CType(Me.pnlInfoPlot, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlInfoPlot.Panel2.SuspendLayout()
        Me.pnlInfoPlot.SuspendLayout()
        Me.pnlParams.SuspendLayout()
        Me.fmeMeasure.SuspendLayout()
        Me.fmeSweep.SuspendLayout()
        CType(Me.ClsVSwitch2BindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'tbResults
        '
        Me.tbResults.Size = New System.Drawing.Size(148, 99)
        '
        'pnlMain
        '
        Me.pnlMain.Dock = System.Windows.Forms.DockStyle.None
        Me.pnlMain.Size = New System.Drawing.Size(258, 396)
        Me.pnlMain.SplitterDistance = 104
        '
        'pnlParamResult
        '
        Me.pnlParamResult.Size = New System.Drawing.Size(150, 396)
        Me.pnlParamResult.SplitterDistance = 291
        '
        'grfdata
        '
        Me.grfdata.Size = New System.Drawing.Size(102, 285)
        '
        'pnlInfoPlot
        '
        Me.pnlInfoPlot.Size = New System.Drawing.Size(104, 396)
        '
        'pnlParams
        '
        Me.pnlParams.Controls.Add(Me.txtDown)
        Me.pnlParams.Controls.Add(Me.txtUp)
        Me.pnlParams.Controls.Add(Me.lblResolution)
        Me.pnlParams.Controls.Add(Me.txtResolution)
        Me.pnlParams.Controls.Add(Me.txtThreshold)
        Me.pnlParams.Controls.Add(Me.fmeMeasure)
        Me.pnlParams.Controls.Add(Me.fmeSweep)
        Me.pnlParams.Controls.Add(Me.lblThreshold)
        Me.pnlParams.Location = New System.Drawing.Point(264, 3)
        Me.pnlParams.MinimumSize = New System.Drawing.Size(360, 314)
        Me.pnlParams.Name = "pnlParams"
        Me.pnlParams.Size = New System.Drawing.Size(360, 374)
        Me.pnlParams.TabIndex = 16
        '
        'txtDown
        '
        Me.txtDown.AcceptsReturn = True
        Me.txtDown.BackColor = System.Drawing.SystemColors.Window
        Me.txtDown.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtDown.Location = New System.Drawing.Point(292, 343)
        Me.txtDown.MaxLength = 0
        Me.txtDown.Name = "txtDown"
        Me.txtDown.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtDown.Size = New System.Drawing.Size(57, 20)
        Me.txtDown.TabIndex = 44
        Me.txtDown.Text = "0"
        Me.txtDown.Visible = False
        '
        'txtUp
        '
        Me.txtUp.AcceptsReturn = True
        Me.txtUp.BackColor = System.Drawing.SystemColors.Window
        Me.txtUp.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtUp.Location = New System.Drawing.Point(233, 343)
        Me.txtUp.MaxLength = 0
        Me.txtUp.Name = "txtUp"
        Me.txtUp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtUp.Size = New System.Drawing.Size(57, 20)
        Me.txtUp.TabIndex = 45
        Me.txtUp.Text = "0"
        Me.txtUp.Visible = False
        '
        'lblResolution
        '
        Me.lblResolution.AutoSize = True
        Me.lblResolution.BackColor = System.Drawing.SystemColors.Control
        Me.lblResolution.Enabled = False
        Me.lblResolution.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblResolution.Location = New System.Drawing.Point(232, 323)
        Me.lblResolution.Name = "lblResolution"
        Me.lblResolution.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblResolution.Size = New System.Drawing.Size(57, 13)
        Me.lblResolution.TabIndex = 44
        Me.lblResolution.Text = "Resolution"
        Me.lblResolution.Visible = False
        '
        'txtResolution
        '
        Me.txtResolution.AcceptsReturn = True
        Me.txtResolution.BackColor = System.Drawing.SystemColors.Window
        Me.txtResolution.Enabled = False
        Me.txtResolution.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtResolution.Location = New System.Drawing.Point(292, 320)
        Me.txtResolution.MaxLength = 0
        Me.txtResolution.Name = "txtResolution"
        Me.txtResolution.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtResolution.Size = New System.Drawing.Size(57, 20)
        Me.txtResolution.TabIndex = 43
        Me.txtResolution.Text = "50"
        Me.txtResolution.Visible = False
        '
        'txtThreshold
        '
        Me.txtThreshold.AcceptsReturn = True
        Me.txtThreshold.BackColor = System.Drawing.SystemColors.Window
        Me.txtThreshold.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtThreshold.Enabled = False
        Me.txtThreshold.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtThreshold.Location = New System.Drawing.Point(146, 320)
        Me.txtThreshold.MaxLength = 0
        Me.txtThreshold.Name = "txtThreshold"
        Me.txtThreshold.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtThreshold.Size = New System.Drawing.Size(57, 20)
        Me.txtThreshold.TabIndex = 36
        Me.txtThreshold.Text = "20"
        Me.txtThreshold.Visible = False
        '
        'fmeMeasure
        '
        Me.fmeMeasure.Controls.Add(Me.OvalShape1)
        Me.fmeMeasure.Controls.Add(Me.ChkBxAutoDetectVBias)
        Me.fmeMeasure.Controls.Add(Me.TxtBxAutoVBias)
        Me.fmeMeasure.Controls.Add(Me.Label5)
        Me.fmeMeasure.Controls.Add(Me.CmbBoxAutoDetectBy)
        Me.fmeMeasure.Controls.Add(Me.Label4)
        Me.fmeMeasure.Controls.Add(Me.TxtRhResetField)
        Me.fmeMeasure.Controls.Add(Me.Label3)
        Me.fmeMeasure.Controls.Add(Me.ChkBxNormalMTJ)
        Me.fmeMeasure.Controls.Add(Me.bGetThreshField)
        Me.fmeMeasure.Controls.Add(Me.lOvThreshDOWNfield)
        Me.fmeMeasure.Controls.Add(Me.lOvThreshUPfield)
        Me.fmeMeasure.Controls.Add(Me.tbOvThreshDOWNfield)
        Me.fmeMeasure.Controls.Add(Me.tbOvThreshUPfield)
        Me.fmeMeasure.Controls.Add(Me.lOvThreshDOWN)
        Me.fmeMeasure.Controls.Add(Me.lOvThreshUP)
        Me.fmeMeasure.Controls.Add(Me.tbOvThreshDOWN)
        Me.fmeMeasure.Controls.Add(Me.tbOvThreshUP)
        Me.fmeMeasure.Controls.Add(Me.bGetThresh)
        Me.fmeMeasure.Controls.Add(Me.chbOverrideThresh)
        Me.fmeMeasure.Controls.Add(Me.txtCycles)
        Me.fmeMeasure.Controls.Add(Me.txtTMR)
        Me.fmeMeasure.Controls.Add(Me.txtHoffs)
        Me.fmeMeasure.Controls.Add(Me.txtBias)
        Me.fmeMeasure.Controls.Add(Me.lblCapCycles)
        Me.fmeMeasure.Controls.Add(Me.lblCapTMR)
        Me.fmeMeasure.Controls.Add(Me.lblCapHOffs)
        Me.fmeMeasure.Controls.Add(Me.lblCapTestBias)
        Me.fmeMeasure.Location = New System.Drawing.Point(6, 2)
        Me.fmeMeasure.Name = "fmeMeasure"
        Me.fmeMeasure.Padding = New System.Windows.Forms.Padding(0)
        Me.fmeMeasure.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fmeMeasure.Size = New System.Drawing.Size(343, 225)
        Me.fmeMeasure.TabIndex = 26
        Me.fmeMeasure.TabStop = False
        Me.fmeMeasure.Text = "Measurement"
        '
        'OvalShape1
        '
        Me.OvalShape1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.OvalShape1.Location = New System.Drawing.Point(6, 155)
        Me.OvalShape1.Margin = New System.Windows.Forms.Padding(0)
        Me.OvalShape1.Name = "OvalShape1"
        Me.OvalShape1.Size = New System.Drawing.Size(20, 20)
        Me.OvalShape1.TabIndex = 61
        '
        'ChkBxAutoDetectVBias
        '
        Me.ChkBxAutoDetectVBias.AutoSize = True
        Me.ChkBxAutoDetectVBias.Location = New System.Drawing.Point(10, 194)
        Me.ChkBxAutoDetectVBias.Name = "ChkBxAutoDetectVBias"
        Me.ChkBxAutoDetectVBias.Size = New System.Drawing.Size(139, 17)
        Me.ChkBxAutoDetectVBias.TabIndex = 60
        Me.ChkBxAutoDetectVBias.Text = "Auto Detect Valid VBias"
        Me.ChkBxAutoDetectVBias.UseVisualStyleBackColor = True
        '
        'TxtBxAutoVBias
        '
        Me.TxtBxAutoVBias.Location = New System.Drawing.Point(264, 195)
        Me.TxtBxAutoVBias.Name = "TxtBxAutoVBias"
        Me.TxtBxAutoVBias.Size = New System.Drawing.Size(67, 20)
        Me.TxtBxAutoVBias.TabIndex = 59
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(155, 198)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(103, 13)
        Me.Label5.TabIndex = 58
        Me.Label5.Text = "Auto Max VBias(mV)"
        '
        'CmbBoxAutoDetectBy
        '
        Me.CmbBoxAutoDetectBy.FormattingEnabled = True
        Me.CmbBoxAutoDetectBy.Items.AddRange(New Object() {"User", "Pulse", "Field"})
        Me.CmbBoxAutoDetectBy.Location = New System.Drawing.Point(249, 137)
        Me.CmbBoxAutoDetectBy.Name = "CmbBoxAutoDetectBy"
        Me.CmbBoxAutoDetectBy.Size = New System.Drawing.Size(74, 21)
        Me.CmbBoxAutoDetectBy.TabIndex = 57
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(166, 139)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(79, 13)
        Me.Label4.TabIndex = 56
        Me.Label4.Text = "Auto Detect By"
        '
        'TxtRhResetField
        '
        Me.TxtRhResetField.Location = New System.Drawing.Point(84, 95)
        Me.TxtRhResetField.Name = "TxtRhResetField"
        Me.TxtRhResetField.Size = New System.Drawing.Size(57, 20)
        Me.TxtRhResetField.TabIndex = 55
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(9, 98)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(69, 13)
        Me.Label3.TabIndex = 54
        Me.Label3.Text = "Rh Field (Oe)"
        '
        'ChkBxNormalMTJ
        '
        Me.ChkBxNormalMTJ.AutoSize = True
        Me.ChkBxNormalMTJ.Location = New System.Drawing.Point(32, 121)
        Me.ChkBxNormalMTJ.Name = "ChkBxNormalMTJ"
        Me.ChkBxNormalMTJ.Size = New System.Drawing.Size(90, 17)
        Me.ChkBxNormalMTJ.TabIndex = 53
        Me.ChkBxNormalMTJ.Text = "Reverse MTJ"
        Me.ChkBxNormalMTJ.UseVisualStyleBackColor = True
        '
        'bGetThreshField
        '
        Me.bGetThreshField.Enabled = False
        Me.bGetThreshField.Location = New System.Drawing.Point(32, 165)
        Me.bGetThreshField.Name = "bGetThreshField"
        Me.bGetThreshField.Size = New System.Drawing.Size(102, 23)
        Me.bGetThreshField.TabIndex = 52
        Me.bGetThreshField.Text = "Detect by Field"
        Me.bGetThreshField.UseVisualStyleBackColor = True
        '
        'lOvThreshDOWNfield
        '
        Me.lOvThreshDOWNfield.AutoSize = True
        Me.lOvThreshDOWNfield.Enabled = False
        Me.lOvThreshDOWNfield.Location = New System.Drawing.Point(187, 109)
        Me.lOvThreshDOWNfield.Name = "lOvThreshDOWNfield"
        Me.lOvThreshDOWNfield.Size = New System.Drawing.Size(58, 13)
        Me.lOvThreshDOWNfield.TabIndex = 51
        Me.lOvThreshDOWNfield.Text = "Down (Oe)"
        '
        'lOvThreshUPfield
        '
        Me.lOvThreshUPfield.AutoSize = True
        Me.lOvThreshUPfield.Enabled = False
        Me.lOvThreshUPfield.Location = New System.Drawing.Point(202, 88)
        Me.lOvThreshUPfield.Name = "lOvThreshUPfield"
        Me.lOvThreshUPfield.Size = New System.Drawing.Size(44, 13)
        Me.lOvThreshUPfield.TabIndex = 50
        Me.lOvThreshUPfield.Text = "Up (Oe)"
        '
        'tbOvThreshDOWNfield
        '
        Me.tbOvThreshDOWNfield.Enabled = False
        Me.tbOvThreshDOWNfield.Location = New System.Drawing.Point(248, 106)
        Me.tbOvThreshDOWNfield.Name = "tbOvThreshDOWNfield"
        Me.tbOvThreshDOWNfield.Size = New System.Drawing.Size(54, 20)
        Me.tbOvThreshDOWNfield.TabIndex = 49
        Me.tbOvThreshDOWNfield.Text = "-300"
        '
        'tbOvThreshUPfield
        '
        Me.tbOvThreshUPfield.Enabled = False
        Me.tbOvThreshUPfield.Location = New System.Drawing.Point(248, 85)
        Me.tbOvThreshUPfield.Name = "tbOvThreshUPfield"
        Me.tbOvThreshUPfield.Size = New System.Drawing.Size(54, 20)
        Me.tbOvThreshUPfield.TabIndex = 48
        Me.tbOvThreshUPfield.Text = "300"
        '
        'lOvThreshDOWN
        '
        Me.lOvThreshDOWN.AutoSize = True
        Me.lOvThreshDOWN.Enabled = False
        Me.lOvThreshDOWN.Location = New System.Drawing.Point(187, 62)
        Me.lOvThreshDOWN.Name = "lOvThreshDOWN"
        Me.lOvThreshDOWN.Size = New System.Drawing.Size(59, 13)
        Me.lOvThreshDOWN.TabIndex = 46
        Me.lOvThreshDOWN.Text = "Down (mV)"
        '
        'lOvThreshUP
        '
        Me.lOvThreshUP.AutoSize = True
        Me.lOvThreshUP.Enabled = False
        Me.lOvThreshUP.Location = New System.Drawing.Point(202, 41)
        Me.lOvThreshUP.Name = "lOvThreshUP"
        Me.lOvThreshUP.Size = New System.Drawing.Size(45, 13)
        Me.lOvThreshUP.TabIndex = 45
        Me.lOvThreshUP.Text = "Up (mV)"
        '
        'tbOvThreshDOWN
        '
        Me.tbOvThreshDOWN.Enabled = False
        Me.tbOvThreshDOWN.Location = New System.Drawing.Point(248, 59)
        Me.tbOvThreshDOWN.Name = "tbOvThreshDOWN"
        Me.tbOvThreshDOWN.Size = New System.Drawing.Size(54, 20)
        Me.tbOvThreshDOWN.TabIndex = 44
        Me.tbOvThreshDOWN.Text = "-300"
        '
        'tbOvThreshUP
        '
        Me.tbOvThreshUP.Enabled = False
        Me.tbOvThreshUP.Location = New System.Drawing.Point(248, 38)
        Me.tbOvThreshUP.Name = "tbOvThreshUP"
        Me.tbOvThreshUP.Size = New System.Drawing.Size(54, 20)
        Me.tbOvThreshUP.TabIndex = 43
        Me.tbOvThreshUP.Text = "300"
        '
        'bGetThresh
        '
        Me.bGetThresh.Enabled = False
        Me.bGetThresh.Location = New System.Drawing.Point(32, 139)
        Me.bGetThresh.Name = "bGetThresh"
        Me.bGetThresh.Size = New System.Drawing.Size(102, 23)
        Me.bGetThresh.TabIndex = 42
        Me.bGetThresh.Text = "Detect by Pulse"
        Me.bGetThresh.UseVisualStyleBackColor = True
        '
        'chbOverrideThresh
        '
        Me.chbOverrideThresh.AutoSize = True
        Me.chbOverrideThresh.Location = New System.Drawing.Point(161, 17)
        Me.chbOverrideThresh.Name = "chbOverrideThresh"
        Me.chbOverrideThresh.Size = New System.Drawing.Size(163, 17)
        Me.chbOverrideThresh.TabIndex = 41
        Me.chbOverrideThresh.Text = "Use Self Detected Threshold"
        Me.chbOverrideThresh.UseVisualStyleBackColor = True
        '
        'txtCycles
        '
        Me.txtCycles.AcceptsReturn = True
        Me.txtCycles.BackColor = System.Drawing.SystemColors.Window
        Me.txtCycles.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtCycles.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtCycles.Location = New System.Drawing.Point(83, 15)
        Me.txtCycles.MaxLength = 0
        Me.txtCycles.Name = "txtCycles"
        Me.txtCycles.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtCycles.Size = New System.Drawing.Size(57, 20)
        Me.txtCycles.TabIndex = 30
        Me.txtCycles.Text = "Text1"
        '
        'txtTMR
        '
        Me.txtTMR.AcceptsReturn = True
        Me.txtTMR.BackColor = System.Drawing.SystemColors.Window
        Me.txtTMR.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtTMR.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtTMR.Location = New System.Drawing.Point(83, 75)
        Me.txtTMR.MaxLength = 0
        Me.txtTMR.Name = "txtTMR"
        Me.txtTMR.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtTMR.Size = New System.Drawing.Size(57, 20)
        Me.txtTMR.TabIndex = 29
        Me.txtTMR.Text = "Text1"
        '
        'txtHoffs
        '
        Me.txtHoffs.AcceptsReturn = True
        Me.txtHoffs.BackColor = System.Drawing.SystemColors.Window
        Me.txtHoffs.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtHoffs.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtHoffs.Location = New System.Drawing.Point(83, 55)
        Me.txtHoffs.MaxLength = 0
        Me.txtHoffs.Name = "txtHoffs"
        Me.txtHoffs.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtHoffs.Size = New System.Drawing.Size(57, 20)
        Me.txtHoffs.TabIndex = 28
        Me.txtHoffs.Text = "Text1"
        '
        'txtBias
        '
        Me.txtBias.AcceptsReturn = True
        Me.txtBias.BackColor = System.Drawing.SystemColors.Window
        Me.txtBias.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtBias.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtBias.Location = New System.Drawing.Point(83, 35)
        Me.txtBias.MaxLength = 0
        Me.txtBias.Name = "txtBias"
        Me.txtBias.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtBias.Size = New System.Drawing.Size(57, 20)
        Me.txtBias.TabIndex = 27
        Me.txtBias.Text = "Text1"
        '
        'lblCapCycles
        '
        Me.lblCapCycles.AutoSize = True
        Me.lblCapCycles.BackColor = System.Drawing.SystemColors.Control
        Me.lblCapCycles.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCapCycles.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCapCycles.Location = New System.Drawing.Point(40, 18)
        Me.lblCapCycles.Name = "lblCapCycles"
        Me.lblCapCycles.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCapCycles.Size = New System.Drawing.Size(38, 13)
        Me.lblCapCycles.TabIndex = 35
        Me.lblCapCycles.Text = "Cycles"
        '
        'lblCapTMR
        '
        Me.lblCapTMR.AutoSize = True
        Me.lblCapTMR.BackColor = System.Drawing.SystemColors.Control
        Me.lblCapTMR.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCapTMR.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCapTMR.Location = New System.Drawing.Point(47, 78)
        Me.lblCapTMR.Name = "lblCapTMR"
        Me.lblCapTMR.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCapTMR.Size = New System.Drawing.Size(31, 13)
        Me.lblCapTMR.TabIndex = 34
        Me.lblCapTMR.Text = "TMR"
        '
        'lblCapHOffs
        '
        Me.lblCapHOffs.AutoSize = True
        Me.lblCapHOffs.BackColor = System.Drawing.SystemColors.Control
        Me.lblCapHOffs.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCapHOffs.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCapHOffs.Location = New System.Drawing.Point(17, 58)
        Me.lblCapHOffs.Name = "lblCapHOffs"
        Me.lblCapHOffs.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCapHOffs.Size = New System.Drawing.Size(61, 13)
        Me.lblCapHOffs.TabIndex = 33
        Me.lblCapHOffs.Text = "H Bias (Oe)"
        '
        'lblCapTestBias
        '
        Me.lblCapTestBias.AutoSize = True
        Me.lblCapTestBias.BackColor = System.Drawing.SystemColors.Control
        Me.lblCapTestBias.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCapTestBias.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCapTestBias.Location = New System.Drawing.Point(17, 38)
        Me.lblCapTestBias.Name = "lblCapTestBias"
        Me.lblCapTestBias.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCapTestBias.Size = New System.Drawing.Size(61, 13)
        Me.lblCapTestBias.TabIndex = 31
        Me.lblCapTestBias.Text = "V Bias (mV)"
        '
        'fmeSweep
        '
        Me.fmeSweep.Controls.Add(Me.txtInc)
        Me.fmeSweep.Controls.Add(Me.txtResetField)
        Me.fmeSweep.Controls.Add(Me.txtPulseON)
        Me.fmeSweep.Controls.Add(Me.txtTo)
        Me.fmeSweep.Controls.Add(Me.txtFrom)
        Me.fmeSweep.Controls.Add(Me.Label9)
        Me.fmeSweep.Controls.Add(Me.lblResetField)
        Me.fmeSweep.Controls.Add(Me.Label1)
        Me.fmeSweep.Controls.Add(Me.lblCapTo)
        Me.fmeSweep.Controls.Add(Me.lblCapFrom)
        Me.fmeSweep.Location = New System.Drawing.Point(6, 233)
        Me.fmeSweep.Name = "fmeSweep"
        Me.fmeSweep.Padding = New System.Windows.Forms.Padding(0)
        Me.fmeSweep.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fmeSweep.Size = New System.Drawing.Size(343, 81)
        Me.fmeSweep.TabIndex = 15
        Me.fmeSweep.TabStop = False
        Me.fmeSweep.Text = "Pulsing Parameters"
        '
        'txtInc
        '
        Me.txtInc.AcceptsReturn = True
        Me.txtInc.BackColor = System.Drawing.SystemColors.Window
        Me.txtInc.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtInc.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtInc.Location = New System.Drawing.Point(108, 57)
        Me.txtInc.MaxLength = 0
        Me.txtInc.Name = "txtInc"
        Me.txtInc.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtInc.Size = New System.Drawing.Size(57, 20)
        Me.txtInc.TabIndex = 20
        '
        'txtResetField
        '
        Me.txtResetField.AcceptsReturn = True
        Me.txtResetField.BackColor = System.Drawing.SystemColors.Window
        Me.txtResetField.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtResetField.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtResetField.Location = New System.Drawing.Point(267, 57)
        Me.txtResetField.MaxLength = 0
        Me.txtResetField.Name = "txtResetField"
        Me.txtResetField.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtResetField.Size = New System.Drawing.Size(57, 20)
        Me.txtResetField.TabIndex = 19
        Me.txtResetField.Text = "Text1"
        Me.txtResetField.Visible = False
        '
        'txtPulseON
        '
        Me.txtPulseON.AcceptsReturn = True
        Me.txtPulseON.BackColor = System.Drawing.SystemColors.Window
        Me.txtPulseON.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtPulseON.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtPulseON.Location = New System.Drawing.Point(267, 17)
        Me.txtPulseON.MaxLength = 0
        Me.txtPulseON.Name = "txtPulseON"
        Me.txtPulseON.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtPulseON.Size = New System.Drawing.Size(57, 20)
        Me.txtPulseON.TabIndex = 18
        Me.txtPulseON.Text = "Text1"
        '
        'txtTo
        '
        Me.txtTo.AcceptsReturn = True
        Me.txtTo.BackColor = System.Drawing.SystemColors.Window
        Me.txtTo.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtTo.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtTo.Location = New System.Drawing.Point(108, 37)
        Me.txtTo.MaxLength = 0
        Me.txtTo.Name = "txtTo"
        Me.txtTo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtTo.Size = New System.Drawing.Size(57, 20)
        Me.txtTo.TabIndex = 17
        Me.txtTo.Text = "Text1"
        '
        'txtFrom
        '
        Me.txtFrom.AcceptsReturn = True
        Me.txtFrom.BackColor = System.Drawing.SystemColors.Window
        Me.txtFrom.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtFrom.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtFrom.Location = New System.Drawing.Point(108, 17)
        Me.txtFrom.MaxLength = 0
        Me.txtFrom.Name = "txtFrom"
        Me.txtFrom.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtFrom.Size = New System.Drawing.Size(57, 20)
        Me.txtFrom.TabIndex = 16
        Me.txtFrom.Text = "Text1"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.BackColor = System.Drawing.SystemColors.Control
        Me.Label9.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label9.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label9.Location = New System.Drawing.Point(59, 60)
        Me.Label9.Name = "Label9"
        Me.Label9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label9.Size = New System.Drawing.Size(46, 13)
        Me.Label9.TabIndex = 25
        Me.Label9.Text = "Inc (mV)"
        '
        'lblResetField
        '
        Me.lblResetField.AutoSize = True
        Me.lblResetField.BackColor = System.Drawing.SystemColors.Control
        Me.lblResetField.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblResetField.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblResetField.Location = New System.Drawing.Point(181, 60)
        Me.lblResetField.Name = "lblResetField"
        Me.lblResetField.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblResetField.Size = New System.Drawing.Size(83, 13)
        Me.lblResetField.TabIndex = 24
        Me.lblResetField.Text = "Reset Field (Oe)"
        Me.lblResetField.Visible = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Location = New System.Drawing.Point(177, 20)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(84, 13)
        Me.Label1.TabIndex = 23
        Me.Label1.Text = "Pulse Width (us)"
        '
        'lblCapTo
        '
        Me.lblCapTo.AutoSize = True
        Me.lblCapTo.BackColor = System.Drawing.SystemColors.Control
        Me.lblCapTo.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCapTo.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCapTo.Location = New System.Drawing.Point(61, 40)
        Me.lblCapTo.Name = "lblCapTo"
        Me.lblCapTo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCapTo.Size = New System.Drawing.Size(44, 13)
        Me.lblCapTo.TabIndex = 22
        Me.lblCapTo.Text = "To (mV)"
        '
        'lblCapFrom
        '
        Me.lblCapFrom.AutoSize = True
        Me.lblCapFrom.BackColor = System.Drawing.SystemColors.Control
        Me.lblCapFrom.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCapFrom.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCapFrom.Location = New System.Drawing.Point(51, 20)
        Me.lblCapFrom.Name = "lblCapFrom"
        Me.lblCapFrom.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCapFrom.Size = New System.Drawing.Size(54, 13)
        Me.lblCapFrom.TabIndex = 21
        Me.lblCapFrom.Text = "From (mV)"
        '
        'lblThreshold
        '
        Me.lblThreshold.AutoSize = True
        Me.lblThreshold.BackColor = System.Drawing.SystemColors.Control
        Me.lblThreshold.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblThreshold.Enabled = False
        Me.lblThreshold.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblThreshold.Location = New System.Drawing.Point(21, 323)
        Me.lblThreshold.Name = "lblThreshold"
        Me.lblThreshold.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblThreshold.Size = New System.Drawing.Size(119, 13)
        Me.lblThreshold.TabIndex = 37
        Me.lblThreshold.Text = "Override Threshold (uA)"
        Me.lblThreshold.Visible = False
        '
        'txtReportPercentile
        '
        Me.txtReportPercentile.AcceptsReturn = True
        Me.txtReportPercentile.BackColor = System.Drawing.SystemColors.Window
        Me.txtReportPercentile.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtReportPercentile.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtReportPercentile.Location = New System.Drawing.Point(556, 418)
        Me.txtReportPercentile.MaxLength = 0
        Me.txtReportPercentile.Name = "txtReportPercentile"
        Me.txtReportPercentile.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtReportPercentile.Size = New System.Drawing.Size(57, 20)
        Me.txtReportPercentile.TabIndex = 39
        Me.txtReportPercentile.Text = "0"
        Me.txtReportPercentile.Visible = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(462, 421)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(89, 13)
        Me.Label2.TabIndex = 40
        Me.Label2.Text = "Report Percentile"
        Me.Label2.Visible = False
        '
        'btnStress
        '
        Me.btnStress.Image = My.Resources.unchecked1
        Me.btnStress.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnStress.Location = New System.Drawing.Point(276, 418)
        Me.btnStress.Name = "btnStress"
        Me.btnStress.Size = New System.Drawing.Size(159, 31)
        Me.btnStress.TabIndex = 32
        Me.btnStress.Text = "Stress"
        Me.btnStress.Visible = False
        '
        'ClsVSwitch2BindingSource
        '
        Me.ClsVSwitch2BindingSource.DataSource = GetType(Global.STTMRAM2.clsVSwitch2)
        '
        'ucVSwitch2
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.btnStress)
        Me.Controls.Add(Me.pnlParams)
        Me.Controls.Add(Me.txtReportPercentile)
        Me.Controls.Add(Me.Label2)
        Me.Name = "ucVSwitch2"
        Me.Size = New System.Drawing.Size(677, 563)
        Me.Controls.SetChildIndex(Me.Label2, 0)
        Me.Controls.SetChildIndex(Me.txtReportPercentile, 0)
        Me.Controls.SetChildIndex(Me.pnlParams, 0)
        Me.Controls.SetChildIndex(Me.btnStress, 0)
        Me.Controls.SetChildIndex(Me.pnlMain, 0)
        Me.pnlMain.Panel1.ResumeLayout(False)
        Me.pnlMain.Panel2.ResumeLayout(False)
        CType(Me.pnlMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlMain.ResumeLayout(False)
        Me.pnlParamResult.Panel2.ResumeLayout(False)
        CType(Me.pnlParamResult, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlParamResult.ResumeLayout(False)
        Me.pnlInfoPlot.Panel2.ResumeLayout(False)
        Me.pnlInfoPlot.Panel2.PerformLayout()
        CType(Me.pnlInfoPlot, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlInfoPlot.ResumeLayout(False)
        Me.pnlParams.ResumeLayout(False)
        Me.pnlParams.PerformLayout()
        Me.fmeMeasure.ResumeLayout(False)
        Me.fmeMeasure.PerformLayout()
        Me.fmeSweep.ResumeLayout(False)
        Me.fmeSweep.PerformLayout()
        CType(Me.ClsVSwitch2BindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents pnlParams As System.Windows.Forms.Panel
    Public WithEvents txtThreshold As System.Windows.Forms.TextBox
	Public WithEvents fmeMeasure As System.Windows.Forms.GroupBox
	Public WithEvents txtCycles As System.Windows.Forms.TextBox
	Public WithEvents txtTMR As System.Windows.Forms.TextBox
	Public WithEvents txtHoffs As System.Windows.Forms.TextBox
	Public WithEvents txtBias As System.Windows.Forms.TextBox
	Public WithEvents lblCapCycles As System.Windows.Forms.Label
	Public WithEvents lblCapTMR As System.Windows.Forms.Label
	Public WithEvents lblCapHOffs As System.Windows.Forms.Label
	Public WithEvents lblCapTestBias As System.Windows.Forms.Label
	Public WithEvents fmeSweep As System.Windows.Forms.GroupBox
    Public WithEvents txtInc As System.Windows.Forms.TextBox
    Public WithEvents txtPulseON As System.Windows.Forms.TextBox
    Public WithEvents txtTo As System.Windows.Forms.TextBox
    Public WithEvents txtFrom As System.Windows.Forms.TextBox
    Public WithEvents Label9 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents lblCapTo As System.Windows.Forms.Label
    Public WithEvents lblCapFrom As System.Windows.Forms.Label
    Public WithEvents lblThreshold As System.Windows.Forms.Label
    Friend WithEvents lOvThreshDOWN As System.Windows.Forms.Label
    Friend WithEvents lOvThreshUP As System.Windows.Forms.Label
    Friend WithEvents tbOvThreshDOWN As System.Windows.Forms.TextBox
    Friend WithEvents tbOvThreshUP As System.Windows.Forms.TextBox
    Friend WithEvents bGetThresh As System.Windows.Forms.Button
    Friend WithEvents chbOverrideThresh As System.Windows.Forms.CheckBox
    Public WithEvents txtReportPercentile As System.Windows.Forms.TextBox
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents btnStress As System.Windows.Forms.Button
    Public WithEvents txtResetField As System.Windows.Forms.TextBox
    Public WithEvents lblResetField As System.Windows.Forms.Label
    Friend WithEvents bGetThreshField As System.Windows.Forms.Button
    Friend WithEvents lOvThreshDOWNfield As System.Windows.Forms.Label
    Friend WithEvents lOvThreshUPfield As System.Windows.Forms.Label
    Friend WithEvents tbOvThreshDOWNfield As System.Windows.Forms.TextBox
    Friend WithEvents tbOvThreshUPfield As System.Windows.Forms.TextBox
    Public WithEvents lblResolution As System.Windows.Forms.Label
    Public WithEvents txtResolution As System.Windows.Forms.TextBox
    Friend WithEvents ClsVSwitch2BindingSource As System.Windows.Forms.BindingSource
    Friend WithEvents ChkBxNormalMTJ As System.Windows.Forms.CheckBox
    Public WithEvents txtDown As System.Windows.Forms.TextBox
    Public WithEvents txtUp As System.Windows.Forms.TextBox
    Friend WithEvents CmbBoxAutoDetectBy As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents TxtRhResetField As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents ChkBxAutoDetectVBias As System.Windows.Forms.CheckBox
    Friend WithEvents TxtBxAutoVBias As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents OvalShape1 As System.Windows.Forms.Label
#End Region
End Class
