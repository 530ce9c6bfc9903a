Imports Quasi97
Imports VB = Microsoft.VisualBasic
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucVTransfer
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing AndAlso components IsNot Nothing Then
			components.Dispose()
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents cmbDevice As System.Windows.Forms.ComboBox
	Public WithEvents cmbBiasMode As System.Windows.Forms.ComboBox
	Public WithEvents cmbPlotOption As System.Windows.Forms.ComboBox
	Public WithEvents txtBiasOmit As System.Windows.Forms.TextBox
	Public WithEvents txtField As System.Windows.Forms.TextBox
	Public WithEvents txtAvg As System.Windows.Forms.TextBox
	Public WithEvents txtFrom As System.Windows.Forms.TextBox
	Public WithEvents txtTo As System.Windows.Forms.TextBox
	Public WithEvents txtInc As System.Windows.Forms.TextBox
	Public WithEvents txtExtraSteps As System.Windows.Forms.TextBox
	Public WithEvents txtTMR As System.Windows.Forms.TextBox
	Public WithEvents chkStoponThreshold As System.Windows.Forms.CheckBox
	Public WithEvents txtRThreshold As System.Windows.Forms.TextBox
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents lblCapTMR As System.Windows.Forms.Label
	Public WithEvents lblCapRthreshold As System.Windows.Forms.Label
	Public WithEvents Frame1 As System.Windows.Forms.GroupBox
	Public WithEvents txtHlReset As System.Windows.Forms.TextBox
	Public WithEvents txtHAssist As System.Windows.Forms.TextBox
	Public WithEvents txtDelayMs As System.Windows.Forms.TextBox
	Public WithEvents cmbMeasureGain As System.Windows.Forms.ComboBox
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents lblCapBiasMode As System.Windows.Forms.Label
	Public WithEvents lblCapPlotOption As System.Windows.Forms.Label
	Public WithEvents lblbiasOmit As System.Windows.Forms.Label
	Public WithEvents lblCapHBias As System.Windows.Forms.Label
	Public WithEvents lblCapVInc As System.Windows.Forms.Label
	Public WithEvents lblCapVBiasTo As System.Windows.Forms.Label
	Public WithEvents lblCapVFrom As System.Windows.Forms.Label
	Public WithEvents lblCapAverages As System.Windows.Forms.Label
	Public WithEvents lblCapResetHh As System.Windows.Forms.Label
	Public WithEvents lblHAssistCap As System.Windows.Forms.Label
	Public WithEvents lblCapStepDelay As System.Windows.Forms.Label
	Public WithEvents Label6 As System.Windows.Forms.Label
	Public WithEvents lblMinres As System.Windows.Forms.Label
	Public WithEvents lblCapMinResistance As System.Windows.Forms.Label
	Public WithEvents pnlParameters As System.Windows.Forms.Panel
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.lblMinres = New System.Windows.Forms.Label
		Me.pnlParameters = New System.Windows.Forms.Panel
		Me.cmbDevice = New System.Windows.Forms.ComboBox
		Me.cmbBiasMode = New System.Windows.Forms.ComboBox
		Me.cmbPlotOption = New System.Windows.Forms.ComboBox
		Me.txtBiasOmit = New System.Windows.Forms.TextBox
		Me.txtField = New System.Windows.Forms.TextBox
		Me.txtAvg = New System.Windows.Forms.TextBox
		Me.txtFrom = New System.Windows.Forms.TextBox
		Me.txtTo = New System.Windows.Forms.TextBox
		Me.txtInc = New System.Windows.Forms.TextBox
		Me.Frame1 = New System.Windows.Forms.GroupBox
		Me.txtExtraSteps = New System.Windows.Forms.TextBox
		Me.txtTMR = New System.Windows.Forms.TextBox
		Me.chkStoponThreshold = New System.Windows.Forms.CheckBox
		Me.txtRThreshold = New System.Windows.Forms.TextBox
		Me.Label1 = New System.Windows.Forms.Label
		Me.lblCapTMR = New System.Windows.Forms.Label
		Me.lblCapRthreshold = New System.Windows.Forms.Label
		Me.txtHlReset = New System.Windows.Forms.TextBox
		Me.txtHAssist = New System.Windows.Forms.TextBox
		Me.txtDelayMs = New System.Windows.Forms.TextBox
		Me.cmbMeasureGain = New System.Windows.Forms.ComboBox
		Me.Label2 = New System.Windows.Forms.Label
		Me.lblCapBiasMode = New System.Windows.Forms.Label
		Me.lblCapPlotOption = New System.Windows.Forms.Label
		Me.lblbiasOmit = New System.Windows.Forms.Label
		Me.lblCapHBias = New System.Windows.Forms.Label
		Me.lblCapVInc = New System.Windows.Forms.Label
		Me.lblCapVBiasTo = New System.Windows.Forms.Label
		Me.lblCapVFrom = New System.Windows.Forms.Label
		Me.lblCapAverages = New System.Windows.Forms.Label
		Me.lblCapResetHh = New System.Windows.Forms.Label
		Me.lblHAssistCap = New System.Windows.Forms.Label
		Me.lblCapStepDelay = New System.Windows.Forms.Label
		Me.Label6 = New System.Windows.Forms.Label
		Me.lblCapMinResistance = New System.Windows.Forms.Label
		Me.cmdChartControl = New System.Windows.Forms.Button
		CType(Me.pnlMain, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.pnlMain.Panel1.SuspendLayout()
		Me.pnlMain.Panel2.SuspendLayout()
		Me.pnlMain.SuspendLayout()
		CType(Me.pnlParamResult, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.pnlParamResult.Panel2.SuspendLayout()
		Me.pnlParamResult.SuspendLayout()
		Me.pnlParameters.SuspendLayout()
		Me.Frame1.SuspendLayout()
		Me.SuspendLayout()
		Me.tbResults.Size = New System.Drawing.Size(321, 144)
		Me.pnlMain.Dock = System.Windows.Forms.DockStyle.None
		Me.pnlMain.Size = New System.Drawing.Size(478, 296)
		Me.pnlMain.SplitterDistance = 151
		Me.pnlParamResult.Size = New System.Drawing.Size(323, 296)
		Me.lblMinres.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.lblMinres.Location = New System.Drawing.Point(235, 175)
		Me.lblMinres.Name = "lblMinres"
		Me.lblMinres.Size = New System.Drawing.Size(47, 14)
		Me.lblMinres.TabIndex = 24
		Me.ToolTip1.SetToolTip(Me.lblMinres, "Minimum Resistance With the Gain Selected")
		Me.pnlParameters.AutoScroll = True
		Me.pnlParameters.AutoScrollMinSize = New System.Drawing.Size(360, 250)
		Me.pnlParameters.Controls.Add(Me.cmdChartControl)
		Me.pnlParameters.Controls.Add(Me.cmbDevice)
		Me.pnlParameters.Controls.Add(Me.cmbBiasMode)
		Me.pnlParameters.Controls.Add(Me.cmbPlotOption)
		Me.pnlParameters.Controls.Add(Me.txtBiasOmit)
		Me.pnlParameters.Controls.Add(Me.txtField)
		Me.pnlParameters.Controls.Add(Me.txtAvg)
		Me.pnlParameters.Controls.Add(Me.txtFrom)
		Me.pnlParameters.Controls.Add(Me.txtTo)
		Me.pnlParameters.Controls.Add(Me.txtInc)
		Me.pnlParameters.Controls.Add(Me.Frame1)
		Me.pnlParameters.Controls.Add(Me.txtHlReset)
		Me.pnlParameters.Controls.Add(Me.txtHAssist)
		Me.pnlParameters.Controls.Add(Me.txtDelayMs)
		Me.pnlParameters.Controls.Add(Me.cmbMeasureGain)
		Me.pnlParameters.Controls.Add(Me.Label2)
		Me.pnlParameters.Controls.Add(Me.lblCapBiasMode)
		Me.pnlParameters.Controls.Add(Me.lblCapPlotOption)
		Me.pnlParameters.Controls.Add(Me.lblbiasOmit)
		Me.pnlParameters.Controls.Add(Me.lblCapHBias)
		Me.pnlParameters.Controls.Add(Me.lblCapVInc)
		Me.pnlParameters.Controls.Add(Me.lblCapVBiasTo)
		Me.pnlParameters.Controls.Add(Me.lblCapVFrom)
		Me.pnlParameters.Controls.Add(Me.lblCapAverages)
		Me.pnlParameters.Controls.Add(Me.lblCapResetHh)
		Me.pnlParameters.Controls.Add(Me.lblHAssistCap)
		Me.pnlParameters.Controls.Add(Me.lblCapStepDelay)
		Me.pnlParameters.Controls.Add(Me.Label6)
		Me.pnlParameters.Controls.Add(Me.lblMinres)
		Me.pnlParameters.Controls.Add(Me.lblCapMinResistance)
		Me.pnlParameters.Location = New System.Drawing.Point(432, 314)
		Me.pnlParameters.Name = "pnlParameters"
		Me.pnlParameters.Size = New System.Drawing.Size(360, 250)
		Me.pnlParameters.TabIndex = 4
		Me.cmbDevice.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cmbDevice.Items.AddRange(New Object() {"Read", "Aux", "ELGA", "ELGB", "ELGC", "ELGD"})
		Me.cmbDevice.Location = New System.Drawing.Point(230, 127)
		Me.cmbDevice.Name = "cmbDevice"
		Me.cmbDevice.Size = New System.Drawing.Size(91, 21)
		Me.cmbDevice.TabIndex = 50
		Me.cmbBiasMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cmbBiasMode.Items.AddRange(New Object() {"mV", "uA"})
		Me.cmbBiasMode.Location = New System.Drawing.Point(104, 11)
		Me.cmbBiasMode.Name = "cmbBiasMode"
		Me.cmbBiasMode.Size = New System.Drawing.Size(49, 21)
		Me.cmbBiasMode.TabIndex = 48
		Me.cmbPlotOption.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cmbPlotOption.Items.AddRange(New Object() {"Resistance (Ohm)", "Current (uA)"})
		Me.cmbPlotOption.Location = New System.Drawing.Point(230, 100)
		Me.cmbPlotOption.Name = "cmbPlotOption"
		Me.cmbPlotOption.Size = New System.Drawing.Size(109, 21)
		Me.cmbPlotOption.TabIndex = 45
		Me.txtBiasOmit.AcceptsReturn = True
		Me.txtBiasOmit.Location = New System.Drawing.Point(104, 133)
		Me.txtBiasOmit.Name = "txtBiasOmit"
		Me.txtBiasOmit.Size = New System.Drawing.Size(49, 20)
		Me.txtBiasOmit.TabIndex = 22
		Me.txtBiasOmit.Text = "0"
		Me.txtField.AcceptsReturn = True
		Me.txtField.Location = New System.Drawing.Point(104, 113)
		Me.txtField.Name = "txtField"
		Me.txtField.Size = New System.Drawing.Size(49, 20)
		Me.txtField.TabIndex = 21
		Me.txtField.Tag = "Field"
		Me.txtAvg.AcceptsReturn = True
		Me.txtAvg.Location = New System.Drawing.Point(104, 33)
		Me.txtAvg.Name = "txtAvg"
		Me.txtAvg.Size = New System.Drawing.Size(49, 20)
		Me.txtAvg.TabIndex = 20
		Me.txtAvg.Tag = "Averages"
		Me.txtFrom.AcceptsReturn = True
		Me.txtFrom.Location = New System.Drawing.Point(104, 53)
		Me.txtFrom.Name = "txtFrom"
		Me.txtFrom.Size = New System.Drawing.Size(49, 20)
		Me.txtFrom.TabIndex = 19
		Me.txtFrom.Tag = "FromBias"
		Me.txtTo.AcceptsReturn = True
		Me.txtTo.Location = New System.Drawing.Point(104, 73)
		Me.txtTo.Name = "txtTo"
		Me.txtTo.Size = New System.Drawing.Size(49, 20)
		Me.txtTo.TabIndex = 18
		Me.txtTo.Tag = "ToBias"
		Me.txtInc.AcceptsReturn = True
		Me.txtInc.Location = New System.Drawing.Point(104, 93)
		Me.txtInc.Name = "txtInc"
		Me.txtInc.Size = New System.Drawing.Size(49, 20)
		Me.txtInc.TabIndex = 17
		Me.txtInc.Tag = "IncBias"
		Me.Frame1.Controls.Add(Me.txtExtraSteps)
		Me.Frame1.Controls.Add(Me.txtTMR)
		Me.Frame1.Controls.Add(Me.chkStoponThreshold)
		Me.Frame1.Controls.Add(Me.txtRThreshold)
		Me.Frame1.Controls.Add(Me.Label1)
		Me.Frame1.Controls.Add(Me.lblCapTMR)
		Me.Frame1.Controls.Add(Me.lblCapRthreshold)
		Me.Frame1.Location = New System.Drawing.Point(160, 6)
		Me.Frame1.Name = "Frame1"
		Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
		Me.Frame1.Size = New System.Drawing.Size(179, 91)
		Me.Frame1.TabIndex = 9
		Me.Frame1.TabStop = False
		Me.Frame1.Text = "Threshold"
		Me.txtExtraSteps.AcceptsReturn = True
		Me.txtExtraSteps.Location = New System.Drawing.Point(110, 49)
		Me.txtExtraSteps.Name = "txtExtraSteps"
		Me.txtExtraSteps.Size = New System.Drawing.Size(57, 20)
		Me.txtExtraSteps.TabIndex = 13
		Me.txtExtraSteps.Text = "Text1"
		Me.txtTMR.AcceptsReturn = True
		Me.txtTMR.Location = New System.Drawing.Point(110, 31)
		Me.txtTMR.Name = "txtTMR"
		Me.txtTMR.Size = New System.Drawing.Size(57, 20)
		Me.txtTMR.TabIndex = 12
		Me.txtTMR.Text = "Text1"
		Me.chkStoponThreshold.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
		Me.chkStoponThreshold.Location = New System.Drawing.Point(51, 70)
		Me.chkStoponThreshold.Name = "chkStoponThreshold"
		Me.chkStoponThreshold.Size = New System.Drawing.Size(73, 18)
		Me.chkStoponThreshold.TabIndex = 11
		Me.chkStoponThreshold.Text = "Stop at Threshold"
		Me.chkStoponThreshold.UseVisualStyleBackColor = False
		Me.txtRThreshold.AcceptsReturn = True
		Me.txtRThreshold.Location = New System.Drawing.Point(110, 11)
		Me.txtRThreshold.Name = "txtRThreshold"
		Me.txtRThreshold.Size = New System.Drawing.Size(57, 20)
		Me.txtRThreshold.TabIndex = 10
		Me.txtRThreshold.Text = "Text1"
		Me.Label1.AutoSize = True
		Me.Label1.Location = New System.Drawing.Point(43, 52)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(61, 13)
		Me.Label1.TabIndex = 16
		Me.Label1.Text = "Extra Steps"
		Me.lblCapTMR.AutoSize = True
		Me.lblCapTMR.Location = New System.Drawing.Point(73, 34)
		Me.lblCapTMR.Name = "lblCapTMR"
		Me.lblCapTMR.Size = New System.Drawing.Size(31, 13)
		Me.lblCapTMR.TabIndex = 15
		Me.lblCapTMR.Text = "TMR"
		Me.lblCapRthreshold.AutoSize = True
		Me.lblCapRthreshold.Location = New System.Drawing.Point(33, 14)
		Me.lblCapRthreshold.Name = "lblCapRthreshold"
		Me.lblCapRthreshold.Size = New System.Drawing.Size(71, 13)
		Me.lblCapRthreshold.TabIndex = 14
		Me.lblCapRthreshold.Text = "Threshold (%)"
		Me.txtHlReset.AcceptsReturn = True
		Me.txtHlReset.Location = New System.Drawing.Point(104, 153)
		Me.txtHlReset.Name = "txtHlReset"
		Me.txtHlReset.Size = New System.Drawing.Size(49, 20)
		Me.txtHlReset.TabIndex = 8
		Me.txtHlReset.Tag = "Field"
		Me.txtHAssist.AcceptsReturn = True
		Me.txtHAssist.Location = New System.Drawing.Point(104, 173)
		Me.txtHAssist.Name = "txtHAssist"
		Me.txtHAssist.Size = New System.Drawing.Size(49, 20)
		Me.txtHAssist.TabIndex = 7
		Me.txtHAssist.Text = "Text1"
		Me.txtDelayMs.AcceptsReturn = True
		Me.txtDelayMs.Location = New System.Drawing.Point(104, 193)
		Me.txtDelayMs.Name = "txtDelayMs"
		Me.txtDelayMs.Size = New System.Drawing.Size(49, 20)
		Me.txtDelayMs.TabIndex = 6
		Me.txtDelayMs.Text = "Text1"
		Me.cmbMeasureGain.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cmbMeasureGain.Location = New System.Drawing.Point(104, 213)
		Me.cmbMeasureGain.Name = "cmbMeasureGain"
		Me.cmbMeasureGain.Size = New System.Drawing.Size(115, 21)
		Me.cmbMeasureGain.TabIndex = 5
		Me.Label2.AutoSize = True
		Me.Label2.Location = New System.Drawing.Point(182, 130)
		Me.Label2.Name = "Label2"
		Me.Label2.Size = New System.Drawing.Size(46, 13)
		Me.Label2.TabIndex = 49
		Me.Label2.Text = "Channel"
		Me.lblCapBiasMode.AutoSize = True
		Me.lblCapBiasMode.Location = New System.Drawing.Point(41, 14)
		Me.lblCapBiasMode.Name = "lblCapBiasMode"
		Me.lblCapBiasMode.Size = New System.Drawing.Size(57, 13)
		Me.lblCapBiasMode.TabIndex = 47
		Me.lblCapBiasMode.Text = "Bias Mode"
		Me.lblCapPlotOption.AutoSize = True
		Me.lblCapPlotOption.Location = New System.Drawing.Point(203, 103)
		Me.lblCapPlotOption.Name = "lblCapPlotOption"
		Me.lblCapPlotOption.Size = New System.Drawing.Size(25, 13)
		Me.lblCapPlotOption.TabIndex = 46
		Me.lblCapPlotOption.Text = "Plot"
		Me.lblbiasOmit.AutoSize = True
		Me.lblbiasOmit.Location = New System.Drawing.Point(3, 136)
		Me.lblbiasOmit.Name = "lblbiasOmit"
		Me.lblbiasOmit.Size = New System.Drawing.Size(95, 13)
		Me.lblbiasOmit.TabIndex = 34
		Me.lblbiasOmit.Text = "Skip Vbias (+/-mV)"
		Me.lblCapHBias.AutoSize = True
		Me.lblCapHBias.Location = New System.Drawing.Point(37, 116)
		Me.lblCapHBias.Name = "lblCapHBias"
		Me.lblCapHBias.Size = New System.Drawing.Size(61, 13)
		Me.lblCapHBias.TabIndex = 33
		Me.lblCapHBias.Text = "H Bias (Oe)"
		Me.lblCapHBias.TextAlign = System.Drawing.ContentAlignment.TopRight
		Me.lblCapVInc.AutoSize = True
		Me.lblCapVInc.Location = New System.Drawing.Point(22, 96)
		Me.lblCapVInc.Name = "lblCapVInc"
		Me.lblCapVInc.Size = New System.Drawing.Size(69, 13)
		Me.lblCapVInc.TabIndex = 32
		Me.lblCapVInc.Text = "Bias Inc (mV)"
		Me.lblCapVInc.TextAlign = System.Drawing.ContentAlignment.TopRight
		Me.lblCapVBiasTo.AutoSize = True
		Me.lblCapVBiasTo.Location = New System.Drawing.Point(24, 76)
		Me.lblCapVBiasTo.Name = "lblCapVBiasTo"
		Me.lblCapVBiasTo.Size = New System.Drawing.Size(67, 13)
		Me.lblCapVBiasTo.TabIndex = 31
		Me.lblCapVBiasTo.Text = "Bias To (mV)"
		Me.lblCapVBiasTo.TextAlign = System.Drawing.ContentAlignment.TopRight
		Me.lblCapVFrom.AutoSize = True
		Me.lblCapVFrom.Location = New System.Drawing.Point(14, 56)
		Me.lblCapVFrom.Name = "lblCapVFrom"
		Me.lblCapVFrom.Size = New System.Drawing.Size(77, 13)
		Me.lblCapVFrom.TabIndex = 30
		Me.lblCapVFrom.Text = "Bias From (mV)"
		Me.lblCapVFrom.TextAlign = System.Drawing.ContentAlignment.TopRight
		Me.lblCapAverages.AutoSize = True
		Me.lblCapAverages.Location = New System.Drawing.Point(46, 36)
		Me.lblCapAverages.Name = "lblCapAverages"
		Me.lblCapAverages.Size = New System.Drawing.Size(52, 13)
		Me.lblCapAverages.TabIndex = 29
		Me.lblCapAverages.Text = "Averages"
		Me.lblCapAverages.TextAlign = System.Drawing.ContentAlignment.TopRight
		Me.lblCapResetHh.AutoSize = True
		Me.lblCapResetHh.Location = New System.Drawing.Point(27, 156)
		Me.lblCapResetHh.Name = "lblCapResetHh"
		Me.lblCapResetHh.Size = New System.Drawing.Size(71, 13)
		Me.lblCapResetHh.TabIndex = 28
		Me.lblCapResetHh.Text = "Reset Hl (Oe)"
		Me.lblCapResetHh.TextAlign = System.Drawing.ContentAlignment.TopRight
		Me.lblHAssistCap.AutoSize = True
		Me.lblHAssistCap.Location = New System.Drawing.Point(30, 176)
		Me.lblHAssistCap.Name = "lblHAssistCap"
		Me.lblHAssistCap.Size = New System.Drawing.Size(68, 13)
		Me.lblHAssistCap.TabIndex = 27
		Me.lblHAssistCap.Text = "H Assist (Oe)"
		Me.lblCapStepDelay.AutoSize = True
		Me.lblCapStepDelay.Location = New System.Drawing.Point(15, 196)
		Me.lblCapStepDelay.Name = "lblCapStepDelay"
		Me.lblCapStepDelay.Size = New System.Drawing.Size(81, 13)
		Me.lblCapStepDelay.TabIndex = 26
		Me.lblCapStepDelay.Text = "Step Delay (ms)"
		Me.Label6.AutoSize = True
		Me.Label6.Location = New System.Drawing.Point(2, 216)
		Me.Label6.Name = "Label6"
		Me.Label6.Size = New System.Drawing.Size(96, 13)
		Me.Label6.TabIndex = 25
		Me.Label6.Text = "Measurement Gain"
		Me.lblCapMinResistance.AutoSize = True
		Me.lblCapMinResistance.Location = New System.Drawing.Point(227, 160)
		Me.lblCapMinResistance.Name = "lblCapMinResistance"
		Me.lblCapMinResistance.Size = New System.Drawing.Size(66, 13)
		Me.lblCapMinResistance.TabIndex = 23
		Me.lblCapMinResistance.Text = "Min R (Ohm)"
		Me.cmdChartControl.Image = Global.STTRam.My.Resources.Resources.unchecked
		Me.cmdChartControl.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.cmdChartControl.Location = New System.Drawing.Point(270, 206)
		Me.cmdChartControl.Name = "cmdChartControl"
		Me.cmdChartControl.Size = New System.Drawing.Size(69, 28)
		Me.cmdChartControl.TabIndex = 51
		Me.cmdChartControl.Text = "Chart"
		Me.cmdChartControl.TextAlign = System.Drawing.ContentAlignment.MiddleRight
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.Controls.Add(Me.pnlParameters)
		Me.Location = New System.Drawing.Point(5, 56)
		Me.Name = "ucVTransfer"
		Me.Size = New System.Drawing.Size(832, 588)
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
		Me.Frame1.ResumeLayout(False)
		Me.Frame1.PerformLayout()
		Me.ResumeLayout(False)

	End Sub
	Public WithEvents cmdChartControl As System.Windows.Forms.Button
#End Region 
End Class
