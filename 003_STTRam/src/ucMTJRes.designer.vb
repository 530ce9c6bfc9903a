<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucMTJRes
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
    Public WithEvents cmbDevice As System.Windows.Forms.ComboBox
    Public WithEvents txtCycleDelay As System.Windows.Forms.TextBox
    Public WithEvents txtAvg As System.Windows.Forms.TextBox
    Public WithEvents txtCycles As System.Windows.Forms.TextBox
    Public WithEvents chkMeasureContact As System.Windows.Forms.CheckBox
    Public WithEvents cmbMeasureGain As System.Windows.Forms.ComboBox
    Public WithEvents txtfirsptdelay As System.Windows.Forms.TextBox
    Public WithEvents cmbBiasMode As System.Windows.Forms.ComboBox
    Public WithEvents txtBias As System.Windows.Forms.TextBox
    Public WithEvents txtField As System.Windows.Forms.TextBox
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Label8 As System.Windows.Forms.Label
    Public WithEvents btnStress As System.Windows.Forms.Button
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents Label9 As System.Windows.Forms.Label
    Public WithEvents lblCapBias As System.Windows.Forms.Label
    Public WithEvents lblCapField As System.Windows.Forms.Label
    Public WithEvents lblCapMinResistance As System.Windows.Forms.Label
    Public WithEvents lblMinres As System.Windows.Forms.Label
    Public WithEvents pnlParameters As System.Windows.Forms.Panel
    'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.chkMeasureContact = New System.Windows.Forms.CheckBox()
        Me.lblMinres = New System.Windows.Forms.Label()
        Me.pnlParameters = New System.Windows.Forms.Panel()
        Me.cmdChartControl = New System.Windows.Forms.Button()
        Me.cmbDevice = New System.Windows.Forms.ComboBox()
        Me.txtCycleDelay = New System.Windows.Forms.TextBox()
        Me.txtAvg = New System.Windows.Forms.TextBox()
        Me.txtCycles = New System.Windows.Forms.TextBox()
        Me.cmbMeasureGain = New System.Windows.Forms.ComboBox()
        Me.txtfirsptdelay = New System.Windows.Forms.TextBox()
        Me.cmbBiasMode = New System.Windows.Forms.ComboBox()
        Me.txtBias = New System.Windows.Forms.TextBox()
        Me.txtField = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.btnStress = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.lblCapBias = New System.Windows.Forms.Label()
        Me.lblCapField = New System.Windows.Forms.Label()
        Me.lblCapMinResistance = New System.Windows.Forms.Label()
        Me.pnlMain.Panel1.SuspendLayout
        Me.pnlMain.Panel2.SuspendLayout
        Me.pnlMain.SuspendLayout
        Me.pnlParamResult.Panel2.SuspendLayout
        Me.pnlParamResult.SuspendLayout
        Me.pnlParameters.SuspendLayout
        Me.SuspendLayout
        '
        'tbResults
        '
        Me.tbResults.Size = New System.Drawing.Size(321, 174)
        '
        'pnlMain
        '
        Me.pnlMain.Dock = System.Windows.Forms.DockStyle.None
        Me.pnlMain.Size = New System.Drawing.Size(557, 326)
        Me.pnlMain.SplitterDistance = 230
        '
        'pnlParamResult
        '
        Me.pnlParamResult.Size = New System.Drawing.Size(323, 326)
        '
        'chkMeasureContact
        '
        Me.chkMeasureContact.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkMeasureContact.Location = New System.Drawing.Point(9, 129)
        Me.chkMeasureContact.Name = "chkMeasureContact"
        Me.chkMeasureContact.Size = New System.Drawing.Size(119, 18)
        Me.chkMeasureContact.TabIndex = 20
        Me.chkMeasureContact.Text = "Measure Contact R"
        Me.ToolTip1.SetToolTip(Me.chkMeasureContact, "Enable Contact Resistance Measurement")
        Me.chkMeasureContact.UseVisualStyleBackColor = false
        '
        'lblMinres
        '
        Me.lblMinres.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblMinres.Location = New System.Drawing.Point(259, 109)
        Me.lblMinres.Name = "lblMinres"
        Me.lblMinres.Size = New System.Drawing.Size(58, 14)
        Me.lblMinres.TabIndex = 24
        Me.ToolTip1.SetToolTip(Me.lblMinres, "Minimum Resistance With the Gain Selected")
        '
        'pnlParameters
        '
        Me.pnlParameters.AutoScroll = true
        Me.pnlParameters.AutoScrollMinSize = New System.Drawing.Size(360, 175)
        Me.pnlParameters.Controls.Add(Me.cmdChartControl)
        Me.pnlParameters.Controls.Add(Me.cmbDevice)
        Me.pnlParameters.Controls.Add(Me.txtCycleDelay)
        Me.pnlParameters.Controls.Add(Me.txtAvg)
        Me.pnlParameters.Controls.Add(Me.txtCycles)
        Me.pnlParameters.Controls.Add(Me.chkMeasureContact)
        Me.pnlParameters.Controls.Add(Me.cmbMeasureGain)
        Me.pnlParameters.Controls.Add(Me.txtfirsptdelay)
        Me.pnlParameters.Controls.Add(Me.cmbBiasMode)
        Me.pnlParameters.Controls.Add(Me.txtBias)
        Me.pnlParameters.Controls.Add(Me.txtField)
        Me.pnlParameters.Controls.Add(Me.Label1)
        Me.pnlParameters.Controls.Add(Me.Label8)
        Me.pnlParameters.Controls.Add(Me.btnStress)
        Me.pnlParameters.Controls.Add(Me.Label4)
        Me.pnlParameters.Controls.Add(Me.Label3)
        Me.pnlParameters.Controls.Add(Me.Label6)
        Me.pnlParameters.Controls.Add(Me.Label9)
        Me.pnlParameters.Controls.Add(Me.lblCapBias)
        Me.pnlParameters.Controls.Add(Me.lblCapField)
        Me.pnlParameters.Controls.Add(Me.lblCapMinResistance)
        Me.pnlParameters.Controls.Add(Me.lblMinres)
        Me.pnlParameters.Location = New System.Drawing.Point(593, 140)
        Me.pnlParameters.Name = "pnlParameters"
        Me.pnlParameters.Size = New System.Drawing.Size(375, 202)
        Me.pnlParameters.TabIndex = 14
        '
        'cmdChartControl
        '
        Me.cmdChartControl.Image = Global.STTRam.My.Resources.Resources.unchecked
        Me.cmdChartControl.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdChartControl.Location = New System.Drawing.Point(244, 132)
        Me.cmdChartControl.Name = "cmdChartControl"
        Me.cmdChartControl.Size = New System.Drawing.Size(96, 32)
        Me.cmdChartControl.TabIndex = 36
        Me.cmdChartControl.Text = "Chart"
        '
        'cmbDevice
        '
        Me.cmbDevice.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDevice.Items.AddRange(New Object() {"Read", "Aux", "ELGA", "ELGB", "ELGC", "ELGD"})
        Me.cmbDevice.Location = New System.Drawing.Point(110, 147)
        Me.cmbDevice.Name = "cmbDevice"
        Me.cmbDevice.Size = New System.Drawing.Size(115, 21)
        Me.cmbDevice.TabIndex = 35
        '
        'txtCycleDelay
        '
        Me.txtCycleDelay.AcceptsReturn = true
        Me.txtCycleDelay.Location = New System.Drawing.Point(110, 47)
        Me.txtCycleDelay.Name = "txtCycleDelay"
        Me.txtCycleDelay.Size = New System.Drawing.Size(57, 20)
        Me.txtCycleDelay.TabIndex = 23
        Me.txtCycleDelay.Text = "Text1"
        '
        'txtAvg
        '
        Me.txtAvg.AcceptsReturn = true
        Me.txtAvg.Location = New System.Drawing.Point(110, 67)
        Me.txtAvg.Name = "txtAvg"
        Me.txtAvg.Size = New System.Drawing.Size(57, 20)
        Me.txtAvg.TabIndex = 22
        Me.txtAvg.Text = "Text1"
        '
        'txtCycles
        '
        Me.txtCycles.AcceptsReturn = true
        Me.txtCycles.Location = New System.Drawing.Point(110, 27)
        Me.txtCycles.Name = "txtCycles"
        Me.txtCycles.Size = New System.Drawing.Size(57, 20)
        Me.txtCycles.TabIndex = 21
        Me.txtCycles.Text = "Text1"
        '
        'cmbMeasureGain
        '
        Me.cmbMeasureGain.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbMeasureGain.Location = New System.Drawing.Point(110, 107)
        Me.cmbMeasureGain.Name = "cmbMeasureGain"
        Me.cmbMeasureGain.Size = New System.Drawing.Size(115, 21)
        Me.cmbMeasureGain.TabIndex = 19
        '
        'txtfirsptdelay
        '
        Me.txtfirsptdelay.AcceptsReturn = true
        Me.txtfirsptdelay.Location = New System.Drawing.Point(110, 174)
        Me.txtfirsptdelay.Name = "txtfirsptdelay"
        Me.txtfirsptdelay.Size = New System.Drawing.Size(47, 20)
        Me.txtfirsptdelay.TabIndex = 18
        Me.txtfirsptdelay.Text = "0"
        Me.txtfirsptdelay.Visible = false
        '
        'cmbBiasMode
        '
        Me.cmbBiasMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbBiasMode.Items.AddRange(New Object() {"mV", "uA"})
        Me.cmbBiasMode.Location = New System.Drawing.Point(168, 7)
        Me.cmbBiasMode.Name = "cmbBiasMode"
        Me.cmbBiasMode.Size = New System.Drawing.Size(57, 21)
        Me.cmbBiasMode.TabIndex = 17
        '
        'txtBias
        '
        Me.txtBias.AcceptsReturn = true
        Me.txtBias.Location = New System.Drawing.Point(110, 7)
        Me.txtBias.Name = "txtBias"
        Me.txtBias.Size = New System.Drawing.Size(57, 20)
        Me.txtBias.TabIndex = 16
        Me.txtBias.Text = "Text1"
        '
        'txtField
        '
        Me.txtField.AcceptsReturn = true
        Me.txtField.Location = New System.Drawing.Point(110, 87)
        Me.txtField.Name = "txtField"
        Me.txtField.Size = New System.Drawing.Size(57, 20)
        Me.txtField.TabIndex = 15
        Me.txtField.Text = "Text1"
        '
        'Label1
        '
        Me.Label1.AutoSize = true
        Me.Label1.Location = New System.Drawing.Point(7, 150)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(46, 13)
        Me.Label1.TabIndex = 34
        Me.Label1.Text = "Channel"
        '
        'Label8
        '
        Me.Label8.AutoSize = true
        Me.Label8.Location = New System.Drawing.Point(6, 50)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(85, 13)
        Me.Label8.TabIndex = 33
        Me.Label8.Text = "Cycle Delay (ms)"
        '
        'btnStress
        '
        Me.btnStress.Image = Global.STTRam.My.Resources.Resources.unchecked
        Me.btnStress.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnStress.Location = New System.Drawing.Point(244, 4)
        Me.btnStress.Name = "btnStress"
        Me.btnStress.Size = New System.Drawing.Size(96, 32)
        Me.btnStress.TabIndex = 32
        Me.btnStress.Text = "Stress"
        '
        'Label4
        '
        Me.Label4.AutoSize = true
        Me.Label4.Location = New System.Drawing.Point(6, 30)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(38, 13)
        Me.Label4.TabIndex = 31
        Me.Label4.Text = "Cycles"
        '
        'Label3
        '
        Me.Label3.AutoSize = true
        Me.Label3.Location = New System.Drawing.Point(7, 70)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(52, 13)
        Me.Label3.TabIndex = 30
        Me.Label3.Text = "Averages"
        '
        'Label6
        '
        Me.Label6.AutoSize = true
        Me.Label6.Location = New System.Drawing.Point(7, 110)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(96, 13)
        Me.Label6.TabIndex = 29
        Me.Label6.Text = "Measurement Gain"
        '
        'Label9
        '
        Me.Label9.AutoSize = true
        Me.Label9.Location = New System.Drawing.Point(6, 176)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(99, 13)
        Me.Label9.TabIndex = 28
        Me.Label9.Text = "First Point Delay ms"
        Me.Label9.Visible = false
        '
        'lblCapBias
        '
        Me.lblCapBias.AutoSize = true
        Me.lblCapBias.Location = New System.Drawing.Point(7, 10)
        Me.lblCapBias.Name = "lblCapBias"
        Me.lblCapBias.Size = New System.Drawing.Size(58, 13)
        Me.lblCapBias.TabIndex = 27
        Me.lblCapBias.Text = "VBias (mV)"
        '
        'lblCapField
        '
        Me.lblCapField.AutoSize = true
        Me.lblCapField.Location = New System.Drawing.Point(7, 90)
        Me.lblCapField.Name = "lblCapField"
        Me.lblCapField.Size = New System.Drawing.Size(52, 13)
        Me.lblCapField.TabIndex = 26
        Me.lblCapField.Text = "Field (Oe)"
        '
        'lblCapMinResistance
        '
        Me.lblCapMinResistance.AutoSize = true
        Me.lblCapMinResistance.Location = New System.Drawing.Point(256, 90)
        Me.lblCapMinResistance.Name = "lblCapMinResistance"
        Me.lblCapMinResistance.Size = New System.Drawing.Size(66, 13)
        Me.lblCapMinResistance.TabIndex = 25
        Me.lblCapMinResistance.Text = "Min R (Ohm)"
        '
        'ucMTJRes
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6!, 13!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.pnlParameters)
        Me.Location = New System.Drawing.Point(104, 80)
        Me.Name = "ucMTJRes"
        Me.Size = New System.Drawing.Size(971, 377)
        Me.Controls.SetChildIndex(Me.pnlMain, 0)
        Me.Controls.SetChildIndex(Me.pnlParameters, 0)
        Me.pnlMain.Panel1.ResumeLayout(false)
        Me.pnlMain.Panel2.ResumeLayout(false)
        Me.pnlMain.ResumeLayout(false)
        Me.pnlParamResult.Panel2.ResumeLayout(false)
        Me.pnlParamResult.ResumeLayout(false)
        Me.pnlParameters.ResumeLayout(false)
        Me.pnlParameters.PerformLayout
        Me.ResumeLayout(false)

End Sub
    Public WithEvents cmdChartControl As System.Windows.Forms.Button
#End Region 
End Class
