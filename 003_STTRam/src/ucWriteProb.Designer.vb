<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class ucWriteProb
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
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
	Public WithEvents txtThreshold As System.Windows.Forms.TextBox
	Public WithEvents cmbtestMethod As System.Windows.Forms.ComboBox
	Public WithEvents CmbRhPulsePolarity As System.Windows.Forms.ComboBox
	Public WithEvents ChkStoreRawRes As System.Windows.Forms.CheckBox
	Public WithEvents cmbMeasure As System.Windows.Forms.ComboBox
	Public WithEvents txtAvg As System.Windows.Forms.TextBox
	Public WithEvents txtMeasVBias As System.Windows.Forms.TextBox
	Public WithEvents txtTMR As System.Windows.Forms.TextBox
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents lblCapTMR As System.Windows.Forms.Label
	Public WithEvents Frame3 As System.Windows.Forms.GroupBox
	Public WithEvents ChkMeasureResetResistance As System.Windows.Forms.CheckBox
	Public WithEvents txtResetField As System.Windows.Forms.TextBox
	Public WithEvents txtResetAmp As System.Windows.Forms.TextBox
	Public WithEvents cmbResetOption As System.Windows.Forms.ComboBox
	Public WithEvents txtResetWidth As System.Windows.Forms.TextBox
	Public WithEvents lblCapResetHh As System.Windows.Forms.Label
	Public WithEvents lblCapVoltage As System.Windows.Forms.Label
	Public WithEvents lblCapResetOption As System.Windows.Forms.Label
	Public WithEvents lblCapWidth As System.Windows.Forms.Label
	Public WithEvents Frame2 As System.Windows.Forms.GroupBox
	Public WithEvents txtHBias As System.Windows.Forms.TextBox
	Public WithEvents txtCycles As System.Windows.Forms.TextBox
	Public WithEvents txtPulseWidth As System.Windows.Forms.TextBox
	Public WithEvents txtSweepFrom As System.Windows.Forms.TextBox
	Public WithEvents txtSweepTo As System.Windows.Forms.TextBox
	Public WithEvents txtSweepInc As System.Windows.Forms.TextBox
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents Label4 As System.Windows.Forms.Label
	Public WithEvents lblPulseWidth As System.Windows.Forms.Label
	Public WithEvents lblBiasFrom As System.Windows.Forms.Label
	Public WithEvents lblBiasTo As System.Windows.Forms.Label
	Public WithEvents lblBiasInc As System.Windows.Forms.Label
	Public WithEvents btnStress As System.Windows.Forms.Button
	Public WithEvents fmeSweepParameters As System.Windows.Forms.GroupBox
	Public WithEvents lblThreshold As System.Windows.Forms.Label
	Public WithEvents Label5 As System.Windows.Forms.Label
	Public WithEvents LblRhPulsePolarity As System.Windows.Forms.Label
	Public WithEvents lblCapDetect As System.Windows.Forms.Label
	Public WithEvents pnlParameters As System.Windows.Forms.Panel
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.pnlParameters = New System.Windows.Forms.Panel()
        Me.txtThreshold = New System.Windows.Forms.TextBox()
        Me.cmbtestMethod = New System.Windows.Forms.ComboBox()
        Me.CmbRhPulsePolarity = New System.Windows.Forms.ComboBox()
        Me.ChkStoreRawRes = New System.Windows.Forms.CheckBox()
        Me.cmbMeasure = New System.Windows.Forms.ComboBox()
        Me.Frame3 = New System.Windows.Forms.GroupBox()
        Me.txtAvg = New System.Windows.Forms.TextBox()
        Me.txtMeasVBias = New System.Windows.Forms.TextBox()
        Me.txtTMR = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblCapTMR = New System.Windows.Forms.Label()
        Me.Frame2 = New System.Windows.Forms.GroupBox()
        Me.ChkMeasureResetResistance = New System.Windows.Forms.CheckBox()
        Me.txtResetField = New System.Windows.Forms.TextBox()
        Me.txtResetAmp = New System.Windows.Forms.TextBox()
        Me.cmbResetOption = New System.Windows.Forms.ComboBox()
        Me.txtResetWidth = New System.Windows.Forms.TextBox()
        Me.lblCapResetHh = New System.Windows.Forms.Label()
        Me.lblCapVoltage = New System.Windows.Forms.Label()
        Me.lblCapResetOption = New System.Windows.Forms.Label()
        Me.lblCapWidth = New System.Windows.Forms.Label()
        Me.fmeSweepParameters = New System.Windows.Forms.GroupBox()
        Me.txtHBias = New System.Windows.Forms.TextBox()
        Me.txtCycles = New System.Windows.Forms.TextBox()
        Me.txtPulseWidth = New System.Windows.Forms.TextBox()
        Me.txtSweepFrom = New System.Windows.Forms.TextBox()
        Me.txtSweepTo = New System.Windows.Forms.TextBox()
        Me.txtSweepInc = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.lblPulseWidth = New System.Windows.Forms.Label()
        Me.lblBiasFrom = New System.Windows.Forms.Label()
        Me.lblBiasTo = New System.Windows.Forms.Label()
        Me.lblBiasInc = New System.Windows.Forms.Label()
        Me.btnStress = New System.Windows.Forms.Button()
        Me.lblThreshold = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.LblRhPulsePolarity = New System.Windows.Forms.Label()
        Me.lblCapDetect = New System.Windows.Forms.Label()
        CType(Me.pnlMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlMain.Panel1.SuspendLayout()
        Me.pnlMain.Panel2.SuspendLayout()
        Me.pnlMain.SuspendLayout()
        CType(Me.pnlParamResult, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlParamResult.Panel2.SuspendLayout()
        Me.pnlParamResult.SuspendLayout()
        Me.pnlParameters.SuspendLayout()
        Me.Frame3.SuspendLayout()
        Me.Frame2.SuspendLayout()
        Me.fmeSweepParameters.SuspendLayout()
        Me.SuspendLayout()
        '
        'tbResults
        '
        Me.tbResults.Size = New System.Drawing.Size(321, 152)
        '
        'pnlMain
        '
        Me.pnlMain.Dock = System.Windows.Forms.DockStyle.None
        Me.pnlMain.Size = New System.Drawing.Size(390, 304)
        Me.pnlMain.SplitterDistance = 63
        '
        'pnlParamResult
        '
        Me.pnlParamResult.Size = New System.Drawing.Size(323, 304)
        '
        'pnlParameters
        '
        Me.pnlParameters.AutoScroll = True
        Me.pnlParameters.AutoScrollMinSize = New System.Drawing.Size(322, 323)
        Me.pnlParameters.Controls.Add(Me.txtThreshold)
        Me.pnlParameters.Controls.Add(Me.cmbtestMethod)
        Me.pnlParameters.Controls.Add(Me.CmbRhPulsePolarity)
        Me.pnlParameters.Controls.Add(Me.ChkStoreRawRes)
        Me.pnlParameters.Controls.Add(Me.cmbMeasure)
        Me.pnlParameters.Controls.Add(Me.Frame3)
        Me.pnlParameters.Controls.Add(Me.Frame2)
        Me.pnlParameters.Controls.Add(Me.fmeSweepParameters)
        Me.pnlParameters.Controls.Add(Me.lblThreshold)
        Me.pnlParameters.Controls.Add(Me.Label5)
        Me.pnlParameters.Controls.Add(Me.LblRhPulsePolarity)
        Me.pnlParameters.Controls.Add(Me.lblCapDetect)
        Me.pnlParameters.Location = New System.Drawing.Point(390, 20)
        Me.pnlParameters.Name = "pnlParameters"
        Me.pnlParameters.Size = New System.Drawing.Size(322, 323)
        Me.pnlParameters.TabIndex = 13
        '
        'txtThreshold
        '
        Me.txtThreshold.AcceptsReturn = True
        Me.txtThreshold.Location = New System.Drawing.Point(230, 296)
        Me.txtThreshold.Name = "txtThreshold"
        Me.txtThreshold.Size = New System.Drawing.Size(57, 20)
        Me.txtThreshold.TabIndex = 54
        Me.txtThreshold.Text = "20"
        Me.txtThreshold.Visible = False
        '
        'cmbtestMethod
        '
        Me.cmbtestMethod.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbtestMethod.Items.AddRange(New Object() {"Original", "Vswitch", "Endurance"})
        Me.cmbtestMethod.Location = New System.Drawing.Point(230, 269)
        Me.cmbtestMethod.Name = "cmbtestMethod"
        Me.cmbtestMethod.Size = New System.Drawing.Size(77, 21)
        Me.cmbtestMethod.TabIndex = 51
        Me.cmbtestMethod.Visible = False
        '
        'CmbRhPulsePolarity
        '
        Me.CmbRhPulsePolarity.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbRhPulsePolarity.Items.AddRange(New Object() {"Neg Pulse", "Pos Pulse"})
        Me.CmbRhPulsePolarity.Location = New System.Drawing.Point(234, 5)
        Me.CmbRhPulsePolarity.Name = "CmbRhPulsePolarity"
        Me.CmbRhPulsePolarity.Size = New System.Drawing.Size(73, 21)
        Me.CmbRhPulsePolarity.TabIndex = 49
        '
        'ChkStoreRawRes
        '
        Me.ChkStoreRawRes.Location = New System.Drawing.Point(6, 271)
        Me.ChkStoreRawRes.Name = "ChkStoreRawRes"
        Me.ChkStoreRawRes.Size = New System.Drawing.Size(137, 26)
        Me.ChkStoreRawRes.TabIndex = 47
        Me.ChkStoreRawRes.Text = "Save Raw Resistance"
        Me.ChkStoreRawRes.UseVisualStyleBackColor = False
        '
        'cmbMeasure
        '
        Me.cmbMeasure.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbMeasure.Items.AddRange(New Object() {"Rl-->Rh", "Rl<--Rh"})
        Me.cmbMeasure.Location = New System.Drawing.Point(59, 4)
        Me.cmbMeasure.Name = "cmbMeasure"
        Me.cmbMeasure.Size = New System.Drawing.Size(77, 21)
        Me.cmbMeasure.TabIndex = 45
        '
        'Frame3
        '
        Me.Frame3.Controls.Add(Me.txtAvg)
        Me.Frame3.Controls.Add(Me.txtMeasVBias)
        Me.Frame3.Controls.Add(Me.txtTMR)
        Me.Frame3.Controls.Add(Me.Label2)
        Me.Frame3.Controls.Add(Me.Label1)
        Me.Frame3.Controls.Add(Me.lblCapTMR)
        Me.Frame3.Location = New System.Drawing.Point(6, 206)
        Me.Frame3.Name = "Frame3"
        Me.Frame3.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame3.Size = New System.Drawing.Size(301, 57)
        Me.Frame3.TabIndex = 38
        Me.Frame3.TabStop = False
        Me.Frame3.Text = "Measurement Settings"
        '
        'txtAvg
        '
        Me.txtAvg.AcceptsReturn = True
        Me.txtAvg.Location = New System.Drawing.Point(68, 13)
        Me.txtAvg.Name = "txtAvg"
        Me.txtAvg.Size = New System.Drawing.Size(57, 20)
        Me.txtAvg.TabIndex = 43
        Me.txtAvg.Text = "Text1"
        '
        'txtMeasVBias
        '
        Me.txtMeasVBias.AcceptsReturn = True
        Me.txtMeasVBias.Location = New System.Drawing.Point(68, 34)
        Me.txtMeasVBias.Name = "txtMeasVBias"
        Me.txtMeasVBias.Size = New System.Drawing.Size(57, 20)
        Me.txtMeasVBias.TabIndex = 41
        Me.txtMeasVBias.Text = "Text1"
        '
        'txtTMR
        '
        Me.txtTMR.AcceptsReturn = True
        Me.txtTMR.Location = New System.Drawing.Point(237, 13)
        Me.txtTMR.Name = "txtTMR"
        Me.txtTMR.Size = New System.Drawing.Size(57, 20)
        Me.txtTMR.TabIndex = 39
        Me.txtTMR.Text = "Text1"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(16, 17)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(52, 13)
        Me.Label2.TabIndex = 44
        Me.Label2.Text = "Averages"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(7, 37)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(61, 13)
        Me.Label1.TabIndex = 42
        Me.Label1.Text = "V Bias (mV)"
        '
        'lblCapTMR
        '
        Me.lblCapTMR.AutoSize = True
        Me.lblCapTMR.Location = New System.Drawing.Point(202, 17)
        Me.lblCapTMR.Name = "lblCapTMR"
        Me.lblCapTMR.Size = New System.Drawing.Size(31, 13)
        Me.lblCapTMR.TabIndex = 40
        Me.lblCapTMR.Text = "TMR"
        '
        'Frame2
        '
        Me.Frame2.Controls.Add(Me.ChkMeasureResetResistance)
        Me.Frame2.Controls.Add(Me.txtResetField)
        Me.Frame2.Controls.Add(Me.txtResetAmp)
        Me.Frame2.Controls.Add(Me.cmbResetOption)
        Me.Frame2.Controls.Add(Me.txtResetWidth)
        Me.Frame2.Controls.Add(Me.lblCapResetHh)
        Me.Frame2.Controls.Add(Me.lblCapVoltage)
        Me.Frame2.Controls.Add(Me.lblCapResetOption)
        Me.Frame2.Controls.Add(Me.lblCapWidth)
        Me.Frame2.Location = New System.Drawing.Point(6, 119)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame2.Size = New System.Drawing.Size(301, 81)
        Me.Frame2.TabIndex = 29
        Me.Frame2.TabStop = False
        Me.Frame2.Text = "Rh Reset Parameters"
        '
        'ChkMeasureResetResistance
        '
        Me.ChkMeasureResetResistance.Location = New System.Drawing.Point(6, 54)
        Me.ChkMeasureResetResistance.Name = "ChkMeasureResetResistance"
        Me.ChkMeasureResetResistance.Size = New System.Drawing.Size(195, 16)
        Me.ChkMeasureResetResistance.TabIndex = 50
        Me.ChkMeasureResetResistance.Text = "Measure  Resistance After Reset"
        Me.ChkMeasureResetResistance.UseVisualStyleBackColor = False
        '
        'txtResetField
        '
        Me.txtResetField.AcceptsReturn = True
        Me.txtResetField.Location = New System.Drawing.Point(68, 34)
        Me.txtResetField.Name = "txtResetField"
        Me.txtResetField.Size = New System.Drawing.Size(57, 20)
        Me.txtResetField.TabIndex = 33
        Me.txtResetField.Tag = "Field"
        '
        'txtResetAmp
        '
        Me.txtResetAmp.AcceptsReturn = True
        Me.txtResetAmp.Enabled = False
        Me.txtResetAmp.Location = New System.Drawing.Point(236, 12)
        Me.txtResetAmp.Name = "txtResetAmp"
        Me.txtResetAmp.Size = New System.Drawing.Size(57, 20)
        Me.txtResetAmp.TabIndex = 32
        Me.txtResetAmp.Tag = "Field"
        '
        'cmbResetOption
        '
        Me.cmbResetOption.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbResetOption.Items.AddRange(New Object() {"Field", "Pulse"})
        Me.cmbResetOption.Location = New System.Drawing.Point(68, 11)
        Me.cmbResetOption.Name = "cmbResetOption"
        Me.cmbResetOption.Size = New System.Drawing.Size(75, 21)
        Me.cmbResetOption.TabIndex = 31
        '
        'txtResetWidth
        '
        Me.txtResetWidth.AcceptsReturn = True
        Me.txtResetWidth.Enabled = False
        Me.txtResetWidth.Location = New System.Drawing.Point(236, 33)
        Me.txtResetWidth.Name = "txtResetWidth"
        Me.txtResetWidth.Size = New System.Drawing.Size(57, 20)
        Me.txtResetWidth.TabIndex = 30
        Me.txtResetWidth.Tag = "Field"
        '
        'lblCapResetHh
        '
        Me.lblCapResetHh.AutoSize = True
        Me.lblCapResetHh.Location = New System.Drawing.Point(10, 38)
        Me.lblCapResetHh.Name = "lblCapResetHh"
        Me.lblCapResetHh.Size = New System.Drawing.Size(52, 13)
        Me.lblCapResetHh.TabIndex = 37
        Me.lblCapResetHh.Text = "Field (Oe)"
        Me.lblCapResetHh.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblCapVoltage
        '
        Me.lblCapVoltage.AutoSize = True
        Me.lblCapVoltage.Enabled = False
        Me.lblCapVoltage.Location = New System.Drawing.Point(152, 15)
        Me.lblCapVoltage.Name = "lblCapVoltage"
        Me.lblCapVoltage.Size = New System.Drawing.Size(81, 13)
        Me.lblCapVoltage.TabIndex = 36
        Me.lblCapVoltage.Text = "Pulse Amp (mV)"
        Me.lblCapVoltage.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblCapResetOption
        '
        Me.lblCapResetOption.AutoSize = True
        Me.lblCapResetOption.Location = New System.Drawing.Point(10, 15)
        Me.lblCapResetOption.Name = "lblCapResetOption"
        Me.lblCapResetOption.Size = New System.Drawing.Size(50, 13)
        Me.lblCapResetOption.TabIndex = 35
        Me.lblCapResetOption.Text = "Reset By"
        '
        'lblCapWidth
        '
        Me.lblCapWidth.AutoSize = True
        Me.lblCapWidth.Enabled = False
        Me.lblCapWidth.Location = New System.Drawing.Point(149, 36)
        Me.lblCapWidth.Name = "lblCapWidth"
        Me.lblCapWidth.Size = New System.Drawing.Size(84, 13)
        Me.lblCapWidth.TabIndex = 34
        Me.lblCapWidth.Text = "Pulse Width (us)"
        Me.lblCapWidth.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'fmeSweepParameters
        '
        Me.fmeSweepParameters.Controls.Add(Me.txtHBias)
        Me.fmeSweepParameters.Controls.Add(Me.txtCycles)
        Me.fmeSweepParameters.Controls.Add(Me.txtPulseWidth)
        Me.fmeSweepParameters.Controls.Add(Me.txtSweepFrom)
        Me.fmeSweepParameters.Controls.Add(Me.txtSweepTo)
        Me.fmeSweepParameters.Controls.Add(Me.txtSweepInc)
        Me.fmeSweepParameters.Controls.Add(Me.Label3)
        Me.fmeSweepParameters.Controls.Add(Me.Label4)
        Me.fmeSweepParameters.Controls.Add(Me.lblPulseWidth)
        Me.fmeSweepParameters.Controls.Add(Me.lblBiasFrom)
        Me.fmeSweepParameters.Controls.Add(Me.lblBiasTo)
        Me.fmeSweepParameters.Controls.Add(Me.lblBiasInc)
        Me.fmeSweepParameters.Controls.Add(Me.btnStress)
        Me.fmeSweepParameters.Location = New System.Drawing.Point(6, 24)
        Me.fmeSweepParameters.Name = "fmeSweepParameters"
        Me.fmeSweepParameters.Padding = New System.Windows.Forms.Padding(0)
        Me.fmeSweepParameters.Size = New System.Drawing.Size(301, 94)
        Me.fmeSweepParameters.TabIndex = 15
        Me.fmeSweepParameters.TabStop = False
        Me.fmeSweepParameters.Text = "Pulse Amplitude Settings"
        '
        'txtHBias
        '
        Me.txtHBias.AcceptsReturn = True
        Me.txtHBias.Location = New System.Drawing.Point(239, 32)
        Me.txtHBias.Name = "txtHBias"
        Me.txtHBias.Size = New System.Drawing.Size(57, 20)
        Me.txtHBias.TabIndex = 27
        Me.txtHBias.Tag = "Field"
        '
        'txtCycles
        '
        Me.txtCycles.AcceptsReturn = True
        Me.txtCycles.Location = New System.Drawing.Point(239, 12)
        Me.txtCycles.Name = "txtCycles"
        Me.txtCycles.Size = New System.Drawing.Size(57, 20)
        Me.txtCycles.TabIndex = 25
        Me.txtCycles.Text = "Text1"
        '
        'txtPulseWidth
        '
        Me.txtPulseWidth.AcceptsReturn = True
        Me.txtPulseWidth.Location = New System.Drawing.Point(68, 74)
        Me.txtPulseWidth.Name = "txtPulseWidth"
        Me.txtPulseWidth.Size = New System.Drawing.Size(57, 20)
        Me.txtPulseWidth.TabIndex = 23
        Me.txtPulseWidth.Text = "Text1"
        '
        'txtSweepFrom
        '
        Me.txtSweepFrom.AcceptsReturn = True
        Me.txtSweepFrom.Location = New System.Drawing.Point(68, 14)
        Me.txtSweepFrom.Name = "txtSweepFrom"
        Me.txtSweepFrom.Size = New System.Drawing.Size(57, 20)
        Me.txtSweepFrom.TabIndex = 18
        Me.txtSweepFrom.Text = "Text1"
        '
        'txtSweepTo
        '
        Me.txtSweepTo.AcceptsReturn = True
        Me.txtSweepTo.Location = New System.Drawing.Point(68, 34)
        Me.txtSweepTo.Name = "txtSweepTo"
        Me.txtSweepTo.Size = New System.Drawing.Size(57, 20)
        Me.txtSweepTo.TabIndex = 17
        Me.txtSweepTo.Text = "Text1"
        '
        'txtSweepInc
        '
        Me.txtSweepInc.AcceptsReturn = True
        Me.txtSweepInc.Location = New System.Drawing.Point(68, 54)
        Me.txtSweepInc.Name = "txtSweepInc"
        Me.txtSweepInc.Size = New System.Drawing.Size(57, 20)
        Me.txtSweepInc.TabIndex = 16
        Me.txtSweepInc.Text = "Text1"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(172, 35)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(61, 13)
        Me.Label3.TabIndex = 28
        Me.Label3.Text = "H Bias (Oe)"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(195, 15)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(38, 13)
        Me.Label4.TabIndex = 26
        Me.Label4.Text = "Cycles"
        '
        'lblPulseWidth
        '
        Me.lblPulseWidth.AutoSize = True
        Me.lblPulseWidth.Location = New System.Drawing.Point(7, 77)
        Me.lblPulseWidth.Name = "lblPulseWidth"
        Me.lblPulseWidth.Size = New System.Drawing.Size(55, 13)
        Me.lblPulseWidth.TabIndex = 24
        Me.lblPulseWidth.Text = "Width (us)"
        '
        'lblBiasFrom
        '
        Me.lblBiasFrom.AutoSize = True
        Me.lblBiasFrom.Location = New System.Drawing.Point(8, 17)
        Me.lblBiasFrom.Name = "lblBiasFrom"
        Me.lblBiasFrom.Size = New System.Drawing.Size(54, 13)
        Me.lblBiasFrom.TabIndex = 22
        Me.lblBiasFrom.Text = "From (mV)"
        '
        'lblBiasTo
        '
        Me.lblBiasTo.AutoSize = True
        Me.lblBiasTo.Location = New System.Drawing.Point(18, 36)
        Me.lblBiasTo.Name = "lblBiasTo"
        Me.lblBiasTo.Size = New System.Drawing.Size(44, 13)
        Me.lblBiasTo.TabIndex = 21
        Me.lblBiasTo.Text = "To (mV)"
        '
        'lblBiasInc
        '
        Me.lblBiasInc.AutoSize = True
        Me.lblBiasInc.Location = New System.Drawing.Point(16, 56)
        Me.lblBiasInc.Name = "lblBiasInc"
        Me.lblBiasInc.Size = New System.Drawing.Size(46, 13)
        Me.lblBiasInc.TabIndex = 20
        Me.lblBiasInc.Text = "Inc (mV)"
        '
        'btnStress
        '
        Me.btnStress.Image = My.Resources.Resources.unchecked
        Me.btnStress.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnStress.Location = New System.Drawing.Point(175, 54)
        Me.btnStress.Name = "btnStress"
        Me.btnStress.Size = New System.Drawing.Size(120, 32)
        Me.btnStress.TabIndex = 19
        Me.btnStress.Text = "Stress"
        Me.btnStress.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblThreshold
        '
        Me.lblThreshold.AutoSize = True
        Me.lblThreshold.Location = New System.Drawing.Point(113, 298)
        Me.lblThreshold.Name = "lblThreshold"
        Me.lblThreshold.Size = New System.Drawing.Size(119, 13)
        Me.lblThreshold.TabIndex = 55
        Me.lblThreshold.Text = "Override Threshold (uA)"
        Me.lblThreshold.Visible = False
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(157, 274)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(67, 13)
        Me.Label5.TabIndex = 52
        Me.Label5.Text = "Test Method"
        Me.Label5.Visible = False
        '
        'LblRhPulsePolarity
        '
        Me.LblRhPulsePolarity.AutoSize = True
        Me.LblRhPulsePolarity.Location = New System.Drawing.Point(143, 8)
        Me.LblRhPulsePolarity.Name = "LblRhPulsePolarity"
        Me.LblRhPulsePolarity.Size = New System.Drawing.Size(87, 13)
        Me.LblRhPulsePolarity.TabIndex = 48
        Me.LblRhPulsePolarity.Text = "Rh Pulse Polarity"
        '
        'lblCapDetect
        '
        Me.lblCapDetect.AutoSize = True
        Me.lblCapDetect.Location = New System.Drawing.Point(9, 8)
        Me.lblCapDetect.Name = "lblCapDetect"
        Me.lblCapDetect.Size = New System.Drawing.Size(48, 13)
        Me.lblCapDetect.TabIndex = 46
        Me.lblCapDetect.Text = "Measure"
        '
        'ucWriteProb
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.pnlParameters)
        Me.Location = New System.Drawing.Point(106, 117)
        Me.Name = "ucWriteProb"
        Me.Size = New System.Drawing.Size(719, 374)
        Me.Controls.SetChildIndex(Me.pnlParameters, 0)
        Me.Controls.SetChildIndex(Me.pnlMain, 0)
        Me.pnlMain.Panel1.ResumeLayout(False)
        Me.pnlMain.Panel2.ResumeLayout(False)
        CType(Me.pnlMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlMain.ResumeLayout(False)
        Me.pnlParamResult.Panel2.ResumeLayout(False)
        CType(Me.pnlParamResult, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlParamResult.ResumeLayout(False)
        Me.pnlParameters.ResumeLayout(False)
        Me.pnlParameters.PerformLayout()
        Me.Frame3.ResumeLayout(False)
        Me.Frame3.PerformLayout()
        Me.Frame2.ResumeLayout(False)
        Me.Frame2.PerformLayout()
        Me.fmeSweepParameters.ResumeLayout(False)
        Me.fmeSweepParameters.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
#End Region 
End Class
