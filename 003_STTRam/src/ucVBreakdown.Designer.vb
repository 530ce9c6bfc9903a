<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucVBreakdown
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

    Private components As System.ComponentModel.IContainer

    Public WithEvents TxtStressDelay As System.Windows.Forms.TextBox
    Public WithEvents cmbDevice As System.Windows.Forms.ComboBox
    Public WithEvents _optTestOption_0 As System.Windows.Forms.RadioButton
    Public WithEvents _optTestOption_1 As System.Windows.Forms.RadioButton
    Public WithEvents txtFrom As System.Windows.Forms.TextBox
    Public WithEvents txtTo As System.Windows.Forms.TextBox
    Public WithEvents txtInc As System.Windows.Forms.TextBox
    Public WithEvents lblCapFrom As System.Windows.Forms.Label
    Public WithEvents lblcapTo As System.Windows.Forms.Label
    Public WithEvents lblCapInc As System.Windows.Forms.Label
    Public WithEvents frmSweep As System.Windows.Forms.GroupBox
    Public WithEvents txtStressTime As System.Windows.Forms.TextBox
    Public WithEvents txtTestBias As System.Windows.Forms.TextBox
    Public WithEvents txtStressBias As System.Windows.Forms.TextBox
    Public WithEvents txtCycles As System.Windows.Forms.TextBox
    Public WithEvents lblCapStressBias As System.Windows.Forms.Label
    Public WithEvents lblcapCycles As System.Windows.Forms.Label
    Public WithEvents frmCycle As System.Windows.Forms.GroupBox
    Public WithEvents txtResetField As System.Windows.Forms.TextBox
    Public WithEvents txtStressField As System.Windows.Forms.TextBox
    Public WithEvents LblStressDelay As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents btnStress As System.Windows.Forms.Button
    Public WithEvents lblCapStressTime As System.Windows.Forms.Label
    Public WithEvents lblcapTestBias As System.Windows.Forms.Label
    Public WithEvents lblResetField As System.Windows.Forms.Label
    Public WithEvents lblCapStressField As System.Windows.Forms.Label
    Public WithEvents pnlParameters As System.Windows.Forms.Panel
    Public WithEvents optPlot As System.Windows.Forms.ComboBox
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.pnlParameters = New System.Windows.Forms.Panel
        Me.grdFailOns = New System.Windows.Forms.DataGridView
        Me.colTest = New System.Windows.Forms.DataGridViewComboBoxColumn
        Me.EResultDataGridViewTextBoxColumn = New Quasi97.clsDGVSuggestColumn
        Me.colStat = New System.Windows.Forms.DataGridViewComboBoxColumn
        Me.EPlotDataGridViewCheckBoxColumn = New System.Windows.Forms.DataGridViewCheckBoxColumn
        Me.eStop = New System.Windows.Forms.DataGridViewCheckBoxColumn
        Me.EDeltaDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.EMinDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.EMaxDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colDeltaDir = New System.Windows.Forms.DataGridViewComboBoxColumn
        Me.FailOnParamBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.chkDisplayPlots = New System.Windows.Forms.CheckBox
        Me.TxtStressDelay = New System.Windows.Forms.TextBox
        Me.cmbDevice = New System.Windows.Forms.ComboBox
        Me._optTestOption_0 = New System.Windows.Forms.RadioButton
        Me._optTestOption_1 = New System.Windows.Forms.RadioButton
        Me.frmSweep = New System.Windows.Forms.GroupBox
        Me.txtFrom = New System.Windows.Forms.TextBox
        Me.txtTo = New System.Windows.Forms.TextBox
        Me.txtInc = New System.Windows.Forms.TextBox
        Me.lblCapFrom = New System.Windows.Forms.Label
        Me.lblcapTo = New System.Windows.Forms.Label
        Me.lblCapInc = New System.Windows.Forms.Label
        Me.txtStressTime = New System.Windows.Forms.TextBox
        Me.txtTestBias = New System.Windows.Forms.TextBox
        Me.frmCycle = New System.Windows.Forms.GroupBox
        Me.txtStressBias = New System.Windows.Forms.TextBox
        Me.txtCycles = New System.Windows.Forms.TextBox
        Me.lblCapStressBias = New System.Windows.Forms.Label
        Me.lblcapCycles = New System.Windows.Forms.Label
        Me.txtResetField = New System.Windows.Forms.TextBox
        Me.txtStressField = New System.Windows.Forms.TextBox
        Me.LblStressDelay = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.btnStress = New System.Windows.Forms.Button
        Me.lblCapStressTime = New System.Windows.Forms.Label
        Me.lblcapTestBias = New System.Windows.Forms.Label
        Me.lblResetField = New System.Windows.Forms.Label
        Me.lblCapStressField = New System.Windows.Forms.Label
        Me.optPlot = New System.Windows.Forms.ComboBox
        Me.ChkAlternatePolarity = New System.Windows.Forms.CheckBox
        CType(Me.pnlMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlMain.Panel1.SuspendLayout()
        Me.pnlMain.Panel2.SuspendLayout()
        Me.pnlMain.SuspendLayout()
        CType(Me.pnlParamResult, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlParamResult.Panel2.SuspendLayout()
        Me.pnlParamResult.SuspendLayout()
        Me.pnlParameters.SuspendLayout()
        CType(Me.grdFailOns, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FailOnParamBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.frmSweep.SuspendLayout()
        Me.frmCycle.SuspendLayout()
        Me.SuspendLayout()
        '
        'tbResults
        '
        Me.tbResults.Size = New System.Drawing.Size(321, 166)
        '
        'pnlMain
        '
        Me.pnlMain.Dock = System.Windows.Forms.DockStyle.None
        Me.pnlMain.Size = New System.Drawing.Size(446, 318)
        Me.pnlMain.SplitterDistance = 119
        '
        'pnlParamResult
        '
        Me.pnlParamResult.Size = New System.Drawing.Size(323, 318)
        '
        'pnlParameters
        '
        Me.pnlParameters.AutoScroll = True
        Me.pnlParameters.AutoScrollMinSize = New System.Drawing.Size(370, 314)
        Me.pnlParameters.Controls.Add(Me.grdFailOns)
        Me.pnlParameters.Controls.Add(Me.chkDisplayPlots)
        Me.pnlParameters.Controls.Add(Me.TxtStressDelay)
        Me.pnlParameters.Controls.Add(Me.cmbDevice)
        Me.pnlParameters.Controls.Add(Me._optTestOption_0)
        Me.pnlParameters.Controls.Add(Me._optTestOption_1)
        Me.pnlParameters.Controls.Add(Me.frmSweep)
        Me.pnlParameters.Controls.Add(Me.txtStressTime)
        Me.pnlParameters.Controls.Add(Me.txtTestBias)
        Me.pnlParameters.Controls.Add(Me.frmCycle)
        Me.pnlParameters.Controls.Add(Me.txtResetField)
        Me.pnlParameters.Controls.Add(Me.txtStressField)
        Me.pnlParameters.Controls.Add(Me.LblStressDelay)
        Me.pnlParameters.Controls.Add(Me.Label1)
        Me.pnlParameters.Controls.Add(Me.btnStress)
        Me.pnlParameters.Controls.Add(Me.lblCapStressTime)
        Me.pnlParameters.Controls.Add(Me.lblcapTestBias)
        Me.pnlParameters.Controls.Add(Me.lblResetField)
        Me.pnlParameters.Controls.Add(Me.lblCapStressField)
        Me.pnlParameters.Location = New System.Drawing.Point(364, 42)
        Me.pnlParameters.Name = "pnlParameters"
        Me.pnlParameters.Size = New System.Drawing.Size(371, 344)
        Me.pnlParameters.TabIndex = 8
        '
        'grdFailOns
        '
        Me.grdFailOns.AllowUserToResizeRows = False
        Me.grdFailOns.AutoGenerateColumns = False
        Me.grdFailOns.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdFailOns.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colTest, Me.EResultDataGridViewTextBoxColumn, Me.colStat, Me.EPlotDataGridViewCheckBoxColumn, Me.eStop, Me.EDeltaDataGridViewTextBoxColumn, Me.EMinDataGridViewTextBoxColumn, Me.EMaxDataGridViewTextBoxColumn, Me.colDeltaDir})
        Me.grdFailOns.DataSource = Me.FailOnParamBindingSource
        Me.grdFailOns.Location = New System.Drawing.Point(3, 190)
        Me.grdFailOns.Name = "grdFailOns"
        Me.grdFailOns.RowHeadersWidth = 25
        Me.grdFailOns.Size = New System.Drawing.Size(358, 147)
        Me.grdFailOns.TabIndex = 50
        '
        'colTest
        '
        Me.colTest.DataPropertyName = "eTest"
        Me.colTest.DisplayStyleForCurrentCellOnly = True
        Me.colTest.HeaderText = "Test"
        Me.colTest.Name = "colTest"
        Me.colTest.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.colTest.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        '
        'EResultDataGridViewTextBoxColumn
        '
        Me.EResultDataGridViewTextBoxColumn.DataPropertyName = "eResult"
        Me.EResultDataGridViewTextBoxColumn.HeaderText = "Result"
        Me.EResultDataGridViewTextBoxColumn.Name = "EResultDataGridViewTextBoxColumn"
        Me.EResultDataGridViewTextBoxColumn.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.EResultDataGridViewTextBoxColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        '
        'colStat
        '
        Me.colStat.DataPropertyName = "eStat"
        Me.colStat.DisplayStyleForCurrentCellOnly = True
        Me.colStat.HeaderText = "Stat"
        Me.colStat.Name = "colStat"
        Me.colStat.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.colStat.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.colStat.Width = 50
        '
        'EPlotDataGridViewCheckBoxColumn
        '
        Me.EPlotDataGridViewCheckBoxColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader
        Me.EPlotDataGridViewCheckBoxColumn.DataPropertyName = "ePlot"
        Me.EPlotDataGridViewCheckBoxColumn.HeaderText = "Plot"
        Me.EPlotDataGridViewCheckBoxColumn.Name = "EPlotDataGridViewCheckBoxColumn"
        Me.EPlotDataGridViewCheckBoxColumn.Width = 31
        '
        'eStop
        '
        Me.eStop.DataPropertyName = "eStop"
        Me.eStop.HeaderText = "StopOnFail"
        Me.eStop.Name = "eStop"
        '
        'EDeltaDataGridViewTextBoxColumn
        '
        Me.EDeltaDataGridViewTextBoxColumn.DataPropertyName = "eDelta"
        Me.EDeltaDataGridViewTextBoxColumn.HeaderText = "Delta"
        Me.EDeltaDataGridViewTextBoxColumn.Name = "EDeltaDataGridViewTextBoxColumn"
        Me.EDeltaDataGridViewTextBoxColumn.Width = 50
        '
        'EMinDataGridViewTextBoxColumn
        '
        Me.EMinDataGridViewTextBoxColumn.DataPropertyName = "eMin"
        Me.EMinDataGridViewTextBoxColumn.HeaderText = "Min"
        Me.EMinDataGridViewTextBoxColumn.Name = "EMinDataGridViewTextBoxColumn"
        Me.EMinDataGridViewTextBoxColumn.Width = 50
        '
        'EMaxDataGridViewTextBoxColumn
        '
        Me.EMaxDataGridViewTextBoxColumn.DataPropertyName = "eMax"
        Me.EMaxDataGridViewTextBoxColumn.HeaderText = "Max"
        Me.EMaxDataGridViewTextBoxColumn.Name = "EMaxDataGridViewTextBoxColumn"
        Me.EMaxDataGridViewTextBoxColumn.Width = 50
        '
        'colDeltaDir
        '
        Me.colDeltaDir.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader
        Me.colDeltaDir.DataPropertyName = "DeltaDir"
        Me.colDeltaDir.DisplayStyleForCurrentCellOnly = True
        Me.colDeltaDir.HeaderText = "DeltaDir"
        Me.colDeltaDir.Items.AddRange(New Object() {"Abs", "Pos", "Neg"})
        Me.colDeltaDir.Name = "colDeltaDir"
        Me.colDeltaDir.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.colDeltaDir.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.colDeltaDir.Width = 70
        '
        'FailOnParamBindingSource
        '
        Me.FailOnParamBindingSource.DataSource = GetType(FailOnParam)
        '
        'chkDisplayPlots
        '
        Me.chkDisplayPlots.AutoSize = True
        Me.chkDisplayPlots.Location = New System.Drawing.Point(259, 141)
        Me.chkDisplayPlots.Name = "chkDisplayPlots"
        Me.chkDisplayPlots.Size = New System.Drawing.Size(100, 17)
        Me.chkDisplayPlots.TabIndex = 49
        Me.chkDisplayPlots.Text = "Display All Plots"
        Me.chkDisplayPlots.UseVisualStyleBackColor = True
        '
        'TxtStressDelay
        '
        Me.TxtStressDelay.AcceptsReturn = True
        Me.TxtStressDelay.Location = New System.Drawing.Point(304, 115)
        Me.TxtStressDelay.Name = "TxtStressDelay"
        Me.TxtStressDelay.Size = New System.Drawing.Size(57, 20)
        Me.TxtStressDelay.TabIndex = 48
        '
        'cmbDevice
        '
        Me.cmbDevice.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDevice.Items.AddRange(New Object() {"Read", "Aux", "ELGA", "ELGB", "ELGC", "ELGD"})
        Me.cmbDevice.Location = New System.Drawing.Point(68, 4)
        Me.cmbDevice.Name = "cmbDevice"
        Me.cmbDevice.Size = New System.Drawing.Size(91, 21)
        Me.cmbDevice.TabIndex = 46
        '
        '_optTestOption_0
        '
        Me._optTestOption_0.Checked = True
        Me._optTestOption_0.Location = New System.Drawing.Point(9, 25)
        Me._optTestOption_0.Name = "_optTestOption_0"
        Me._optTestOption_0.Size = New System.Drawing.Size(84, 18)
        Me._optTestOption_0.TabIndex = 31
        Me._optTestOption_0.TabStop = True
        Me._optTestOption_0.Text = "Sweep Test"
        Me._optTestOption_0.UseVisualStyleBackColor = False
        '
        '_optTestOption_1
        '
        Me._optTestOption_1.Location = New System.Drawing.Point(9, 125)
        Me._optTestOption_1.Name = "_optTestOption_1"
        Me._optTestOption_1.Size = New System.Drawing.Size(72, 18)
        Me._optTestOption_1.TabIndex = 30
        Me._optTestOption_1.TabStop = True
        Me._optTestOption_1.Text = "Cycle Test"
        Me._optTestOption_1.UseVisualStyleBackColor = False
        '
        'frmSweep
        '
        Me.frmSweep.Controls.Add(Me.ChkAlternatePolarity)
        Me.frmSweep.Controls.Add(Me.txtFrom)
        Me.frmSweep.Controls.Add(Me.txtTo)
        Me.frmSweep.Controls.Add(Me.txtInc)
        Me.frmSweep.Controls.Add(Me.lblCapFrom)
        Me.frmSweep.Controls.Add(Me.lblcapTo)
        Me.frmSweep.Controls.Add(Me.lblCapInc)
        Me.frmSweep.Location = New System.Drawing.Point(15, 25)
        Me.frmSweep.Name = "frmSweep"
        Me.frmSweep.Padding = New System.Windows.Forms.Padding(0)
        Me.frmSweep.Size = New System.Drawing.Size(133, 95)
        Me.frmSweep.TabIndex = 23
        Me.frmSweep.TabStop = False
        '
        'txtFrom
        '
        Me.txtFrom.AcceptsReturn = True
        Me.txtFrom.Location = New System.Drawing.Point(78, 13)
        Me.txtFrom.Name = "txtFrom"
        Me.txtFrom.Size = New System.Drawing.Size(46, 20)
        Me.txtFrom.TabIndex = 26
        Me.txtFrom.Tag = "From"
        '
        'txtTo
        '
        Me.txtTo.AcceptsReturn = True
        Me.txtTo.Location = New System.Drawing.Point(78, 33)
        Me.txtTo.Name = "txtTo"
        Me.txtTo.Size = New System.Drawing.Size(46, 20)
        Me.txtTo.TabIndex = 25
        Me.txtTo.Tag = "To"
        '
        'txtInc
        '
        Me.txtInc.AcceptsReturn = True
        Me.txtInc.Location = New System.Drawing.Point(78, 53)
        Me.txtInc.Name = "txtInc"
        Me.txtInc.Size = New System.Drawing.Size(46, 20)
        Me.txtInc.TabIndex = 24
        Me.txtInc.Tag = "LowInc"
        '
        'lblCapFrom
        '
        Me.lblCapFrom.AutoSize = True
        Me.lblCapFrom.Location = New System.Drawing.Point(18, 16)
        Me.lblCapFrom.Name = "lblCapFrom"
        Me.lblCapFrom.Size = New System.Drawing.Size(54, 13)
        Me.lblCapFrom.TabIndex = 29
        Me.lblCapFrom.Text = "From (mV)"
        Me.lblCapFrom.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblcapTo
        '
        Me.lblcapTo.AutoSize = True
        Me.lblcapTo.Location = New System.Drawing.Point(28, 36)
        Me.lblcapTo.Name = "lblcapTo"
        Me.lblcapTo.Size = New System.Drawing.Size(44, 13)
        Me.lblcapTo.TabIndex = 28
        Me.lblcapTo.Text = "To (mV)"
        Me.lblcapTo.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblCapInc
        '
        Me.lblCapInc.AutoSize = True
        Me.lblCapInc.Location = New System.Drawing.Point(26, 55)
        Me.lblCapInc.Name = "lblCapInc"
        Me.lblCapInc.Size = New System.Drawing.Size(46, 13)
        Me.lblCapInc.TabIndex = 27
        Me.lblCapInc.Text = "Inc (mV)"
        Me.lblCapInc.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtStressTime
        '
        Me.txtStressTime.AcceptsReturn = True
        Me.txtStressTime.Location = New System.Drawing.Point(304, 95)
        Me.txtStressTime.Name = "txtStressTime"
        Me.txtStressTime.Size = New System.Drawing.Size(57, 20)
        Me.txtStressTime.TabIndex = 22
        '
        'txtTestBias
        '
        Me.txtTestBias.AcceptsReturn = True
        Me.txtTestBias.Location = New System.Drawing.Point(304, 55)
        Me.txtTestBias.Name = "txtTestBias"
        Me.txtTestBias.Size = New System.Drawing.Size(57, 20)
        Me.txtTestBias.TabIndex = 21
        Me.txtTestBias.Tag = "Test Bias"
        '
        'frmCycle
        '
        Me.frmCycle.Controls.Add(Me.txtStressBias)
        Me.frmCycle.Controls.Add(Me.txtCycles)
        Me.frmCycle.Controls.Add(Me.lblCapStressBias)
        Me.frmCycle.Controls.Add(Me.lblcapCycles)
        Me.frmCycle.Location = New System.Drawing.Point(15, 125)
        Me.frmCycle.Name = "frmCycle"
        Me.frmCycle.Padding = New System.Windows.Forms.Padding(0)
        Me.frmCycle.Size = New System.Drawing.Size(133, 58)
        Me.frmCycle.TabIndex = 16
        Me.frmCycle.TabStop = False
        '
        'txtStressBias
        '
        Me.txtStressBias.AcceptsReturn = True
        Me.txtStressBias.Location = New System.Drawing.Point(84, 35)
        Me.txtStressBias.Name = "txtStressBias"
        Me.txtStressBias.Size = New System.Drawing.Size(46, 20)
        Me.txtStressBias.TabIndex = 18
        '
        'txtCycles
        '
        Me.txtCycles.AcceptsReturn = True
        Me.txtCycles.Location = New System.Drawing.Point(84, 15)
        Me.txtCycles.Name = "txtCycles"
        Me.txtCycles.Size = New System.Drawing.Size(46, 20)
        Me.txtCycles.TabIndex = 17
        '
        'lblCapStressBias
        '
        Me.lblCapStressBias.AutoSize = True
        Me.lblCapStressBias.Location = New System.Drawing.Point(21, 36)
        Me.lblCapStressBias.Name = "lblCapStressBias"
        Me.lblCapStressBias.Size = New System.Drawing.Size(51, 13)
        Me.lblCapStressBias.TabIndex = 20
        Me.lblCapStressBias.Text = "Bias (mV)"
        '
        'lblcapCycles
        '
        Me.lblcapCycles.AutoSize = True
        Me.lblcapCycles.Location = New System.Drawing.Point(34, 18)
        Me.lblcapCycles.Name = "lblcapCycles"
        Me.lblcapCycles.Size = New System.Drawing.Size(38, 13)
        Me.lblcapCycles.TabIndex = 19
        Me.lblcapCycles.Text = "Cycles"
        '
        'txtResetField
        '
        Me.txtResetField.AcceptsReturn = True
        Me.txtResetField.Location = New System.Drawing.Point(304, 35)
        Me.txtResetField.Name = "txtResetField"
        Me.txtResetField.Size = New System.Drawing.Size(57, 20)
        Me.txtResetField.TabIndex = 13
        Me.txtResetField.Text = "Text1"
        '
        'txtStressField
        '
        Me.txtStressField.AcceptsReturn = True
        Me.txtStressField.Location = New System.Drawing.Point(304, 75)
        Me.txtStressField.Name = "txtStressField"
        Me.txtStressField.Size = New System.Drawing.Size(57, 20)
        Me.txtStressField.TabIndex = 9
        '
        'LblStressDelay
        '
        Me.LblStressDelay.AutoSize = True
        Me.LblStressDelay.Location = New System.Drawing.Point(218, 118)
        Me.LblStressDelay.Name = "LblStressDelay"
        Me.LblStressDelay.Size = New System.Drawing.Size(80, 13)
        Me.LblStressDelay.TabIndex = 47
        Me.LblStressDelay.Text = "Stress Delay (s)"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(16, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(46, 13)
        Me.Label1.TabIndex = 45
        Me.Label1.Text = "Channel"
        '
        'btnStress
        '
        Me.btnStress.Image = My.Resources.Resources.unchecked
        Me.btnStress.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnStress.Location = New System.Drawing.Point(211, 2)
        Me.btnStress.Name = "btnStress"
        Me.btnStress.Size = New System.Drawing.Size(150, 27)
        Me.btnStress.TabIndex = 44
        Me.btnStress.Text = "Stress"
        '
        'lblCapStressTime
        '
        Me.lblCapStressTime.AutoSize = True
        Me.lblCapStressTime.Location = New System.Drawing.Point(222, 98)
        Me.lblCapStressTime.Name = "lblCapStressTime"
        Me.lblCapStressTime.Size = New System.Drawing.Size(76, 13)
        Me.lblCapStressTime.TabIndex = 36
        Me.lblCapStressTime.Text = "Stress Time (s)"
        '
        'lblcapTestBias
        '
        Me.lblcapTestBias.AutoSize = True
        Me.lblcapTestBias.Location = New System.Drawing.Point(223, 58)
        Me.lblcapTestBias.Name = "lblcapTestBias"
        Me.lblcapTestBias.Size = New System.Drawing.Size(75, 13)
        Me.lblcapTestBias.TabIndex = 35
        Me.lblcapTestBias.Text = "Test Bias (mV)"
        '
        'lblResetField
        '
        Me.lblResetField.AutoSize = True
        Me.lblResetField.Location = New System.Drawing.Point(198, 38)
        Me.lblResetField.Name = "lblResetField"
        Me.lblResetField.Size = New System.Drawing.Size(100, 13)
        Me.lblResetField.TabIndex = 34
        Me.lblResetField.Text = "Reset Field Hh (Oe)"
        '
        'lblCapStressField
        '
        Me.lblCapStressField.AutoSize = True
        Me.lblCapStressField.Location = New System.Drawing.Point(214, 78)
        Me.lblCapStressField.Name = "lblCapStressField"
        Me.lblCapStressField.Size = New System.Drawing.Size(84, 13)
        Me.lblCapStressField.TabIndex = 33
        Me.lblCapStressField.Text = "Stress Field (Oe)"
        '
        'optPlot
        '
        Me.optPlot.Location = New System.Drawing.Point(0, 0)
        Me.optPlot.Name = "optPlot"
        Me.optPlot.Size = New System.Drawing.Size(121, 21)
        Me.optPlot.TabIndex = 0
        '
        'ChkAlternatePolarity
        '
        Me.ChkAlternatePolarity.AutoSize = True
        Me.ChkAlternatePolarity.Location = New System.Drawing.Point(24, 74)
        Me.ChkAlternatePolarity.Name = "ChkAlternatePolarity"
        Me.ChkAlternatePolarity.Size = New System.Drawing.Size(105, 17)
        Me.ChkAlternatePolarity.TabIndex = 30
        Me.ChkAlternatePolarity.Text = "Alternate Polarity"
        Me.ChkAlternatePolarity.UseVisualStyleBackColor = True
        '
        'ucVBreakdown
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.pnlParameters)
        Me.Location = New System.Drawing.Point(29, 170)
        Me.Name = "ucVBreakdown"
        Me.Size = New System.Drawing.Size(763, 406)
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
        Me.pnlParameters.PerformLayout()
        CType(Me.grdFailOns, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FailOnParamBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        Me.frmSweep.ResumeLayout(False)
        Me.frmSweep.PerformLayout()
        Me.frmCycle.ResumeLayout(False)
        Me.frmCycle.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents chkDisplayPlots As System.Windows.Forms.CheckBox
    Friend WithEvents FailOnParamBindingSource As System.Windows.Forms.BindingSource
    Friend WithEvents grdFailOns As System.Windows.Forms.DataGridView
    Friend WithEvents EEnableDataGridViewCheckBoxColumn As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents colTest As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents EResultDataGridViewTextBoxColumn As Quasi97.clsDGVSuggestColumn
    Friend WithEvents colStat As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents EPlotDataGridViewCheckBoxColumn As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents eStop As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents EDeltaDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents EMinDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents EMaxDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colDeltaDir As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents ChkAlternatePolarity As System.Windows.Forms.CheckBox
End Class
