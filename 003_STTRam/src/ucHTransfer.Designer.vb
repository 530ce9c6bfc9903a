<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucHTransfer
	Inherits Quasi97.ucGenericTestForm

	'UserControl overrides dispose to clean up the component list.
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
	Public ToolTip1 As ToolTip
    Public WithEvents txtFrom As TextBox
    Public WithEvents txtTo As TextBox
    Public WithEvents txtInc As TextBox
    Public WithEvents txtCycles As TextBox
    Public WithEvents txtAvg As TextBox
    Public WithEvents chkSymmetrical As CheckBox
	Public WithEvents chkCurvePerCycle As CheckBox
	Public WithEvents cmbShowOption As ComboBox
	Public WithEvents Label5 As Label
	Public WithEvents Label8 As Label
	Public WithEvents Label2 As Label
	Public WithEvents Label7 As Label
	Public WithEvents Label6 As Label
	Public WithEvents Label10 As Label
	Public WithEvents Frame1 As GroupBox
    Public WithEvents cmbDevice As ComboBox
    Public WithEvents cmbBiasMode As ComboBox
    Public WithEvents txtFieldAngle As TextBox
    Public WithEvents txtStaticField As TextBox
    Public WithEvents txtV_mtj As TextBox
    Public WithEvents Label1 As Label
    Public WithEvents btnStress As Button
    Public WithEvents btnPrecon As Button
    Public WithEvents lblCapVBias As Label
    Public WithEvents Frame3 As GroupBox
    Public WithEvents pnlParameters As Panel

	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.pnlParameters = New System.Windows.Forms.Panel()
        Me.Frame1 = New System.Windows.Forms.GroupBox()
        Me.txtFrom = New System.Windows.Forms.TextBox()
        Me.txtTo = New System.Windows.Forms.TextBox()
        Me.txtInc = New System.Windows.Forms.TextBox()
        Me.txtCycles = New System.Windows.Forms.TextBox()
        Me.txtAvg = New System.Windows.Forms.TextBox()
        Me.chkSymmetrical = New System.Windows.Forms.CheckBox()
        Me.chkCurvePerCycle = New System.Windows.Forms.CheckBox()
        Me.cmbShowOption = New System.Windows.Forms.ComboBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Frame3 = New System.Windows.Forms.GroupBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cmdChartControl = New System.Windows.Forms.Button()
        Me.cmbPreconOption = New System.Windows.Forms.ComboBox()
        Me.cmbDevice = New System.Windows.Forms.ComboBox()
        Me.cmbBiasMode = New System.Windows.Forms.ComboBox()
        Me.txtFieldAngle = New System.Windows.Forms.TextBox()
        Me.txtStaticField = New System.Windows.Forms.TextBox()
        Me.txtV_mtj = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnStress = New System.Windows.Forms.Button()
        Me.btnPrecon = New System.Windows.Forms.Button()
        Me.lblCapVBias = New System.Windows.Forms.Label()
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
        Me.pnlParameters.SuspendLayout()
        Me.Frame1.SuspendLayout()
        Me.Frame3.SuspendLayout()
        Me.SuspendLayout()
        '
        'tbResults
        '
        Me.tbResults.Size = New System.Drawing.Size(321, 152)
        '
        'pnlMain
        '
        Me.pnlMain.Dock = System.Windows.Forms.DockStyle.None
        Me.pnlMain.Size = New System.Drawing.Size(448, 304)
        Me.pnlMain.SplitterDistance = 121
        '
        'pnlParamResult
        '
        Me.pnlParamResult.Size = New System.Drawing.Size(323, 304)
        '
        'grfdata
        '
        Me.grfdata.Size = New System.Drawing.Size(119, 193)
        '
        'pnlInfoPlot
        '
        Me.pnlInfoPlot.Size = New System.Drawing.Size(121, 304)
        '
        'pnlParameters
        '
        Me.pnlParameters.AutoScroll = True
        Me.pnlParameters.AutoScrollMinSize = New System.Drawing.Size(400, 200)
        Me.pnlParameters.Controls.Add(Me.Frame1)
        Me.pnlParameters.Controls.Add(Me.Frame3)
        Me.pnlParameters.Location = New System.Drawing.Point(496, 2)
        Me.pnlParameters.Name = "pnlParameters"
        Me.pnlParameters.Size = New System.Drawing.Size(405, 200)
        Me.pnlParameters.TabIndex = 14
        '
        'Frame1
        '
        Me.Frame1.Controls.Add(Me.txtFrom)
        Me.Frame1.Controls.Add(Me.txtTo)
        Me.Frame1.Controls.Add(Me.txtInc)
        Me.Frame1.Controls.Add(Me.txtCycles)
        Me.Frame1.Controls.Add(Me.txtAvg)
        Me.Frame1.Controls.Add(Me.chkSymmetrical)
        Me.Frame1.Controls.Add(Me.chkCurvePerCycle)
        Me.Frame1.Controls.Add(Me.cmbShowOption)
        Me.Frame1.Controls.Add(Me.Label5)
        Me.Frame1.Controls.Add(Me.Label8)
        Me.Frame1.Controls.Add(Me.Label2)
        Me.Frame1.Controls.Add(Me.Label7)
        Me.Frame1.Controls.Add(Me.Label6)
        Me.Frame1.Controls.Add(Me.Label10)
        Me.Frame1.Location = New System.Drawing.Point(4, 117)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame1.Size = New System.Drawing.Size(395, 77)
        Me.Frame1.TabIndex = 24
        Me.Frame1.TabStop = False
        Me.Frame1.Text = "Field Sweep"
        '
        'txtFrom
        '
        Me.txtFrom.AcceptsReturn = True
        Me.txtFrom.Location = New System.Drawing.Point(64, 36)
        Me.txtFrom.Name = "txtFrom"
        Me.txtFrom.Size = New System.Drawing.Size(49, 20)
        Me.txtFrom.TabIndex = 32
        Me.txtFrom.Tag = "FromField"
        '
        'txtTo
        '
        Me.txtTo.AcceptsReturn = True
        Me.txtTo.Location = New System.Drawing.Point(139, 36)
        Me.txtTo.Name = "txtTo"
        Me.txtTo.Size = New System.Drawing.Size(49, 20)
        Me.txtTo.TabIndex = 31
        Me.txtTo.Tag = "ToField"
        '
        'txtInc
        '
        Me.txtInc.AcceptsReturn = True
        Me.txtInc.Location = New System.Drawing.Point(219, 36)
        Me.txtInc.Name = "txtInc"
        Me.txtInc.Size = New System.Drawing.Size(49, 20)
        Me.txtInc.TabIndex = 30
        Me.txtInc.Tag = "IncField"
        '
        'txtCycles
        '
        Me.txtCycles.AcceptsReturn = True
        Me.txtCycles.Location = New System.Drawing.Point(64, 16)
        Me.txtCycles.Name = "txtCycles"
        Me.txtCycles.Size = New System.Drawing.Size(49, 20)
        Me.txtCycles.TabIndex = 29
        Me.txtCycles.Tag = "Averages"
        '
        'txtAvg
        '
        Me.txtAvg.AcceptsReturn = True
        Me.txtAvg.Location = New System.Drawing.Point(219, 17)
        Me.txtAvg.Name = "txtAvg"
        Me.txtAvg.Size = New System.Drawing.Size(49, 20)
        Me.txtAvg.TabIndex = 28
        Me.txtAvg.Tag = "Averages"
        '
        'chkSymmetrical
        '
        Me.chkSymmetrical.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkSymmetrical.Location = New System.Drawing.Point(296, 32)
        Me.chkSymmetrical.Name = "chkSymmetrical"
        Me.chkSymmetrical.Size = New System.Drawing.Size(91, 20)
        Me.chkSymmetrical.TabIndex = 27
        Me.chkSymmetrical.Tag = "Symmetrical"
        Me.chkSymmetrical.Text = "Symmetrical"
        Me.chkSymmetrical.UseVisualStyleBackColor = False
        '
        'chkCurvePerCycle
        '
        Me.chkCurvePerCycle.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkCurvePerCycle.Location = New System.Drawing.Point(274, 15)
        Me.chkCurvePerCycle.Name = "chkCurvePerCycle"
        Me.chkCurvePerCycle.Size = New System.Drawing.Size(113, 19)
        Me.chkCurvePerCycle.TabIndex = 26
        Me.chkCurvePerCycle.Text = "Multiple Curves"
        Me.chkCurvePerCycle.UseVisualStyleBackColor = False
        '
        'cmbShowOption
        '
        Me.cmbShowOption.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbShowOption.Items.AddRange(New Object() {"uV", "R (ohm)"})
        Me.cmbShowOption.Location = New System.Drawing.Point(320, 52)
        Me.cmbShowOption.Name = "cmbShowOption"
        Me.cmbShowOption.Size = New System.Drawing.Size(67, 21)
        Me.cmbShowOption.TabIndex = 25
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(164, 20)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(52, 13)
        Me.Label5.TabIndex = 38
        Me.Label5.Text = "Averages"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(194, 39)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(22, 13)
        Me.Label8.TabIndex = 37
        Me.Label8.Text = "Inc"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(18, 20)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(38, 13)
        Me.Label2.TabIndex = 36
        Me.Label2.Text = "Cycles"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(119, 39)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(20, 13)
        Me.Label7.TabIndex = 35
        Me.Label7.Text = "To"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(3, 39)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(53, 13)
        Me.Label6.TabIndex = 34
        Me.Label6.Text = "From (Oe)"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(278, 55)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(34, 13)
        Me.Label10.TabIndex = 33
        Me.Label10.Text = "Show"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Frame3
        '
        Me.Frame3.Controls.Add(Me.Label4)
        Me.Frame3.Controls.Add(Me.Label3)
        Me.Frame3.Controls.Add(Me.cmdChartControl)
        Me.Frame3.Controls.Add(Me.cmbPreconOption)
        Me.Frame3.Controls.Add(Me.cmbDevice)
        Me.Frame3.Controls.Add(Me.cmbBiasMode)
        Me.Frame3.Controls.Add(Me.txtFieldAngle)
        Me.Frame3.Controls.Add(Me.txtStaticField)
        Me.Frame3.Controls.Add(Me.txtV_mtj)
        Me.Frame3.Controls.Add(Me.Label1)
        Me.Frame3.Controls.Add(Me.btnStress)
        Me.Frame3.Controls.Add(Me.btnPrecon)
        Me.Frame3.Controls.Add(Me.lblCapVBias)
        Me.Frame3.Location = New System.Drawing.Point(4, 2)
        Me.Frame3.Name = "Frame3"
        Me.Frame3.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame3.Size = New System.Drawing.Size(395, 109)
        Me.Frame3.TabIndex = 15
        Me.Frame3.TabStop = False
        Me.Frame3.Text = "Preconditioning"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(22, 76)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(82, 13)
        Me.Label4.TabIndex = 44
        Me.Label4.Text = "Static Field (Oe)"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(18, 53)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(86, 13)
        Me.Label3.TabIndex = 44
        Me.Label3.Text = "Field Angle (deg)"
        '
        'cmdChartControl
        '
        Me.cmdChartControl.Image = My.Resources.Resources.unchecked
        Me.cmdChartControl.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdChartControl.Location = New System.Drawing.Point(312, 69)
        Me.cmdChartControl.Name = "cmdChartControl"
        Me.cmdChartControl.Size = New System.Drawing.Size(75, 27)
        Me.cmdChartControl.TabIndex = 43
        Me.cmdChartControl.Text = "Chart"
        '
        'cmbPreconOption
        '
        Me.cmbPreconOption.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPreconOption.FormattingEnabled = True
        Me.cmbPreconOption.Items.AddRange(New Object() {"Set Statc Field", "Set Angle"})
        Me.cmbPreconOption.Location = New System.Drawing.Point(167, 72)
        Me.cmbPreconOption.Name = "cmbPreconOption"
        Me.cmbPreconOption.Size = New System.Drawing.Size(101, 21)
        Me.cmbPreconOption.TabIndex = 42
        '
        'cmbDevice
        '
        Me.cmbDevice.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDevice.Items.AddRange(New Object() {"Read", "Aux", "ELGA", "ELGB", "ELGC", "ELGD"})
        Me.cmbDevice.Location = New System.Drawing.Point(105, 31)
        Me.cmbDevice.Name = "cmbDevice"
        Me.cmbDevice.Size = New System.Drawing.Size(94, 21)
        Me.cmbDevice.TabIndex = 41
        '
        'cmbBiasMode
        '
        Me.cmbBiasMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbBiasMode.Items.AddRange(New Object() {"mV", "uA"})
        Me.cmbBiasMode.Location = New System.Drawing.Point(156, 9)
        Me.cmbBiasMode.Name = "cmbBiasMode"
        Me.cmbBiasMode.Size = New System.Drawing.Size(43, 21)
        Me.cmbBiasMode.TabIndex = 39
        '
        'txtFieldAngle
        '
        Me.txtFieldAngle.AcceptsReturn = True
        Me.txtFieldAngle.Location = New System.Drawing.Point(105, 53)
        Me.txtFieldAngle.Name = "txtFieldAngle"
        Me.txtFieldAngle.Size = New System.Drawing.Size(49, 20)
        Me.txtFieldAngle.TabIndex = 20
        Me.txtFieldAngle.Tag = "IncField"
        '
        'txtStaticField
        '
        Me.txtStaticField.AcceptsReturn = True
        Me.txtStaticField.Location = New System.Drawing.Point(105, 73)
        Me.txtStaticField.Name = "txtStaticField"
        Me.txtStaticField.Size = New System.Drawing.Size(49, 20)
        Me.txtStaticField.TabIndex = 18
        Me.txtStaticField.Tag = "IncField"
        '
        'txtV_mtj
        '
        Me.txtV_mtj.AcceptsReturn = True
        Me.txtV_mtj.Location = New System.Drawing.Point(105, 9)
        Me.txtV_mtj.Name = "txtV_mtj"
        Me.txtV_mtj.Size = New System.Drawing.Size(49, 20)
        Me.txtV_mtj.TabIndex = 16
        Me.txtV_mtj.Tag = "IncField"
        Me.txtV_mtj.Text = "0"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(53, 34)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(46, 13)
        Me.Label1.TabIndex = 40
        Me.Label1.Text = "Channel"
        '
        'btnStress
        '
        Me.btnStress.Image = My.Resources.Resources.unchecked
        Me.btnStress.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnStress.Location = New System.Drawing.Point(205, 35)
        Me.btnStress.Name = "btnStress"
        Me.btnStress.Size = New System.Drawing.Size(182, 27)
        Me.btnStress.TabIndex = 23
        Me.btnStress.Text = "Stress"
        '
        'btnPrecon
        '
        Me.btnPrecon.Image = My.Resources.Resources.unchecked
        Me.btnPrecon.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnPrecon.Location = New System.Drawing.Point(205, 9)
        Me.btnPrecon.Name = "btnPrecon"
        Me.btnPrecon.Size = New System.Drawing.Size(182, 27)
        Me.btnPrecon.TabIndex = 22
        Me.btnPrecon.Text = "Preconditioning"
        '
        'lblCapVBias
        '
        Me.lblCapVBias.AutoSize = True
        Me.lblCapVBias.Location = New System.Drawing.Point(41, 12)
        Me.lblCapVBias.Name = "lblCapVBias"
        Me.lblCapVBias.Size = New System.Drawing.Size(58, 13)
        Me.lblCapVBias.TabIndex = 21
        Me.lblCapVBias.Text = "VBias (mV)"
        '
        'ucHTransfer
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.Controls.Add(Me.pnlParameters)
		Me.Location = New System.Drawing.Point(89, 192)
        Me.Name = "ucHTransfer"
		Me.Size = New System.Drawing.Size(903, 658)
		Me.Controls.SetChildIndex(Me.pnlParameters, 0)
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
		Me.pnlParameters.ResumeLayout(False)
		Me.Frame1.ResumeLayout(False)
		Me.Frame1.PerformLayout()
		Me.Frame3.ResumeLayout(False)
		Me.Frame3.PerformLayout()
		Me.ResumeLayout(False)

	End Sub
    Friend WithEvents cmbPreconOption As System.Windows.Forms.ComboBox
    Public WithEvents cmdChartControl As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label

End Class
