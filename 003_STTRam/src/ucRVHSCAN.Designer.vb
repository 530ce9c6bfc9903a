<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucRVHSCAN
    Inherits Quasi97.ucGenericTestForm

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents txtFrom As System.Windows.Forms.TextBox
    Public WithEvents txtTo As System.Windows.Forms.TextBox
    Public WithEvents txtInc As System.Windows.Forms.TextBox
    Public WithEvents txtCycles As System.Windows.Forms.TextBox
    Public WithEvents txtAvg As System.Windows.Forms.TextBox
    Public WithEvents chkSymmetrical As System.Windows.Forms.CheckBox
    Public WithEvents chkCurvePerCycle As System.Windows.Forms.CheckBox
    Public WithEvents cmbShowOption As System.Windows.Forms.ComboBox
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents Label8 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label7 As System.Windows.Forms.Label
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents Label10 As System.Windows.Forms.Label
    Public WithEvents Frame1 As System.Windows.Forms.GroupBox
    Public WithEvents cmbDevice As System.Windows.Forms.ComboBox
    Public WithEvents cmbBiasMode As System.Windows.Forms.ComboBox
    Public WithEvents txtFieldAngle As System.Windows.Forms.TextBox
    Public WithEvents txtStaticField As System.Windows.Forms.TextBox
    Public WithEvents txtVBias As System.Windows.Forms.TextBox
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents btnStress As System.Windows.Forms.Button
    Public WithEvents btnPrecon As System.Windows.Forms.Button
    Public WithEvents lblCapVBias As System.Windows.Forms.Label
    Public WithEvents Frame3 As System.Windows.Forms.GroupBox
    Public WithEvents pnlParameters As System.Windows.Forms.Panel

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer. 
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.pnlParameters = New System.Windows.Forms.Panel()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.txtResetPulseWidth = New System.Windows.Forms.TextBox()
        Me.txtResetFieldTimeOn = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.chkResetField = New System.Windows.Forms.CheckBox()
        Me.chkResetPulse = New System.Windows.Forms.CheckBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.txtResetPulse = New System.Windows.Forms.TextBox()
        Me.txtResetField = New System.Windows.Forms.TextBox()
        Me.Frame1 = New System.Windows.Forms.GroupBox()
        Me.txtPulseWidth = New System.Windows.Forms.TextBox()
        Me.txtFieldOnTime = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.txtPulseDiscrete = New System.Windows.Forms.TextBox()
        Me.txtFieldDiscrete = New System.Windows.Forms.TextBox()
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
        Me.txtMagnetCoolDownTime = New System.Windows.Forms.TextBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.chkFieldOffDuringRead = New System.Windows.Forms.CheckBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cmdChartControl = New System.Windows.Forms.Button()
        Me.cmbPreconOption = New System.Windows.Forms.ComboBox()
        Me.cmbDevice = New System.Windows.Forms.ComboBox()
        Me.cmbBiasMode = New System.Windows.Forms.ComboBox()
        Me.txtFieldAngle = New System.Windows.Forms.TextBox()
        Me.txtStaticField = New System.Windows.Forms.TextBox()
        Me.txtVBias = New System.Windows.Forms.TextBox()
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
        Me.GroupBox1.SuspendLayout()
        Me.Frame1.SuspendLayout()
        Me.Frame3.SuspendLayout()
        Me.SuspendLayout()
        '
        'tbResults
        '
        Me.tbResults.Size = New System.Drawing.Size(321, 106)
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
        Me.pnlParameters.Controls.Add(Me.GroupBox1)
        Me.pnlParameters.Controls.Add(Me.Frame1)
        Me.pnlParameters.Controls.Add(Me.Frame3)
        Me.pnlParameters.Location = New System.Drawing.Point(496, 2)
        Me.pnlParameters.Name = "pnlParameters"
        Me.pnlParameters.Size = New System.Drawing.Size(405, 330)
        Me.pnlParameters.TabIndex = 0
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.txtResetPulseWidth)
        Me.GroupBox1.Controls.Add(Me.txtResetFieldTimeOn)
        Me.GroupBox1.Controls.Add(Me.Label14)
        Me.GroupBox1.Controls.Add(Me.Label15)
        Me.GroupBox1.Controls.Add(Me.chkResetField)
        Me.GroupBox1.Controls.Add(Me.chkResetPulse)
        Me.GroupBox1.Controls.Add(Me.Label16)
        Me.GroupBox1.Controls.Add(Me.Label17)
        Me.GroupBox1.Controls.Add(Me.txtResetPulse)
        Me.GroupBox1.Controls.Add(Me.txtResetField)
        Me.GroupBox1.Location = New System.Drawing.Point(4, 209)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(398, 110)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Reset Parameters"
        '
        'txtResetPulseWidth
        '
        Me.txtResetPulseWidth.AcceptsReturn = True
        Me.txtResetPulseWidth.Location = New System.Drawing.Point(312, 47)
        Me.txtResetPulseWidth.Name = "txtResetPulseWidth"
        Me.txtResetPulseWidth.Size = New System.Drawing.Size(76, 20)
        Me.txtResetPulseWidth.TabIndex = 8
        Me.txtResetPulseWidth.Tag = "Averages"
        '
        'txtResetFieldTimeOn
        '
        Me.txtResetFieldTimeOn.AcceptsReturn = True
        Me.txtResetFieldTimeOn.Location = New System.Drawing.Point(132, 47)
        Me.txtResetFieldTimeOn.Name = "txtResetFieldTimeOn"
        Me.txtResetFieldTimeOn.Size = New System.Drawing.Size(73, 20)
        Me.txtResetFieldTimeOn.TabIndex = 3
        Me.txtResetFieldTimeOn.Tag = "Averages"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(222, 47)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(84, 13)
        Me.Label14.TabIndex = 7
        Me.Label14.Text = "Pulse Width (us)"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(10, 47)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(108, 13)
        Me.Label15.TabIndex = 2
        Me.Label15.Text = "Field Reset Time (ms)"
        '
        'chkResetField
        '
        Me.chkResetField.AutoSize = True
        Me.chkResetField.Location = New System.Drawing.Point(17, 73)
        Me.chkResetField.Name = "chkResetField"
        Me.chkResetField.Size = New System.Drawing.Size(169, 17)
        Me.chkResetField.TabIndex = 4
        Me.chkResetField.Text = "Field Reset Before Each Field "
        Me.chkResetField.UseVisualStyleBackColor = True
        '
        'chkResetPulse
        '
        Me.chkResetPulse.AutoSize = True
        Me.chkResetPulse.Location = New System.Drawing.Point(209, 73)
        Me.chkResetPulse.Name = "chkResetPulse"
        Me.chkResetPulse.Size = New System.Drawing.Size(174, 17)
        Me.chkResetPulse.TabIndex = 9
        Me.chkResetPulse.Text = "Pulse Reset Before Each Pulse"
        Me.chkResetPulse.UseVisualStyleBackColor = True
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(10, 24)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(52, 13)
        Me.Label16.TabIndex = 0
        Me.Label16.Text = "Field (Oe)"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(200, 24)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(81, 13)
        Me.Label17.TabIndex = 5
        Me.Label17.Text = "Pulse Amp (mV)"
        '
        'txtResetPulse
        '
        Me.txtResetPulse.AcceptsReturn = True
        Me.txtResetPulse.Location = New System.Drawing.Point(287, 24)
        Me.txtResetPulse.Name = "txtResetPulse"
        Me.txtResetPulse.Size = New System.Drawing.Size(92, 20)
        Me.txtResetPulse.TabIndex = 6
        Me.txtResetPulse.Tag = "Averages"
        '
        'txtResetField
        '
        Me.txtResetField.AcceptsReturn = True
        Me.txtResetField.Location = New System.Drawing.Point(71, 21)
        Me.txtResetField.Name = "txtResetField"
        Me.txtResetField.Size = New System.Drawing.Size(83, 20)
        Me.txtResetField.TabIndex = 1
        Me.txtResetField.Tag = "Averages"
        '
        'Frame1
        '
        Me.Frame1.Controls.Add(Me.txtPulseWidth)
        Me.Frame1.Controls.Add(Me.txtFieldOnTime)
        Me.Frame1.Controls.Add(Me.Label13)
        Me.Frame1.Controls.Add(Me.Label12)
        Me.Frame1.Controls.Add(Me.Label11)
        Me.Frame1.Controls.Add(Me.Label9)
        Me.Frame1.Controls.Add(Me.txtPulseDiscrete)
        Me.Frame1.Controls.Add(Me.txtFieldDiscrete)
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
        Me.Frame1.Location = New System.Drawing.Point(4, 131)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame1.Size = New System.Drawing.Size(395, 72)
        Me.Frame1.TabIndex = 1
        Me.Frame1.TabStop = False
        Me.Frame1.Text = "Sweep Parameters"
        '
        'txtPulseWidth
        '
        Me.txtPulseWidth.AcceptsReturn = True
        Me.txtPulseWidth.Location = New System.Drawing.Point(306, 42)
        Me.txtPulseWidth.Name = "txtPulseWidth"
        Me.txtPulseWidth.Size = New System.Drawing.Size(76, 20)
        Me.txtPulseWidth.TabIndex = 7
        Me.txtPulseWidth.Tag = "Averages"
        '
        'txtFieldOnTime
        '
        Me.txtFieldOnTime.AcceptsReturn = True
        Me.txtFieldOnTime.Location = New System.Drawing.Point(114, 39)
        Me.txtFieldOnTime.Name = "txtFieldOnTime"
        Me.txtFieldOnTime.Size = New System.Drawing.Size(73, 20)
        Me.txtFieldOnTime.TabIndex = 3
        Me.txtFieldOnTime.Tag = "Averages"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(216, 42)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(84, 13)
        Me.Label13.TabIndex = 6
        Me.Label13.Text = "Pulse Width (us)"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(4, 42)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(94, 13)
        Me.Label12.TabIndex = 2
        Me.Label12.Text = "Field On Time (ms)"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(4, 19)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(52, 13)
        Me.Label11.TabIndex = 0
        Me.Label11.Text = "Field (Oe)"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(194, 19)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(57, 13)
        Me.Label9.TabIndex = 4
        Me.Label9.Text = "Pulse (mV)"
        '
        'txtPulseDiscrete
        '
        Me.txtPulseDiscrete.AcceptsReturn = True
        Me.txtPulseDiscrete.Location = New System.Drawing.Point(257, 19)
        Me.txtPulseDiscrete.Name = "txtPulseDiscrete"
        Me.txtPulseDiscrete.Size = New System.Drawing.Size(116, 20)
        Me.txtPulseDiscrete.TabIndex = 5
        Me.txtPulseDiscrete.Tag = "Averages"
        '
        'txtFieldDiscrete
        '
        Me.txtFieldDiscrete.AcceptsReturn = True
        Me.txtFieldDiscrete.Location = New System.Drawing.Point(62, 16)
        Me.txtFieldDiscrete.Name = "txtFieldDiscrete"
        Me.txtFieldDiscrete.Size = New System.Drawing.Size(123, 20)
        Me.txtFieldDiscrete.TabIndex = 1
        Me.txtFieldDiscrete.Tag = "Averages"
        '
        'txtFrom
        '
        Me.txtFrom.AcceptsReturn = True
        Me.txtFrom.Location = New System.Drawing.Point(56, 218)
        Me.txtFrom.Name = "txtFrom"
        Me.txtFrom.Size = New System.Drawing.Size(49, 20)
        Me.txtFrom.TabIndex = 32
        Me.txtFrom.Tag = "FromField"
        '
        'txtTo
        '
        Me.txtTo.AcceptsReturn = True
        Me.txtTo.Location = New System.Drawing.Point(131, 218)
        Me.txtTo.Name = "txtTo"
        Me.txtTo.Size = New System.Drawing.Size(49, 20)
        Me.txtTo.TabIndex = 31
        Me.txtTo.Tag = "ToField"
        '
        'txtInc
        '
        Me.txtInc.AcceptsReturn = True
        Me.txtInc.Location = New System.Drawing.Point(211, 218)
        Me.txtInc.Name = "txtInc"
        Me.txtInc.Size = New System.Drawing.Size(49, 20)
        Me.txtInc.TabIndex = 30
        Me.txtInc.Tag = "IncField"
        '
        'txtCycles
        '
        Me.txtCycles.AcceptsReturn = True
        Me.txtCycles.Location = New System.Drawing.Point(56, 198)
        Me.txtCycles.Name = "txtCycles"
        Me.txtCycles.Size = New System.Drawing.Size(49, 20)
        Me.txtCycles.TabIndex = 29
        Me.txtCycles.Tag = "Averages"
        '
        'txtAvg
        '
        Me.txtAvg.AcceptsReturn = True
        Me.txtAvg.Location = New System.Drawing.Point(211, 199)
        Me.txtAvg.Name = "txtAvg"
        Me.txtAvg.Size = New System.Drawing.Size(49, 20)
        Me.txtAvg.TabIndex = 28
        Me.txtAvg.Tag = "Averages"
        '
        'chkSymmetrical
        '
        Me.chkSymmetrical.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkSymmetrical.Location = New System.Drawing.Point(288, 214)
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
        Me.chkCurvePerCycle.Location = New System.Drawing.Point(266, 197)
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
        Me.cmbShowOption.Location = New System.Drawing.Point(312, 234)
        Me.cmbShowOption.Name = "cmbShowOption"
        Me.cmbShowOption.Size = New System.Drawing.Size(67, 21)
        Me.cmbShowOption.TabIndex = 25
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(156, 202)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(52, 13)
        Me.Label5.TabIndex = 38
        Me.Label5.Text = "Averages"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(186, 221)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(22, 13)
        Me.Label8.TabIndex = 37
        Me.Label8.Text = "Inc"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(10, 202)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(38, 13)
        Me.Label2.TabIndex = 36
        Me.Label2.Text = "Cycles"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(111, 221)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(20, 13)
        Me.Label7.TabIndex = 35
        Me.Label7.Text = "To"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(-5, 221)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(53, 13)
        Me.Label6.TabIndex = 34
        Me.Label6.Text = "From (Oe)"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(270, 237)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(34, 13)
        Me.Label10.TabIndex = 33
        Me.Label10.Text = "Show"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Frame3
        '
        Me.Frame3.Controls.Add(Me.txtMagnetCoolDownTime)
        Me.Frame3.Controls.Add(Me.Label18)
        Me.Frame3.Controls.Add(Me.chkFieldOffDuringRead)
        Me.Frame3.Controls.Add(Me.Label4)
        Me.Frame3.Controls.Add(Me.Label3)
        Me.Frame3.Controls.Add(Me.cmdChartControl)
        Me.Frame3.Controls.Add(Me.cmbPreconOption)
        Me.Frame3.Controls.Add(Me.cmbDevice)
        Me.Frame3.Controls.Add(Me.cmbBiasMode)
        Me.Frame3.Controls.Add(Me.txtFieldAngle)
        Me.Frame3.Controls.Add(Me.txtStaticField)
        Me.Frame3.Controls.Add(Me.txtVBias)
        Me.Frame3.Controls.Add(Me.Label1)
        Me.Frame3.Controls.Add(Me.btnStress)
        Me.Frame3.Controls.Add(Me.btnPrecon)
        Me.Frame3.Controls.Add(Me.lblCapVBias)
        Me.Frame3.Location = New System.Drawing.Point(4, 2)
        Me.Frame3.Name = "Frame3"
        Me.Frame3.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame3.Size = New System.Drawing.Size(395, 127)
        Me.Frame3.TabIndex = 0
        Me.Frame3.TabStop = False
        Me.Frame3.Text = "Measuring"
        '
        'txtMagnetCoolDownTime
        '
        Me.txtMagnetCoolDownTime.AcceptsReturn = True
        Me.txtMagnetCoolDownTime.Location = New System.Drawing.Point(336, 102)
        Me.txtMagnetCoolDownTime.Name = "txtMagnetCoolDownTime"
        Me.txtMagnetCoolDownTime.Size = New System.Drawing.Size(51, 20)
        Me.txtMagnetCoolDownTime.TabIndex = 15
        Me.txtMagnetCoolDownTime.Tag = "Averages"
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(191, 106)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(143, 13)
        Me.Label18.TabIndex = 14
        Me.Label18.Text = "Magnet CoolDown Time (ms)"
        '
        'chkFieldOffDuringRead
        '
        Me.chkFieldOffDuringRead.AutoSize = True
        Me.chkFieldOffDuringRead.Location = New System.Drawing.Point(22, 106)
        Me.chkFieldOffDuringRead.Name = "chkFieldOffDuringRead"
        Me.chkFieldOffDuringRead.Size = New System.Drawing.Size(163, 17)
        Me.chkFieldOffDuringRead.TabIndex = 10
        Me.chkFieldOffDuringRead.Text = "Turn Field Off While Reading"
        Me.chkFieldOffDuringRead.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(22, 76)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(82, 13)
        Me.Label4.TabIndex = 7
        Me.Label4.Text = "Static Field (Oe)"
        Me.Label4.Visible = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(18, 53)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(86, 13)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "Field Angle (deg)"
        Me.Label3.Visible = False
        '
        'cmdChartControl
        '
        Me.cmdChartControl.Image = My.Resources.Resources.unchecked
        Me.cmdChartControl.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdChartControl.Location = New System.Drawing.Point(312, 69)
        Me.cmdChartControl.Name = "cmdChartControl"
        Me.cmdChartControl.Size = New System.Drawing.Size(75, 27)
        Me.cmdChartControl.TabIndex = 13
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
        Me.cmbPreconOption.TabIndex = 9
        Me.cmbPreconOption.Visible = False
        '
        'cmbDevice
        '
        Me.cmbDevice.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDevice.Items.AddRange(New Object() {"Read", "Aux", "ELGA", "ELGB", "ELGC", "ELGD"})
        Me.cmbDevice.Location = New System.Drawing.Point(105, 31)
        Me.cmbDevice.Name = "cmbDevice"
        Me.cmbDevice.Size = New System.Drawing.Size(94, 21)
        Me.cmbDevice.TabIndex = 4
        Me.cmbDevice.Visible = False
        '
        'cmbBiasMode
        '
        Me.cmbBiasMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbBiasMode.Items.AddRange(New Object() {"mV", "uA"})
        Me.cmbBiasMode.Location = New System.Drawing.Point(156, 9)
        Me.cmbBiasMode.Name = "cmbBiasMode"
        Me.cmbBiasMode.Size = New System.Drawing.Size(43, 21)
        Me.cmbBiasMode.TabIndex = 2
        '
        'txtFieldAngle
        '
        Me.txtFieldAngle.AcceptsReturn = True
        Me.txtFieldAngle.Location = New System.Drawing.Point(105, 53)
        Me.txtFieldAngle.Name = "txtFieldAngle"
        Me.txtFieldAngle.Size = New System.Drawing.Size(49, 20)
        Me.txtFieldAngle.TabIndex = 6
        Me.txtFieldAngle.Tag = "IncField"
        Me.txtFieldAngle.Visible = False
        '
        'txtStaticField
        '
        Me.txtStaticField.AcceptsReturn = True
        Me.txtStaticField.Location = New System.Drawing.Point(105, 73)
        Me.txtStaticField.Name = "txtStaticField"
        Me.txtStaticField.Size = New System.Drawing.Size(49, 20)
        Me.txtStaticField.TabIndex = 8
        Me.txtStaticField.Tag = "IncField"
        Me.txtStaticField.Visible = False
        '
        'txtVBias
        '
        Me.txtVBias.AcceptsReturn = True
        Me.txtVBias.Location = New System.Drawing.Point(105, 9)
        Me.txtVBias.Name = "txtVBias"
        Me.txtVBias.Size = New System.Drawing.Size(49, 20)
        Me.txtVBias.TabIndex = 1
        Me.txtVBias.Tag = "Test Bias(mV )"
        Me.txtVBias.Text = "0"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(53, 34)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(46, 13)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Channel"
        Me.Label1.Visible = False
        '
        'btnStress
        '
        Me.btnStress.Image = My.Resources.Resources.unchecked
        Me.btnStress.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnStress.Location = New System.Drawing.Point(205, 35)
        Me.btnStress.Name = "btnStress"
        Me.btnStress.Size = New System.Drawing.Size(182, 27)
        Me.btnStress.TabIndex = 12
        Me.btnStress.Text = "Stress"
        '
        'btnPrecon
        '
        Me.btnPrecon.Image = My.Resources.Resources.unchecked
        Me.btnPrecon.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnPrecon.Location = New System.Drawing.Point(205, 9)
        Me.btnPrecon.Name = "btnPrecon"
        Me.btnPrecon.Size = New System.Drawing.Size(182, 27)
        Me.btnPrecon.TabIndex = 11
        Me.btnPrecon.Text = "Preconditioning"
        '
        'lblCapVBias
        '
        Me.lblCapVBias.AutoSize = True
        Me.lblCapVBias.Location = New System.Drawing.Point(41, 12)
        Me.lblCapVBias.Name = "lblCapVBias"
        Me.lblCapVBias.Size = New System.Drawing.Size(58, 13)
        Me.lblCapVBias.TabIndex = 0
        Me.lblCapVBias.Text = "VBias (mV)"
        '
        'ucRVHSCAN
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.pnlParameters)
        Me.Location = New System.Drawing.Point(89, 192)
        Me.Name = "ucRVHSCAN"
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
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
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
    Public WithEvents Label11 As System.Windows.Forms.Label
    Public WithEvents Label9 As System.Windows.Forms.Label
    Public WithEvents txtPulseDiscrete As System.Windows.Forms.TextBox
    Public WithEvents txtFieldDiscrete As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Public WithEvents txtResetPulseWidth As System.Windows.Forms.TextBox
    Public WithEvents txtResetFieldTimeOn As System.Windows.Forms.TextBox
    Public WithEvents Label14 As System.Windows.Forms.Label
    Public WithEvents Label15 As System.Windows.Forms.Label
    Public WithEvents Label16 As System.Windows.Forms.Label
    Public WithEvents Label17 As System.Windows.Forms.Label
    Public WithEvents txtResetPulse As System.Windows.Forms.TextBox
    Public WithEvents txtResetField As System.Windows.Forms.TextBox
    Public WithEvents txtPulseWidth As System.Windows.Forms.TextBox
    Public WithEvents txtFieldOnTime As System.Windows.Forms.TextBox
    Public WithEvents Label13 As System.Windows.Forms.Label
    Public WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents chkResetPulse As System.Windows.Forms.CheckBox
    Friend WithEvents chkResetField As System.Windows.Forms.CheckBox
    Friend WithEvents chkFieldOffDuringRead As System.Windows.Forms.CheckBox
    Public WithEvents txtMagnetCoolDownTime As System.Windows.Forms.TextBox
    Public WithEvents Label18 As System.Windows.Forms.Label
End Class
