Partial Friend Class frmPulserDiag
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPulserDiag))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me._txtDAC_1 = New System.Windows.Forms.TextBox
		Me._txtDAC_2 = New System.Windows.Forms.TextBox
		Me._txtDAC_3 = New System.Windows.Forms.TextBox
		Me.txtClosedLoop = New System.Windows.Forms.TextBox
		Me.txtDirectDAC = New System.Windows.Forms.TextBox
		Me._txtDAC_6 = New System.Windows.Forms.TextBox
		Me._txtDAC_5 = New System.Windows.Forms.TextBox
		Me._txtDAC_4 = New System.Windows.Forms.TextBox
		Me._txtDAC_7 = New System.Windows.Forms.TextBox
		Me.lblRunStatus = New System.Windows.Forms.Label
		Me._txtComThresh_2 = New System.Windows.Forms.TextBox
		Me.cmdScanAVG = New System.Windows.Forms.Button
		Me.txtScanResult = New System.Windows.Forms.TextBox
		Me._txtComThresh_1 = New System.Windows.Forms.TextBox
		Me.cmdPulseMin = New System.Windows.Forms.Button
		Me.cmdPulseMax = New System.Windows.Forms.Button
		Me.tbSwitchUP = New System.Windows.Forms.TextBox
		Me.tbReadOUT = New System.Windows.Forms.TextBox
		Me.tbSwitchDOWN = New System.Windows.Forms.TextBox
		Me.txtT4 = New System.Windows.Forms.TextBox
		Me.txtT3 = New System.Windows.Forms.TextBox
		Me.txtT2 = New System.Windows.Forms.TextBox
		Me.txtT5 = New System.Windows.Forms.TextBox
		Me.bSetTiming = New System.Windows.Forms.Button
		Me.bGetTiming = New System.Windows.Forms.Button
		Me.txtTComp = New System.Windows.Forms.TextBox
		Me.lblPhaseWidth = New System.Windows.Forms.TextBox
		Me.lblRepeat = New System.Windows.Forms.TextBox
		Me.lblCompThreshHex = New System.Windows.Forms.TextBox
		Me._lblHexDAC_0 = New System.Windows.Forms.TextBox
		Me._lblHexDAC_1 = New System.Windows.Forms.TextBox
		Me._lblHexDAC_2 = New System.Windows.Forms.TextBox
		Me._lblHexDAC_3 = New System.Windows.Forms.TextBox
		Me._lblHexDAC_4 = New System.Windows.Forms.TextBox
		Me._lblHexDAC_5 = New System.Windows.Forms.TextBox
		Me._lblHexDAC_6 = New System.Windows.Forms.TextBox
		Me._lblHexDAC_7 = New System.Windows.Forms.TextBox
		Me.lblCalHexVal = New System.Windows.Forms.TextBox
		Me.txtCalCompDacHex = New System.Windows.Forms.TextBox
		Me.txtScanResHex = New System.Windows.Forms.TextBox
		Me.shpPulser = New System.Windows.Forms.Label
		Me.tmrRunStatus = New System.Windows.Forms.Timer(Me.components)
		Me.cmdAdvancedIO = New System.Windows.Forms.Button
		Me.txtCount = New System.Windows.Forms.TextBox
		Me.chkBurstMode = New System.Windows.Forms.CheckBox
		Me.btnSingleRead = New System.Windows.Forms.Button
		Me.btnSingleWrite = New System.Windows.Forms.Button
		Me.txtData = New System.Windows.Forms.TextBox
		Me.txtAddr = New System.Windows.Forms.TextBox
		Me.fmeCalibrate = New System.Windows.Forms.GroupBox
		Me.txtAverageOf = New System.Windows.Forms.TextBox
		Me.cmdAbort = New System.Windows.Forms.Button
		Me.chkVerify = New System.Windows.Forms.CheckBox
		Me.txtUserVal = New System.Windows.Forms.TextBox
		Me.cmdSubmit = New System.Windows.Forms.Button
		Me.txtNumSteps = New System.Windows.Forms.TextBox
		Me.cmdCalibrate = New System.Windows.Forms.Button
		Me.lblCapAvg = New System.Windows.Forms.Label
		Me.lblCapNumSteps = New System.Windows.Forms.Label
		Me.cmdCalibrateComp = New System.Windows.Forms.Button
		Me.fmeDACSaw = New System.Windows.Forms.GroupBox
		Me.lblCapSawInc = New System.Windows.Forms.Label
		Me.Frame1 = New System.Windows.Forms.GroupBox
		Me.cmdCloseLoop = New System.Windows.Forms.Button
		Me.lblCapDirectDac = New System.Windows.Forms.Label
		Me.Frame2 = New System.Windows.Forms.GroupBox
		Me._lblCapPhase_2 = New System.Windows.Forms.Label
		Me._lblCapPhase_1 = New System.Windows.Forms.Label
		Me._lblCapPhase_0 = New System.Windows.Forms.Label
		Me._lblCapPhase_3 = New System.Windows.Forms.Label
		Me.fmeControl = New System.Windows.Forms.GroupBox
		Me.chkFBRes = New System.Windows.Forms.CheckBox
		Me.chkHighInitState = New System.Windows.Forms.CheckBox
		Me.rb8phase = New System.Windows.Forms.RadioButton
		Me.rb6phase = New System.Windows.Forms.RadioButton
		Me.txtPhaseWidth = New System.Windows.Forms.TextBox
		Me.cmdTestStart = New System.Windows.Forms.Button
		Me.cmdAbortSequence = New System.Windows.Forms.Button
		Me.cmbTestMode = New System.Windows.Forms.ComboBox
		Me.txtRepeatitions = New System.Windows.Forms.TextBox
		Me.chkRunContinuous = New System.Windows.Forms.CheckBox
		Me.lblCapSetReps = New System.Windows.Forms.Label
		Me.lblCapSetWidth = New System.Windows.Forms.Label
		Me.lblcapTestMode = New System.Windows.Forms.Label
		Me.cmdLoadTestResults = New System.Windows.Forms.Button
		Me.Frame4 = New System.Windows.Forms.GroupBox
		Me.txtRepeatSamples = New System.Windows.Forms.TextBox
		Me.Label6 = New System.Windows.Forms.Label
		Me.Label5 = New System.Windows.Forms.Label
		Me.Frame3 = New System.Windows.Forms.GroupBox
		Me.cmdSetThreshold = New System.Windows.Forms.Button
		Me.cmdScanThr = New System.Windows.Forms.Button
		Me.cmbScanMode = New System.Windows.Forms.ComboBox
		Me.Label1 = New System.Windows.Forms.Label
		Me.cmdGetCompOut = New System.Windows.Forms.Button
		Me.cmbCompGain = New System.Windows.Forms.ComboBox
		Me.lblGetCompOut = New System.Windows.Forms.Label
		Me.Label4 = New System.Windows.Forms.Label
		Me.Label2 = New System.Windows.Forms.Label
		Me.cmbManual = New System.Windows.Forms.ComboBox
		Me._optAddtCtrl_1 = New System.Windows.Forms.RadioButton
		Me._optAddtCtrl_0 = New System.Windows.Forms.RadioButton
		Me.lstStatus = New System.Windows.Forms.ListBox
		Me.lblFirmwareRev = New System.Windows.Forms.Label
		Me.Label3 = New System.Windows.Forms.Label
		Me.lblCount = New System.Windows.Forms.Label
		Me.lblSingleRead = New System.Windows.Forms.Label
		Me.lblCapRead = New System.Windows.Forms.Label
		Me.lblData = New System.Windows.Forms.Label
		Me.lblAddr = New System.Windows.Forms.Label
		Me.lblMeter = New System.Windows.Forms.Label
		Me.TabControl1 = New System.Windows.Forms.TabControl
		Me.TabPage1 = New System.Windows.Forms.TabPage
		Me.GroupBox3 = New System.Windows.Forms.GroupBox
		Me.txtHexTComp = New System.Windows.Forms.TextBox
		Me.Label13 = New System.Windows.Forms.Label
		Me.txtHexT5 = New System.Windows.Forms.TextBox
		Me.txtHexT4 = New System.Windows.Forms.TextBox
		Me.txtHexT3 = New System.Windows.Forms.TextBox
		Me.txtHexT2 = New System.Windows.Forms.TextBox
		Me.Label9 = New System.Windows.Forms.Label
		Me.Label10 = New System.Windows.Forms.Label
		Me.Label11 = New System.Windows.Forms.Label
		Me.Label12 = New System.Windows.Forms.Label
		Me.TabPage2 = New System.Windows.Forms.TabPage
		Me.GroupBox2 = New System.Windows.Forms.GroupBox
		Me.GroupBox1 = New System.Windows.Forms.GroupBox
		Me.txtCompAvg = New System.Windows.Forms.TextBox
		Me.cmdAbort2 = New System.Windows.Forms.Button
		Me.chkCalnoDMM = New System.Windows.Forms.CheckBox
		Me.txtCalCompInp = New System.Windows.Forms.TextBox
		Me.cmdSubmit2 = New System.Windows.Forms.Button
		Me.txtCompSteps = New System.Windows.Forms.TextBox
		Me.Label7 = New System.Windows.Forms.Label
		Me.Label8 = New System.Windows.Forms.Label
		Me.ee = New STTPulserLib.ctrlEE
		Me.reg = New STTPulserLib.ctrlReg
		Me.fmeCalibrate.SuspendLayout()
		Me.fmeDACSaw.SuspendLayout()
		Me.Frame1.SuspendLayout()
		Me.Frame2.SuspendLayout()
		Me.fmeControl.SuspendLayout()
		Me.Frame4.SuspendLayout()
		Me.Frame3.SuspendLayout()
		Me.TabControl1.SuspendLayout()
		Me.TabPage1.SuspendLayout()
		Me.GroupBox3.SuspendLayout()
		Me.TabPage2.SuspendLayout()
		Me.GroupBox2.SuspendLayout()
		Me.GroupBox1.SuspendLayout()
		Me.SuspendLayout()
		'
		'_txtDAC_1
		'
		Me._txtDAC_1.AcceptsReturn = True
		Me._txtDAC_1.BackColor = System.Drawing.SystemColors.Window
		Me._txtDAC_1.Location = New System.Drawing.Point(72, 11)
		Me._txtDAC_1.MaxLength = 0
		Me._txtDAC_1.Name = "_txtDAC_1"
		Me._txtDAC_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._txtDAC_1.Size = New System.Drawing.Size(49, 20)
		Me._txtDAC_1.TabIndex = 34
		Me._txtDAC_1.Tag = "1"
		Me._txtDAC_1.Text = "-2000"
		Me._txtDAC_1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		Me.ToolTip1.SetToolTip(Me._txtDAC_1, "DAC Value")
		'
		'_txtDAC_2
		'
		Me._txtDAC_2.AcceptsReturn = True
		Me._txtDAC_2.BackColor = System.Drawing.SystemColors.Window
		Me._txtDAC_2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._txtDAC_2.ForeColor = System.Drawing.SystemColors.WindowText
		Me._txtDAC_2.Location = New System.Drawing.Point(72, 31)
		Me._txtDAC_2.MaxLength = 0
		Me._txtDAC_2.Name = "_txtDAC_2"
		Me._txtDAC_2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._txtDAC_2.Size = New System.Drawing.Size(49, 20)
		Me._txtDAC_2.TabIndex = 33
		Me._txtDAC_2.Tag = "2"
		Me._txtDAC_2.Text = "2000"
		Me._txtDAC_2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		Me.ToolTip1.SetToolTip(Me._txtDAC_2, "DAC Value")
		'
		'_txtDAC_3
		'
		Me._txtDAC_3.AcceptsReturn = True
		Me._txtDAC_3.BackColor = System.Drawing.SystemColors.Window
		Me._txtDAC_3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._txtDAC_3.ForeColor = System.Drawing.SystemColors.WindowText
		Me._txtDAC_3.Location = New System.Drawing.Point(72, 51)
		Me._txtDAC_3.MaxLength = 0
		Me._txtDAC_3.Name = "_txtDAC_3"
		Me._txtDAC_3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._txtDAC_3.Size = New System.Drawing.Size(49, 20)
		Me._txtDAC_3.TabIndex = 32
		Me._txtDAC_3.Tag = "3"
		Me._txtDAC_3.Text = "50"
		Me._txtDAC_3.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		Me.ToolTip1.SetToolTip(Me._txtDAC_3, "DAC Value")
		'
		'txtClosedLoop
		'
		Me.txtClosedLoop.AcceptsReturn = True
		Me.txtClosedLoop.BackColor = System.Drawing.SystemColors.Window
		Me.txtClosedLoop.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtClosedLoop.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtClosedLoop.Location = New System.Drawing.Point(113, 33)
		Me.txtClosedLoop.MaxLength = 0
		Me.txtClosedLoop.Name = "txtClosedLoop"
		Me.txtClosedLoop.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtClosedLoop.Size = New System.Drawing.Size(56, 20)
		Me.txtClosedLoop.TabIndex = 51
		Me.txtClosedLoop.Text = "200"
		Me.txtClosedLoop.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		Me.ToolTip1.SetToolTip(Me.txtClosedLoop, "Closed Loop Value")
		'
		'txtDirectDAC
		'
		Me.txtDirectDAC.AcceptsReturn = True
		Me.txtDirectDAC.BackColor = System.Drawing.SystemColors.Window
		Me.txtDirectDAC.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtDirectDAC.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtDirectDAC.Location = New System.Drawing.Point(77, 11)
		Me.txtDirectDAC.MaxLength = 0
		Me.txtDirectDAC.Name = "txtDirectDAC"
		Me.txtDirectDAC.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtDirectDAC.Size = New System.Drawing.Size(44, 20)
		Me.txtDirectDAC.TabIndex = 29
		Me.txtDirectDAC.Text = "200"
		Me.txtDirectDAC.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		Me.ToolTip1.SetToolTip(Me.txtDirectDAC, "DAC Value")
		'
		'_txtDAC_6
		'
		Me._txtDAC_6.AcceptsReturn = True
		Me._txtDAC_6.Location = New System.Drawing.Point(72, 56)
		Me._txtDAC_6.MaxLength = 0
		Me._txtDAC_6.Name = "_txtDAC_6"
		Me._txtDAC_6.Size = New System.Drawing.Size(49, 20)
		Me._txtDAC_6.TabIndex = 19
		Me._txtDAC_6.Tag = "6"
		Me._txtDAC_6.Text = "50"
		Me._txtDAC_6.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		Me.ToolTip1.SetToolTip(Me._txtDAC_6, "DAC Value")
		'
		'_txtDAC_5
		'
		Me._txtDAC_5.AcceptsReturn = True
		Me._txtDAC_5.Location = New System.Drawing.Point(72, 36)
		Me._txtDAC_5.MaxLength = 0
		Me._txtDAC_5.Name = "_txtDAC_5"
		Me._txtDAC_5.Size = New System.Drawing.Size(49, 20)
		Me._txtDAC_5.TabIndex = 18
		Me._txtDAC_5.Tag = "5"
		Me._txtDAC_5.Text = "400"
		Me._txtDAC_5.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		Me.ToolTip1.SetToolTip(Me._txtDAC_5, "DAC Value")
		'
		'_txtDAC_4
		'
		Me._txtDAC_4.AcceptsReturn = True
		Me._txtDAC_4.Location = New System.Drawing.Point(72, 16)
		Me._txtDAC_4.MaxLength = 0
		Me._txtDAC_4.Name = "_txtDAC_4"
		Me._txtDAC_4.Size = New System.Drawing.Size(49, 20)
		Me._txtDAC_4.TabIndex = 17
		Me._txtDAC_4.Tag = "4"
		Me._txtDAC_4.Text = "0"
		Me._txtDAC_4.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		Me.ToolTip1.SetToolTip(Me._txtDAC_4, "DAC Value")
		'
		'_txtDAC_7
		'
		Me._txtDAC_7.AcceptsReturn = True
		Me._txtDAC_7.Location = New System.Drawing.Point(72, 76)
		Me._txtDAC_7.MaxLength = 0
		Me._txtDAC_7.Name = "_txtDAC_7"
		Me._txtDAC_7.Size = New System.Drawing.Size(49, 20)
		Me._txtDAC_7.TabIndex = 16
		Me._txtDAC_7.Tag = "7"
		Me._txtDAC_7.Text = "-400"
		Me._txtDAC_7.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		Me.ToolTip1.SetToolTip(Me._txtDAC_7, "DAC Value")
		'
		'lblRunStatus
		'
		Me.lblRunStatus.BackColor = System.Drawing.SystemColors.Window
		Me.lblRunStatus.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.lblRunStatus.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblRunStatus.ForeColor = System.Drawing.SystemColors.WindowText
		Me.lblRunStatus.Location = New System.Drawing.Point(4, 229)
		Me.lblRunStatus.Name = "lblRunStatus"
		Me.lblRunStatus.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblRunStatus.Size = New System.Drawing.Size(170, 16)
		Me.lblRunStatus.TabIndex = 14
		Me.lblRunStatus.Text = "Test ready to start"
		Me.ToolTip1.SetToolTip(Me.lblRunStatus, "Sequence Run Status")
		'
		'_txtComThresh_2
		'
		Me._txtComThresh_2.AcceptsReturn = True
		Me._txtComThresh_2.BackColor = System.Drawing.SystemColors.Window
		Me._txtComThresh_2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._txtComThresh_2.ForeColor = System.Drawing.SystemColors.WindowText
		Me._txtComThresh_2.Location = New System.Drawing.Point(119, 16)
		Me._txtComThresh_2.MaxLength = 0
		Me._txtComThresh_2.Name = "_txtComThresh_2"
		Me._txtComThresh_2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._txtComThresh_2.Size = New System.Drawing.Size(59, 20)
		Me._txtComThresh_2.TabIndex = 93
		Me._txtComThresh_2.Tag = "2"
		Me._txtComThresh_2.Text = "200"
		Me._txtComThresh_2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		Me.ToolTip1.SetToolTip(Me._txtComThresh_2, "DAC Value")
		'
		'cmdScanAVG
		'
		Me.cmdScanAVG.BackColor = System.Drawing.SystemColors.Control
		Me.cmdScanAVG.Location = New System.Drawing.Point(10, 56)
		Me.cmdScanAVG.Name = "cmdScanAVG"
		Me.cmdScanAVG.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdScanAVG.Size = New System.Drawing.Size(168, 25)
		Me.cmdScanAVG.TabIndex = 92
		Me.cmdScanAVG.Text = "Repeat Sweep"
		Me.ToolTip1.SetToolTip(Me.cmdScanAVG, "Starts from current threshold")
		Me.cmdScanAVG.UseVisualStyleBackColor = True
		'
		'txtScanResult
		'
		Me.txtScanResult.Location = New System.Drawing.Point(127, 40)
		Me.txtScanResult.MaxLength = 0
		Me.txtScanResult.Name = "txtScanResult"
		Me.txtScanResult.ReadOnly = True
		Me.txtScanResult.Size = New System.Drawing.Size(68, 20)
		Me.txtScanResult.TabIndex = 85
		Me.txtScanResult.Text = "200"
		Me.txtScanResult.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		Me.ToolTip1.SetToolTip(Me.txtScanResult, "DAC Value")
		'
		'_txtComThresh_1
		'
		Me._txtComThresh_1.AcceptsReturn = True
		Me._txtComThresh_1.Location = New System.Drawing.Point(95, 40)
		Me._txtComThresh_1.MaxLength = 0
		Me._txtComThresh_1.Name = "_txtComThresh_1"
		Me._txtComThresh_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._txtComThresh_1.Size = New System.Drawing.Size(50, 20)
		Me._txtComThresh_1.TabIndex = 77
		Me._txtComThresh_1.Tag = "1"
		Me._txtComThresh_1.Text = "200"
		Me._txtComThresh_1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		Me.ToolTip1.SetToolTip(Me._txtComThresh_1, "DAC Value")
		'
		'cmdPulseMin
		'
		Me.cmdPulseMin.Location = New System.Drawing.Point(8, 14)
		Me.cmdPulseMin.Name = "cmdPulseMin"
		Me.cmdPulseMin.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdPulseMin.Size = New System.Drawing.Size(58, 19)
		Me.cmdPulseMin.TabIndex = 43
		Me.cmdPulseMin.Text = "MIN"
		Me.ToolTip1.SetToolTip(Me.cmdPulseMin, "Pulse Min")
		Me.cmdPulseMin.UseVisualStyleBackColor = True
		'
		'cmdPulseMax
		'
		Me.cmdPulseMax.Location = New System.Drawing.Point(8, 31)
		Me.cmdPulseMax.Name = "cmdPulseMax"
		Me.cmdPulseMax.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdPulseMax.Size = New System.Drawing.Size(58, 19)
		Me.cmdPulseMax.TabIndex = 43
		Me.cmdPulseMax.Text = "MAX"
		Me.ToolTip1.SetToolTip(Me.cmdPulseMax, "Pulse Max")
		Me.cmdPulseMax.UseVisualStyleBackColor = True
		'
		'tbSwitchUP
		'
		Me.tbSwitchUP.AcceptsReturn = True
		Me.tbSwitchUP.Location = New System.Drawing.Point(4, 117)
		Me.tbSwitchUP.MaxLength = 0
		Me.tbSwitchUP.Name = "tbSwitchUP"
		Me.tbSwitchUP.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.tbSwitchUP.Size = New System.Drawing.Size(50, 20)
		Me.tbSwitchUP.TabIndex = 91
		Me.tbSwitchUP.Tag = "1"
		Me.tbSwitchUP.Text = "400"
		Me.tbSwitchUP.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		Me.ToolTip1.SetToolTip(Me.tbSwitchUP, "DAC Value")
		'
		'tbReadOUT
		'
		Me.tbReadOUT.AcceptsReturn = True
		Me.tbReadOUT.Location = New System.Drawing.Point(116, 117)
		Me.tbReadOUT.MaxLength = 0
		Me.tbReadOUT.Name = "tbReadOUT"
		Me.tbReadOUT.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.tbReadOUT.Size = New System.Drawing.Size(50, 20)
		Me.tbReadOUT.TabIndex = 92
		Me.tbReadOUT.Tag = "1"
		Me.tbReadOUT.Text = "50"
		Me.tbReadOUT.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		Me.ToolTip1.SetToolTip(Me.tbReadOUT, "DAC Value")
		'
		'tbSwitchDOWN
		'
		Me.tbSwitchDOWN.AcceptsReturn = True
		Me.tbSwitchDOWN.Location = New System.Drawing.Point(60, 117)
		Me.tbSwitchDOWN.MaxLength = 0
		Me.tbSwitchDOWN.Name = "tbSwitchDOWN"
		Me.tbSwitchDOWN.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.tbSwitchDOWN.Size = New System.Drawing.Size(50, 20)
		Me.tbSwitchDOWN.TabIndex = 93
		Me.tbSwitchDOWN.Tag = "1"
		Me.tbSwitchDOWN.Text = "-400"
		Me.tbSwitchDOWN.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		Me.ToolTip1.SetToolTip(Me.tbSwitchDOWN, "DAC Value")
		'
		'txtT4
		'
		Me.txtT4.AcceptsReturn = True
		Me.txtT4.Location = New System.Drawing.Point(72, 76)
		Me.txtT4.MaxLength = 0
		Me.txtT4.Name = "txtT4"
		Me.txtT4.Size = New System.Drawing.Size(49, 20)
		Me.txtT4.TabIndex = 19
		Me.txtT4.Tag = "6"
		Me.txtT4.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		Me.ToolTip1.SetToolTip(Me.txtT4, "DAC Value")
		'
		'txtT3
		'
		Me.txtT3.AcceptsReturn = True
		Me.txtT3.Location = New System.Drawing.Point(72, 36)
		Me.txtT3.MaxLength = 0
		Me.txtT3.Name = "txtT3"
		Me.txtT3.Size = New System.Drawing.Size(49, 20)
		Me.txtT3.TabIndex = 18
		Me.txtT3.Tag = "5"
		Me.txtT3.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		Me.ToolTip1.SetToolTip(Me.txtT3, "DAC Value")
		'
		'txtT2
		'
		Me.txtT2.AcceptsReturn = True
		Me.txtT2.Location = New System.Drawing.Point(72, 16)
		Me.txtT2.MaxLength = 0
		Me.txtT2.Name = "txtT2"
		Me.txtT2.Size = New System.Drawing.Size(49, 20)
		Me.txtT2.TabIndex = 17
		Me.txtT2.Tag = "4"
		Me.txtT2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		Me.ToolTip1.SetToolTip(Me.txtT2, "DAC Value")
		'
		'txtT5
		'
		Me.txtT5.AcceptsReturn = True
		Me.txtT5.Location = New System.Drawing.Point(72, 96)
		Me.txtT5.MaxLength = 0
		Me.txtT5.Name = "txtT5"
		Me.txtT5.Size = New System.Drawing.Size(49, 20)
		Me.txtT5.TabIndex = 16
		Me.txtT5.Tag = "7"
		Me.txtT5.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		Me.ToolTip1.SetToolTip(Me.txtT5, "DAC Value")
		'
		'bSetTiming
		'
		Me.bSetTiming.Location = New System.Drawing.Point(29, 125)
		Me.bSetTiming.Name = "bSetTiming"
		Me.bSetTiming.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.bSetTiming.Size = New System.Drawing.Size(58, 19)
		Me.bSetTiming.TabIndex = 45
		Me.bSetTiming.Text = "SET"
		Me.ToolTip1.SetToolTip(Me.bSetTiming, "Pulse Min")
		Me.bSetTiming.UseVisualStyleBackColor = True
		'
		'bGetTiming
		'
		Me.bGetTiming.Location = New System.Drawing.Point(93, 125)
		Me.bGetTiming.Name = "bGetTiming"
		Me.bGetTiming.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.bGetTiming.Size = New System.Drawing.Size(58, 19)
		Me.bGetTiming.TabIndex = 44
		Me.bGetTiming.Text = "GET"
		Me.ToolTip1.SetToolTip(Me.bGetTiming, "Pulse Max")
		Me.bGetTiming.UseVisualStyleBackColor = True
		'
		'txtTComp
		'
		Me.txtTComp.AcceptsReturn = True
		Me.txtTComp.Location = New System.Drawing.Point(72, 56)
		Me.txtTComp.MaxLength = 0
		Me.txtTComp.Name = "txtTComp"
		Me.txtTComp.Size = New System.Drawing.Size(49, 20)
		Me.txtTComp.TabIndex = 47
		Me.txtTComp.Tag = "6"
		Me.txtTComp.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		Me.ToolTip1.SetToolTip(Me.txtTComp, "DAC Value")
		'
		'lblPhaseWidth
		'
		Me.lblPhaseWidth.Location = New System.Drawing.Point(110, 63)
		Me.lblPhaseWidth.Name = "lblPhaseWidth"
		Me.lblPhaseWidth.Size = New System.Drawing.Size(91, 20)
		Me.lblPhaseWidth.TabIndex = 1
		'
		'lblRepeat
		'
		Me.lblRepeat.Location = New System.Drawing.Point(110, 85)
		Me.lblRepeat.Name = "lblRepeat"
		Me.lblRepeat.Size = New System.Drawing.Size(92, 20)
		Me.lblRepeat.TabIndex = 0
		'
		'lblCompThreshHex
		'
		Me.lblCompThreshHex.Location = New System.Drawing.Point(150, 38)
		Me.lblCompThreshHex.Name = "lblCompThreshHex"
		Me.lblCompThreshHex.Size = New System.Drawing.Size(45, 20)
		Me.lblCompThreshHex.TabIndex = 82
		'
		'_lblHexDAC_0
		'
		Me._lblHexDAC_0.Location = New System.Drawing.Point(125, 11)
		Me._lblHexDAC_0.Name = "_lblHexDAC_0"
		Me._lblHexDAC_0.Size = New System.Drawing.Size(44, 20)
		Me._lblHexDAC_0.TabIndex = 0
		'
		'_lblHexDAC_1
		'
		Me._lblHexDAC_1.Location = New System.Drawing.Point(122, 11)
		Me._lblHexDAC_1.Name = "_lblHexDAC_1"
		Me._lblHexDAC_1.Size = New System.Drawing.Size(47, 20)
		Me._lblHexDAC_1.TabIndex = 46
		'
		'_lblHexDAC_2
		'
		Me._lblHexDAC_2.Location = New System.Drawing.Point(122, 31)
		Me._lblHexDAC_2.Name = "_lblHexDAC_2"
		Me._lblHexDAC_2.Size = New System.Drawing.Size(47, 20)
		Me._lblHexDAC_2.TabIndex = 45
		'
		'_lblHexDAC_3
		'
		Me._lblHexDAC_3.Location = New System.Drawing.Point(122, 51)
		Me._lblHexDAC_3.Name = "_lblHexDAC_3"
		Me._lblHexDAC_3.Size = New System.Drawing.Size(47, 20)
		Me._lblHexDAC_3.TabIndex = 44
		'
		'_lblHexDAC_4
		'
		Me._lblHexDAC_4.Location = New System.Drawing.Point(122, 16)
		Me._lblHexDAC_4.Name = "_lblHexDAC_4"
		Me._lblHexDAC_4.Size = New System.Drawing.Size(47, 20)
		Me._lblHexDAC_4.TabIndex = 3
		'
		'_lblHexDAC_5
		'
		Me._lblHexDAC_5.Location = New System.Drawing.Point(122, 36)
		Me._lblHexDAC_5.Name = "_lblHexDAC_5"
		Me._lblHexDAC_5.Size = New System.Drawing.Size(47, 20)
		Me._lblHexDAC_5.TabIndex = 2
		'
		'_lblHexDAC_6
		'
		Me._lblHexDAC_6.Location = New System.Drawing.Point(122, 56)
		Me._lblHexDAC_6.Name = "_lblHexDAC_6"
		Me._lblHexDAC_6.Size = New System.Drawing.Size(47, 20)
		Me._lblHexDAC_6.TabIndex = 1
		'
		'_lblHexDAC_7
		'
		Me._lblHexDAC_7.Location = New System.Drawing.Point(122, 76)
		Me._lblHexDAC_7.Name = "_lblHexDAC_7"
		Me._lblHexDAC_7.Size = New System.Drawing.Size(47, 20)
		Me._lblHexDAC_7.TabIndex = 0
		'
		'lblCalHexVal
		'
		Me.lblCalHexVal.Location = New System.Drawing.Point(122, 34)
		Me.lblCalHexVal.Name = "lblCalHexVal"
		Me.lblCalHexVal.Size = New System.Drawing.Size(80, 20)
		Me.lblCalHexVal.TabIndex = 0
		'
		'txtCalCompDacHex
		'
		Me.txtCalCompDacHex.Location = New System.Drawing.Point(85, 63)
		Me.txtCalCompDacHex.Name = "txtCalCompDacHex"
		Me.txtCalCompDacHex.Size = New System.Drawing.Size(43, 20)
		Me.txtCalCompDacHex.TabIndex = 0
		'
		'txtScanResHex
		'
		Me.txtScanResHex.Location = New System.Drawing.Point(127, 62)
		Me.txtScanResHex.Name = "txtScanResHex"
		Me.txtScanResHex.Size = New System.Drawing.Size(68, 20)
		Me.txtScanResHex.TabIndex = 0
		'
		'shpPulser
		'
		Me.shpPulser.AutoSize = True
		Me.shpPulser.Font = New System.Drawing.Font("Wingdings", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
		Me.shpPulser.ForeColor = System.Drawing.Color.Red
		Me.shpPulser.Location = New System.Drawing.Point(180, 228)
		Me.shpPulser.Name = "shpPulser"
		Me.shpPulser.Size = New System.Drawing.Size(20, 17)
		Me.shpPulser.TabIndex = 100
		Me.shpPulser.Text = "l"
		'
		'tmrRunStatus
		'
		Me.tmrRunStatus.Interval = 250
		'
		'cmdAdvancedIO
		'
		Me.cmdAdvancedIO.BackColor = System.Drawing.SystemColors.Control
		Me.cmdAdvancedIO.Location = New System.Drawing.Point(226, 2)
		Me.cmdAdvancedIO.Name = "cmdAdvancedIO"
		Me.cmdAdvancedIO.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdAdvancedIO.Size = New System.Drawing.Size(39, 38)
		Me.cmdAdvancedIO.TabIndex = 67
		Me.cmdAdvancedIO.Text = "Adv I/O"
		Me.cmdAdvancedIO.UseVisualStyleBackColor = True
		'
		'txtCount
		'
		Me.txtCount.AcceptsReturn = True
		Me.txtCount.BackColor = System.Drawing.SystemColors.Window
		Me.txtCount.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtCount.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtCount.Location = New System.Drawing.Point(160, 56)
		Me.txtCount.MaxLength = 0
		Me.txtCount.Name = "txtCount"
		Me.txtCount.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtCount.Size = New System.Drawing.Size(49, 20)
		Me.txtCount.TabIndex = 65
		Me.txtCount.Text = "1"
		'
		'chkBurstMode
		'
		Me.chkBurstMode.BackColor = System.Drawing.SystemColors.Control
		Me.chkBurstMode.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkBurstMode.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkBurstMode.Location = New System.Drawing.Point(6, 59)
		Me.chkBurstMode.Name = "chkBurstMode"
		Me.chkBurstMode.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkBurstMode.Size = New System.Drawing.Size(89, 16)
		Me.chkBurstMode.TabIndex = 64
		Me.chkBurstMode.Text = "Burst Mode"
		Me.chkBurstMode.UseVisualStyleBackColor = False
		'
		'btnSingleRead
		'
		Me.btnSingleRead.BackColor = System.Drawing.SystemColors.Control
		Me.btnSingleRead.Location = New System.Drawing.Point(0, 29)
		Me.btnSingleRead.Name = "btnSingleRead"
		Me.btnSingleRead.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.btnSingleRead.Size = New System.Drawing.Size(85, 27)
		Me.btnSingleRead.TabIndex = 59
		Me.btnSingleRead.Text = "Read"
		Me.btnSingleRead.UseVisualStyleBackColor = True
		'
		'btnSingleWrite
		'
		Me.btnSingleWrite.BackColor = System.Drawing.SystemColors.Control
		Me.btnSingleWrite.Location = New System.Drawing.Point(0, 0)
		Me.btnSingleWrite.Name = "btnSingleWrite"
		Me.btnSingleWrite.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.btnSingleWrite.Size = New System.Drawing.Size(85, 26)
		Me.btnSingleWrite.TabIndex = 58
		Me.btnSingleWrite.Text = "Write"
		Me.btnSingleWrite.UseVisualStyleBackColor = True
		'
		'txtData
		'
		Me.txtData.AcceptsReturn = True
		Me.txtData.BackColor = System.Drawing.SystemColors.Window
		Me.txtData.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtData.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtData.Location = New System.Drawing.Point(160, 20)
		Me.txtData.MaxLength = 0
		Me.txtData.Name = "txtData"
		Me.txtData.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtData.Size = New System.Drawing.Size(49, 20)
		Me.txtData.TabIndex = 57
		Me.txtData.Text = "1234"
		'
		'txtAddr
		'
		Me.txtAddr.AcceptsReturn = True
		Me.txtAddr.BackColor = System.Drawing.SystemColors.Window
		Me.txtAddr.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtAddr.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtAddr.Location = New System.Drawing.Point(160, 0)
		Me.txtAddr.MaxLength = 0
		Me.txtAddr.Name = "txtAddr"
		Me.txtAddr.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtAddr.Size = New System.Drawing.Size(49, 20)
		Me.txtAddr.TabIndex = 56
		Me.txtAddr.Text = "F002"
		'
		'fmeCalibrate
		'
		Me.fmeCalibrate.Controls.Add(Me.lblCalHexVal)
		Me.fmeCalibrate.Controls.Add(Me.txtAverageOf)
		Me.fmeCalibrate.Controls.Add(Me.cmdAbort)
		Me.fmeCalibrate.Controls.Add(Me.chkVerify)
		Me.fmeCalibrate.Controls.Add(Me.txtUserVal)
		Me.fmeCalibrate.Controls.Add(Me.cmdSubmit)
		Me.fmeCalibrate.Controls.Add(Me.txtNumSteps)
		Me.fmeCalibrate.Controls.Add(Me.cmdCalibrate)
		Me.fmeCalibrate.Controls.Add(Me.lblCapAvg)
		Me.fmeCalibrate.Controls.Add(Me.lblCapNumSteps)
		Me.fmeCalibrate.Location = New System.Drawing.Point(3, 277)
		Me.fmeCalibrate.Name = "fmeCalibrate"
		Me.fmeCalibrate.Padding = New System.Windows.Forms.Padding(0)
		Me.fmeCalibrate.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fmeCalibrate.Size = New System.Drawing.Size(207, 115)
		Me.fmeCalibrate.TabIndex = 41
		Me.fmeCalibrate.TabStop = False
		Me.fmeCalibrate.Text = "Calibrate"
		'
		'txtAverageOf
		'
		Me.txtAverageOf.AcceptsReturn = True
		Me.txtAverageOf.BackColor = System.Drawing.SystemColors.Window
		Me.txtAverageOf.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtAverageOf.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtAverageOf.Location = New System.Drawing.Point(67, 14)
		Me.txtAverageOf.MaxLength = 0
		Me.txtAverageOf.Name = "txtAverageOf"
		Me.txtAverageOf.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtAverageOf.Size = New System.Drawing.Size(41, 20)
		Me.txtAverageOf.TabIndex = 70
		Me.txtAverageOf.Text = "1"
		'
		'cmdAbort
		'
		Me.cmdAbort.BackColor = System.Drawing.SystemColors.Control
		Me.cmdAbort.Location = New System.Drawing.Point(134, 63)
		Me.cmdAbort.Name = "cmdAbort"
		Me.cmdAbort.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdAbort.Size = New System.Drawing.Size(66, 21)
		Me.cmdAbort.TabIndex = 55
		Me.cmdAbort.Text = "Abort"
		Me.cmdAbort.UseVisualStyleBackColor = True
		'
		'chkVerify
		'
		Me.chkVerify.AutoSize = True
		Me.chkVerify.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
		Me.chkVerify.Location = New System.Drawing.Point(127, 16)
		Me.chkVerify.Name = "chkVerify"
		Me.chkVerify.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkVerify.Size = New System.Drawing.Size(75, 17)
		Me.chkVerify.TabIndex = 54
		Me.chkVerify.Text = "Verify Run"
		'
		'txtUserVal
		'
		Me.txtUserVal.AcceptsReturn = True
		Me.txtUserVal.BackColor = System.Drawing.SystemColors.Window
		Me.txtUserVal.Enabled = False
		Me.txtUserVal.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtUserVal.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtUserVal.Location = New System.Drawing.Point(90, 87)
		Me.txtUserVal.MaxLength = 0
		Me.txtUserVal.Name = "txtUserVal"
		Me.txtUserVal.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtUserVal.Size = New System.Drawing.Size(43, 20)
		Me.txtUserVal.TabIndex = 49
		Me.txtUserVal.Text = "0"
		'
		'cmdSubmit
		'
		Me.cmdSubmit.BackColor = System.Drawing.SystemColors.Control
		Me.cmdSubmit.Enabled = False
		Me.cmdSubmit.Location = New System.Drawing.Point(134, 85)
		Me.cmdSubmit.Name = "cmdSubmit"
		Me.cmdSubmit.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdSubmit.Size = New System.Drawing.Size(66, 23)
		Me.cmdSubmit.TabIndex = 46
		Me.cmdSubmit.Text = "Submit"
		Me.cmdSubmit.UseVisualStyleBackColor = True
		'
		'txtNumSteps
		'
		Me.txtNumSteps.AcceptsReturn = True
		Me.txtNumSteps.BackColor = System.Drawing.SystemColors.Window
		Me.txtNumSteps.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtNumSteps.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtNumSteps.Location = New System.Drawing.Point(67, 34)
		Me.txtNumSteps.MaxLength = 0
		Me.txtNumSteps.Name = "txtNumSteps"
		Me.txtNumSteps.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtNumSteps.Size = New System.Drawing.Size(41, 20)
		Me.txtNumSteps.TabIndex = 45
		Me.txtNumSteps.Text = "4"
		'
		'cmdCalibrate
		'
		Me.cmdCalibrate.BackColor = System.Drawing.SystemColors.Control
		Me.cmdCalibrate.Location = New System.Drawing.Point(7, 60)
		Me.cmdCalibrate.Name = "cmdCalibrate"
		Me.cmdCalibrate.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdCalibrate.Size = New System.Drawing.Size(81, 45)
		Me.cmdCalibrate.TabIndex = 42
		Me.cmdCalibrate.Text = "Cal DAC"
		Me.cmdCalibrate.UseVisualStyleBackColor = True
		'
		'lblCapAvg
		'
		Me.lblCapAvg.AutoSize = True
		Me.lblCapAvg.Location = New System.Drawing.Point(16, 17)
		Me.lblCapAvg.Name = "lblCapAvg"
		Me.lblCapAvg.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblCapAvg.Size = New System.Drawing.Size(47, 13)
		Me.lblCapAvg.TabIndex = 71
		Me.lblCapAvg.Text = "Average"
		'
		'lblCapNumSteps
		'
		Me.lblCapNumSteps.AutoSize = True
		Me.lblCapNumSteps.Location = New System.Drawing.Point(7, 37)
		Me.lblCapNumSteps.Name = "lblCapNumSteps"
		Me.lblCapNumSteps.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblCapNumSteps.Size = New System.Drawing.Size(56, 13)
		Me.lblCapNumSteps.TabIndex = 44
		Me.lblCapNumSteps.Text = "# of Steps"
		'
		'cmdCalibrateComp
		'
		Me.cmdCalibrateComp.BackColor = System.Drawing.SystemColors.Control
		Me.cmdCalibrateComp.CausesValidation = False
		Me.cmdCalibrateComp.Location = New System.Drawing.Point(3, 63)
		Me.cmdCalibrateComp.Name = "cmdCalibrateComp"
		Me.cmdCalibrateComp.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdCalibrateComp.Size = New System.Drawing.Size(77, 44)
		Me.cmdCalibrateComp.TabIndex = 43
		Me.cmdCalibrateComp.Text = "Cal Comparator"
		Me.cmdCalibrateComp.UseVisualStyleBackColor = True
		'
		'fmeDACSaw
		'
		Me.fmeDACSaw.Controls.Add(Me.cmdPulseMin)
		Me.fmeDACSaw.Controls.Add(Me._lblHexDAC_3)
		Me.fmeDACSaw.Controls.Add(Me._lblHexDAC_2)
		Me.fmeDACSaw.Controls.Add(Me._lblHexDAC_1)
		Me.fmeDACSaw.Controls.Add(Me.cmdPulseMax)
		Me.fmeDACSaw.Controls.Add(Me._txtDAC_1)
		Me.fmeDACSaw.Controls.Add(Me._txtDAC_2)
		Me.fmeDACSaw.Controls.Add(Me._txtDAC_3)
		Me.fmeDACSaw.Controls.Add(Me.lblCapSawInc)
		Me.fmeDACSaw.Location = New System.Drawing.Point(216, 62)
		Me.fmeDACSaw.Name = "fmeDACSaw"
		Me.fmeDACSaw.Padding = New System.Windows.Forms.Padding(0)
		Me.fmeDACSaw.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fmeDACSaw.Size = New System.Drawing.Size(175, 77)
		Me.fmeDACSaw.TabIndex = 31
		Me.fmeDACSaw.TabStop = False
		Me.fmeDACSaw.Text = "SAW Pattern"
		'
		'lblCapSawInc
		'
		Me.lblCapSawInc.AutoSize = True
		Me.lblCapSawInc.Location = New System.Drawing.Point(10, 54)
		Me.lblCapSawInc.Name = "lblCapSawInc"
		Me.lblCapSawInc.Size = New System.Drawing.Size(47, 13)
		Me.lblCapSawInc.TabIndex = 38
		Me.lblCapSawInc.Text = "Step/Dir"
		'
		'Frame1
		'
		Me.Frame1.Controls.Add(Me._lblHexDAC_0)
		Me.Frame1.Controls.Add(Me.txtClosedLoop)
		Me.Frame1.Controls.Add(Me.cmdCloseLoop)
		Me.Frame1.Controls.Add(Me.txtDirectDAC)
		Me.Frame1.Controls.Add(Me.lblCapDirectDac)
		Me.Frame1.Location = New System.Drawing.Point(216, 3)
		Me.Frame1.Name = "Frame1"
		Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
		Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame1.Size = New System.Drawing.Size(175, 57)
		Me.Frame1.TabIndex = 28
		Me.Frame1.TabStop = False
		Me.Frame1.Text = "Direct DAC"
		'
		'cmdCloseLoop
		'
		Me.cmdCloseLoop.BackColor = System.Drawing.SystemColors.Control
		Me.cmdCloseLoop.Location = New System.Drawing.Point(4, 31)
		Me.cmdCloseLoop.Name = "cmdCloseLoop"
		Me.cmdCloseLoop.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdCloseLoop.Size = New System.Drawing.Size(103, 21)
		Me.cmdCloseLoop.TabIndex = 50
		Me.cmdCloseLoop.Text = "Closed Loop mV"
		Me.cmdCloseLoop.UseVisualStyleBackColor = True
		'
		'lblCapDirectDac
		'
		Me.lblCapDirectDac.AutoSize = True
		Me.lblCapDirectDac.Location = New System.Drawing.Point(10, 14)
		Me.lblCapDirectDac.Name = "lblCapDirectDac"
		Me.lblCapDirectDac.Size = New System.Drawing.Size(51, 13)
		Me.lblCapDirectDac.TabIndex = 74
		Me.lblCapDirectDac.Text = "Bias (mV)"
		'
		'Frame2
		'
		Me.Frame2.Controls.Add(Me._lblHexDAC_7)
		Me.Frame2.Controls.Add(Me._lblHexDAC_6)
		Me.Frame2.Controls.Add(Me._lblHexDAC_5)
		Me.Frame2.Controls.Add(Me._lblHexDAC_4)
		Me.Frame2.Controls.Add(Me._txtDAC_6)
		Me.Frame2.Controls.Add(Me._txtDAC_5)
		Me.Frame2.Controls.Add(Me._txtDAC_4)
		Me.Frame2.Controls.Add(Me._txtDAC_7)
		Me.Frame2.Controls.Add(Me._lblCapPhase_2)
		Me.Frame2.Controls.Add(Me._lblCapPhase_1)
		Me.Frame2.Controls.Add(Me._lblCapPhase_0)
		Me.Frame2.Controls.Add(Me._lblCapPhase_3)
		Me.Frame2.Location = New System.Drawing.Point(216, 145)
		Me.Frame2.Name = "Frame2"
		Me.Frame2.Padding = New System.Windows.Forms.Padding(0)
		Me.Frame2.Size = New System.Drawing.Size(175, 106)
		Me.Frame2.TabIndex = 15
		Me.Frame2.TabStop = False
		Me.Frame2.Text = "Phase Pattern"
		'
		'_lblCapPhase_2
		'
		Me._lblCapPhase_2.AutoSize = True
		Me._lblCapPhase_2.Location = New System.Drawing.Point(8, 59)
		Me._lblCapPhase_2.Name = "_lblCapPhase_2"
		Me._lblCapPhase_2.Size = New System.Drawing.Size(46, 13)
		Me._lblCapPhase_2.TabIndex = 24
		Me._lblCapPhase_2.Text = "Phase 2"
		'
		'_lblCapPhase_1
		'
		Me._lblCapPhase_1.AutoSize = True
		Me._lblCapPhase_1.Location = New System.Drawing.Point(8, 39)
		Me._lblCapPhase_1.Name = "_lblCapPhase_1"
		Me._lblCapPhase_1.Size = New System.Drawing.Size(46, 13)
		Me._lblCapPhase_1.TabIndex = 23
		Me._lblCapPhase_1.Text = "Phase 1"
		'
		'_lblCapPhase_0
		'
		Me._lblCapPhase_0.AutoSize = True
		Me._lblCapPhase_0.Location = New System.Drawing.Point(8, 19)
		Me._lblCapPhase_0.Name = "_lblCapPhase_0"
		Me._lblCapPhase_0.Size = New System.Drawing.Size(46, 13)
		Me._lblCapPhase_0.TabIndex = 22
		Me._lblCapPhase_0.Text = "Phase 0"
		'
		'_lblCapPhase_3
		'
		Me._lblCapPhase_3.AutoSize = True
		Me._lblCapPhase_3.Location = New System.Drawing.Point(8, 79)
		Me._lblCapPhase_3.Name = "_lblCapPhase_3"
		Me._lblCapPhase_3.Size = New System.Drawing.Size(46, 13)
		Me._lblCapPhase_3.TabIndex = 20
		Me._lblCapPhase_3.Text = "Phase 3"
		'
		'fmeControl
		'
		Me.fmeControl.Controls.Add(Me.chkFBRes)
		Me.fmeControl.Controls.Add(Me.chkHighInitState)
		Me.fmeControl.Controls.Add(Me.rb8phase)
		Me.fmeControl.Controls.Add(Me.rb6phase)
		Me.fmeControl.Controls.Add(Me.lblRepeat)
		Me.fmeControl.Controls.Add(Me.lblPhaseWidth)
		Me.fmeControl.Controls.Add(Me.txtPhaseWidth)
		Me.fmeControl.Controls.Add(Me.cmdTestStart)
		Me.fmeControl.Controls.Add(Me.cmdAbortSequence)
		Me.fmeControl.Controls.Add(Me.cmbTestMode)
		Me.fmeControl.Controls.Add(Me.txtRepeatitions)
		Me.fmeControl.Controls.Add(Me.chkRunContinuous)
		Me.fmeControl.Controls.Add(Me.lblCapSetReps)
		Me.fmeControl.Controls.Add(Me.lblCapSetWidth)
		Me.fmeControl.Controls.Add(Me.lblRunStatus)
		Me.fmeControl.Controls.Add(Me.lblcapTestMode)
		Me.fmeControl.Controls.Add(Me.shpPulser)
		Me.fmeControl.Location = New System.Drawing.Point(3, 3)
		Me.fmeControl.Name = "fmeControl"
		Me.fmeControl.Padding = New System.Windows.Forms.Padding(0)
		Me.fmeControl.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fmeControl.Size = New System.Drawing.Size(207, 268)
		Me.fmeControl.TabIndex = 6
		Me.fmeControl.TabStop = False
		Me.fmeControl.Text = "Control"
		'
		'chkFBRes
		'
		Me.chkFBRes.AutoSize = True
		Me.chkFBRes.Location = New System.Drawing.Point(63, 20)
		Me.chkFBRes.Name = "chkFBRes"
		Me.chkFBRes.Size = New System.Drawing.Size(93, 17)
		Me.chkFBRes.TabIndex = 104
		Me.chkFBRes.Text = "Range Switch"
		Me.chkFBRes.UseVisualStyleBackColor = True
		'
		'chkHighInitState
		'
		Me.chkHighInitState.AutoSize = True
		Me.chkHighInitState.Location = New System.Drawing.Point(99, 162)
		Me.chkHighInitState.Name = "chkHighInitState"
		Me.chkHighInitState.Size = New System.Drawing.Size(93, 17)
		Me.chkHighInitState.TabIndex = 103
		Me.chkHighInitState.Text = "High Init State"
		Me.chkHighInitState.UseVisualStyleBackColor = True
		'
		'rb8phase
		'
		Me.rb8phase.AutoSize = True
		Me.rb8phase.Location = New System.Drawing.Point(110, 139)
		Me.rb8phase.Name = "rb8phase"
		Me.rb8phase.Size = New System.Drawing.Size(64, 17)
		Me.rb8phase.TabIndex = 102
		Me.rb8phase.Text = "8 Phase"
		Me.rb8phase.UseVisualStyleBackColor = True
		'
		'rb6phase
		'
		Me.rb6phase.AutoSize = True
		Me.rb6phase.Checked = True
		Me.rb6phase.Location = New System.Drawing.Point(110, 121)
		Me.rb6phase.Name = "rb6phase"
		Me.rb6phase.Size = New System.Drawing.Size(64, 17)
		Me.rb6phase.TabIndex = 101
		Me.rb6phase.TabStop = True
		Me.rb6phase.Text = "6 Phase"
		Me.rb6phase.UseVisualStyleBackColor = True
		'
		'txtPhaseWidth
		'
		Me.txtPhaseWidth.AcceptsReturn = True
		Me.txtPhaseWidth.BackColor = System.Drawing.SystemColors.Window
		Me.txtPhaseWidth.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtPhaseWidth.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtPhaseWidth.Location = New System.Drawing.Point(60, 63)
		Me.txtPhaseWidth.MaxLength = 0
		Me.txtPhaseWidth.Name = "txtPhaseWidth"
		Me.txtPhaseWidth.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtPhaseWidth.Size = New System.Drawing.Size(49, 20)
		Me.txtPhaseWidth.TabIndex = 52
		Me.txtPhaseWidth.Text = "1"
		'
		'cmdTestStart
		'
		Me.cmdTestStart.BackColor = System.Drawing.SystemColors.Control
		Me.cmdTestStart.Location = New System.Drawing.Point(112, 191)
		Me.cmdTestStart.Name = "cmdTestStart"
		Me.cmdTestStart.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdTestStart.Size = New System.Drawing.Size(90, 34)
		Me.cmdTestStart.TabIndex = 11
		Me.cmdTestStart.Text = "Start"
		Me.cmdTestStart.UseVisualStyleBackColor = True
		'
		'cmdAbortSequence
		'
		Me.cmdAbortSequence.BackColor = System.Drawing.SystemColors.Control
		Me.cmdAbortSequence.Location = New System.Drawing.Point(6, 191)
		Me.cmdAbortSequence.Name = "cmdAbortSequence"
		Me.cmdAbortSequence.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdAbortSequence.Size = New System.Drawing.Size(103, 34)
		Me.cmdAbortSequence.TabIndex = 10
		Me.cmdAbortSequence.Text = "Abort "
		Me.cmdAbortSequence.UseVisualStyleBackColor = True
		'
		'cmbTestMode
		'
		Me.cmbTestMode.BackColor = System.Drawing.SystemColors.Window
		Me.cmbTestMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cmbTestMode.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmbTestMode.ForeColor = System.Drawing.SystemColors.WindowText
		Me.cmbTestMode.Items.AddRange(New Object() {"0 - Reset", "1 - Static", "2 - SAW", "3 - 2-Phase", "4 - 4-Phase", "5 - reserved", "6 - reserved", "7 - 4-Phase Test", "8 - Saw Test", "9 - 6/8 Phase Test", "A -", "B -", "C -", "D -", "E -", "F -"})
		Me.cmbTestMode.Location = New System.Drawing.Point(60, 39)
		Me.cmbTestMode.Name = "cmbTestMode"
		Me.cmbTestMode.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmbTestMode.Size = New System.Drawing.Size(99, 22)
		Me.cmbTestMode.TabIndex = 9
		'
		'txtRepeatitions
		'
		Me.txtRepeatitions.AcceptsReturn = True
		Me.txtRepeatitions.BackColor = System.Drawing.SystemColors.Window
		Me.txtRepeatitions.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtRepeatitions.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtRepeatitions.Location = New System.Drawing.Point(60, 85)
		Me.txtRepeatitions.MaxLength = 0
		Me.txtRepeatitions.Name = "txtRepeatitions"
		Me.txtRepeatitions.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtRepeatitions.Size = New System.Drawing.Size(49, 20)
		Me.txtRepeatitions.TabIndex = 8
		Me.txtRepeatitions.Text = "1"
		'
		'chkRunContinuous
		'
		Me.chkRunContinuous.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
		Me.chkRunContinuous.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkRunContinuous.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkRunContinuous.Location = New System.Drawing.Point(10, 111)
		Me.chkRunContinuous.Name = "chkRunContinuous"
		Me.chkRunContinuous.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkRunContinuous.Size = New System.Drawing.Size(85, 17)
		Me.chkRunContinuous.TabIndex = 7
		Me.chkRunContinuous.Text = "Continuous"
		Me.chkRunContinuous.UseVisualStyleBackColor = False
		'
		'lblCapSetReps
		'
		Me.lblCapSetReps.AutoSize = True
		Me.lblCapSetReps.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblCapSetReps.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblCapSetReps.Location = New System.Drawing.Point(1, 86)
		Me.lblCapSetReps.Name = "lblCapSetReps"
		Me.lblCapSetReps.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblCapSetReps.Size = New System.Drawing.Size(60, 14)
		Me.lblCapSetReps.TabIndex = 76
		Me.lblCapSetReps.Text = "Repetitions"
		'
		'lblCapSetWidth
		'
		Me.lblCapSetWidth.AutoSize = True
		Me.lblCapSetWidth.Location = New System.Drawing.Point(4, 66)
		Me.lblCapSetWidth.Name = "lblCapSetWidth"
		Me.lblCapSetWidth.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblCapSetWidth.Size = New System.Drawing.Size(55, 13)
		Me.lblCapSetWidth.TabIndex = 75
		Me.lblCapSetWidth.Text = "Width (us)"
		'
		'lblcapTestMode
		'
		Me.lblcapTestMode.AutoSize = True
		Me.lblcapTestMode.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblcapTestMode.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblcapTestMode.Location = New System.Drawing.Point(7, 45)
		Me.lblcapTestMode.Name = "lblcapTestMode"
		Me.lblcapTestMode.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblcapTestMode.Size = New System.Drawing.Size(56, 14)
		Me.lblcapTestMode.TabIndex = 13
		Me.lblcapTestMode.Text = "Test Mode"
		'
		'cmdLoadTestResults
		'
		Me.cmdLoadTestResults.Location = New System.Drawing.Point(4, 84)
		Me.cmdLoadTestResults.Name = "cmdLoadTestResults"
		Me.cmdLoadTestResults.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdLoadTestResults.Size = New System.Drawing.Size(192, 27)
		Me.cmdLoadTestResults.TabIndex = 96
		Me.cmdLoadTestResults.Text = "Load Test Results"
		Me.cmdLoadTestResults.UseVisualStyleBackColor = True
		'
		'Frame4
		'
		Me.Frame4.Controls.Add(Me._txtComThresh_2)
		Me.Frame4.Controls.Add(Me.cmdScanAVG)
		Me.Frame4.Controls.Add(Me.txtRepeatSamples)
		Me.Frame4.Controls.Add(Me.Label6)
		Me.Frame4.Controls.Add(Me.Label5)
		Me.Frame4.Location = New System.Drawing.Point(211, 9)
		Me.Frame4.Name = "Frame4"
		Me.Frame4.Padding = New System.Windows.Forms.Padding(0)
		Me.Frame4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame4.Size = New System.Drawing.Size(181, 84)
		Me.Frame4.TabIndex = 90
		Me.Frame4.TabStop = False
		Me.Frame4.Text = "Sweep Repeatability"
		'
		'txtRepeatSamples
		'
		Me.txtRepeatSamples.AcceptsReturn = True
		Me.txtRepeatSamples.BackColor = System.Drawing.SystemColors.Window
		Me.txtRepeatSamples.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtRepeatSamples.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtRepeatSamples.Location = New System.Drawing.Point(119, 36)
		Me.txtRepeatSamples.MaxLength = 0
		Me.txtRepeatSamples.Name = "txtRepeatSamples"
		Me.txtRepeatSamples.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtRepeatSamples.Size = New System.Drawing.Size(59, 20)
		Me.txtRepeatSamples.TabIndex = 91
		Me.txtRepeatSamples.Text = "100"
		Me.txtRepeatSamples.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'Label6
		'
		Me.Label6.AutoSize = True
		Me.Label6.Location = New System.Drawing.Point(72, 38)
		Me.Label6.Name = "Label6"
		Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label6.Size = New System.Drawing.Size(46, 13)
		Me.Label6.TabIndex = 95
		Me.Label6.Text = "# Points"
		'
		'Label5
		'
		Me.Label5.AutoSize = True
		Me.Label5.Location = New System.Drawing.Point(46, 19)
		Me.Label5.Name = "Label5"
		Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label5.Size = New System.Drawing.Size(65, 13)
		Me.Label5.TabIndex = 94
		Me.Label5.Text = "Start @ (uA)"
		'
		'Frame3
		'
		Me.Frame3.Controls.Add(Me.tbSwitchDOWN)
		Me.Frame3.Controls.Add(Me.tbReadOUT)
		Me.Frame3.Controls.Add(Me.tbSwitchUP)
		Me.Frame3.Controls.Add(Me.cmdSetThreshold)
		Me.Frame3.Controls.Add(Me.txtScanResHex)
		Me.Frame3.Controls.Add(Me.cmdScanThr)
		Me.Frame3.Controls.Add(Me.cmbScanMode)
		Me.Frame3.Controls.Add(Me.txtScanResult)
		Me.Frame3.Controls.Add(Me.Label1)
		Me.Frame3.Location = New System.Drawing.Point(5, 125)
		Me.Frame3.Name = "Frame3"
		Me.Frame3.Padding = New System.Windows.Forms.Padding(0)
		Me.Frame3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame3.Size = New System.Drawing.Size(202, 149)
		Me.Frame3.TabIndex = 84
		Me.Frame3.TabStop = False
		Me.Frame3.Text = "Sweep"
		'
		'cmdSetThreshold
		'
		Me.cmdSetThreshold.Location = New System.Drawing.Point(1, 88)
		Me.cmdSetThreshold.Name = "cmdSetThreshold"
		Me.cmdSetThreshold.Size = New System.Drawing.Size(89, 23)
		Me.cmdSetThreshold.TabIndex = 90
		Me.cmdSetThreshold.Text = "Set Threshold"
		Me.cmdSetThreshold.UseVisualStyleBackColor = True
		'
		'cmdScanThr
		'
		Me.cmdScanThr.BackColor = System.Drawing.SystemColors.Control
		Me.cmdScanThr.Location = New System.Drawing.Point(1, 15)
		Me.cmdScanThr.Name = "cmdScanThr"
		Me.cmdScanThr.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdScanThr.Size = New System.Drawing.Size(90, 22)
		Me.cmdScanThr.TabIndex = 87
		Me.cmdScanThr.Text = "Sweep"
		Me.cmdScanThr.UseVisualStyleBackColor = True
		'
		'cmbScanMode
		'
		Me.cmbScanMode.BackColor = System.Drawing.SystemColors.Window
		Me.cmbScanMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cmbScanMode.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmbScanMode.ForeColor = System.Drawing.SystemColors.WindowText
		Me.cmbScanMode.Items.AddRange(New Object() {"DAC UP", "DAC DN", "THR UP", "THR DN"})
		Me.cmbScanMode.Location = New System.Drawing.Point(92, 15)
		Me.cmbScanMode.Name = "cmbScanMode"
		Me.cmbScanMode.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmbScanMode.Size = New System.Drawing.Size(103, 22)
		Me.cmbScanMode.TabIndex = 86
		'
		'Label1
		'
		Me.Label1.AutoSize = True
		Me.Label1.Location = New System.Drawing.Point(3, 53)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(121, 13)
		Me.Label1.TabIndex = 89
		Me.Label1.Text = "Comparator Changed @"
		Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'cmdGetCompOut
		'
		Me.cmdGetCompOut.Location = New System.Drawing.Point(4, 62)
		Me.cmdGetCompOut.Name = "cmdGetCompOut"
		Me.cmdGetCompOut.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdGetCompOut.Size = New System.Drawing.Size(129, 23)
		Me.cmdGetCompOut.TabIndex = 82
		Me.cmdGetCompOut.Text = "Check Comparator"
		Me.cmdGetCompOut.UseVisualStyleBackColor = True
		'
		'cmbCompGain
		'
		Me.cmbCompGain.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cmbCompGain.Items.AddRange(New Object() {"1", "2", "5", "10"})
		Me.cmbCompGain.Location = New System.Drawing.Point(95, 12)
		Me.cmbCompGain.Name = "cmbCompGain"
		Me.cmbCompGain.Size = New System.Drawing.Size(101, 21)
		Me.cmbCompGain.TabIndex = 81
		'
		'lblGetCompOut
		'
		Me.lblGetCompOut.BackColor = System.Drawing.SystemColors.Window
		Me.lblGetCompOut.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.lblGetCompOut.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblGetCompOut.ForeColor = System.Drawing.SystemColors.WindowText
		Me.lblGetCompOut.Location = New System.Drawing.Point(139, 64)
		Me.lblGetCompOut.Name = "lblGetCompOut"
		Me.lblGetCompOut.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblGetCompOut.Size = New System.Drawing.Size(56, 16)
		Me.lblGetCompOut.TabIndex = 83
		Me.lblGetCompOut.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'Label4
		'
		Me.Label4.AutoSize = True
		Me.Label4.Location = New System.Drawing.Point(62, 15)
		Me.Label4.Name = "Label4"
		Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label4.Size = New System.Drawing.Size(29, 13)
		Me.Label4.TabIndex = 80
		Me.Label4.Text = "Gain"
		'
		'Label2
		'
		Me.Label2.AutoSize = True
		Me.Label2.Location = New System.Drawing.Point(18, 43)
		Me.Label2.Name = "Label2"
		Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label2.Size = New System.Drawing.Size(76, 13)
		Me.Label2.TabIndex = 78
		Me.Label2.Text = "Threshold (uA)"
		'
		'cmbManual
		'
		Me.cmbManual.BackColor = System.Drawing.SystemColors.Window
		Me.cmbManual.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cmbManual.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmbManual.ForeColor = System.Drawing.SystemColors.WindowText
		Me.cmbManual.Items.AddRange(New Object() {"Manual", "Fluke", "Agilent"})
		Me.cmbManual.Location = New System.Drawing.Point(302, 56)
		Me.cmbManual.Name = "cmbManual"
		Me.cmbManual.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmbManual.Size = New System.Drawing.Size(99, 22)
		Me.cmbManual.TabIndex = 3
		'
		'_optAddtCtrl_1
		'
		Me._optAddtCtrl_1.BackColor = System.Drawing.SystemColors.Control
		Me._optAddtCtrl_1.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
		Me._optAddtCtrl_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._optAddtCtrl_1.ForeColor = System.Drawing.SystemColors.ControlText
		Me._optAddtCtrl_1.Location = New System.Drawing.Point(334, 22)
		Me._optAddtCtrl_1.Name = "_optAddtCtrl_1"
		Me._optAddtCtrl_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._optAddtCtrl_1.Size = New System.Drawing.Size(67, 18)
		Me._optAddtCtrl_1.TabIndex = 2
		Me._optAddtCtrl_1.TabStop = True
		Me._optAddtCtrl_1.Tag = "1"
		Me._optAddtCtrl_1.Text = "Registers"
		Me._optAddtCtrl_1.UseVisualStyleBackColor = False
		'
		'_optAddtCtrl_0
		'
		Me._optAddtCtrl_0.BackColor = System.Drawing.SystemColors.Control
		Me._optAddtCtrl_0.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
		Me._optAddtCtrl_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._optAddtCtrl_0.ForeColor = System.Drawing.SystemColors.ControlText
		Me._optAddtCtrl_0.Location = New System.Drawing.Point(334, 6)
		Me._optAddtCtrl_0.Name = "_optAddtCtrl_0"
		Me._optAddtCtrl_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._optAddtCtrl_0.Size = New System.Drawing.Size(67, 20)
		Me._optAddtCtrl_0.TabIndex = 1
		Me._optAddtCtrl_0.TabStop = True
		Me._optAddtCtrl_0.Tag = "0"
		Me._optAddtCtrl_0.Text = "EEPROM"
		Me._optAddtCtrl_0.UseVisualStyleBackColor = False
		'
		'lstStatus
		'
		Me.lstStatus.BackColor = System.Drawing.SystemColors.Window
		Me.lstStatus.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lstStatus.ForeColor = System.Drawing.SystemColors.WindowText
		Me.lstStatus.ItemHeight = 14
		Me.lstStatus.Location = New System.Drawing.Point(2, 525)
		Me.lstStatus.Name = "lstStatus"
		Me.lstStatus.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lstStatus.Size = New System.Drawing.Size(400, 60)
		Me.lstStatus.TabIndex = 0
		'
		'lblFirmwareRev
		'
		Me.lblFirmwareRev.BackColor = System.Drawing.SystemColors.Window
		Me.lblFirmwareRev.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.lblFirmwareRev.Location = New System.Drawing.Point(279, 17)
		Me.lblFirmwareRev.Name = "lblFirmwareRev"
		Me.lblFirmwareRev.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblFirmwareRev.Size = New System.Drawing.Size(44, 19)
		Me.lblFirmwareRev.TabIndex = 73
		Me.lblFirmwareRev.Text = "-"
		Me.lblFirmwareRev.TextAlign = System.Drawing.ContentAlignment.TopCenter
		'
		'Label3
		'
		Me.Label3.AutoSize = True
		Me.Label3.BackColor = System.Drawing.SystemColors.Control
		Me.Label3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label3.Location = New System.Drawing.Point(276, 4)
		Me.Label3.Name = "Label3"
		Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label3.Size = New System.Drawing.Size(53, 14)
		Me.Label3.TabIndex = 72
		Me.Label3.Text = "Firmware"
		Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'lblCount
		'
		Me.lblCount.AutoSize = True
		Me.lblCount.BackColor = System.Drawing.SystemColors.Control
		Me.lblCount.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblCount.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblCount.Location = New System.Drawing.Point(121, 60)
		Me.lblCount.Name = "lblCount"
		Me.lblCount.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblCount.Size = New System.Drawing.Size(35, 14)
		Me.lblCount.TabIndex = 66
		Me.lblCount.Text = "Count"
		Me.lblCount.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'lblSingleRead
		'
		Me.lblSingleRead.BackColor = System.Drawing.SystemColors.Window
		Me.lblSingleRead.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.lblSingleRead.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblSingleRead.ForeColor = System.Drawing.SystemColors.WindowText
		Me.lblSingleRead.Location = New System.Drawing.Point(160, 40)
		Me.lblSingleRead.Name = "lblSingleRead"
		Me.lblSingleRead.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblSingleRead.Size = New System.Drawing.Size(49, 16)
		Me.lblSingleRead.TabIndex = 63
		Me.lblSingleRead.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'lblCapRead
		'
		Me.lblCapRead.AutoSize = True
		Me.lblCapRead.BackColor = System.Drawing.SystemColors.Control
		Me.lblCapRead.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblCapRead.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblCapRead.Location = New System.Drawing.Point(104, 42)
		Me.lblCapRead.Name = "lblCapRead"
		Me.lblCapRead.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblCapRead.Size = New System.Drawing.Size(55, 14)
		Me.lblCapRead.TabIndex = 62
		Me.lblCapRead.Text = "Read (0x)"
		Me.lblCapRead.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'lblData
		'
		Me.lblData.AutoSize = True
		Me.lblData.BackColor = System.Drawing.SystemColors.Control
		Me.lblData.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblData.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblData.Location = New System.Drawing.Point(104, 23)
		Me.lblData.Name = "lblData"
		Me.lblData.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblData.Size = New System.Drawing.Size(55, 14)
		Me.lblData.TabIndex = 61
		Me.lblData.Text = "Write (0x)"
		Me.lblData.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'lblAddr
		'
		Me.lblAddr.AutoSize = True
		Me.lblAddr.BackColor = System.Drawing.SystemColors.Control
		Me.lblAddr.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblAddr.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblAddr.Location = New System.Drawing.Point(87, 3)
		Me.lblAddr.Name = "lblAddr"
		Me.lblAddr.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblAddr.Size = New System.Drawing.Size(72, 14)
		Me.lblAddr.TabIndex = 60
		Me.lblAddr.Text = "Address (0x)"
		Me.lblAddr.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'lblMeter
		'
		Me.lblMeter.AutoSize = True
		Me.lblMeter.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblMeter.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblMeter.Location = New System.Drawing.Point(266, 59)
		Me.lblMeter.Name = "lblMeter"
		Me.lblMeter.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblMeter.Size = New System.Drawing.Size(30, 14)
		Me.lblMeter.TabIndex = 4
		Me.lblMeter.Text = "DMM"
		'
		'TabControl1
		'
		Me.TabControl1.Controls.Add(Me.TabPage1)
		Me.TabControl1.Controls.Add(Me.TabPage2)
		Me.TabControl1.Location = New System.Drawing.Point(1, 82)
		Me.TabControl1.Name = "TabControl1"
		Me.TabControl1.SelectedIndex = 0
		Me.TabControl1.Size = New System.Drawing.Size(403, 441)
		Me.TabControl1.TabIndex = 74
		'
		'TabPage1
		'
		Me.TabPage1.Controls.Add(Me.GroupBox3)
		Me.TabPage1.Controls.Add(Me.fmeControl)
		Me.TabPage1.Controls.Add(Me.Frame1)
		Me.TabPage1.Controls.Add(Me.fmeDACSaw)
		Me.TabPage1.Controls.Add(Me.Frame2)
		Me.TabPage1.Controls.Add(Me.fmeCalibrate)
		Me.TabPage1.Location = New System.Drawing.Point(4, 22)
		Me.TabPage1.Name = "TabPage1"
		Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
		Me.TabPage1.Size = New System.Drawing.Size(395, 415)
		Me.TabPage1.TabIndex = 0
		Me.TabPage1.Text = "Pulse Control"
		Me.TabPage1.UseVisualStyleBackColor = True
		'
		'GroupBox3
		'
		Me.GroupBox3.Controls.Add(Me.txtHexTComp)
		Me.GroupBox3.Controls.Add(Me.txtTComp)
		Me.GroupBox3.Controls.Add(Me.Label13)
		Me.GroupBox3.Controls.Add(Me.bSetTiming)
		Me.GroupBox3.Controls.Add(Me.bGetTiming)
		Me.GroupBox3.Controls.Add(Me.txtHexT5)
		Me.GroupBox3.Controls.Add(Me.txtHexT4)
		Me.GroupBox3.Controls.Add(Me.txtHexT3)
		Me.GroupBox3.Controls.Add(Me.txtHexT2)
		Me.GroupBox3.Controls.Add(Me.txtT4)
		Me.GroupBox3.Controls.Add(Me.txtT3)
		Me.GroupBox3.Controls.Add(Me.txtT2)
		Me.GroupBox3.Controls.Add(Me.txtT5)
		Me.GroupBox3.Controls.Add(Me.Label9)
		Me.GroupBox3.Controls.Add(Me.Label10)
		Me.GroupBox3.Controls.Add(Me.Label11)
		Me.GroupBox3.Controls.Add(Me.Label12)
		Me.GroupBox3.Location = New System.Drawing.Point(217, 257)
		Me.GroupBox3.Name = "GroupBox3"
		Me.GroupBox3.Padding = New System.Windows.Forms.Padding(0)
		Me.GroupBox3.Size = New System.Drawing.Size(175, 152)
		Me.GroupBox3.TabIndex = 42
		Me.GroupBox3.TabStop = False
		Me.GroupBox3.Text = "6/8 phase timing"
		'
		'txtHexTComp
		'
		Me.txtHexTComp.Location = New System.Drawing.Point(122, 56)
		Me.txtHexTComp.Name = "txtHexTComp"
		Me.txtHexTComp.ReadOnly = True
		Me.txtHexTComp.Size = New System.Drawing.Size(47, 20)
		Me.txtHexTComp.TabIndex = 46
		'
		'Label13
		'
		Me.Label13.AutoSize = True
		Me.Label13.Location = New System.Drawing.Point(8, 59)
		Me.Label13.Name = "Label13"
		Me.Label13.Size = New System.Drawing.Size(57, 13)
		Me.Label13.TabIndex = 48
		Me.Label13.Text = "tComp (ns)"
		'
		'txtHexT5
		'
		Me.txtHexT5.Location = New System.Drawing.Point(122, 96)
		Me.txtHexT5.Name = "txtHexT5"
		Me.txtHexT5.ReadOnly = True
		Me.txtHexT5.Size = New System.Drawing.Size(47, 20)
		Me.txtHexT5.TabIndex = 0
		'
		'txtHexT4
		'
		Me.txtHexT4.Location = New System.Drawing.Point(122, 76)
		Me.txtHexT4.Name = "txtHexT4"
		Me.txtHexT4.ReadOnly = True
		Me.txtHexT4.Size = New System.Drawing.Size(47, 20)
		Me.txtHexT4.TabIndex = 1
		'
		'txtHexT3
		'
		Me.txtHexT3.Location = New System.Drawing.Point(122, 36)
		Me.txtHexT3.Name = "txtHexT3"
		Me.txtHexT3.ReadOnly = True
		Me.txtHexT3.Size = New System.Drawing.Size(47, 20)
		Me.txtHexT3.TabIndex = 2
		'
		'txtHexT2
		'
		Me.txtHexT2.Location = New System.Drawing.Point(122, 16)
		Me.txtHexT2.Name = "txtHexT2"
		Me.txtHexT2.ReadOnly = True
		Me.txtHexT2.Size = New System.Drawing.Size(47, 20)
		Me.txtHexT2.TabIndex = 3
		'
		'Label9
		'
		Me.Label9.AutoSize = True
		Me.Label9.Location = New System.Drawing.Point(8, 79)
		Me.Label9.Name = "Label9"
		Me.Label9.Size = New System.Drawing.Size(36, 13)
		Me.Label9.TabIndex = 24
		Me.Label9.Text = "t4 (ns)"
		'
		'Label10
		'
		Me.Label10.AutoSize = True
		Me.Label10.Location = New System.Drawing.Point(8, 39)
		Me.Label10.Name = "Label10"
		Me.Label10.Size = New System.Drawing.Size(36, 13)
		Me.Label10.TabIndex = 23
		Me.Label10.Text = "t3 (ns)"
		'
		'Label11
		'
		Me.Label11.AutoSize = True
		Me.Label11.Location = New System.Drawing.Point(8, 19)
		Me.Label11.Name = "Label11"
		Me.Label11.Size = New System.Drawing.Size(36, 13)
		Me.Label11.TabIndex = 22
		Me.Label11.Text = "t2 (ns)"
		'
		'Label12
		'
		Me.Label12.AutoSize = True
		Me.Label12.Location = New System.Drawing.Point(8, 99)
		Me.Label12.Name = "Label12"
		Me.Label12.Size = New System.Drawing.Size(36, 13)
		Me.Label12.TabIndex = 20
		Me.Label12.Text = "t5 (ns)"
		'
		'TabPage2
		'
		Me.TabPage2.Controls.Add(Me.GroupBox2)
		Me.TabPage2.Controls.Add(Me.GroupBox1)
		Me.TabPage2.Controls.Add(Me.Frame4)
		Me.TabPage2.Controls.Add(Me.Frame3)
		Me.TabPage2.Location = New System.Drawing.Point(4, 22)
		Me.TabPage2.Name = "TabPage2"
		Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
		Me.TabPage2.Size = New System.Drawing.Size(395, 415)
		Me.TabPage2.TabIndex = 1
		Me.TabPage2.Text = "Comparator"
		Me.TabPage2.UseVisualStyleBackColor = True
		'
		'GroupBox2
		'
		Me.GroupBox2.Controls.Add(Me.cmbCompGain)
		Me.GroupBox2.Controls.Add(Me.Label2)
		Me.GroupBox2.Controls.Add(Me.lblCompThreshHex)
		Me.GroupBox2.Controls.Add(Me.Label4)
		Me.GroupBox2.Controls.Add(Me.cmdGetCompOut)
		Me.GroupBox2.Controls.Add(Me.lblGetCompOut)
		Me.GroupBox2.Controls.Add(Me.cmdLoadTestResults)
		Me.GroupBox2.Controls.Add(Me._txtComThresh_1)
		Me.GroupBox2.Location = New System.Drawing.Point(5, 6)
		Me.GroupBox2.Name = "GroupBox2"
		Me.GroupBox2.Size = New System.Drawing.Size(202, 117)
		Me.GroupBox2.TabIndex = 105
		Me.GroupBox2.TabStop = False
		Me.GroupBox2.Text = "Comparator control"
		'
		'GroupBox1
		'
		Me.GroupBox1.Controls.Add(Me.txtCalCompDacHex)
		Me.GroupBox1.Controls.Add(Me.txtCompAvg)
		Me.GroupBox1.Controls.Add(Me.cmdAbort2)
		Me.GroupBox1.Controls.Add(Me.chkCalnoDMM)
		Me.GroupBox1.Controls.Add(Me.txtCalCompInp)
		Me.GroupBox1.Controls.Add(Me.cmdSubmit2)
		Me.GroupBox1.Controls.Add(Me.txtCompSteps)
		Me.GroupBox1.Controls.Add(Me.Label7)
		Me.GroupBox1.Controls.Add(Me.cmdCalibrateComp)
		Me.GroupBox1.Controls.Add(Me.Label8)
		Me.GroupBox1.Location = New System.Drawing.Point(211, 99)
		Me.GroupBox1.Name = "GroupBox1"
		Me.GroupBox1.Padding = New System.Windows.Forms.Padding(0)
		Me.GroupBox1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.GroupBox1.Size = New System.Drawing.Size(181, 115)
		Me.GroupBox1.TabIndex = 104
		Me.GroupBox1.TabStop = False
		Me.GroupBox1.Text = "Calibrate"
		'
		'txtCompAvg
		'
		Me.txtCompAvg.AcceptsReturn = True
		Me.txtCompAvg.BackColor = System.Drawing.SystemColors.Window
		Me.txtCompAvg.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtCompAvg.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtCompAvg.Location = New System.Drawing.Point(67, 14)
		Me.txtCompAvg.MaxLength = 0
		Me.txtCompAvg.Name = "txtCompAvg"
		Me.txtCompAvg.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtCompAvg.Size = New System.Drawing.Size(41, 20)
		Me.txtCompAvg.TabIndex = 70
		Me.txtCompAvg.Text = "10"
		'
		'cmdAbort2
		'
		Me.cmdAbort2.BackColor = System.Drawing.SystemColors.Control
		Me.cmdAbort2.Location = New System.Drawing.Point(129, 63)
		Me.cmdAbort2.Name = "cmdAbort2"
		Me.cmdAbort2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdAbort2.Size = New System.Drawing.Size(49, 21)
		Me.cmdAbort2.TabIndex = 55
		Me.cmdAbort2.Text = "Abort"
		Me.cmdAbort2.UseVisualStyleBackColor = True
		'
		'chkCalnoDMM
		'
		Me.chkCalnoDMM.AutoSize = True
		Me.chkCalnoDMM.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
		Me.chkCalnoDMM.Checked = True
		Me.chkCalnoDMM.CheckState = System.Windows.Forms.CheckState.Checked
		Me.chkCalnoDMM.Location = New System.Drawing.Point(111, 26)
		Me.chkCalnoDMM.Name = "chkCalnoDMM"
		Me.chkCalnoDMM.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkCalnoDMM.Size = New System.Drawing.Size(67, 17)
		Me.chkCalnoDMM.TabIndex = 54
		Me.chkCalnoDMM.Text = "no DMM"
		'
		'txtCalCompInp
		'
		Me.txtCalCompInp.AcceptsReturn = True
		Me.txtCalCompInp.BackColor = System.Drawing.SystemColors.Window
		Me.txtCalCompInp.Enabled = False
		Me.txtCalCompInp.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtCalCompInp.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtCalCompInp.Location = New System.Drawing.Point(85, 87)
		Me.txtCalCompInp.MaxLength = 0
		Me.txtCalCompInp.Name = "txtCalCompInp"
		Me.txtCalCompInp.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtCalCompInp.Size = New System.Drawing.Size(43, 20)
		Me.txtCalCompInp.TabIndex = 49
		Me.txtCalCompInp.Text = "0"
		'
		'cmdSubmit2
		'
		Me.cmdSubmit2.BackColor = System.Drawing.SystemColors.Control
		Me.cmdSubmit2.Enabled = False
		Me.cmdSubmit2.Location = New System.Drawing.Point(129, 85)
		Me.cmdSubmit2.Name = "cmdSubmit2"
		Me.cmdSubmit2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdSubmit2.Size = New System.Drawing.Size(49, 23)
		Me.cmdSubmit2.TabIndex = 46
		Me.cmdSubmit2.Text = "Submit"
		Me.cmdSubmit2.UseVisualStyleBackColor = True
		'
		'txtCompSteps
		'
		Me.txtCompSteps.AcceptsReturn = True
		Me.txtCompSteps.BackColor = System.Drawing.SystemColors.Window
		Me.txtCompSteps.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtCompSteps.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtCompSteps.Location = New System.Drawing.Point(67, 34)
		Me.txtCompSteps.MaxLength = 0
		Me.txtCompSteps.Name = "txtCompSteps"
		Me.txtCompSteps.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtCompSteps.Size = New System.Drawing.Size(41, 20)
		Me.txtCompSteps.TabIndex = 45
		Me.txtCompSteps.Text = "4"
		'
		'Label7
		'
		Me.Label7.AutoSize = True
		Me.Label7.Location = New System.Drawing.Point(16, 17)
		Me.Label7.Name = "Label7"
		Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label7.Size = New System.Drawing.Size(47, 13)
		Me.Label7.TabIndex = 71
		Me.Label7.Text = "Average"
		'
		'Label8
		'
		Me.Label8.AutoSize = True
		Me.Label8.Location = New System.Drawing.Point(7, 37)
		Me.Label8.Name = "Label8"
		Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label8.Size = New System.Drawing.Size(56, 13)
		Me.Label8.TabIndex = 44
		Me.Label8.Text = "# of Steps"
		'
		'ee
		'
		Me.ee.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
					Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.ee.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.ee.Location = New System.Drawing.Point(406, 2)
		Me.ee.Name = "ee"
		Me.ee.Size = New System.Drawing.Size(331, 630)
		Me.ee.TabIndex = 68
		'
		'reg
		'
		Me.reg.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
					Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.reg.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.reg.Location = New System.Drawing.Point(408, 2)
		Me.reg.Name = "reg"
		Me.reg.Size = New System.Drawing.Size(329, 636)
		Me.reg.TabIndex = 69
		'
		'frmPulserDiag
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.ClientSize = New System.Drawing.Size(737, 635)
		Me.Controls.Add(Me.TabControl1)
		Me.Controls.Add(Me.ee)
		Me.Controls.Add(Me.reg)
		Me.Controls.Add(Me.cmdAdvancedIO)
		Me.Controls.Add(Me.txtCount)
		Me.Controls.Add(Me.chkBurstMode)
		Me.Controls.Add(Me.btnSingleRead)
		Me.Controls.Add(Me.btnSingleWrite)
		Me.Controls.Add(Me.cmbManual)
		Me.Controls.Add(Me.txtData)
		Me.Controls.Add(Me.txtAddr)
		Me.Controls.Add(Me._optAddtCtrl_1)
		Me.Controls.Add(Me.lblMeter)
		Me.Controls.Add(Me._optAddtCtrl_0)
		Me.Controls.Add(Me.lstStatus)
		Me.Controls.Add(Me.lblFirmwareRev)
		Me.Controls.Add(Me.Label3)
		Me.Controls.Add(Me.lblCount)
		Me.Controls.Add(Me.lblSingleRead)
		Me.Controls.Add(Me.lblCapRead)
		Me.Controls.Add(Me.lblData)
		Me.Controls.Add(Me.lblAddr)
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(131, 113)
		Me.Name = "frmPulserDiag"
		Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
		Me.Text = "114760 Pulser Board"
		Me.fmeCalibrate.ResumeLayout(False)
		Me.fmeCalibrate.PerformLayout()
		Me.fmeDACSaw.ResumeLayout(False)
		Me.fmeDACSaw.PerformLayout()
		Me.Frame1.ResumeLayout(False)
		Me.Frame1.PerformLayout()
		Me.Frame2.ResumeLayout(False)
		Me.Frame2.PerformLayout()
		Me.fmeControl.ResumeLayout(False)
		Me.fmeControl.PerformLayout()
		Me.Frame4.ResumeLayout(False)
		Me.Frame4.PerformLayout()
		Me.Frame3.ResumeLayout(False)
		Me.Frame3.PerformLayout()
		Me.TabControl1.ResumeLayout(False)
		Me.TabPage1.ResumeLayout(False)
		Me.GroupBox3.ResumeLayout(False)
		Me.GroupBox3.PerformLayout()
		Me.TabPage2.ResumeLayout(False)
		Me.GroupBox2.ResumeLayout(False)
		Me.GroupBox2.PerformLayout()
		Me.GroupBox1.ResumeLayout(False)
		Me.GroupBox1.PerformLayout()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
#End Region 
End Class
