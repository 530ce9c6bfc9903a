<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class ucReadDisturb
    Inherits Quasi97.ucGenericTestForm

    'Form overrides dispose to clean up the component list.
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
    Public WithEvents txtMeasVBias As System.Windows.Forms.TextBox
    Public WithEvents cmbMeasure As System.Windows.Forms.ComboBox
    Public WithEvents chkSmoothing As System.Windows.Forms.CheckBox
    Public WithEvents txtBins As System.Windows.Forms.TextBox
    Public WithEvents txtTimeout As System.Windows.Forms.TextBox
    Public WithEvents txtCycles As System.Windows.Forms.TextBox
    Public WithEvents txtAverages As System.Windows.Forms.TextBox
    Public WithEvents txtTMR As System.Windows.Forms.TextBox
    Public WithEvents txtThreshold As System.Windows.Forms.TextBox
    Public WithEvents lblCapBins As System.Windows.Forms.Label
    Public WithEvents lblCapTimeout As System.Windows.Forms.Label
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents lblCapTMR As System.Windows.Forms.Label
    Public WithEvents lblThreshold As System.Windows.Forms.Label
    Public WithEvents Frame3 As System.Windows.Forms.GroupBox
    Public WithEvents txtWidth As System.Windows.Forms.TextBox
    Public WithEvents cmbResetOption As System.Windows.Forms.ComboBox
    Public WithEvents txtVoltage As System.Windows.Forms.TextBox
    Public WithEvents txtResetField As System.Windows.Forms.TextBox
    Public WithEvents lblCapWidth As System.Windows.Forms.Label
    Public WithEvents lblCapResetOption As System.Windows.Forms.Label
    Public WithEvents lblCapVoltage As System.Windows.Forms.Label
    Public WithEvents lblCapResetHh As System.Windows.Forms.Label
    Public WithEvents Frame2 As System.Windows.Forms.GroupBox
    Public WithEvents txtHBias As System.Windows.Forms.TextBox
    Public WithEvents txtSweepInc As System.Windows.Forms.TextBox
    Public WithEvents txtSweepTo As System.Windows.Forms.TextBox
    Public WithEvents txtSweepFrom As System.Windows.Forms.TextBox
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents btnStress As System.Windows.Forms.Button
    Public WithEvents lblBiasInc As System.Windows.Forms.Label
    Public WithEvents lblBiasTo As System.Windows.Forms.Label
    Public WithEvents lblBiasFrom As System.Windows.Forms.Label
    Public WithEvents Frame1 As System.Windows.Forms.GroupBox
    Public WithEvents lblCapMeasVBias As System.Windows.Forms.Label
    Public WithEvents lblCapDetect As System.Windows.Forms.Label
    Public WithEvents pnlParameters As System.Windows.Forms.Panel
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.pnlParameters = New System.Windows.Forms.Panel()
        Me.txtMeasVBias = New System.Windows.Forms.TextBox()
        Me.cmbMeasure = New System.Windows.Forms.ComboBox()
        Me.Frame3 = New System.Windows.Forms.GroupBox()
        Me.txtBins = New System.Windows.Forms.TextBox()
        Me.txtTimeout = New System.Windows.Forms.TextBox()
        Me.txtCycles = New System.Windows.Forms.TextBox()
        Me.txtAverages = New System.Windows.Forms.TextBox()
        Me.txtTMR = New System.Windows.Forms.TextBox()
        Me.txtThreshold = New System.Windows.Forms.TextBox()
        Me.lblCapBins = New System.Windows.Forms.Label()
        Me.lblCapTimeout = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lblCapTMR = New System.Windows.Forms.Label()
        Me.lblThreshold = New System.Windows.Forms.Label()
        Me.Frame2 = New System.Windows.Forms.GroupBox()
        Me.txtWidth = New System.Windows.Forms.TextBox()
        Me.cmbResetOption = New System.Windows.Forms.ComboBox()
        Me.txtVoltage = New System.Windows.Forms.TextBox()
        Me.txtResetField = New System.Windows.Forms.TextBox()
        Me.lblCapWidth = New System.Windows.Forms.Label()
        Me.lblCapResetOption = New System.Windows.Forms.Label()
        Me.lblCapVoltage = New System.Windows.Forms.Label()
        Me.lblCapResetHh = New System.Windows.Forms.Label()
        Me.Frame1 = New System.Windows.Forms.GroupBox()
        Me.cmdChartControl = New System.Windows.Forms.Button()
        Me.chkSmoothing = New System.Windows.Forms.CheckBox()
        Me.txtHBias = New System.Windows.Forms.TextBox()
        Me.txtSweepInc = New System.Windows.Forms.TextBox()
        Me.txtSweepTo = New System.Windows.Forms.TextBox()
        Me.txtSweepFrom = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.btnStress = New System.Windows.Forms.Button()
        Me.lblBiasInc = New System.Windows.Forms.Label()
        Me.lblBiasTo = New System.Windows.Forms.Label()
        Me.lblBiasFrom = New System.Windows.Forms.Label()
        Me.lblCapMeasVBias = New System.Windows.Forms.Label()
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
        Me.Frame1.SuspendLayout()
        Me.SuspendLayout()
        '
        'tbResults
        '
        Me.tbResults.Size = New System.Drawing.Size(321, 180)
        '
        'pnlMain
        '
        Me.pnlMain.Dock = System.Windows.Forms.DockStyle.None
        Me.pnlMain.Size = New System.Drawing.Size(479, 332)
        Me.pnlMain.SplitterDistance = 152
        '
        'pnlParamResult
        '
        Me.pnlParamResult.Size = New System.Drawing.Size(323, 332)
        '
        'pnlParameters
        '
        Me.pnlParameters.AutoScroll = True
        Me.pnlParameters.AutoScrollMinSize = New System.Drawing.Size(335, 265)
        Me.pnlParameters.Controls.Add(Me.txtMeasVBias)
        Me.pnlParameters.Controls.Add(Me.cmbMeasure)
        Me.pnlParameters.Controls.Add(Me.Frame3)
        Me.pnlParameters.Controls.Add(Me.Frame2)
        Me.pnlParameters.Controls.Add(Me.Frame1)
        Me.pnlParameters.Controls.Add(Me.lblCapMeasVBias)
        Me.pnlParameters.Controls.Add(Me.lblCapDetect)
        Me.pnlParameters.Location = New System.Drawing.Point(484, 17)
        Me.pnlParameters.Name = "pnlParameters"
        Me.pnlParameters.Size = New System.Drawing.Size(335, 267)
        Me.pnlParameters.TabIndex = 8
        '
        'txtMeasVBias
        '
        Me.txtMeasVBias.AcceptsReturn = True
        Me.txtMeasVBias.Location = New System.Drawing.Point(265, 4)
        Me.txtMeasVBias.Name = "txtMeasVBias"
        Me.txtMeasVBias.Size = New System.Drawing.Size(57, 20)
        Me.txtMeasVBias.TabIndex = 50
        Me.txtMeasVBias.Text = "Text1"
        Me.txtMeasVBias.Visible = False
        '
        'cmbMeasure
        '
        Me.cmbMeasure.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbMeasure.Items.AddRange(New Object() {"Rl-->Rh", "Rl<--Rh"})
        Me.cmbMeasure.Location = New System.Drawing.Point(76, 4)
        Me.cmbMeasure.Name = "cmbMeasure"
        Me.cmbMeasure.Size = New System.Drawing.Size(77, 21)
        Me.cmbMeasure.TabIndex = 47
        '
        'Frame3
        '
        Me.Frame3.Controls.Add(Me.txtBins)
        Me.Frame3.Controls.Add(Me.txtTimeout)
        Me.Frame3.Controls.Add(Me.txtCycles)
        Me.Frame3.Controls.Add(Me.txtAverages)
        Me.Frame3.Controls.Add(Me.txtTMR)
        Me.Frame3.Controls.Add(Me.txtThreshold)
        Me.Frame3.Controls.Add(Me.lblCapBins)
        Me.Frame3.Controls.Add(Me.lblCapTimeout)
        Me.Frame3.Controls.Add(Me.Label4)
        Me.Frame3.Controls.Add(Me.Label2)
        Me.Frame3.Controls.Add(Me.lblCapTMR)
        Me.Frame3.Controls.Add(Me.lblThreshold)
        Me.Frame3.Location = New System.Drawing.Point(4, 183)
        Me.Frame3.Name = "Frame3"
        Me.Frame3.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame3.Size = New System.Drawing.Size(324, 77)
        Me.Frame3.TabIndex = 32
        Me.Frame3.TabStop = False
        Me.Frame3.Text = "Measurement Settings"
        '
        'txtBins
        '
        Me.txtBins.AcceptsReturn = True
        Me.txtBins.Location = New System.Drawing.Point(261, 54)
        Me.txtBins.Name = "txtBins"
        Me.txtBins.Size = New System.Drawing.Size(57, 20)
        Me.txtBins.TabIndex = 43
        Me.txtBins.Text = "Text1"
        '
        'txtTimeout
        '
        Me.txtTimeout.AcceptsReturn = True
        Me.txtTimeout.Location = New System.Drawing.Point(73, 53)
        Me.txtTimeout.Name = "txtTimeout"
        Me.txtTimeout.Size = New System.Drawing.Size(57, 20)
        Me.txtTimeout.TabIndex = 41
        Me.txtTimeout.Text = "Text1"
        '
        'txtCycles
        '
        Me.txtCycles.AcceptsReturn = True
        Me.txtCycles.Location = New System.Drawing.Point(73, 33)
        Me.txtCycles.Name = "txtCycles"
        Me.txtCycles.Size = New System.Drawing.Size(57, 20)
        Me.txtCycles.TabIndex = 36
        Me.txtCycles.Text = "Text1"
        '
        'txtAverages
        '
        Me.txtAverages.AcceptsReturn = True
        Me.txtAverages.Location = New System.Drawing.Point(73, 13)
        Me.txtAverages.Name = "txtAverages"
        Me.txtAverages.Size = New System.Drawing.Size(57, 20)
        Me.txtAverages.TabIndex = 35
        Me.txtAverages.Text = "Text1"
        '
        'txtTMR
        '
        Me.txtTMR.AcceptsReturn = True
        Me.txtTMR.Location = New System.Drawing.Point(261, 14)
        Me.txtTMR.Name = "txtTMR"
        Me.txtTMR.Size = New System.Drawing.Size(57, 20)
        Me.txtTMR.TabIndex = 34
        Me.txtTMR.Text = "Text1"
        '
        'txtThreshold
        '
        Me.txtThreshold.AcceptsReturn = True
        Me.txtThreshold.Location = New System.Drawing.Point(261, 34)
        Me.txtThreshold.Name = "txtThreshold"
        Me.txtThreshold.Size = New System.Drawing.Size(57, 20)
        Me.txtThreshold.TabIndex = 33
        Me.txtThreshold.Text = "Text1"
        '
        'lblCapBins
        '
        Me.lblCapBins.AutoSize = True
        Me.lblCapBins.Location = New System.Drawing.Point(180, 57)
        Me.lblCapBins.Name = "lblCapBins"
        Me.lblCapBins.Size = New System.Drawing.Size(75, 13)
        Me.lblCapBins.TabIndex = 44
        Me.lblCapBins.Text = "# of Time Bins"
        '
        'lblCapTimeout
        '
        Me.lblCapTimeout.AutoSize = True
        Me.lblCapTimeout.Location = New System.Drawing.Point(15, 56)
        Me.lblCapTimeout.Name = "lblCapTimeout"
        Me.lblCapTimeout.Size = New System.Drawing.Size(59, 13)
        Me.lblCapTimeout.TabIndex = 42
        Me.lblCapTimeout.Text = "Timeout (s)"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(38, 36)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(38, 13)
        Me.Label4.TabIndex = 40
        Me.Label4.Text = "Cycles"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(24, 17)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(52, 13)
        Me.Label2.TabIndex = 39
        Me.Label2.Text = "Averages"
        '
        'lblCapTMR
        '
        Me.lblCapTMR.AutoSize = True
        Me.lblCapTMR.Location = New System.Drawing.Point(224, 20)
        Me.lblCapTMR.Name = "lblCapTMR"
        Me.lblCapTMR.Size = New System.Drawing.Size(31, 13)
        Me.lblCapTMR.TabIndex = 38
        Me.lblCapTMR.Text = "TMR"
        '
        'lblThreshold
        '
        Me.lblThreshold.AutoSize = True
        Me.lblThreshold.Location = New System.Drawing.Point(185, 37)
        Me.lblThreshold.Name = "lblThreshold"
        Me.lblThreshold.Size = New System.Drawing.Size(71, 13)
        Me.lblThreshold.TabIndex = 37
        Me.lblThreshold.Text = "Threshold (%)"
        '
        'Frame2
        '
        Me.Frame2.Controls.Add(Me.txtWidth)
        Me.Frame2.Controls.Add(Me.cmbResetOption)
        Me.Frame2.Controls.Add(Me.txtVoltage)
        Me.Frame2.Controls.Add(Me.txtResetField)
        Me.Frame2.Controls.Add(Me.lblCapWidth)
        Me.Frame2.Controls.Add(Me.lblCapResetOption)
        Me.Frame2.Controls.Add(Me.lblCapVoltage)
        Me.Frame2.Controls.Add(Me.lblCapResetHh)
        Me.Frame2.Location = New System.Drawing.Point(4, 120)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame2.Size = New System.Drawing.Size(324, 57)
        Me.Frame2.TabIndex = 23
        Me.Frame2.TabStop = False
        Me.Frame2.Text = "Rh Reset Parameters"
        '
        'txtWidth
        '
        Me.txtWidth.AcceptsReturn = True
        Me.txtWidth.Enabled = False
        Me.txtWidth.Location = New System.Drawing.Point(261, 33)
        Me.txtWidth.Name = "txtWidth"
        Me.txtWidth.Size = New System.Drawing.Size(57, 20)
        Me.txtWidth.TabIndex = 30
        Me.txtWidth.Tag = "Field"
        '
        'cmbResetOption
        '
        Me.cmbResetOption.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbResetOption.Items.AddRange(New Object() {"Field", "Pulse"})
        Me.cmbResetOption.Location = New System.Drawing.Point(74, 12)
        Me.cmbResetOption.Name = "cmbResetOption"
        Me.cmbResetOption.Size = New System.Drawing.Size(75, 21)
        Me.cmbResetOption.TabIndex = 29
        '
        'txtVoltage
        '
        Me.txtVoltage.AcceptsReturn = True
        Me.txtVoltage.Enabled = False
        Me.txtVoltage.Location = New System.Drawing.Point(261, 13)
        Me.txtVoltage.Name = "txtVoltage"
        Me.txtVoltage.Size = New System.Drawing.Size(57, 20)
        Me.txtVoltage.TabIndex = 26
        Me.txtVoltage.Tag = "Field"
        '
        'txtResetField
        '
        Me.txtResetField.AcceptsReturn = True
        Me.txtResetField.Location = New System.Drawing.Point(74, 33)
        Me.txtResetField.Name = "txtResetField"
        Me.txtResetField.Size = New System.Drawing.Size(57, 20)
        Me.txtResetField.TabIndex = 24
        Me.txtResetField.Tag = "Field"
        '
        'lblCapWidth
        '
        Me.lblCapWidth.AutoSize = True
        Me.lblCapWidth.Enabled = False
        Me.lblCapWidth.Location = New System.Drawing.Point(171, 36)
        Me.lblCapWidth.Name = "lblCapWidth"
        Me.lblCapWidth.Size = New System.Drawing.Size(84, 13)
        Me.lblCapWidth.TabIndex = 31
        Me.lblCapWidth.Text = "Pulse Width (us)"
        Me.lblCapWidth.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblCapResetOption
        '
        Me.lblCapResetOption.AutoSize = True
        Me.lblCapResetOption.Location = New System.Drawing.Point(8, 17)
        Me.lblCapResetOption.Name = "lblCapResetOption"
        Me.lblCapResetOption.Size = New System.Drawing.Size(69, 13)
        Me.lblCapResetOption.TabIndex = 28
        Me.lblCapResetOption.Text = "Reset Option"
        '
        'lblCapVoltage
        '
        Me.lblCapVoltage.AutoSize = True
        Me.lblCapVoltage.Enabled = False
        Me.lblCapVoltage.Location = New System.Drawing.Point(174, 17)
        Me.lblCapVoltage.Name = "lblCapVoltage"
        Me.lblCapVoltage.Size = New System.Drawing.Size(81, 13)
        Me.lblCapVoltage.TabIndex = 27
        Me.lblCapVoltage.Text = "Pulse Amp (mV)"
        Me.lblCapVoltage.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblCapResetHh
        '
        Me.lblCapResetHh.AutoSize = True
        Me.lblCapResetHh.Location = New System.Drawing.Point(25, 36)
        Me.lblCapResetHh.Name = "lblCapResetHh"
        Me.lblCapResetHh.Size = New System.Drawing.Size(52, 13)
        Me.lblCapResetHh.TabIndex = 25
        Me.lblCapResetHh.Text = "Field (Oe)"
        Me.lblCapResetHh.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Frame1
        '
        Me.Frame1.Controls.Add(Me.cmdChartControl)
        Me.Frame1.Controls.Add(Me.chkSmoothing)
        Me.Frame1.Controls.Add(Me.txtHBias)
        Me.Frame1.Controls.Add(Me.txtSweepInc)
        Me.Frame1.Controls.Add(Me.txtSweepTo)
        Me.Frame1.Controls.Add(Me.txtSweepFrom)
        Me.Frame1.Controls.Add(Me.Label3)
        Me.Frame1.Controls.Add(Me.btnStress)
        Me.Frame1.Controls.Add(Me.lblBiasInc)
        Me.Frame1.Controls.Add(Me.lblBiasTo)
        Me.Frame1.Controls.Add(Me.lblBiasFrom)
        Me.Frame1.Location = New System.Drawing.Point(4, 26)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame1.Size = New System.Drawing.Size(324, 88)
        Me.Frame1.TabIndex = 15
        Me.Frame1.TabStop = False
        Me.Frame1.Text = "Sweep Parameters"
        '
        'cmdChartControl
        '
        Me.cmdChartControl.Image = My.Resources.Resources.unchecked
        Me.cmdChartControl.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdChartControl.Location = New System.Drawing.Point(236, 45)
        Me.cmdChartControl.Name = "cmdChartControl"
        Me.cmdChartControl.Size = New System.Drawing.Size(82, 31)
        Me.cmdChartControl.TabIndex = 51
        Me.cmdChartControl.Text = "Chart"
        Me.cmdChartControl.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'chkSmoothing
        '
        Me.chkSmoothing.AutoSize = True
        Me.chkSmoothing.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkSmoothing.Location = New System.Drawing.Point(153, 53)
        Me.chkSmoothing.Name = "chkSmoothing"
        Me.chkSmoothing.Size = New System.Drawing.Size(62, 17)
        Me.chkSmoothing.TabIndex = 49
        Me.chkSmoothing.Text = "Smooth"
        Me.chkSmoothing.UseVisualStyleBackColor = False
        '
        'txtHBias
        '
        Me.txtHBias.AcceptsReturn = True
        Me.txtHBias.Location = New System.Drawing.Point(73, 50)
        Me.txtHBias.Name = "txtHBias"
        Me.txtHBias.Size = New System.Drawing.Size(57, 20)
        Me.txtHBias.TabIndex = 45
        Me.txtHBias.Tag = "Field"
        '
        'txtSweepInc
        '
        Me.txtSweepInc.AcceptsReturn = True
        Me.txtSweepInc.Location = New System.Drawing.Point(158, 30)
        Me.txtSweepInc.Name = "txtSweepInc"
        Me.txtSweepInc.Size = New System.Drawing.Size(57, 20)
        Me.txtSweepInc.TabIndex = 18
        Me.txtSweepInc.Text = "Text1"
        '
        'txtSweepTo
        '
        Me.txtSweepTo.AcceptsReturn = True
        Me.txtSweepTo.Location = New System.Drawing.Point(85, 30)
        Me.txtSweepTo.Name = "txtSweepTo"
        Me.txtSweepTo.Size = New System.Drawing.Size(57, 20)
        Me.txtSweepTo.TabIndex = 17
        Me.txtSweepTo.Text = "Text1"
        '
        'txtSweepFrom
        '
        Me.txtSweepFrom.AcceptsReturn = True
        Me.txtSweepFrom.Location = New System.Drawing.Point(8, 30)
        Me.txtSweepFrom.Name = "txtSweepFrom"
        Me.txtSweepFrom.Size = New System.Drawing.Size(57, 20)
        Me.txtSweepFrom.TabIndex = 16
        Me.txtSweepFrom.Text = "Text1"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(6, 53)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(61, 13)
        Me.Label3.TabIndex = 46
        Me.Label3.Text = "H Bias (Oe)"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'btnStress
        '
        Me.btnStress.Image = My.Resources.Resources.unchecked
        Me.btnStress.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnStress.Location = New System.Drawing.Point(236, 15)
        Me.btnStress.Name = "btnStress"
        Me.btnStress.Size = New System.Drawing.Size(82, 30)
        Me.btnStress.TabIndex = 22
        Me.btnStress.Text = "Stress"
        Me.btnStress.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblBiasInc
        '
        Me.lblBiasInc.AutoSize = True
        Me.lblBiasInc.Location = New System.Drawing.Point(160, 15)
        Me.lblBiasInc.Name = "lblBiasInc"
        Me.lblBiasInc.Size = New System.Drawing.Size(46, 13)
        Me.lblBiasInc.TabIndex = 21
        Me.lblBiasInc.Text = "Inc (mV)"
        '
        'lblBiasTo
        '
        Me.lblBiasTo.AutoSize = True
        Me.lblBiasTo.Location = New System.Drawing.Point(92, 15)
        Me.lblBiasTo.Name = "lblBiasTo"
        Me.lblBiasTo.Size = New System.Drawing.Size(44, 13)
        Me.lblBiasTo.TabIndex = 20
        Me.lblBiasTo.Text = "To (mV)"
        '
        'lblBiasFrom
        '
        Me.lblBiasFrom.AutoSize = True
        Me.lblBiasFrom.Location = New System.Drawing.Point(12, 15)
        Me.lblBiasFrom.Name = "lblBiasFrom"
        Me.lblBiasFrom.Size = New System.Drawing.Size(54, 13)
        Me.lblBiasFrom.TabIndex = 19
        Me.lblBiasFrom.Text = "From (mV)"
        '
        'lblCapMeasVBias
        '
        Me.lblCapMeasVBias.AutoSize = True
        Me.lblCapMeasVBias.Location = New System.Drawing.Point(164, 9)
        Me.lblCapMeasVBias.Name = "lblCapMeasVBias"
        Me.lblCapMeasVBias.Size = New System.Drawing.Size(90, 13)
        Me.lblCapMeasVBias.TabIndex = 51
        Me.lblCapMeasVBias.Text = "Meas V-Bias (mV)"
        Me.lblCapMeasVBias.Visible = False
        '
        'lblCapDetect
        '
        Me.lblCapDetect.AutoSize = True
        Me.lblCapDetect.Location = New System.Drawing.Point(22, 7)
        Me.lblCapDetect.Name = "lblCapDetect"
        Me.lblCapDetect.Size = New System.Drawing.Size(48, 13)
        Me.lblCapDetect.TabIndex = 48
        Me.lblCapDetect.Text = "Measure"
        '
        'ucReadDisturb
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.pnlParameters)
        Me.Location = New System.Drawing.Point(106, 117)
        Me.Name = "ucReadDisturb"
        Me.Size = New System.Drawing.Size(835, 602)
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
        Me.Frame1.ResumeLayout(False)
        Me.Frame1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents cmdChartControl As System.Windows.Forms.Button
End Class
