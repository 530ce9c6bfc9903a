<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucSinglePulse
    Inherits Quasi97.ucGenericNoGraph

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

    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents txtThreshold As System.Windows.Forms.TextBox
    Public WithEvents chkCalcErrorRate As System.Windows.Forms.CheckBox
    Public WithEvents txtResetPulseAmp As System.Windows.Forms.TextBox
    Public WithEvents txtTMR As System.Windows.Forms.TextBox
    Public WithEvents txtPulseAmp As System.Windows.Forms.TextBox
    Public WithEvents txtPulses As System.Windows.Forms.TextBox
    Public WithEvents txtPulseON As System.Windows.Forms.TextBox
    Public WithEvents txtHoffs As System.Windows.Forms.TextBox
    Public WithEvents txtAvg As System.Windows.Forms.TextBox
    Public WithEvents txtBias As System.Windows.Forms.TextBox
    Public WithEvents lblThreshold As System.Windows.Forms.Label
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents lblTMR As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents lblCapHOffs As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents lblCapTestBias As System.Windows.Forms.Label
    Public WithEvents btnStress As System.Windows.Forms.Button
    Public WithEvents pnlParameters As System.Windows.Forms.Panel
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.pnlParameters = New System.Windows.Forms.Panel
        Me.txtThreshold = New System.Windows.Forms.TextBox
        Me.chkCalcErrorRate = New System.Windows.Forms.CheckBox
        Me.txtResetPulseAmp = New System.Windows.Forms.TextBox
        Me.txtTMR = New System.Windows.Forms.TextBox
        Me.txtPulseAmp = New System.Windows.Forms.TextBox
        Me.txtPulses = New System.Windows.Forms.TextBox
        Me.txtPulseON = New System.Windows.Forms.TextBox
        Me.txtHoffs = New System.Windows.Forms.TextBox
        Me.txtAvg = New System.Windows.Forms.TextBox
        Me.txtBias = New System.Windows.Forms.TextBox
        Me.lblThreshold = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.lblTMR = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.lblCapHOffs = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.lblCapTestBias = New System.Windows.Forms.Label
        Me.btnStress = New System.Windows.Forms.Button
        CType(Me.pnlParamResultSplit, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlParamResultSplit.Panel2.SuspendLayout()
        Me.pnlParamResultSplit.SuspendLayout()
        Me.pnlParameters.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlParamResultSplit
        '
        Me.pnlParamResultSplit.Size = New System.Drawing.Size(582, 360)
        '
        'tbResults
        '
        Me.tbResults.Size = New System.Drawing.Size(254, 358)
        '
        'pnlParameters
        '
        Me.pnlParameters.AutoScroll = True
        Me.pnlParameters.AutoScrollMinSize = New System.Drawing.Size(315, 175)
        Me.pnlParameters.Controls.Add(Me.txtThreshold)
        Me.pnlParameters.Controls.Add(Me.chkCalcErrorRate)
        Me.pnlParameters.Controls.Add(Me.txtResetPulseAmp)
        Me.pnlParameters.Controls.Add(Me.txtTMR)
        Me.pnlParameters.Controls.Add(Me.txtPulseAmp)
        Me.pnlParameters.Controls.Add(Me.txtPulses)
        Me.pnlParameters.Controls.Add(Me.txtPulseON)
        Me.pnlParameters.Controls.Add(Me.txtHoffs)
        Me.pnlParameters.Controls.Add(Me.txtAvg)
        Me.pnlParameters.Controls.Add(Me.txtBias)
        Me.pnlParameters.Controls.Add(Me.lblThreshold)
        Me.pnlParameters.Controls.Add(Me.Label5)
        Me.pnlParameters.Controls.Add(Me.lblTMR)
        Me.pnlParameters.Controls.Add(Me.Label2)
        Me.pnlParameters.Controls.Add(Me.Label4)
        Me.pnlParameters.Controls.Add(Me.Label1)
        Me.pnlParameters.Controls.Add(Me.lblCapHOffs)
        Me.pnlParameters.Controls.Add(Me.Label3)
        Me.pnlParameters.Controls.Add(Me.lblCapTestBias)
        Me.pnlParameters.Controls.Add(Me.btnStress)
        Me.pnlParameters.Location = New System.Drawing.Point(634, 187)
        Me.pnlParameters.Name = "pnlParameters"
        Me.pnlParameters.Size = New System.Drawing.Size(355, 295)
        Me.pnlParameters.TabIndex = 4
        '
        'txtThreshold
        '
        Me.txtThreshold.AcceptsReturn = True
        Me.txtThreshold.Location = New System.Drawing.Point(149, 269)
        Me.txtThreshold.Name = "txtThreshold"
        Me.txtThreshold.Size = New System.Drawing.Size(57, 20)
        Me.txtThreshold.TabIndex = 34
        Me.txtThreshold.Text = "20"
        Me.txtThreshold.Visible = False
        '
        'chkCalcErrorRate
        '
        Me.chkCalcErrorRate.Location = New System.Drawing.Point(185, 58)
        Me.chkCalcErrorRate.Name = "chkCalcErrorRate"
        Me.chkCalcErrorRate.Size = New System.Drawing.Size(121, 21)
        Me.chkCalcErrorRate.TabIndex = 28
        Me.chkCalcErrorRate.Text = "Calculate Error Rate"
        Me.chkCalcErrorRate.Visible = False
        '
        'txtResetPulseAmp
        '
        Me.txtResetPulseAmp.AcceptsReturn = True
        Me.txtResetPulseAmp.Location = New System.Drawing.Point(122, 143)
        Me.txtResetPulseAmp.Name = "txtResetPulseAmp"
        Me.txtResetPulseAmp.Size = New System.Drawing.Size(57, 20)
        Me.txtResetPulseAmp.TabIndex = 26
        Me.txtResetPulseAmp.Text = "Text1"
        Me.txtResetPulseAmp.Visible = False
        '
        'txtTMR
        '
        Me.txtTMR.AcceptsReturn = True
        Me.txtTMR.Location = New System.Drawing.Point(122, 123)
        Me.txtTMR.Name = "txtTMR"
        Me.txtTMR.Size = New System.Drawing.Size(57, 20)
        Me.txtTMR.TabIndex = 24
        Me.txtTMR.Text = "Text1"
        '
        'txtPulseAmp
        '
        Me.txtPulseAmp.AcceptsReturn = True
        Me.txtPulseAmp.Location = New System.Drawing.Point(122, 23)
        Me.txtPulseAmp.Name = "txtPulseAmp"
        Me.txtPulseAmp.Size = New System.Drawing.Size(57, 20)
        Me.txtPulseAmp.TabIndex = 23
        Me.txtPulseAmp.Text = "Text1"
        '
        'txtPulses
        '
        Me.txtPulses.AcceptsReturn = True
        Me.txtPulses.Location = New System.Drawing.Point(122, 63)
        Me.txtPulses.Name = "txtPulses"
        Me.txtPulses.Size = New System.Drawing.Size(57, 20)
        Me.txtPulses.TabIndex = 19
        Me.txtPulses.Text = "Text1"
        '
        'txtPulseON
        '
        Me.txtPulseON.AcceptsReturn = True
        Me.txtPulseON.Location = New System.Drawing.Point(122, 43)
        Me.txtPulseON.Name = "txtPulseON"
        Me.txtPulseON.Size = New System.Drawing.Size(57, 20)
        Me.txtPulseON.TabIndex = 18
        Me.txtPulseON.Text = "Text1"
        '
        'txtHoffs
        '
        Me.txtHoffs.AcceptsReturn = True
        Me.txtHoffs.Location = New System.Drawing.Point(122, 103)
        Me.txtHoffs.Name = "txtHoffs"
        Me.txtHoffs.Size = New System.Drawing.Size(57, 20)
        Me.txtHoffs.TabIndex = 14
        Me.txtHoffs.Text = "Text1"
        '
        'txtAvg
        '
        Me.txtAvg.AcceptsReturn = True
        Me.txtAvg.Location = New System.Drawing.Point(122, 3)
        Me.txtAvg.Name = "txtAvg"
        Me.txtAvg.Size = New System.Drawing.Size(57, 20)
        Me.txtAvg.TabIndex = 13
        Me.txtAvg.Text = "Text1"
        '
        'txtBias
        '
        Me.txtBias.AcceptsReturn = True
        Me.txtBias.Location = New System.Drawing.Point(122, 83)
        Me.txtBias.Name = "txtBias"
        Me.txtBias.Size = New System.Drawing.Size(57, 20)
        Me.txtBias.TabIndex = 12
        Me.txtBias.Text = "Text1"
        '
        'lblThreshold
        '
        Me.lblThreshold.AutoSize = True
        Me.lblThreshold.Location = New System.Drawing.Point(32, 271)
        Me.lblThreshold.Name = "lblThreshold"
        Me.lblThreshold.Size = New System.Drawing.Size(119, 13)
        Me.lblThreshold.TabIndex = 35
        Me.lblThreshold.Text = "Override Threshold (uA)"
        Me.lblThreshold.Visible = False
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(4, 146)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(112, 13)
        Me.Label5.TabIndex = 27
        Me.Label5.Text = "Reset Pulse Amp (mV)"
        Me.Label5.Visible = False
        '
        'lblTMR
        '
        Me.lblTMR.AutoSize = True
        Me.lblTMR.Location = New System.Drawing.Point(85, 126)
        Me.lblTMR.Name = "lblTMR"
        Me.lblTMR.Size = New System.Drawing.Size(31, 13)
        Me.lblTMR.TabIndex = 25
        Me.lblTMR.Text = "TMR"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(10, 26)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(106, 13)
        Me.Label2.TabIndex = 22
        Me.Label2.Text = "Pulse Amplitude (mV)"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(56, 66)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(60, 13)
        Me.Label4.TabIndex = 21
        Me.Label4.Text = "# of Pulses"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(32, 46)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(84, 13)
        Me.Label1.TabIndex = 20
        Me.Label1.Text = "Pulse Width (us)"
        '
        'lblCapHOffs
        '
        Me.lblCapHOffs.AutoSize = True
        Me.lblCapHOffs.Location = New System.Drawing.Point(55, 106)
        Me.lblCapHOffs.Name = "lblCapHOffs"
        Me.lblCapHOffs.Size = New System.Drawing.Size(61, 13)
        Me.lblCapHOffs.TabIndex = 17
        Me.lblCapHOffs.Text = "H Bias (Oe)"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(64, 6)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(52, 13)
        Me.Label3.TabIndex = 16
        Me.Label3.Text = "Averages"
        '
        'lblCapTestBias
        '
        Me.lblCapTestBias.AutoSize = True
        Me.lblCapTestBias.Location = New System.Drawing.Point(55, 86)
        Me.lblCapTestBias.Name = "lblCapTestBias"
        Me.lblCapTestBias.Size = New System.Drawing.Size(61, 13)
        Me.lblCapTestBias.TabIndex = 15
        Me.lblCapTestBias.Text = "V Bias (mV)"
        '
        'btnStress
        '
        Me.btnStress.Image = My.Resources.Resources.unchecked
        Me.btnStress.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnStress.Location = New System.Drawing.Point(185, 6)
        Me.btnStress.Name = "btnStress"
        Me.btnStress.Size = New System.Drawing.Size(120, 36)
        Me.btnStress.TabIndex = 11
        Me.btnStress.Text = "Stress"
        '
        'ucSinglePulse
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.pnlParameters)
        Me.Location = New System.Drawing.Point(101, 108)
        Me.Name = "ucSinglePulse"
        Me.Size = New System.Drawing.Size(1038, 536)
        Me.Controls.SetChildIndex(Me.pnlParameters, 0)
        Me.pnlParamResultSplit.Panel2.ResumeLayout(False)
        CType(Me.pnlParamResultSplit, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlParamResultSplit.ResumeLayout(False)
        Me.pnlParameters.ResumeLayout(False)
        Me.pnlParameters.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
