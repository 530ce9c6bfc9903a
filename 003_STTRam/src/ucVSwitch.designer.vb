<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucVSwitch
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
    Public WithEvents CmbPulsePolarity As System.Windows.Forms.ComboBox
    Public WithEvents txtFrom As System.Windows.Forms.TextBox
    Public WithEvents txtTo As System.Windows.Forms.TextBox
    Public WithEvents txtPulseON As System.Windows.Forms.TextBox
    Public WithEvents txtPulses As System.Windows.Forms.TextBox
    Public WithEvents txtResetField As System.Windows.Forms.TextBox
    Public WithEvents txtInc As System.Windows.Forms.TextBox
    Public WithEvents LblPulsePolarity As System.Windows.Forms.Label
    Public WithEvents lblCapFrom As System.Windows.Forms.Label
    Public WithEvents lblCapTo As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents lblResetField As System.Windows.Forms.Label
    Public WithEvents Label9 As System.Windows.Forms.Label
    Public WithEvents fmeSweep As System.Windows.Forms.GroupBox
    Public WithEvents txtReportPercentile As System.Windows.Forms.TextBox
    Public WithEvents chkStoponThreshold As System.Windows.Forms.CheckBox
    Public WithEvents txtBias As System.Windows.Forms.TextBox
    Public WithEvents txtAvg As System.Windows.Forms.TextBox
    Public WithEvents txtRThreshold As System.Windows.Forms.TextBox
    Public WithEvents txtHoffs As System.Windows.Forms.TextBox
    Public WithEvents txtTMR As System.Windows.Forms.TextBox
    Public WithEvents txtExtraSteps As System.Windows.Forms.TextBox
    Public WithEvents txtCycles As System.Windows.Forms.TextBox
    Public WithEvents txtHAssist As System.Windows.Forms.TextBox
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents lblCapTestBias As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents btnStress As System.Windows.Forms.Button
    Public WithEvents lblCapRthreshold As System.Windows.Forms.Label
    Public WithEvents lblCapHOffs As System.Windows.Forms.Label
    Public WithEvents lblCapTMR As System.Windows.Forms.Label
    Public WithEvents Label8 As System.Windows.Forms.Label
    Public WithEvents lblCapCycles As System.Windows.Forms.Label
    Public WithEvents lblHAssistCap As System.Windows.Forms.Label
    Public WithEvents fmeMeasure As System.Windows.Forms.GroupBox
    Public WithEvents pnlParameters As System.Windows.Forms.Panel

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.pnlParameters = New System.Windows.Forms.Panel()
        Me.fmeSweep = New System.Windows.Forms.GroupBox()
        Me.cmdChartControl = New System.Windows.Forms.Button()
        Me.CmbPulsePolarity = New System.Windows.Forms.ComboBox()
        Me.txtFrom = New System.Windows.Forms.TextBox()
        Me.txtTo = New System.Windows.Forms.TextBox()
        Me.txtPulseON = New System.Windows.Forms.TextBox()
        Me.txtPulses = New System.Windows.Forms.TextBox()
        Me.txtResetField = New System.Windows.Forms.TextBox()
        Me.txtInc = New System.Windows.Forms.TextBox()
        Me.LblPulsePolarity = New System.Windows.Forms.Label()
        Me.lblCapFrom = New System.Windows.Forms.Label()
        Me.lblCapTo = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.lblResetField = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.fmeMeasure = New System.Windows.Forms.GroupBox()
        Me.txtReportPercentile = New System.Windows.Forms.TextBox()
        Me.chkStoponThreshold = New System.Windows.Forms.CheckBox()
        Me.txtBias = New System.Windows.Forms.TextBox()
        Me.txtAvg = New System.Windows.Forms.TextBox()
        Me.txtRThreshold = New System.Windows.Forms.TextBox()
        Me.txtHoffs = New System.Windows.Forms.TextBox()
        Me.txtTMR = New System.Windows.Forms.TextBox()
        Me.txtExtraSteps = New System.Windows.Forms.TextBox()
        Me.txtCycles = New System.Windows.Forms.TextBox()
        Me.txtHAssist = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lblCapTestBias = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.btnStress = New System.Windows.Forms.Button()
        Me.lblCapRthreshold = New System.Windows.Forms.Label()
        Me.lblCapHOffs = New System.Windows.Forms.Label()
        Me.lblCapTMR = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.lblCapCycles = New System.Windows.Forms.Label()
        Me.lblHAssistCap = New System.Windows.Forms.Label()
        CType(Me.pnlMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlMain.Panel1.SuspendLayout()
        Me.pnlMain.Panel2.SuspendLayout()
        Me.pnlMain.SuspendLayout()
        CType(Me.pnlParamResult, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlParamResult.Panel2.SuspendLayout()
        Me.pnlParamResult.SuspendLayout()
        Me.pnlParameters.SuspendLayout()
        Me.fmeSweep.SuspendLayout()
        Me.fmeMeasure.SuspendLayout()
        Me.SuspendLayout()
        '
        'tbResults
        '
        Me.tbResults.Size = New System.Drawing.Size(321, 190)
        '
        'pnlMain
        '
        Me.pnlMain.Dock = System.Windows.Forms.DockStyle.None
        Me.pnlMain.Size = New System.Drawing.Size(486, 342)
        Me.pnlMain.SplitterDistance = 159
        '
        'pnlParamResult
        '
        Me.pnlParamResult.Size = New System.Drawing.Size(323, 342)
        '
        'pnlParameters
        '
        Me.pnlParameters.AutoScroll = True
        Me.pnlParameters.AutoScrollMinSize = New System.Drawing.Size(360, 250)
        Me.pnlParameters.Controls.Add(Me.fmeSweep)
        Me.pnlParameters.Controls.Add(Me.fmeMeasure)
        Me.pnlParameters.Location = New System.Drawing.Point(262, 348)
        Me.pnlParameters.Name = "pnlParameters"
        Me.pnlParameters.Size = New System.Drawing.Size(360, 250)
        Me.pnlParameters.TabIndex = 8
        '
        'fmeSweep
        '
        Me.fmeSweep.Controls.Add(Me.cmdChartControl)
        Me.fmeSweep.Controls.Add(Me.CmbPulsePolarity)
        Me.fmeSweep.Controls.Add(Me.txtFrom)
        Me.fmeSweep.Controls.Add(Me.txtTo)
        Me.fmeSweep.Controls.Add(Me.txtPulseON)
        Me.fmeSweep.Controls.Add(Me.txtPulses)
        Me.fmeSweep.Controls.Add(Me.txtResetField)
        Me.fmeSweep.Controls.Add(Me.txtInc)
        Me.fmeSweep.Controls.Add(Me.LblPulsePolarity)
        Me.fmeSweep.Controls.Add(Me.lblCapFrom)
        Me.fmeSweep.Controls.Add(Me.lblCapTo)
        Me.fmeSweep.Controls.Add(Me.Label1)
        Me.fmeSweep.Controls.Add(Me.Label4)
        Me.fmeSweep.Controls.Add(Me.lblResetField)
        Me.fmeSweep.Controls.Add(Me.Label9)
        Me.fmeSweep.Location = New System.Drawing.Point(6, 141)
        Me.fmeSweep.Name = "fmeSweep"
        Me.fmeSweep.Padding = New System.Windows.Forms.Padding(0)
        Me.fmeSweep.Size = New System.Drawing.Size(343, 106)
        Me.fmeSweep.TabIndex = 27
        Me.fmeSweep.TabStop = False
        Me.fmeSweep.Text = "Pulsing Parameters"
        '
        'cmdChartControl
        '
        Me.cmdChartControl.Image = My.Resources.Resources.unchecked
        Me.cmdChartControl.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdChartControl.Location = New System.Drawing.Point(270, 75)
        Me.cmdChartControl.Name = "cmdChartControl"
        Me.cmdChartControl.Size = New System.Drawing.Size(69, 28)
        Me.cmdChartControl.TabIndex = 49
        Me.cmdChartControl.Text = "Chart"
        Me.cmdChartControl.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'CmbPulsePolarity
        '
        Me.CmbPulsePolarity.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbPulsePolarity.Items.AddRange(New Object() {"Neg Pulse", "Pos Pulse", "Neg Only:RH -> RL", "Pos Only:RH -> RL", "Neg Only:RL -> RH", "Pos Only:RL -> RH"})
        Me.CmbPulsePolarity.Location = New System.Drawing.Point(256, 53)
        Me.CmbPulsePolarity.Name = "CmbPulsePolarity"
        Me.CmbPulsePolarity.Size = New System.Drawing.Size(83, 21)
        Me.CmbPulsePolarity.TabIndex = 48
        '
        'txtFrom
        '
        Me.txtFrom.AcceptsReturn = True
        Me.txtFrom.Location = New System.Drawing.Point(108, 33)
        Me.txtFrom.Name = "txtFrom"
        Me.txtFrom.Size = New System.Drawing.Size(57, 20)
        Me.txtFrom.TabIndex = 33
        Me.txtFrom.Text = "Text1"
        '
        'txtTo
        '
        Me.txtTo.AcceptsReturn = True
        Me.txtTo.Location = New System.Drawing.Point(108, 53)
        Me.txtTo.Name = "txtTo"
        Me.txtTo.Size = New System.Drawing.Size(57, 20)
        Me.txtTo.TabIndex = 32
        Me.txtTo.Text = "Text1"
        '
        'txtPulseON
        '
        Me.txtPulseON.AcceptsReturn = True
        Me.txtPulseON.Location = New System.Drawing.Point(283, 13)
        Me.txtPulseON.Name = "txtPulseON"
        Me.txtPulseON.Size = New System.Drawing.Size(57, 20)
        Me.txtPulseON.TabIndex = 31
        Me.txtPulseON.Text = "Text1"
        '
        'txtPulses
        '
        Me.txtPulses.AcceptsReturn = True
        Me.txtPulses.Location = New System.Drawing.Point(282, 33)
        Me.txtPulses.Name = "txtPulses"
        Me.txtPulses.Size = New System.Drawing.Size(57, 20)
        Me.txtPulses.TabIndex = 30
        Me.txtPulses.Text = "Text1"
        '
        'txtResetField
        '
        Me.txtResetField.AcceptsReturn = True
        Me.txtResetField.Location = New System.Drawing.Point(108, 13)
        Me.txtResetField.Name = "txtResetField"
        Me.txtResetField.Size = New System.Drawing.Size(57, 20)
        Me.txtResetField.TabIndex = 29
        Me.txtResetField.Text = "Text1"
        '
        'txtInc
        '
        Me.txtInc.AcceptsReturn = True
        Me.txtInc.Location = New System.Drawing.Point(108, 73)
        Me.txtInc.Name = "txtInc"
        Me.txtInc.Size = New System.Drawing.Size(57, 20)
        Me.txtInc.TabIndex = 28
        '
        'LblPulsePolarity
        '
        Me.LblPulsePolarity.AutoSize = True
        Me.LblPulsePolarity.Location = New System.Drawing.Point(192, 56)
        Me.LblPulsePolarity.Name = "LblPulsePolarity"
        Me.LblPulsePolarity.Size = New System.Drawing.Size(58, 13)
        Me.LblPulsePolarity.TabIndex = 47
        Me.LblPulsePolarity.Text = "Pulse Start"
        '
        'lblCapFrom
        '
        Me.lblCapFrom.AutoSize = True
        Me.lblCapFrom.Location = New System.Drawing.Point(51, 36)
        Me.lblCapFrom.Name = "lblCapFrom"
        Me.lblCapFrom.Size = New System.Drawing.Size(54, 13)
        Me.lblCapFrom.TabIndex = 39
        Me.lblCapFrom.Text = "From (mV)"
        '
        'lblCapTo
        '
        Me.lblCapTo.AutoSize = True
        Me.lblCapTo.Location = New System.Drawing.Point(61, 56)
        Me.lblCapTo.Name = "lblCapTo"
        Me.lblCapTo.Size = New System.Drawing.Size(44, 13)
        Me.lblCapTo.TabIndex = 38
        Me.lblCapTo.Text = "To (mV)"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(192, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(84, 13)
        Me.Label1.TabIndex = 37
        Me.Label1.Text = "Pulse Width (us)"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(216, 33)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(60, 13)
        Me.Label4.TabIndex = 36
        Me.Label4.Text = "# of Pulses"
        '
        'lblResetField
        '
        Me.lblResetField.AutoSize = True
        Me.lblResetField.Location = New System.Drawing.Point(22, 16)
        Me.lblResetField.Name = "lblResetField"
        Me.lblResetField.Size = New System.Drawing.Size(83, 13)
        Me.lblResetField.TabIndex = 35
        Me.lblResetField.Text = "Reset Field (Oe)"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(59, 76)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(46, 13)
        Me.Label9.TabIndex = 34
        Me.Label9.Text = "Inc (mV)"
        '
        'fmeMeasure
        '
        Me.fmeMeasure.Controls.Add(Me.txtReportPercentile)
        Me.fmeMeasure.Controls.Add(Me.chkStoponThreshold)
        Me.fmeMeasure.Controls.Add(Me.txtBias)
        Me.fmeMeasure.Controls.Add(Me.txtAvg)
        Me.fmeMeasure.Controls.Add(Me.txtRThreshold)
        Me.fmeMeasure.Controls.Add(Me.txtHoffs)
        Me.fmeMeasure.Controls.Add(Me.txtTMR)
        Me.fmeMeasure.Controls.Add(Me.txtExtraSteps)
        Me.fmeMeasure.Controls.Add(Me.txtCycles)
        Me.fmeMeasure.Controls.Add(Me.txtHAssist)
        Me.fmeMeasure.Controls.Add(Me.Label2)
        Me.fmeMeasure.Controls.Add(Me.lblCapTestBias)
        Me.fmeMeasure.Controls.Add(Me.Label3)
        Me.fmeMeasure.Controls.Add(Me.btnStress)
        Me.fmeMeasure.Controls.Add(Me.lblCapRthreshold)
        Me.fmeMeasure.Controls.Add(Me.lblCapHOffs)
        Me.fmeMeasure.Controls.Add(Me.lblCapTMR)
        Me.fmeMeasure.Controls.Add(Me.Label8)
        Me.fmeMeasure.Controls.Add(Me.lblCapCycles)
        Me.fmeMeasure.Controls.Add(Me.lblHAssistCap)
        Me.fmeMeasure.Location = New System.Drawing.Point(6, 2)
        Me.fmeMeasure.Name = "fmeMeasure"
        Me.fmeMeasure.Padding = New System.Windows.Forms.Padding(0)
        Me.fmeMeasure.Size = New System.Drawing.Size(343, 136)
        Me.fmeMeasure.TabIndex = 9
        Me.fmeMeasure.TabStop = False
        Me.fmeMeasure.Text = "Measurement"
        '
        'txtReportPercentile
        '
        Me.txtReportPercentile.AcceptsReturn = True
        Me.txtReportPercentile.Location = New System.Drawing.Point(282, 111)
        Me.txtReportPercentile.Name = "txtReportPercentile"
        Me.txtReportPercentile.Size = New System.Drawing.Size(57, 20)
        Me.txtReportPercentile.TabIndex = 50
        Me.txtReportPercentile.Text = "0"
        '
        'chkStoponThreshold
        '
        Me.chkStoponThreshold.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkStoponThreshold.Location = New System.Drawing.Point(188, 91)
        Me.chkStoponThreshold.Name = "chkStoponThreshold"
        Me.chkStoponThreshold.Size = New System.Drawing.Size(149, 20)
        Me.chkStoponThreshold.TabIndex = 46
        Me.chkStoponThreshold.Text = "Stop at Threshold"
        Me.chkStoponThreshold.UseVisualStyleBackColor = False
        '
        'txtBias
        '
        Me.txtBias.AcceptsReturn = True
        Me.txtBias.Location = New System.Drawing.Point(108, 31)
        Me.txtBias.Name = "txtBias"
        Me.txtBias.Size = New System.Drawing.Size(57, 20)
        Me.txtBias.TabIndex = 17
        Me.txtBias.Text = "Text1"
        '
        'txtAvg
        '
        Me.txtAvg.AcceptsReturn = True
        Me.txtAvg.Location = New System.Drawing.Point(108, 51)
        Me.txtAvg.Name = "txtAvg"
        Me.txtAvg.Size = New System.Drawing.Size(57, 20)
        Me.txtAvg.TabIndex = 16
        Me.txtAvg.Text = "Text1"
        '
        'txtRThreshold
        '
        Me.txtRThreshold.AcceptsReturn = True
        Me.txtRThreshold.Location = New System.Drawing.Point(108, 71)
        Me.txtRThreshold.Name = "txtRThreshold"
        Me.txtRThreshold.Size = New System.Drawing.Size(57, 20)
        Me.txtRThreshold.TabIndex = 15
        Me.txtRThreshold.Text = "Text1"
        '
        'txtHoffs
        '
        Me.txtHoffs.AcceptsReturn = True
        Me.txtHoffs.Location = New System.Drawing.Point(108, 91)
        Me.txtHoffs.Name = "txtHoffs"
        Me.txtHoffs.Size = New System.Drawing.Size(57, 20)
        Me.txtHoffs.TabIndex = 14
        Me.txtHoffs.Text = "Text1"
        '
        'txtTMR
        '
        Me.txtTMR.AcceptsReturn = True
        Me.txtTMR.Location = New System.Drawing.Point(282, 51)
        Me.txtTMR.Name = "txtTMR"
        Me.txtTMR.Size = New System.Drawing.Size(57, 20)
        Me.txtTMR.TabIndex = 13
        Me.txtTMR.Text = "Text1"
        '
        'txtExtraSteps
        '
        Me.txtExtraSteps.AcceptsReturn = True
        Me.txtExtraSteps.Location = New System.Drawing.Point(282, 71)
        Me.txtExtraSteps.Name = "txtExtraSteps"
        Me.txtExtraSteps.Size = New System.Drawing.Size(57, 20)
        Me.txtExtraSteps.TabIndex = 12
        Me.txtExtraSteps.Text = "Text1"
        '
        'txtCycles
        '
        Me.txtCycles.AcceptsReturn = True
        Me.txtCycles.Location = New System.Drawing.Point(108, 11)
        Me.txtCycles.Name = "txtCycles"
        Me.txtCycles.Size = New System.Drawing.Size(57, 20)
        Me.txtCycles.TabIndex = 11
        Me.txtCycles.Text = "Text1"
        '
        'txtHAssist
        '
        Me.txtHAssist.AcceptsReturn = True
        Me.txtHAssist.Location = New System.Drawing.Point(108, 111)
        Me.txtHAssist.Name = "txtHAssist"
        Me.txtHAssist.Size = New System.Drawing.Size(57, 20)
        Me.txtHAssist.TabIndex = 10
        Me.txtHAssist.Text = "Text1"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(187, 114)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(89, 13)
        Me.Label2.TabIndex = 51
        Me.Label2.Text = "Report Percentile"
        '
        'lblCapTestBias
        '
        Me.lblCapTestBias.AutoSize = True
        Me.lblCapTestBias.Location = New System.Drawing.Point(44, 34)
        Me.lblCapTestBias.Name = "lblCapTestBias"
        Me.lblCapTestBias.Size = New System.Drawing.Size(61, 13)
        Me.lblCapTestBias.TabIndex = 26
        Me.lblCapTestBias.Text = "V Bias (mV)"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(53, 54)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(52, 13)
        Me.Label3.TabIndex = 25
        Me.Label3.Text = "Averages"
        '
        'btnStress
        '
        Me.btnStress.Image = My.Resources.Resources.unchecked
        Me.btnStress.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnStress.Location = New System.Drawing.Point(188, 11)
        Me.btnStress.Name = "btnStress"
        Me.btnStress.Size = New System.Drawing.Size(117, 36)
        Me.btnStress.TabIndex = 24
        Me.btnStress.Text = "Preconditioning"
        Me.btnStress.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblCapRthreshold
        '
        Me.lblCapRthreshold.AutoSize = True
        Me.lblCapRthreshold.Location = New System.Drawing.Point(34, 74)
        Me.lblCapRthreshold.Name = "lblCapRthreshold"
        Me.lblCapRthreshold.Size = New System.Drawing.Size(71, 13)
        Me.lblCapRthreshold.TabIndex = 23
        Me.lblCapRthreshold.Text = "Threshold (%)"
        '
        'lblCapHOffs
        '
        Me.lblCapHOffs.AutoSize = True
        Me.lblCapHOffs.Location = New System.Drawing.Point(44, 94)
        Me.lblCapHOffs.Name = "lblCapHOffs"
        Me.lblCapHOffs.Size = New System.Drawing.Size(61, 13)
        Me.lblCapHOffs.TabIndex = 22
        Me.lblCapHOffs.Text = "H Bias (Oe)"
        '
        'lblCapTMR
        '
        Me.lblCapTMR.AutoSize = True
        Me.lblCapTMR.Location = New System.Drawing.Point(245, 54)
        Me.lblCapTMR.Name = "lblCapTMR"
        Me.lblCapTMR.Size = New System.Drawing.Size(31, 13)
        Me.lblCapTMR.TabIndex = 21
        Me.lblCapTMR.Text = "TMR"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(215, 74)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(61, 13)
        Me.Label8.TabIndex = 20
        Me.Label8.Text = "Extra Steps"
        '
        'lblCapCycles
        '
        Me.lblCapCycles.AutoSize = True
        Me.lblCapCycles.Location = New System.Drawing.Point(67, 14)
        Me.lblCapCycles.Name = "lblCapCycles"
        Me.lblCapCycles.Size = New System.Drawing.Size(38, 13)
        Me.lblCapCycles.TabIndex = 19
        Me.lblCapCycles.Text = "Cycles"
        '
        'lblHAssistCap
        '
        Me.lblHAssistCap.AutoSize = True
        Me.lblHAssistCap.Location = New System.Drawing.Point(37, 114)
        Me.lblHAssistCap.Name = "lblHAssistCap"
        Me.lblHAssistCap.Size = New System.Drawing.Size(68, 13)
        Me.lblHAssistCap.TabIndex = 18
        Me.lblHAssistCap.Text = "H Assist (Oe)"
        '
        'ucVSwitch
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.pnlParameters)
        Me.Location = New System.Drawing.Point(101, 108)
        Me.Name = "ucVSwitch"
        Me.Size = New System.Drawing.Size(820, 644)
        Me.Controls.SetChildIndex(Me.pnlMain, 0)
        Me.Controls.SetChildIndex(Me.pnlParameters, 0)
        Me.pnlMain.Panel1.ResumeLayout(False)
        Me.pnlMain.Panel2.ResumeLayout(False)
        CType(Me.pnlMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlMain.ResumeLayout(False)
        Me.pnlParamResult.Panel2.ResumeLayout(False)
        CType(Me.pnlParamResult, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlParamResult.ResumeLayout(False)
        Me.pnlParameters.ResumeLayout(False)
        Me.fmeSweep.ResumeLayout(False)
        Me.fmeSweep.PerformLayout()
        Me.fmeMeasure.ResumeLayout(False)
        Me.fmeMeasure.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents cmdChartControl As System.Windows.Forms.Button
#End Region 
End Class
