<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucSweepErrorRate
    Inherits Quasi97.ucGenericTestForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.pnlParams = New System.Windows.Forms.Panel()
        Me.ChkBxAutoDetectVBias = New System.Windows.Forms.CheckBox()
        Me.TxtBxAutoVBias = New System.Windows.Forms.TextBox()
        Me.txtDown = New System.Windows.Forms.TextBox()
        Me.fmeConstant = New System.Windows.Forms.GroupBox()
        Me.ovalShape1 = New System.Windows.Forms.Label()
        Me.CmbAutoDetectBy = New System.Windows.Forms.ComboBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.chbReverseMTJ = New System.Windows.Forms.CheckBox()
        Me.lblResetField = New System.Windows.Forms.Label()
        Me.txtResetField = New System.Windows.Forms.TextBox()
        Me.cmbInitReset = New System.Windows.Forms.ComboBox()
        Me.lblInitialResetOpt = New System.Windows.Forms.Label()
        Me.lbThrDownField = New System.Windows.Forms.Label()
        Me.lbThrUpField = New System.Windows.Forms.Label()
        Me.txtThrUpField = New System.Windows.Forms.TextBox()
        Me.txtThrDownField = New System.Windows.Forms.TextBox()
        Me.bGetThresholdByField = New System.Windows.Forms.Button()
        Me.chbCoarseCycles = New System.Windows.Forms.CheckBox()
        Me.chbTerminateEarly = New System.Windows.Forms.CheckBox()
        Me.txtCoarseCycles = New System.Windows.Forms.TextBox()
        Me.lbCoarseCycles = New System.Windows.Forms.Label()
        Me.bGetThreshByPulse = New System.Windows.Forms.Button()
        Me.chbOverrideThresh = New System.Windows.Forms.CheckBox()
        Me.txtCycles = New System.Windows.Forms.TextBox()
        Me.txtTMR = New System.Windows.Forms.TextBox()
        Me.txtBias = New System.Windows.Forms.TextBox()
        Me.lblCapCycles = New System.Windows.Forms.Label()
        Me.lblCapTMR = New System.Windows.Forms.Label()
        Me.lblCapTestBias = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.lblThreshold = New System.Windows.Forms.Label()
        Me.grpApproximation = New System.Windows.Forms.GroupBox()
        Me.txtTargetProbability = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txtFitEnd = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.chkLogScaleonY = New System.Windows.Forms.CheckBox()
        Me.chkLogScaleonX = New System.Windows.Forms.CheckBox()
        Me.txtApproxProb = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtInterpol = New System.Windows.Forms.TextBox()
        Me.chbInterpol = New System.Windows.Forms.CheckBox()
        Me.lblFitStart = New System.Windows.Forms.Label()
        Me.tbFitStart = New System.Windows.Forms.TextBox()
        Me.lblInterpol = New System.Windows.Forms.Label()
        Me.cbChooseTest = New System.Windows.Forms.ComboBox()
        Me.fmeSweep = New System.Windows.Forms.GroupBox()
        Me.rbNeg = New System.Windows.Forms.RadioButton()
        Me.rbPos = New System.Windows.Forms.RadioButton()
        Me.txtDiscreteVals = New System.Windows.Forms.TextBox()
        Me.lblDiscreteVals = New System.Windows.Forms.Label()
        Me.chkDiscrete = New System.Windows.Forms.CheckBox()
        Me.cmbSweepOpt = New System.Windows.Forms.ComboBox()
        Me.lblCapSwep = New System.Windows.Forms.Label()
        Me.txtInc = New System.Windows.Forms.TextBox()
        Me.txtTo = New System.Windows.Forms.TextBox()
        Me.txtFrom = New System.Windows.Forms.TextBox()
        Me.lblSwInc = New System.Windows.Forms.Label()
        Me.lblCapTo = New System.Windows.Forms.Label()
        Me.lblCapFrom = New System.Windows.Forms.Label()
        Me.grpRunConfig = New System.Windows.Forms.GroupBox()
        Me.chbVerifyAfterReset = New System.Windows.Forms.CheckBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.tbT5 = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.tbT3 = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.tbT4 = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.tbT2 = New System.Windows.Forms.TextBox()
        Me.chkAsymPulses = New System.Windows.Forms.CheckBox()
        Me.txtPrimaryPulse = New System.Windows.Forms.TextBox()
        Me.lblCapMagField = New System.Windows.Forms.Label()
        Me.txtMagField = New System.Windows.Forms.TextBox()
        Me.lblResetPulse = New System.Windows.Forms.Label()
        Me.lblPulseWidth = New System.Windows.Forms.Label()
        Me.txtResetPulse = New System.Windows.Forms.TextBox()
        Me.txtPulseWidth = New System.Windows.Forms.TextBox()
        Me.lblPrimaryPulse = New System.Windows.Forms.Label()
        Me.lblResolution = New System.Windows.Forms.Label()
        Me.txtResolution = New System.Windows.Forms.TextBox()
        Me.txtUp = New System.Windows.Forms.TextBox()
        Me.txtThreshold = New System.Windows.Forms.TextBox()
        Me.btnStress = New System.Windows.Forms.Button()
        Me.ep1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.ClsErrorRateSweepBindingSource = New System.Windows.Forms.BindingSource(Me.components)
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
        Me.fmeConstant.SuspendLayout()
        Me.grpApproximation.SuspendLayout()
        Me.fmeSweep.SuspendLayout()
        Me.grpRunConfig.SuspendLayout()
        CType(Me.ep1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClsErrorRateSweepBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'tbResults
        '
        Me.tbResults.Size = New System.Drawing.Size(225, 93)
        '
        'pnlMain
        '
        Me.pnlMain.Dock = System.Windows.Forms.DockStyle.None
        Me.pnlMain.Size = New System.Drawing.Size(391, 312)
        Me.pnlMain.SplitterDistance = 160
        '
        'pnlParamResult
        '
        Me.pnlParamResult.Size = New System.Drawing.Size(227, 312)
        Me.pnlParamResult.SplitterDistance = 213
        '
        'grfdata
        '
        Me.grfdata.Size = New System.Drawing.Size(158, 201)
        '
        'pnlInfoPlot
        '
        Me.pnlInfoPlot.Size = New System.Drawing.Size(160, 312)
        '
        'pnlParams
        '
        Me.pnlParams.Controls.Add(Me.ChkBxAutoDetectVBias)
        Me.pnlParams.Controls.Add(Me.TxtBxAutoVBias)
        Me.pnlParams.Controls.Add(Me.txtDown)
        Me.pnlParams.Controls.Add(Me.fmeConstant)
        Me.pnlParams.Controls.Add(Me.Label9)
        Me.pnlParams.Controls.Add(Me.lblThreshold)
        Me.pnlParams.Controls.Add(Me.grpApproximation)
        Me.pnlParams.Controls.Add(Me.cbChooseTest)
        Me.pnlParams.Controls.Add(Me.fmeSweep)
        Me.pnlParams.Controls.Add(Me.grpRunConfig)
        Me.pnlParams.Controls.Add(Me.lblResolution)
        Me.pnlParams.Controls.Add(Me.txtResolution)
        Me.pnlParams.Controls.Add(Me.txtUp)
        Me.pnlParams.Controls.Add(Me.txtThreshold)
        Me.pnlParams.Location = New System.Drawing.Point(397, 3)
        Me.pnlParams.MinimumSize = New System.Drawing.Size(360, 597)
        Me.pnlParams.Name = "pnlParams"
        Me.pnlParams.Size = New System.Drawing.Size(396, 621)
        Me.pnlParams.TabIndex = 17
        '
        'ChkBxAutoDetectVBias
        '
        Me.ChkBxAutoDetectVBias.AutoSize = True
        Me.ChkBxAutoDetectVBias.Location = New System.Drawing.Point(214, 5)
        Me.ChkBxAutoDetectVBias.Name = "ChkBxAutoDetectVBias"
        Me.ChkBxAutoDetectVBias.Size = New System.Drawing.Size(139, 17)
        Me.ChkBxAutoDetectVBias.TabIndex = 48
        Me.ChkBxAutoDetectVBias.Text = "Auto Detect Valid VBias"
        Me.ChkBxAutoDetectVBias.UseVisualStyleBackColor = True
        '
        'TxtBxAutoVBias
        '
        Me.TxtBxAutoVBias.Location = New System.Drawing.Point(305, 22)
        Me.TxtBxAutoVBias.Name = "TxtBxAutoVBias"
        Me.TxtBxAutoVBias.Size = New System.Drawing.Size(48, 20)
        Me.TxtBxAutoVBias.TabIndex = 47
        '
        'txtDown
        '
        Me.txtDown.AcceptsReturn = True
        Me.txtDown.BackColor = System.Drawing.SystemColors.Window
        Me.txtDown.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.ClsErrorRateSweepBindingSource, "downI", True))
        Me.txtDown.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtDown.Location = New System.Drawing.Point(297, 589)
        Me.txtDown.MaxLength = 0
        Me.txtDown.Name = "txtDown"
        Me.txtDown.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtDown.Size = New System.Drawing.Size(57, 20)
        Me.txtDown.TabIndex = 45
        Me.txtDown.Text = "50"
        Me.txtDown.Visible = False
        '
        'fmeConstant
        '
        Me.fmeConstant.Controls.Add(Me.ovalShape1)
        Me.fmeConstant.Controls.Add(Me.CmbAutoDetectBy)
        Me.fmeConstant.Controls.Add(Me.Label8)
        Me.fmeConstant.Controls.Add(Me.chbReverseMTJ)
        Me.fmeConstant.Controls.Add(Me.lblResetField)
        Me.fmeConstant.Controls.Add(Me.txtResetField)
        Me.fmeConstant.Controls.Add(Me.cmbInitReset)
        Me.fmeConstant.Controls.Add(Me.lblInitialResetOpt)
        Me.fmeConstant.Controls.Add(Me.lbThrDownField)
        Me.fmeConstant.Controls.Add(Me.lbThrUpField)
        Me.fmeConstant.Controls.Add(Me.txtThrUpField)
        Me.fmeConstant.Controls.Add(Me.txtThrDownField)
        Me.fmeConstant.Controls.Add(Me.bGetThresholdByField)
        Me.fmeConstant.Controls.Add(Me.chbCoarseCycles)
        Me.fmeConstant.Controls.Add(Me.chbTerminateEarly)
        Me.fmeConstant.Controls.Add(Me.txtCoarseCycles)
        Me.fmeConstant.Controls.Add(Me.lbCoarseCycles)
        Me.fmeConstant.Controls.Add(Me.bGetThreshByPulse)
        Me.fmeConstant.Controls.Add(Me.chbOverrideThresh)
        Me.fmeConstant.Controls.Add(Me.txtCycles)
        Me.fmeConstant.Controls.Add(Me.txtTMR)
        Me.fmeConstant.Controls.Add(Me.txtBias)
        Me.fmeConstant.Controls.Add(Me.lblCapCycles)
        Me.fmeConstant.Controls.Add(Me.lblCapTMR)
        Me.fmeConstant.Controls.Add(Me.lblCapTestBias)
        Me.fmeConstant.Location = New System.Drawing.Point(7, 36)
        Me.fmeConstant.Name = "fmeConstant"
        Me.fmeConstant.Padding = New System.Windows.Forms.Padding(0)
        Me.fmeConstant.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fmeConstant.Size = New System.Drawing.Size(351, 182)
        Me.fmeConstant.TabIndex = 26
        Me.fmeConstant.TabStop = False
        Me.fmeConstant.Text = "Mesurement"
        '
        'ovalShape1
        '
        Me.ovalShape1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ovalShape1.ForeColor = System.Drawing.SystemColors.Control
        Me.ovalShape1.Location = New System.Drawing.Point(6, 142)
        Me.ovalShape1.Name = "ovalShape1"
        Me.ovalShape1.Size = New System.Drawing.Size(20, 20)
        Me.ovalShape1.TabIndex = 67
        '
        'CmbAutoDetectBy
        '
        Me.CmbAutoDetectBy.DataBindings.Add(New System.Windows.Forms.Binding("SelectedValue", Me.ClsErrorRateSweepBindingSource, "AutoDetectThresholdBy", True))
        Me.CmbAutoDetectBy.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbAutoDetectBy.FormattingEnabled = True
        Me.CmbAutoDetectBy.Location = New System.Drawing.Point(93, 105)
        Me.CmbAutoDetectBy.Name = "CmbAutoDetectBy"
        Me.CmbAutoDetectBy.Size = New System.Drawing.Size(57, 21)
        Me.CmbAutoDetectBy.TabIndex = 66
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(13, 107)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(79, 13)
        Me.Label8.TabIndex = 65
        Me.Label8.Text = "Auto-Detect By"
        '
        'chbReverseMTJ
        '
        Me.chbReverseMTJ.AutoSize = True
        Me.chbReverseMTJ.DataBindings.Add(New System.Windows.Forms.Binding("Checked", Me.ClsErrorRateSweepBindingSource, "isReverseMTJ", True))
        Me.chbReverseMTJ.Location = New System.Drawing.Point(156, 109)
        Me.chbReverseMTJ.Name = "chbReverseMTJ"
        Me.chbReverseMTJ.Size = New System.Drawing.Size(90, 17)
        Me.chbReverseMTJ.TabIndex = 33
        Me.chbReverseMTJ.Text = "Reverse MTJ"
        Me.chbReverseMTJ.UseVisualStyleBackColor = True
        '
        'lblResetField
        '
        Me.lblResetField.AutoSize = True
        Me.lblResetField.BackColor = System.Drawing.SystemColors.Control
        Me.lblResetField.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblResetField.Location = New System.Drawing.Point(206, 41)
        Me.lblResetField.Name = "lblResetField"
        Me.lblResetField.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblResetField.Size = New System.Drawing.Size(83, 13)
        Me.lblResetField.TabIndex = 24
        Me.lblResetField.Text = "Reset Field (Oe)"
        '
        'txtResetField
        '
        Me.txtResetField.AcceptsReturn = True
        Me.txtResetField.BackColor = System.Drawing.SystemColors.Window
        Me.txtResetField.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.ClsErrorRateSweepBindingSource, "ResetField", True))
        Me.txtResetField.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtResetField.Location = New System.Drawing.Point(289, 38)
        Me.txtResetField.MaxLength = 0
        Me.txtResetField.Name = "txtResetField"
        Me.txtResetField.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtResetField.Size = New System.Drawing.Size(57, 20)
        Me.txtResetField.TabIndex = 19
        Me.txtResetField.Text = "Text1"
        '
        'cmbInitReset
        '
        Me.cmbInitReset.DataBindings.Add(New System.Windows.Forms.Binding("SelectedValue", Me.ClsErrorRateSweepBindingSource, "InitialResetOption", True))
        Me.cmbInitReset.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbInitReset.FormattingEnabled = True
        Me.cmbInitReset.Location = New System.Drawing.Point(245, 13)
        Me.cmbInitReset.Name = "cmbInitReset"
        Me.cmbInitReset.Size = New System.Drawing.Size(99, 21)
        Me.cmbInitReset.TabIndex = 43
        '
        'lblInitialResetOpt
        '
        Me.lblInitialResetOpt.AutoSize = True
        Me.lblInitialResetOpt.Location = New System.Drawing.Point(182, 16)
        Me.lblInitialResetOpt.Name = "lblInitialResetOpt"
        Me.lblInitialResetOpt.Size = New System.Drawing.Size(62, 13)
        Me.lblInitialResetOpt.TabIndex = 42
        Me.lblInitialResetOpt.Text = "Initial Reset"
        '
        'lbThrDownField
        '
        Me.lbThrDownField.AutoSize = True
        Me.lbThrDownField.BackColor = System.Drawing.SystemColors.Control
        Me.lbThrDownField.Enabled = False
        Me.lbThrDownField.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbThrDownField.Location = New System.Drawing.Point(241, 158)
        Me.lbThrDownField.Name = "lbThrDownField"
        Me.lbThrDownField.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lbThrDownField.Size = New System.Drawing.Size(60, 13)
        Me.lbThrDownField.TabIndex = 62
        Me.lbThrDownField.Text = "Down Field"
        '
        'lbThrUpField
        '
        Me.lbThrUpField.AutoSize = True
        Me.lbThrUpField.BackColor = System.Drawing.SystemColors.Control
        Me.lbThrUpField.Enabled = False
        Me.lbThrUpField.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbThrUpField.Location = New System.Drawing.Point(141, 158)
        Me.lbThrUpField.Name = "lbThrUpField"
        Me.lbThrUpField.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lbThrUpField.Size = New System.Drawing.Size(46, 13)
        Me.lbThrUpField.TabIndex = 61
        Me.lbThrUpField.Text = "Up Field"
        '
        'txtThrUpField
        '
        Me.txtThrUpField.AcceptsReturn = True
        Me.txtThrUpField.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.ClsErrorRateSweepBindingSource, "SetField", True))
        Me.txtThrUpField.Enabled = False
        Me.txtThrUpField.Location = New System.Drawing.Point(189, 155)
        Me.txtThrUpField.MaxLength = 0
        Me.txtThrUpField.Name = "txtThrUpField"
        Me.txtThrUpField.Size = New System.Drawing.Size(40, 20)
        Me.txtThrUpField.TabIndex = 60
        Me.txtThrUpField.Text = "300"
        '
        'txtThrDownField
        '
        Me.txtThrDownField.AcceptsReturn = True
        Me.txtThrDownField.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.ClsErrorRateSweepBindingSource, "SetDownField", True))
        Me.txtThrDownField.Enabled = False
        Me.txtThrDownField.Location = New System.Drawing.Point(304, 155)
        Me.txtThrDownField.MaxLength = 0
        Me.txtThrDownField.Name = "txtThrDownField"
        Me.txtThrDownField.Size = New System.Drawing.Size(40, 20)
        Me.txtThrDownField.TabIndex = 59
        Me.txtThrDownField.Text = "-300"
        '
        'bGetThresholdByField
        '
        Me.bGetThresholdByField.Enabled = False
        Me.bGetThresholdByField.Location = New System.Drawing.Point(32, 153)
        Me.bGetThresholdByField.Name = "bGetThresholdByField"
        Me.bGetThresholdByField.Size = New System.Drawing.Size(93, 23)
        Me.bGetThresholdByField.TabIndex = 58
        Me.bGetThresholdByField.Text = "Detect by Field"
        Me.bGetThresholdByField.UseVisualStyleBackColor = True
        '
        'chbCoarseCycles
        '
        Me.chbCoarseCycles.AutoSize = True
        Me.chbCoarseCycles.DataBindings.Add(New System.Windows.Forms.Binding("Checked", Me.ClsErrorRateSweepBindingSource, "isCoarseCycles", True))
        Me.chbCoarseCycles.Location = New System.Drawing.Point(156, 87)
        Me.chbCoarseCycles.Name = "chbCoarseCycles"
        Me.chbCoarseCycles.Size = New System.Drawing.Size(191, 17)
        Me.chbCoarseCycles.TabIndex = 56
        Me.chbCoarseCycles.Text = "Coarse Cycles Until 50% Probability"
        Me.chbCoarseCycles.UseVisualStyleBackColor = True
        '
        'chbTerminateEarly
        '
        Me.chbTerminateEarly.AutoSize = True
        Me.chbTerminateEarly.DataBindings.Add(New System.Windows.Forms.Binding("Checked", Me.ClsErrorRateSweepBindingSource, "isTermEarly", True))
        Me.chbTerminateEarly.Location = New System.Drawing.Point(156, 67)
        Me.chbTerminateEarly.Name = "chbTerminateEarly"
        Me.chbTerminateEarly.Size = New System.Drawing.Size(99, 17)
        Me.chbTerminateEarly.TabIndex = 55
        Me.chbTerminateEarly.Text = "Terminate Early"
        Me.chbTerminateEarly.UseVisualStyleBackColor = True
        '
        'txtCoarseCycles
        '
        Me.txtCoarseCycles.AcceptsReturn = True
        Me.txtCoarseCycles.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.ClsErrorRateSweepBindingSource, "CoarseCycles", True))
        Me.txtCoarseCycles.Enabled = False
        Me.txtCoarseCycles.Location = New System.Drawing.Point(92, 84)
        Me.txtCoarseCycles.MaxLength = 0
        Me.txtCoarseCycles.Name = "txtCoarseCycles"
        Me.txtCoarseCycles.Size = New System.Drawing.Size(57, 20)
        Me.txtCoarseCycles.TabIndex = 53
        Me.txtCoarseCycles.Text = "1000"
        '
        'lbCoarseCycles
        '
        Me.lbCoarseCycles.AutoSize = True
        Me.lbCoarseCycles.BackColor = System.Drawing.SystemColors.Control
        Me.lbCoarseCycles.Enabled = False
        Me.lbCoarseCycles.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbCoarseCycles.Location = New System.Drawing.Point(16, 86)
        Me.lbCoarseCycles.Name = "lbCoarseCycles"
        Me.lbCoarseCycles.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lbCoarseCycles.Size = New System.Drawing.Size(74, 13)
        Me.lbCoarseCycles.TabIndex = 54
        Me.lbCoarseCycles.Text = "Coarse Cycles"
        '
        'bGetThreshByPulse
        '
        Me.bGetThreshByPulse.Enabled = False
        Me.bGetThreshByPulse.Location = New System.Drawing.Point(32, 128)
        Me.bGetThreshByPulse.Name = "bGetThreshByPulse"
        Me.bGetThreshByPulse.Size = New System.Drawing.Size(93, 23)
        Me.bGetThreshByPulse.TabIndex = 48
        Me.bGetThreshByPulse.Text = "Detect by Pulse"
        Me.bGetThreshByPulse.UseVisualStyleBackColor = True
        '
        'chbOverrideThresh
        '
        Me.chbOverrideThresh.AutoSize = True
        Me.chbOverrideThresh.DataBindings.Add(New System.Windows.Forms.Binding("Checked", Me.ClsErrorRateSweepBindingSource, "useOverrideThresh", True))
        Me.chbOverrideThresh.Location = New System.Drawing.Point(156, 132)
        Me.chbOverrideThresh.Name = "chbOverrideThresh"
        Me.chbOverrideThresh.Size = New System.Drawing.Size(163, 17)
        Me.chbOverrideThresh.TabIndex = 47
        Me.chbOverrideThresh.Text = "Use Self Detected Threshold"
        Me.chbOverrideThresh.UseVisualStyleBackColor = True
        '
        'txtCycles
        '
        Me.txtCycles.AcceptsReturn = True
        Me.txtCycles.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.ClsErrorRateSweepBindingSource, "Cycles", True))
        Me.txtCycles.Location = New System.Drawing.Point(92, 64)
        Me.txtCycles.MaxLength = 0
        Me.txtCycles.Name = "txtCycles"
        Me.txtCycles.Size = New System.Drawing.Size(57, 20)
        Me.txtCycles.TabIndex = 30
        Me.txtCycles.Text = "10000"
        '
        'txtTMR
        '
        Me.txtTMR.AcceptsReturn = True
        Me.txtTMR.BackColor = System.Drawing.SystemColors.Window
        Me.txtTMR.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.ClsErrorRateSweepBindingSource, "TMR", True, System.Windows.Forms.DataSourceUpdateMode.OnValidation, "-", "N3"))
        Me.txtTMR.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtTMR.Location = New System.Drawing.Point(92, 38)
        Me.txtTMR.MaxLength = 0
        Me.txtTMR.Name = "txtTMR"
        Me.txtTMR.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtTMR.Size = New System.Drawing.Size(57, 20)
        Me.txtTMR.TabIndex = 29
        Me.txtTMR.Text = "Text1"
        '
        'txtBias
        '
        Me.txtBias.AcceptsReturn = True
        Me.txtBias.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.ClsErrorRateSweepBindingSource, "VBias", True, System.Windows.Forms.DataSourceUpdateMode.OnValidation, "-", "N3"))
        Me.txtBias.Location = New System.Drawing.Point(92, 18)
        Me.txtBias.MaxLength = 0
        Me.txtBias.Name = "txtBias"
        Me.txtBias.Size = New System.Drawing.Size(57, 20)
        Me.txtBias.TabIndex = 27
        Me.txtBias.Text = "Text1"
        '
        'lblCapCycles
        '
        Me.lblCapCycles.AutoSize = True
        Me.lblCapCycles.BackColor = System.Drawing.SystemColors.Control
        Me.lblCapCycles.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCapCycles.Location = New System.Drawing.Point(52, 67)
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
        Me.lblCapTMR.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCapTMR.Location = New System.Drawing.Point(59, 41)
        Me.lblCapTMR.Name = "lblCapTMR"
        Me.lblCapTMR.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCapTMR.Size = New System.Drawing.Size(31, 13)
        Me.lblCapTMR.TabIndex = 34
        Me.lblCapTMR.Text = "TMR"
        '
        'lblCapTestBias
        '
        Me.lblCapTestBias.AutoSize = True
        Me.lblCapTestBias.BackColor = System.Drawing.SystemColors.Control
        Me.lblCapTestBias.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCapTestBias.Location = New System.Drawing.Point(29, 21)
        Me.lblCapTestBias.Name = "lblCapTestBias"
        Me.lblCapTestBias.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCapTestBias.Size = New System.Drawing.Size(61, 13)
        Me.lblCapTestBias.TabIndex = 31
        Me.lblCapTestBias.Text = "V Bias (mV)"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(193, 25)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(106, 13)
        Me.Label9.TabIndex = 46
        Me.Label9.Text = "Auto Max VBias (mV)"
        '
        'lblThreshold
        '
        Me.lblThreshold.AutoSize = True
        Me.lblThreshold.BackColor = System.Drawing.SystemColors.Control
        Me.lblThreshold.Enabled = False
        Me.lblThreshold.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblThreshold.Location = New System.Drawing.Point(14, 569)
        Me.lblThreshold.Name = "lblThreshold"
        Me.lblThreshold.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblThreshold.Size = New System.Drawing.Size(119, 13)
        Me.lblThreshold.TabIndex = 37
        Me.lblThreshold.Text = "Override Threshold (uA)"
        Me.lblThreshold.Visible = False
        '
        'grpApproximation
        '
        Me.grpApproximation.Controls.Add(Me.txtTargetProbability)
        Me.grpApproximation.Controls.Add(Me.Label7)
        Me.grpApproximation.Controls.Add(Me.txtFitEnd)
        Me.grpApproximation.Controls.Add(Me.Label6)
        Me.grpApproximation.Controls.Add(Me.chkLogScaleonY)
        Me.grpApproximation.Controls.Add(Me.chkLogScaleonX)
        Me.grpApproximation.Controls.Add(Me.txtApproxProb)
        Me.grpApproximation.Controls.Add(Me.Label5)
        Me.grpApproximation.Controls.Add(Me.txtInterpol)
        Me.grpApproximation.Controls.Add(Me.chbInterpol)
        Me.grpApproximation.Controls.Add(Me.lblFitStart)
        Me.grpApproximation.Controls.Add(Me.tbFitStart)
        Me.grpApproximation.Controls.Add(Me.lblInterpol)
        Me.grpApproximation.Location = New System.Drawing.Point(7, 218)
        Me.grpApproximation.Name = "grpApproximation"
        Me.grpApproximation.Size = New System.Drawing.Size(351, 100)
        Me.grpApproximation.TabIndex = 43
        Me.grpApproximation.TabStop = False
        Me.grpApproximation.Text = "Approximation"
        '
        'txtTargetProbability
        '
        Me.txtTargetProbability.AcceptsReturn = True
        Me.txtTargetProbability.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.ClsErrorRateSweepBindingSource, "targetProbability", True))
        Me.txtTargetProbability.Location = New System.Drawing.Point(132, 74)
        Me.txtTargetProbability.MaxLength = 0
        Me.txtTargetProbability.Name = "txtTargetProbability"
        Me.txtTargetProbability.Size = New System.Drawing.Size(33, 20)
        Me.txtTargetProbability.TabIndex = 63
        Me.txtTargetProbability.Text = "50"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.BackColor = System.Drawing.SystemColors.Control
        Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label7.Location = New System.Drawing.Point(25, 77)
        Me.Label7.Name = "Label7"
        Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label7.Size = New System.Drawing.Size(106, 13)
        Me.Label7.TabIndex = 64
        Me.Label7.Text = "Target Probability (%)"
        '
        'txtFitEnd
        '
        Me.txtFitEnd.AcceptsReturn = True
        Me.txtFitEnd.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.ClsErrorRateSweepBindingSource, "fitEnd", True))
        Me.txtFitEnd.Location = New System.Drawing.Point(308, 32)
        Me.txtFitEnd.MaxLength = 0
        Me.txtFitEnd.Name = "txtFitEnd"
        Me.txtFitEnd.Size = New System.Drawing.Size(36, 20)
        Me.txtFitEnd.TabIndex = 66
        Me.txtFitEnd.Text = "50"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.BackColor = System.Drawing.SystemColors.Control
        Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label6.Location = New System.Drawing.Point(210, 35)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(92, 13)
        Me.Label6.TabIndex = 67
        Me.Label6.Text = "Fit Probability till %"
        '
        'chkLogScaleonY
        '
        Me.chkLogScaleonY.AutoSize = True
        Me.chkLogScaleonY.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkLogScaleonY.DataBindings.Add(New System.Windows.Forms.Binding("Checked", Me.ClsErrorRateSweepBindingSource, "LogScaleY", True))
        Me.chkLogScaleonY.Location = New System.Drawing.Point(21, 35)
        Me.chkLogScaleonY.Name = "chkLogScaleonY"
        Me.chkLogScaleonY.Size = New System.Drawing.Size(135, 17)
        Me.chkLogScaleonY.TabIndex = 63
        Me.chkLogScaleonY.Text = "Logarithmic Scale on Y"
        Me.chkLogScaleonY.UseVisualStyleBackColor = True
        '
        'chkLogScaleonX
        '
        Me.chkLogScaleonX.AutoSize = True
        Me.chkLogScaleonX.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkLogScaleonX.DataBindings.Add(New System.Windows.Forms.Binding("Checked", Me.ClsErrorRateSweepBindingSource, "LogScaleX", True))
        Me.chkLogScaleonX.Location = New System.Drawing.Point(21, 54)
        Me.chkLogScaleonX.Name = "chkLogScaleonX"
        Me.chkLogScaleonX.Size = New System.Drawing.Size(135, 17)
        Me.chkLogScaleonX.TabIndex = 28
        Me.chkLogScaleonX.Text = "Logarithmic Scale on X"
        Me.chkLogScaleonX.UseVisualStyleBackColor = True
        '
        'txtApproxProb
        '
        Me.txtApproxProb.AcceptsReturn = True
        Me.txtApproxProb.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.ClsErrorRateSweepBindingSource, "fittingOrderProb", True))
        Me.txtApproxProb.Location = New System.Drawing.Point(308, 13)
        Me.txtApproxProb.MaxLength = 0
        Me.txtApproxProb.Name = "txtApproxProb"
        Me.txtApproxProb.Size = New System.Drawing.Size(36, 20)
        Me.txtApproxProb.TabIndex = 64
        Me.txtApproxProb.Text = "-15"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.BackColor = System.Drawing.SystemColors.Control
        Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label5.Location = New System.Drawing.Point(181, 16)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(121, 13)
        Me.Label5.TabIndex = 65
        Me.Label5.Text = "Fit Probability from Order"
        '
        'txtInterpol
        '
        Me.txtInterpol.AcceptsReturn = True
        Me.txtInterpol.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.ClsErrorRateSweepBindingSource, "fittingOrder", True))
        Me.txtInterpol.Location = New System.Drawing.Point(308, 53)
        Me.txtInterpol.MaxLength = 0
        Me.txtInterpol.Name = "txtInterpol"
        Me.txtInterpol.Size = New System.Drawing.Size(35, 20)
        Me.txtInterpol.TabIndex = 58
        Me.txtInterpol.Text = "-7"
        '
        'chbInterpol
        '
        Me.chbInterpol.AutoSize = True
        Me.chbInterpol.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chbInterpol.DataBindings.Add(New System.Windows.Forms.Binding("Checked", Me.ClsErrorRateSweepBindingSource, "isPlotFitting", True))
        Me.chbInterpol.Location = New System.Drawing.Point(55, 16)
        Me.chbInterpol.Name = "chbInterpol"
        Me.chbInterpol.Size = New System.Drawing.Size(101, 17)
        Me.chbInterpol.TabIndex = 59
        Me.chbInterpol.Text = "Plot Data Fitting"
        Me.chbInterpol.UseVisualStyleBackColor = True
        '
        'lblFitStart
        '
        Me.lblFitStart.AutoSize = True
        Me.lblFitStart.BackColor = System.Drawing.SystemColors.Control
        Me.lblFitStart.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblFitStart.Location = New System.Drawing.Point(211, 75)
        Me.lblFitStart.Name = "lblFitStart"
        Me.lblFitStart.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblFitStart.Size = New System.Drawing.Size(91, 13)
        Me.lblFitStart.TabIndex = 62
        Me.lblFitStart.Text = "Start Fit from BER"
        '
        'tbFitStart
        '
        Me.tbFitStart.AcceptsReturn = True
        Me.tbFitStart.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.ClsErrorRateSweepBindingSource, "fitStart", True))
        Me.tbFitStart.Location = New System.Drawing.Point(308, 72)
        Me.tbFitStart.MaxLength = 0
        Me.tbFitStart.Name = "tbFitStart"
        Me.tbFitStart.Size = New System.Drawing.Size(35, 20)
        Me.tbFitStart.TabIndex = 61
        Me.tbFitStart.Text = "0.8"
        '
        'lblInterpol
        '
        Me.lblInterpol.AutoSize = True
        Me.lblInterpol.BackColor = System.Drawing.SystemColors.Control
        Me.lblInterpol.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblInterpol.Location = New System.Drawing.Point(217, 56)
        Me.lblInterpol.Name = "lblInterpol"
        Me.lblInterpol.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblInterpol.Size = New System.Drawing.Size(84, 13)
        Me.lblInterpol.TabIndex = 60
        Me.lblInterpol.Text = "Fit BER to Order"
        '
        'cbChooseTest
        '
        Me.cbChooseTest.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbChooseTest.FormattingEnabled = True
        Me.cbChooseTest.Items.AddRange(New Object() {"Probability Sweep", "Error Rate Sweep"})
        Me.cbChooseTest.Location = New System.Drawing.Point(7, 3)
        Me.cbChooseTest.Name = "cbChooseTest"
        Me.cbChooseTest.Size = New System.Drawing.Size(148, 21)
        Me.cbChooseTest.TabIndex = 40
        '
        'fmeSweep
        '
        Me.fmeSweep.Controls.Add(Me.rbNeg)
        Me.fmeSweep.Controls.Add(Me.rbPos)
        Me.fmeSweep.Controls.Add(Me.txtDiscreteVals)
        Me.fmeSweep.Controls.Add(Me.lblDiscreteVals)
        Me.fmeSweep.Controls.Add(Me.chkDiscrete)
        Me.fmeSweep.Controls.Add(Me.cmbSweepOpt)
        Me.fmeSweep.Controls.Add(Me.lblCapSwep)
        Me.fmeSweep.Controls.Add(Me.txtInc)
        Me.fmeSweep.Controls.Add(Me.txtTo)
        Me.fmeSweep.Controls.Add(Me.txtFrom)
        Me.fmeSweep.Controls.Add(Me.lblSwInc)
        Me.fmeSweep.Controls.Add(Me.lblCapTo)
        Me.fmeSweep.Controls.Add(Me.lblCapFrom)
        Me.fmeSweep.Location = New System.Drawing.Point(7, 318)
        Me.fmeSweep.Name = "fmeSweep"
        Me.fmeSweep.Padding = New System.Windows.Forms.Padding(0)
        Me.fmeSweep.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fmeSweep.Size = New System.Drawing.Size(351, 114)
        Me.fmeSweep.TabIndex = 15
        Me.fmeSweep.TabStop = False
        Me.fmeSweep.Text = "Sweep"
        '
        'rbNeg
        '
        Me.rbNeg.AutoSize = True
        Me.rbNeg.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.rbNeg.DataBindings.Add(New System.Windows.Forms.Binding("Checked", Me.ClsErrorRateSweepBindingSource, "isNegSide", True))
        Me.rbNeg.Location = New System.Drawing.Point(16, 61)
        Me.rbNeg.Name = "rbNeg"
        Me.rbNeg.Size = New System.Drawing.Size(92, 17)
        Me.rbNeg.TabIndex = 32
        Me.rbNeg.Text = "Negative Side"
        Me.rbNeg.UseVisualStyleBackColor = True
        '
        'rbPos
        '
        Me.rbPos.AutoSize = True
        Me.rbPos.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.rbPos.Location = New System.Drawing.Point(22, 44)
        Me.rbPos.Name = "rbPos"
        Me.rbPos.Size = New System.Drawing.Size(86, 17)
        Me.rbPos.TabIndex = 31
        Me.rbPos.Text = "Positive Side"
        Me.rbPos.UseVisualStyleBackColor = True
        '
        'txtDiscreteVals
        '
        Me.txtDiscreteVals.AcceptsReturn = True
        Me.txtDiscreteVals.BackColor = System.Drawing.SystemColors.Window
        Me.txtDiscreteVals.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.ClsErrorRateSweepBindingSource, "DiscreteVals", True))
        Me.txtDiscreteVals.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtDiscreteVals.Location = New System.Drawing.Point(56, 85)
        Me.txtDiscreteVals.MaxLength = 0
        Me.txtDiscreteVals.Name = "txtDiscreteVals"
        Me.txtDiscreteVals.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtDiscreteVals.Size = New System.Drawing.Size(288, 20)
        Me.txtDiscreteVals.TabIndex = 29
        '
        'lblDiscreteVals
        '
        Me.lblDiscreteVals.AutoSize = True
        Me.lblDiscreteVals.BackColor = System.Drawing.SystemColors.Control
        Me.lblDiscreteVals.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDiscreteVals.Location = New System.Drawing.Point(3, 88)
        Me.lblDiscreteVals.Name = "lblDiscreteVals"
        Me.lblDiscreteVals.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblDiscreteVals.Size = New System.Drawing.Size(53, 13)
        Me.lblDiscreteVals.TabIndex = 30
        Me.lblDiscreteVals.Text = "Value List"
        '
        'chkDiscrete
        '
        Me.chkDiscrete.AutoSize = True
        Me.chkDiscrete.DataBindings.Add(New System.Windows.Forms.Binding("Checked", Me.ClsErrorRateSweepBindingSource, "SweepDiscrete", True))
        Me.chkDiscrete.Location = New System.Drawing.Point(145, 62)
        Me.chkDiscrete.Name = "chkDiscrete"
        Me.chkDiscrete.Size = New System.Drawing.Size(65, 17)
        Me.chkDiscrete.TabIndex = 28
        Me.chkDiscrete.Text = "Discrete"
        Me.chkDiscrete.UseVisualStyleBackColor = True
        '
        'cmbSweepOpt
        '
        Me.cmbSweepOpt.DataBindings.Add(New System.Windows.Forms.Binding("SelectedValue", Me.ClsErrorRateSweepBindingSource, "SweepWhat", True))
        Me.cmbSweepOpt.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSweepOpt.FormattingEnabled = True
        Me.cmbSweepOpt.Location = New System.Drawing.Point(74, 16)
        Me.cmbSweepOpt.Name = "cmbSweepOpt"
        Me.cmbSweepOpt.Size = New System.Drawing.Size(136, 21)
        Me.cmbSweepOpt.TabIndex = 27
        '
        'lblCapSwep
        '
        Me.lblCapSwep.AutoSize = True
        Me.lblCapSwep.Location = New System.Drawing.Point(36, 19)
        Me.lblCapSwep.Name = "lblCapSwep"
        Me.lblCapSwep.Size = New System.Drawing.Size(38, 13)
        Me.lblCapSwep.TabIndex = 26
        Me.lblCapSwep.Text = "Option"
        '
        'txtInc
        '
        Me.txtInc.AcceptsReturn = True
        Me.txtInc.BackColor = System.Drawing.SystemColors.Window
        Me.txtInc.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtInc.Location = New System.Drawing.Point(271, 52)
        Me.txtInc.MaxLength = 0
        Me.txtInc.Name = "txtInc"
        Me.txtInc.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtInc.Size = New System.Drawing.Size(57, 20)
        Me.txtInc.TabIndex = 20
        Me.txtInc.Text = "50"
        '
        'txtTo
        '
        Me.txtTo.AcceptsReturn = True
        Me.txtTo.BackColor = System.Drawing.SystemColors.Window
        Me.txtTo.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtTo.Location = New System.Drawing.Point(271, 32)
        Me.txtTo.MaxLength = 0
        Me.txtTo.Name = "txtTo"
        Me.txtTo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtTo.Size = New System.Drawing.Size(57, 20)
        Me.txtTo.TabIndex = 17
        Me.txtTo.Text = "50"
        '
        'txtFrom
        '
        Me.txtFrom.AcceptsReturn = True
        Me.txtFrom.BackColor = System.Drawing.SystemColors.Window
        Me.txtFrom.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtFrom.Location = New System.Drawing.Point(271, 12)
        Me.txtFrom.MaxLength = 0
        Me.txtFrom.Name = "txtFrom"
        Me.txtFrom.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtFrom.Size = New System.Drawing.Size(57, 20)
        Me.txtFrom.TabIndex = 16
        Me.txtFrom.Text = "50"
        '
        'lblSwInc
        '
        Me.lblSwInc.AutoSize = True
        Me.lblSwInc.BackColor = System.Drawing.SystemColors.Control
        Me.lblSwInc.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSwInc.Location = New System.Drawing.Point(249, 55)
        Me.lblSwInc.Name = "lblSwInc"
        Me.lblSwInc.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblSwInc.Size = New System.Drawing.Size(22, 13)
        Me.lblSwInc.TabIndex = 25
        Me.lblSwInc.Text = "Inc"
        '
        'lblCapTo
        '
        Me.lblCapTo.AutoSize = True
        Me.lblCapTo.BackColor = System.Drawing.SystemColors.Control
        Me.lblCapTo.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCapTo.Location = New System.Drawing.Point(251, 36)
        Me.lblCapTo.Name = "lblCapTo"
        Me.lblCapTo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCapTo.Size = New System.Drawing.Size(20, 13)
        Me.lblCapTo.TabIndex = 22
        Me.lblCapTo.Text = "To"
        '
        'lblCapFrom
        '
        Me.lblCapFrom.AutoSize = True
        Me.lblCapFrom.BackColor = System.Drawing.SystemColors.Control
        Me.lblCapFrom.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCapFrom.Location = New System.Drawing.Point(241, 15)
        Me.lblCapFrom.Name = "lblCapFrom"
        Me.lblCapFrom.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCapFrom.Size = New System.Drawing.Size(30, 13)
        Me.lblCapFrom.TabIndex = 21
        Me.lblCapFrom.Text = "From"
        '
        'grpRunConfig
        '
        Me.grpRunConfig.Controls.Add(Me.chbVerifyAfterReset)
        Me.grpRunConfig.Controls.Add(Me.Label4)
        Me.grpRunConfig.Controls.Add(Me.tbT5)
        Me.grpRunConfig.Controls.Add(Me.Label3)
        Me.grpRunConfig.Controls.Add(Me.tbT3)
        Me.grpRunConfig.Controls.Add(Me.Label2)
        Me.grpRunConfig.Controls.Add(Me.tbT4)
        Me.grpRunConfig.Controls.Add(Me.Label1)
        Me.grpRunConfig.Controls.Add(Me.tbT2)
        Me.grpRunConfig.Controls.Add(Me.chkAsymPulses)
        Me.grpRunConfig.Controls.Add(Me.txtPrimaryPulse)
        Me.grpRunConfig.Controls.Add(Me.lblCapMagField)
        Me.grpRunConfig.Controls.Add(Me.txtMagField)
        Me.grpRunConfig.Controls.Add(Me.lblResetPulse)
        Me.grpRunConfig.Controls.Add(Me.lblPulseWidth)
        Me.grpRunConfig.Controls.Add(Me.txtResetPulse)
        Me.grpRunConfig.Controls.Add(Me.txtPulseWidth)
        Me.grpRunConfig.Controls.Add(Me.lblPrimaryPulse)
        Me.grpRunConfig.Location = New System.Drawing.Point(7, 432)
        Me.grpRunConfig.Name = "grpRunConfig"
        Me.grpRunConfig.Size = New System.Drawing.Size(351, 128)
        Me.grpRunConfig.TabIndex = 38
        Me.grpRunConfig.TabStop = False
        Me.grpRunConfig.Text = "Pulse Config"
        '
        'chbVerifyAfterReset
        '
        Me.chbVerifyAfterReset.AutoSize = True
        Me.chbVerifyAfterReset.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chbVerifyAfterReset.DataBindings.Add(New System.Windows.Forms.Binding("Checked", Me.ClsErrorRateSweepBindingSource, "isVerifyAfterReset", True))
        Me.chbVerifyAfterReset.Location = New System.Drawing.Point(240, 56)
        Me.chbVerifyAfterReset.Name = "chbVerifyAfterReset"
        Me.chbVerifyAfterReset.Size = New System.Drawing.Size(102, 17)
        Me.chbVerifyAfterReset.TabIndex = 53
        Me.chbVerifyAfterReset.Text = "Verify after reset"
        Me.chbVerifyAfterReset.UseVisualStyleBackColor = True
        Me.chbVerifyAfterReset.Visible = False
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Location = New System.Drawing.Point(176, 104)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(115, 13)
        Me.Label4.TabIndex = 52
        Me.Label4.Text = "Reset Pulse Width (us)"
        '
        'tbT5
        '
        Me.tbT5.AcceptsReturn = True
        Me.tbT5.BackColor = System.Drawing.SystemColors.Window
        Me.tbT5.ForeColor = System.Drawing.SystemColors.WindowText
        Me.tbT5.Location = New System.Drawing.Point(292, 101)
        Me.tbT5.MaxLength = 0
        Me.tbT5.Name = "tbT5"
        Me.tbT5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.tbT5.Size = New System.Drawing.Size(45, 20)
        Me.tbT5.TabIndex = 51
        Me.tbT5.Text = "1"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Location = New System.Drawing.Point(191, 82)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(100, 13)
        Me.Label3.TabIndex = 50
        Me.Label3.Text = "ReadOut Delay (ns)"
        '
        'tbT3
        '
        Me.tbT3.AcceptsReturn = True
        Me.tbT3.BackColor = System.Drawing.SystemColors.Window
        Me.tbT3.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.ClsErrorRateSweepBindingSource, "t3", True))
        Me.tbT3.ForeColor = System.Drawing.SystemColors.WindowText
        Me.tbT3.Location = New System.Drawing.Point(292, 80)
        Me.tbT3.MaxLength = 0
        Me.tbT3.Name = "tbT3"
        Me.tbT3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.tbT3.Size = New System.Drawing.Size(45, 20)
        Me.tbT3.TabIndex = 49
        Me.tbT3.Text = "1000"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Location = New System.Drawing.Point(4, 102)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(124, 13)
        Me.Label2.TabIndex = 48
        Me.Label2.Text = "Post ReadOut Delay (ns)"
        '
        'tbT4
        '
        Me.tbT4.AcceptsReturn = True
        Me.tbT4.BackColor = System.Drawing.SystemColors.Window
        Me.tbT4.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.ClsErrorRateSweepBindingSource, "t4", True))
        Me.tbT4.ForeColor = System.Drawing.SystemColors.WindowText
        Me.tbT4.Location = New System.Drawing.Point(128, 100)
        Me.tbT4.MaxLength = 0
        Me.tbT4.Name = "tbT4"
        Me.tbT4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.tbT4.Size = New System.Drawing.Size(41, 20)
        Me.tbT4.TabIndex = 47
        Me.tbT4.Text = "75"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Location = New System.Drawing.Point(9, 81)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(119, 13)
        Me.Label1.TabIndex = 46
        Me.Label1.Text = "Pre ReadOut Delay (ns)"
        '
        'tbT2
        '
        Me.tbT2.AcceptsReturn = True
        Me.tbT2.BackColor = System.Drawing.SystemColors.Window
        Me.tbT2.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.ClsErrorRateSweepBindingSource, "t2", True))
        Me.tbT2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.tbT2.Location = New System.Drawing.Point(128, 79)
        Me.tbT2.MaxLength = 0
        Me.tbT2.Name = "tbT2"
        Me.tbT2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.tbT2.Size = New System.Drawing.Size(41, 20)
        Me.tbT2.TabIndex = 45
        Me.tbT2.Text = "75"
        '
        'chkAsymPulses
        '
        Me.chkAsymPulses.AutoSize = True
        Me.chkAsymPulses.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkAsymPulses.DataBindings.Add(New System.Windows.Forms.Binding("Checked", Me.ClsErrorRateSweepBindingSource, "AsymPulses", True))
        Me.chkAsymPulses.Location = New System.Drawing.Point(229, 36)
        Me.chkAsymPulses.Name = "chkAsymPulses"
        Me.chkAsymPulses.Size = New System.Drawing.Size(113, 17)
        Me.chkAsymPulses.TabIndex = 44
        Me.chkAsymPulses.Text = "Asymmetric Pulses"
        Me.chkAsymPulses.UseVisualStyleBackColor = True
        '
        'txtPrimaryPulse
        '
        Me.txtPrimaryPulse.AcceptsReturn = True
        Me.txtPrimaryPulse.BackColor = System.Drawing.SystemColors.Window
        Me.txtPrimaryPulse.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.ClsErrorRateSweepBindingSource, "ConstPulseAmp", True))
        Me.txtPrimaryPulse.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtPrimaryPulse.Location = New System.Drawing.Point(103, 13)
        Me.txtPrimaryPulse.MaxLength = 0
        Me.txtPrimaryPulse.Name = "txtPrimaryPulse"
        Me.txtPrimaryPulse.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtPrimaryPulse.Size = New System.Drawing.Size(57, 20)
        Me.txtPrimaryPulse.TabIndex = 40
        Me.txtPrimaryPulse.Text = "Text1"
        '
        'lblCapMagField
        '
        Me.lblCapMagField.AutoSize = True
        Me.lblCapMagField.BackColor = System.Drawing.SystemColors.Control
        Me.lblCapMagField.Location = New System.Drawing.Point(42, 56)
        Me.lblCapMagField.Name = "lblCapMagField"
        Me.lblCapMagField.Size = New System.Drawing.Size(61, 13)
        Me.lblCapMagField.TabIndex = 33
        Me.lblCapMagField.Text = "H Bias (Oe)"
        '
        'txtMagField
        '
        Me.txtMagField.AcceptsReturn = True
        Me.txtMagField.BackColor = System.Drawing.SystemColors.Window
        Me.txtMagField.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.ClsErrorRateSweepBindingSource, "magfield", True, System.Windows.Forms.DataSourceUpdateMode.OnValidation, "-", "N1"))
        Me.txtMagField.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtMagField.Location = New System.Drawing.Point(103, 53)
        Me.txtMagField.MaxLength = 0
        Me.txtMagField.Name = "txtMagField"
        Me.txtMagField.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtMagField.Size = New System.Drawing.Size(57, 20)
        Me.txtMagField.TabIndex = 28
        Me.txtMagField.Text = "Text1"
        '
        'lblResetPulse
        '
        Me.lblResetPulse.AutoSize = True
        Me.lblResetPulse.Location = New System.Drawing.Point(197, 16)
        Me.lblResetPulse.Name = "lblResetPulse"
        Me.lblResetPulse.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblResetPulse.Size = New System.Drawing.Size(88, 13)
        Me.lblResetPulse.TabIndex = 23
        Me.lblResetPulse.Text = "Reset Pulse (mV)"
        '
        'lblPulseWidth
        '
        Me.lblPulseWidth.AutoSize = True
        Me.lblPulseWidth.Location = New System.Drawing.Point(19, 36)
        Me.lblPulseWidth.Name = "lblPulseWidth"
        Me.lblPulseWidth.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblPulseWidth.Size = New System.Drawing.Size(84, 13)
        Me.lblPulseWidth.TabIndex = 39
        Me.lblPulseWidth.Text = "Pulse Width (us)"
        '
        'txtResetPulse
        '
        Me.txtResetPulse.AcceptsReturn = True
        Me.txtResetPulse.BackColor = System.Drawing.SystemColors.Window
        Me.txtResetPulse.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.ClsErrorRateSweepBindingSource, "ResetPulseAmp", True))
        Me.txtResetPulse.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtResetPulse.Location = New System.Drawing.Point(285, 13)
        Me.txtResetPulse.MaxLength = 0
        Me.txtResetPulse.Name = "txtResetPulse"
        Me.txtResetPulse.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtResetPulse.Size = New System.Drawing.Size(57, 20)
        Me.txtResetPulse.TabIndex = 18
        Me.txtResetPulse.Text = "Text1"
        '
        'txtPulseWidth
        '
        Me.txtPulseWidth.AcceptsReturn = True
        Me.txtPulseWidth.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.ClsErrorRateSweepBindingSource, "ConstPulseWidth", True))
        Me.txtPulseWidth.Location = New System.Drawing.Point(103, 33)
        Me.txtPulseWidth.MaxLength = 0
        Me.txtPulseWidth.Name = "txtPulseWidth"
        Me.txtPulseWidth.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtPulseWidth.Size = New System.Drawing.Size(57, 20)
        Me.txtPulseWidth.TabIndex = 38
        Me.txtPulseWidth.Text = "1"
        '
        'lblPrimaryPulse
        '
        Me.lblPrimaryPulse.AutoSize = True
        Me.lblPrimaryPulse.Location = New System.Drawing.Point(9, 16)
        Me.lblPrimaryPulse.Name = "lblPrimaryPulse"
        Me.lblPrimaryPulse.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblPrimaryPulse.Size = New System.Drawing.Size(94, 13)
        Me.lblPrimaryPulse.TabIndex = 41
        Me.lblPrimaryPulse.Text = "Primary Pulse (mV)"
        '
        'lblResolution
        '
        Me.lblResolution.AutoSize = True
        Me.lblResolution.BackColor = System.Drawing.SystemColors.Control
        Me.lblResolution.Enabled = False
        Me.lblResolution.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblResolution.Location = New System.Drawing.Point(237, 569)
        Me.lblResolution.Name = "lblResolution"
        Me.lblResolution.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblResolution.Size = New System.Drawing.Size(57, 13)
        Me.lblResolution.TabIndex = 42
        Me.lblResolution.Text = "Resolution"
        Me.lblResolution.Visible = False
        '
        'txtResolution
        '
        Me.txtResolution.AcceptsReturn = True
        Me.txtResolution.BackColor = System.Drawing.SystemColors.Window
        Me.txtResolution.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.ClsErrorRateSweepBindingSource, "noiseDACResolution", True))
        Me.txtResolution.Enabled = False
        Me.txtResolution.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtResolution.Location = New System.Drawing.Point(297, 566)
        Me.txtResolution.MaxLength = 0
        Me.txtResolution.Name = "txtResolution"
        Me.txtResolution.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtResolution.Size = New System.Drawing.Size(57, 20)
        Me.txtResolution.TabIndex = 41
        Me.txtResolution.Text = "50"
        Me.txtResolution.Visible = False
        '
        'txtUp
        '
        Me.txtUp.AcceptsReturn = True
        Me.txtUp.BackColor = System.Drawing.SystemColors.Window
        Me.txtUp.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.ClsErrorRateSweepBindingSource, "upI", True))
        Me.txtUp.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtUp.Location = New System.Drawing.Point(238, 589)
        Me.txtUp.MaxLength = 0
        Me.txtUp.Name = "txtUp"
        Me.txtUp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtUp.Size = New System.Drawing.Size(57, 20)
        Me.txtUp.TabIndex = 44
        Me.txtUp.Text = "50"
        Me.txtUp.Visible = False
        '
        'txtThreshold
        '
        Me.txtThreshold.AcceptsReturn = True
        Me.txtThreshold.BackColor = System.Drawing.SystemColors.Window
        Me.txtThreshold.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.ClsErrorRateSweepBindingSource, "OverridThresholduA", True))
        Me.txtThreshold.Enabled = False
        Me.txtThreshold.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtThreshold.Location = New System.Drawing.Point(139, 566)
        Me.txtThreshold.MaxLength = 0
        Me.txtThreshold.Name = "txtThreshold"
        Me.txtThreshold.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtThreshold.Size = New System.Drawing.Size(57, 20)
        Me.txtThreshold.TabIndex = 36
        Me.txtThreshold.Text = "20"
        Me.txtThreshold.Visible = False
        '
        'btnStress
        '
        Me.btnStress.Image = My.Resources.Resources.unchecked1
        Me.btnStress.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnStress.Location = New System.Drawing.Point(242, 318)
        Me.btnStress.Name = "btnStress"
        Me.btnStress.Size = New System.Drawing.Size(144, 25)
        Me.btnStress.TabIndex = 32
        Me.btnStress.Text = "PreConditioning"
        Me.btnStress.Visible = False
        '
        'ep1
        '
        Me.ep1.ContainerControl = Me
        '
        'ClsErrorRateSweepBindingSource
        '
        Me.ClsErrorRateSweepBindingSource.DataSource = GetType(STTMRAM2.clsErrorRateSweep)
        '
        'ucSweepErrorRate
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.pnlParams)
        Me.Controls.Add(Me.btnStress)
        Me.Name = "ucSweepErrorRate"
        Me.Size = New System.Drawing.Size(848, 642)
        Me.Controls.SetChildIndex(Me.btnStress, 0)
        Me.Controls.SetChildIndex(Me.pnlMain, 0)
        Me.Controls.SetChildIndex(Me.pnlParams, 0)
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
        Me.fmeConstant.ResumeLayout(False)
        Me.fmeConstant.PerformLayout()
        Me.grpApproximation.ResumeLayout(False)
        Me.grpApproximation.PerformLayout()
        Me.fmeSweep.ResumeLayout(False)
        Me.fmeSweep.PerformLayout()
        Me.grpRunConfig.ResumeLayout(False)
        Me.grpRunConfig.PerformLayout()
        CType(Me.ep1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClsErrorRateSweepBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents pnlParams As System.Windows.Forms.Panel
    Public WithEvents txtThreshold As System.Windows.Forms.TextBox
    Public WithEvents fmeConstant As System.Windows.Forms.GroupBox
    Public WithEvents txtCycles As System.Windows.Forms.TextBox
    Public WithEvents txtTMR As System.Windows.Forms.TextBox
    Public WithEvents txtMagField As System.Windows.Forms.TextBox
    Public WithEvents txtBias As System.Windows.Forms.TextBox
    Public WithEvents lblCapCycles As System.Windows.Forms.Label
    Public WithEvents lblCapTMR As System.Windows.Forms.Label
    Public WithEvents lblCapMagField As System.Windows.Forms.Label
    Public WithEvents btnStress As System.Windows.Forms.Button
    Public WithEvents lblCapTestBias As System.Windows.Forms.Label
    Public WithEvents fmeSweep As System.Windows.Forms.GroupBox
    Public WithEvents txtInc As System.Windows.Forms.TextBox
    Public WithEvents txtResetField As System.Windows.Forms.TextBox
    Public WithEvents txtResetPulse As System.Windows.Forms.TextBox
    Public WithEvents txtTo As System.Windows.Forms.TextBox
    Public WithEvents txtFrom As System.Windows.Forms.TextBox
    Public WithEvents lblSwInc As System.Windows.Forms.Label
    Public WithEvents lblResetField As System.Windows.Forms.Label
    Public WithEvents lblResetPulse As System.Windows.Forms.Label
    Public WithEvents lblCapTo As System.Windows.Forms.Label
    Public WithEvents lblCapFrom As System.Windows.Forms.Label
    Public WithEvents lblThreshold As System.Windows.Forms.Label
    Friend WithEvents chkLogScaleonX As System.Windows.Forms.CheckBox
    Public WithEvents txtPrimaryPulse As System.Windows.Forms.TextBox
    Public WithEvents lblPrimaryPulse As System.Windows.Forms.Label
    Public WithEvents txtPulseWidth As System.Windows.Forms.TextBox
    Public WithEvents lblPulseWidth As System.Windows.Forms.Label
    Public WithEvents txtDiscreteVals As System.Windows.Forms.TextBox
    Public WithEvents lblDiscreteVals As System.Windows.Forms.Label
    Friend WithEvents chkDiscrete As System.Windows.Forms.CheckBox
    Friend WithEvents cmbSweepOpt As System.Windows.Forms.ComboBox
    Friend WithEvents lblCapSwep As System.Windows.Forms.Label
    Friend WithEvents cmbInitReset As System.Windows.Forms.ComboBox
    Friend WithEvents lblInitialResetOpt As System.Windows.Forms.Label
    Friend WithEvents chkAsymPulses As System.Windows.Forms.CheckBox
    Friend WithEvents grpRunConfig As System.Windows.Forms.GroupBox
    Friend WithEvents ClsErrorRateSweepBindingSource As System.Windows.Forms.BindingSource
    Friend WithEvents ep1 As System.Windows.Forms.ErrorProvider
    Friend WithEvents cbChooseTest As System.Windows.Forms.ComboBox
    Friend WithEvents bGetThreshByPulse As System.Windows.Forms.Button
    Friend WithEvents chbOverrideThresh As System.Windows.Forms.CheckBox
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents tbT5 As System.Windows.Forms.TextBox
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents tbT3 As System.Windows.Forms.TextBox
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents tbT4 As System.Windows.Forms.TextBox
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents tbT2 As System.Windows.Forms.TextBox
    Friend WithEvents chbVerifyAfterReset As System.Windows.Forms.CheckBox
    Friend WithEvents chbCoarseCycles As System.Windows.Forms.CheckBox
    Friend WithEvents chbTerminateEarly As System.Windows.Forms.CheckBox
    Public WithEvents txtCoarseCycles As System.Windows.Forms.TextBox
    Public WithEvents lbCoarseCycles As System.Windows.Forms.Label
    Public WithEvents lblResolution As System.Windows.Forms.Label
    Public WithEvents txtResolution As System.Windows.Forms.TextBox
    Public WithEvents lblInterpol As System.Windows.Forms.Label
    Friend WithEvents chbInterpol As System.Windows.Forms.CheckBox
    Public WithEvents txtInterpol As System.Windows.Forms.TextBox
    Public WithEvents tbFitStart As System.Windows.Forms.TextBox
    Public WithEvents lblFitStart As System.Windows.Forms.Label
    Friend WithEvents chbReverseMTJ As System.Windows.Forms.CheckBox
    Friend WithEvents rbNeg As System.Windows.Forms.RadioButton
    Friend WithEvents rbPos As System.Windows.Forms.RadioButton
    Friend WithEvents grpApproximation As System.Windows.Forms.GroupBox
    Public WithEvents txtApproxProb As System.Windows.Forms.TextBox
    Public WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents chkLogScaleonY As System.Windows.Forms.CheckBox
    Public WithEvents txtFitEnd As System.Windows.Forms.TextBox
    Public WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents bGetThresholdByField As System.Windows.Forms.Button
    Public WithEvents lbThrDownField As System.Windows.Forms.Label
    Public WithEvents lbThrUpField As System.Windows.Forms.Label
    Public WithEvents txtThrUpField As System.Windows.Forms.TextBox
    Public WithEvents txtThrDownField As System.Windows.Forms.TextBox
    Public WithEvents txtTargetProbability As System.Windows.Forms.TextBox
    Public WithEvents Label7 As System.Windows.Forms.Label
    Public WithEvents txtDown As System.Windows.Forms.TextBox
    Public WithEvents txtUp As System.Windows.Forms.TextBox
    Friend WithEvents CmbAutoDetectBy As System.Windows.Forms.ComboBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents ChkBxAutoDetectVBias As System.Windows.Forms.CheckBox
    Friend WithEvents TxtBxAutoVBias As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents ovalShape1 As System.Windows.Forms.Label
End Class
