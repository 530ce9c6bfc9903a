<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucPulseWidth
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
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents cmbTest As System.Windows.Forms.ComboBox
	Public WithEvents txtInc As System.Windows.Forms.TextBox
	Public WithEvents txtTo As System.Windows.Forms.TextBox
	Public WithEvents txtFrom As System.Windows.Forms.TextBox
	Public WithEvents chkDiscrete As System.Windows.Forms.CheckBox
	Public WithEvents txtDiscrete As System.Windows.Forms.TextBox
	Public WithEvents lblInc As System.Windows.Forms.Label
	Public WithEvents lblCapTo As System.Windows.Forms.Label
	Public WithEvents lblCapFrom As System.Windows.Forms.Label
	Public WithEvents fmeSweep As System.Windows.Forms.GroupBox
	Public WithEvents cmbTrendLineType As System.Windows.Forms.ComboBox
	Public WithEvents txtTestAt As System.Windows.Forms.TextBox
	Public WithEvents lblCapTest As System.Windows.Forms.Label
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents lblCapTestAt As System.Windows.Forms.Label
	Public WithEvents pnlParameters As System.Windows.Forms.Panel
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.pnlParameters = New System.Windows.Forms.Panel
		Me.cmbTest = New System.Windows.Forms.ComboBox
		Me.fmeSweep = New System.Windows.Forms.GroupBox
		Me.cmdChartControl = New System.Windows.Forms.Button
		Me.txtInc = New System.Windows.Forms.TextBox
		Me.txtTo = New System.Windows.Forms.TextBox
		Me.txtFrom = New System.Windows.Forms.TextBox
		Me.chkDiscrete = New System.Windows.Forms.CheckBox
		Me.txtDiscrete = New System.Windows.Forms.TextBox
		Me.lblInc = New System.Windows.Forms.Label
		Me.lblCapTo = New System.Windows.Forms.Label
		Me.lblCapFrom = New System.Windows.Forms.Label
		Me.cmbTrendLineType = New System.Windows.Forms.ComboBox
		Me.txtTestAt = New System.Windows.Forms.TextBox
		Me.lblCapTest = New System.Windows.Forms.Label
		Me.Label3 = New System.Windows.Forms.Label
		Me.lblCapTestAt = New System.Windows.Forms.Label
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
		Me.fmeSweep.SuspendLayout()
		Me.SuspendLayout()
		'
		'tbResults
		'
		Me.tbResults.Size = New System.Drawing.Size(321, 256)
		'
		'pnlMain
		'
		Me.pnlMain.Dock = System.Windows.Forms.DockStyle.None
		Me.pnlMain.Size = New System.Drawing.Size(511, 408)
		Me.pnlMain.SplitterDistance = 184
		'
		'pnlParamResult
		'
		Me.pnlParamResult.Size = New System.Drawing.Size(323, 408)
		'
		'grfdata
		'
		Me.grfdata.Size = New System.Drawing.Size(182, 297)
		'
		'pnlInfoPlot
		'
		Me.pnlInfoPlot.Size = New System.Drawing.Size(184, 408)
		'
		'pnlParameters
		'
		Me.pnlParameters.AutoScroll = True
		Me.pnlParameters.AutoScrollMinSize = New System.Drawing.Size(320, 175)
		Me.pnlParameters.Controls.Add(Me.cmbTest)
		Me.pnlParameters.Controls.Add(Me.fmeSweep)
		Me.pnlParameters.Controls.Add(Me.cmbTrendLineType)
		Me.pnlParameters.Controls.Add(Me.txtTestAt)
		Me.pnlParameters.Controls.Add(Me.lblCapTest)
		Me.pnlParameters.Controls.Add(Me.Label3)
		Me.pnlParameters.Controls.Add(Me.lblCapTestAt)
		Me.pnlParameters.Location = New System.Drawing.Point(405, 2)
		Me.pnlParameters.Name = "pnlParameters"
		Me.pnlParameters.Size = New System.Drawing.Size(320, 175)
		Me.pnlParameters.TabIndex = 8
		'
		'cmbTest
		'
		Me.cmbTest.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cmbTest.Location = New System.Drawing.Point(110, 4)
		Me.cmbTest.Name = "cmbTest"
		Me.cmbTest.Size = New System.Drawing.Size(115, 21)
		Me.cmbTest.TabIndex = 20
		'
		'fmeSweep
		'
		Me.fmeSweep.Controls.Add(Me.cmdChartControl)
		Me.fmeSweep.Controls.Add(Me.txtInc)
		Me.fmeSweep.Controls.Add(Me.txtTo)
		Me.fmeSweep.Controls.Add(Me.txtFrom)
		Me.fmeSweep.Controls.Add(Me.chkDiscrete)
		Me.fmeSweep.Controls.Add(Me.txtDiscrete)
		Me.fmeSweep.Controls.Add(Me.lblInc)
		Me.fmeSweep.Controls.Add(Me.lblCapTo)
		Me.fmeSweep.Controls.Add(Me.lblCapFrom)
		Me.fmeSweep.Location = New System.Drawing.Point(6, 24)
		Me.fmeSweep.Name = "fmeSweep"
		Me.fmeSweep.Padding = New System.Windows.Forms.Padding(0)
		Me.fmeSweep.Size = New System.Drawing.Size(305, 97)
		Me.fmeSweep.TabIndex = 11
		Me.fmeSweep.TabStop = False
		Me.fmeSweep.Text = "Sweep Parameters"
		'
		'cmdChartControl
		'
		Me.cmdChartControl.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.cmdChartControl.Location = New System.Drawing.Point(228, 17)
		Me.cmdChartControl.Name = "cmdChartControl"
		Me.cmdChartControl.Size = New System.Drawing.Size(69, 28)
		Me.cmdChartControl.TabIndex = 50
		Me.cmdChartControl.Text = "Chart"
		Me.cmdChartControl.TextAlign = System.Drawing.ContentAlignment.MiddleRight
		'
		'txtInc
		'
		Me.txtInc.AcceptsReturn = True
		Me.txtInc.Location = New System.Drawing.Point(104, 54)
		Me.txtInc.Name = "txtInc"
		Me.txtInc.Size = New System.Drawing.Size(57, 20)
		Me.txtInc.TabIndex = 16
		Me.txtInc.Text = "10"
		'
		'txtTo
		'
		Me.txtTo.AcceptsReturn = True
		Me.txtTo.Location = New System.Drawing.Point(104, 34)
		Me.txtTo.Name = "txtTo"
		Me.txtTo.Size = New System.Drawing.Size(57, 20)
		Me.txtTo.TabIndex = 15
		Me.txtTo.Text = "Text1"
		'
		'txtFrom
		'
		Me.txtFrom.AcceptsReturn = True
		Me.txtFrom.Location = New System.Drawing.Point(104, 14)
		Me.txtFrom.Name = "txtFrom"
		Me.txtFrom.Size = New System.Drawing.Size(57, 20)
		Me.txtFrom.TabIndex = 14
		Me.txtFrom.Text = "Text1"
		'
		'chkDiscrete
		'
		Me.chkDiscrete.Location = New System.Drawing.Point(9, 75)
		Me.chkDiscrete.Name = "chkDiscrete"
		Me.chkDiscrete.Size = New System.Drawing.Size(73, 18)
		Me.chkDiscrete.TabIndex = 13
		Me.chkDiscrete.Text = "Discrete"
		Me.chkDiscrete.UseVisualStyleBackColor = False
		'
		'txtDiscrete
		'
		Me.txtDiscrete.AcceptsReturn = True
		Me.txtDiscrete.Location = New System.Drawing.Point(104, 74)
		Me.txtDiscrete.Name = "txtDiscrete"
		Me.txtDiscrete.Size = New System.Drawing.Size(193, 20)
		Me.txtDiscrete.TabIndex = 12
		Me.txtDiscrete.Tag = "Averages"
		'
		'lblInc
		'
		Me.lblInc.AutoSize = True
		Me.lblInc.Location = New System.Drawing.Point(6, 57)
		Me.lblInc.Name = "lblInc"
		Me.lblInc.Size = New System.Drawing.Size(94, 13)
		Me.lblInc.TabIndex = 19
		Me.lblInc.Text = "Increment (x100%)"
		'
		'lblCapTo
		'
		Me.lblCapTo.AutoSize = True
		Me.lblCapTo.Location = New System.Drawing.Point(4, 37)
		Me.lblCapTo.Name = "lblCapTo"
		Me.lblCapTo.Size = New System.Drawing.Size(40, 13)
		Me.lblCapTo.TabIndex = 18
		Me.lblCapTo.Text = "To (us)"
		'
		'lblCapFrom
		'
		Me.lblCapFrom.AutoSize = True
		Me.lblCapFrom.Location = New System.Drawing.Point(4, 17)
		Me.lblCapFrom.Name = "lblCapFrom"
		Me.lblCapFrom.Size = New System.Drawing.Size(50, 13)
		Me.lblCapFrom.TabIndex = 17
		Me.lblCapFrom.Text = "From (us)"
		'
		'cmbTrendLineType
		'
		Me.cmbTrendLineType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cmbTrendLineType.Location = New System.Drawing.Point(109, 124)
		Me.cmbTrendLineType.Name = "cmbTrendLineType"
		Me.cmbTrendLineType.Size = New System.Drawing.Size(115, 21)
		Me.cmbTrendLineType.TabIndex = 10
		'
		'txtTestAt
		'
		Me.txtTestAt.AcceptsReturn = True
		Me.txtTestAt.Location = New System.Drawing.Point(110, 149)
		Me.txtTestAt.Name = "txtTestAt"
		Me.txtTestAt.Size = New System.Drawing.Size(57, 20)
		Me.txtTestAt.TabIndex = 9
		Me.txtTestAt.Text = "Text1"
		'
		'lblCapTest
		'
		Me.lblCapTest.AutoSize = True
		Me.lblCapTest.Location = New System.Drawing.Point(6, 7)
		Me.lblCapTest.Name = "lblCapTest"
		Me.lblCapTest.Size = New System.Drawing.Size(28, 13)
		Me.lblCapTest.TabIndex = 23
		Me.lblCapTest.Text = "Test"
		'
		'Label3
		'
		Me.Label3.AutoSize = True
		Me.Label3.Location = New System.Drawing.Point(51, 127)
		Me.Label3.Name = "Label3"
		Me.Label3.Size = New System.Drawing.Size(51, 13)
		Me.Label3.TabIndex = 22
		Me.Label3.Text = "Trendline"
		Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'lblCapTestAt
		'
		Me.lblCapTestAt.AutoSize = True
		Me.lblCapTestAt.Location = New System.Drawing.Point(44, 152)
		Me.lblCapTestAt.Name = "lblCapTestAt"
		Me.lblCapTestAt.Size = New System.Drawing.Size(60, 13)
		Me.lblCapTestAt.TabIndex = 21
		Me.lblCapTestAt.Text = "Test at (us)"
		'
		'ucPulseWidth
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.Controls.Add(Me.pnlParameters)
		Me.Location = New System.Drawing.Point(14, 112)
		Me.Name = "ucPulseWidth"
		Me.Size = New System.Drawing.Size(805, 589)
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
		Me.pnlParameters.PerformLayout()
		Me.fmeSweep.ResumeLayout(False)
		Me.fmeSweep.PerformLayout()
		Me.ResumeLayout(False)

	End Sub
	Public WithEvents cmdChartControl As System.Windows.Forms.Button
#End Region 
End Class
