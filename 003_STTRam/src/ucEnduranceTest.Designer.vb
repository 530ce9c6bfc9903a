Imports Quasi97

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucEnduranceTest
    Inherits Quasi97.ucGenericTestForm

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
    Public WithEvents txtMaxIterations As System.Windows.Forms.TextBox
    Public WithEvents chkDiscrete As System.Windows.Forms.CheckBox
    Public WithEvents txtDiscrete As System.Windows.Forms.TextBox
    Public WithEvents txtTo As System.Windows.Forms.TextBox
    Public WithEvents txtFrom As System.Windows.Forms.TextBox
    Public WithEvents txtInc As System.Windows.Forms.TextBox
    Public WithEvents lblcapTo As System.Windows.Forms.Label
    Public WithEvents lblCapFrom As System.Windows.Forms.Label
    Public WithEvents lblCapInc As System.Windows.Forms.Label
    Public WithEvents fmeSweep As System.Windows.Forms.GroupBox
    Public WithEvents txtVswpos As System.Windows.Forms.TextBox
    Public WithEvents txtVSwNeg As System.Windows.Forms.TextBox
    Public WithEvents txtPulseWidth As System.Windows.Forms.TextBox
    Public WithEvents txtHoffs As System.Windows.Forms.TextBox
    Public WithEvents lblCapMaxIterations As System.Windows.Forms.Label
    Public WithEvents lblCapSwPos As System.Windows.Forms.Label
    Public WithEvents lblcapSwNeg As System.Windows.Forms.Label
    Public WithEvents lblCapOnTime As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents pnlParameters As System.Windows.Forms.Panel
    Public WithEvents optPlot As System.Windows.Forms.ComboBox
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.pnlParameters = New System.Windows.Forms.Panel()
        Me.grdFailOns = New System.Windows.Forms.DataGridView()
        Me.colTest = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.EResultDataGridViewTextBoxColumn = New Quasi97.clsDGVSuggestColumn()
        Me.colStat = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.EPlotDataGridViewCheckBoxColumn = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.eStop = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.EDeltaDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.EMinDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.EMaxDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colDeltaDir = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.FailOnParamBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.chkDisplayPlots = New System.Windows.Forms.CheckBox()
        Me.txtMaxIterations = New System.Windows.Forms.TextBox()
        Me.fmeSweep = New System.Windows.Forms.GroupBox()
        Me.cmdChartControl = New System.Windows.Forms.Button()
        Me.chkDiscrete = New System.Windows.Forms.CheckBox()
        Me.txtDiscrete = New System.Windows.Forms.TextBox()
        Me.txtTo = New System.Windows.Forms.TextBox()
        Me.txtFrom = New System.Windows.Forms.TextBox()
        Me.txtInc = New System.Windows.Forms.TextBox()
        Me.lblcapTo = New System.Windows.Forms.Label()
        Me.lblCapFrom = New System.Windows.Forms.Label()
        Me.lblCapInc = New System.Windows.Forms.Label()
        Me.txtVswpos = New System.Windows.Forms.TextBox()
        Me.txtVSwNeg = New System.Windows.Forms.TextBox()
        Me.txtPulseWidth = New System.Windows.Forms.TextBox()
        Me.txtHoffs = New System.Windows.Forms.TextBox()
        Me.lblCapMaxIterations = New System.Windows.Forms.Label()
        Me.lblCapSwPos = New System.Windows.Forms.Label()
        Me.lblcapSwNeg = New System.Windows.Forms.Label()
        Me.lblCapOnTime = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.optPlot = New System.Windows.Forms.ComboBox()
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
        Me.fmeSweep.SuspendLayout()
        Me.SuspendLayout()
        '
        'tbResults
        '
        Me.tbResults.Size = New System.Drawing.Size(321, 221)
        '
        'pnlMain
        '
        Me.pnlMain.Dock = System.Windows.Forms.DockStyle.None
        Me.pnlMain.Size = New System.Drawing.Size(536, 373)
        Me.pnlMain.SplitterDistance = 209
        '
        'pnlParamResult
        '
        Me.pnlParamResult.Size = New System.Drawing.Size(323, 373)
        '
        'pnlParameters
        '
        Me.pnlParameters.AutoScroll = True
        Me.pnlParameters.AutoScrollMinSize = New System.Drawing.Size(340, 260)
        Me.pnlParameters.Controls.Add(Me.grdFailOns)
        Me.pnlParameters.Controls.Add(Me.chkDisplayPlots)
        Me.pnlParameters.Controls.Add(Me.txtMaxIterations)
        Me.pnlParameters.Controls.Add(Me.fmeSweep)
        Me.pnlParameters.Controls.Add(Me.txtVswpos)
        Me.pnlParameters.Controls.Add(Me.txtVSwNeg)
        Me.pnlParameters.Controls.Add(Me.txtPulseWidth)
        Me.pnlParameters.Controls.Add(Me.txtHoffs)
        Me.pnlParameters.Controls.Add(Me.lblCapMaxIterations)
        Me.pnlParameters.Controls.Add(Me.lblCapSwPos)
        Me.pnlParameters.Controls.Add(Me.lblcapSwNeg)
        Me.pnlParameters.Controls.Add(Me.lblCapOnTime)
        Me.pnlParameters.Controls.Add(Me.Label1)
        Me.pnlParameters.Location = New System.Drawing.Point(552, 58)
        Me.pnlParameters.Name = "pnlParameters"
        Me.pnlParameters.Size = New System.Drawing.Size(340, 260)
        Me.pnlParameters.TabIndex = 8
        '
        'grdFailOns
        '
        Me.grdFailOns.AllowUserToResizeRows = False
        Me.grdFailOns.AutoGenerateColumns = False
        Me.grdFailOns.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdFailOns.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colTest, Me.EResultDataGridViewTextBoxColumn, Me.colStat, Me.EPlotDataGridViewCheckBoxColumn, Me.eStop, Me.EDeltaDataGridViewTextBoxColumn, Me.EMinDataGridViewTextBoxColumn, Me.EMaxDataGridViewTextBoxColumn, Me.colDeltaDir})
        Me.grdFailOns.DataSource = Me.FailOnParamBindingSource
        Me.grdFailOns.Location = New System.Drawing.Point(3, 141)
        Me.grdFailOns.Name = "grdFailOns"
        Me.grdFailOns.RowHeadersWidth = 25
        Me.grdFailOns.Size = New System.Drawing.Size(328, 108)
        Me.grdFailOns.TabIndex = 41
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
        Me.eStop.HeaderText = "Enable Stop"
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
        Me.chkDisplayPlots.Location = New System.Drawing.Point(228, 46)
        Me.chkDisplayPlots.Name = "chkDisplayPlots"
        Me.chkDisplayPlots.Size = New System.Drawing.Size(100, 17)
        Me.chkDisplayPlots.TabIndex = 40
        Me.chkDisplayPlots.Text = "Display All Plots"
        Me.chkDisplayPlots.UseVisualStyleBackColor = True
        '
        'txtMaxIterations
        '
        Me.txtMaxIterations.AcceptsReturn = True
        Me.txtMaxIterations.Location = New System.Drawing.Point(262, 20)
        Me.txtMaxIterations.Name = "txtMaxIterations"
        Me.txtMaxIterations.Size = New System.Drawing.Size(69, 20)
        Me.txtMaxIterations.TabIndex = 38
        Me.txtMaxIterations.Tag = "MaxRes"
        '
        'fmeSweep
        '
        Me.fmeSweep.Controls.Add(Me.cmdChartControl)
        Me.fmeSweep.Controls.Add(Me.chkDiscrete)
        Me.fmeSweep.Controls.Add(Me.txtDiscrete)
        Me.fmeSweep.Controls.Add(Me.txtTo)
        Me.fmeSweep.Controls.Add(Me.txtFrom)
        Me.fmeSweep.Controls.Add(Me.txtInc)
        Me.fmeSweep.Controls.Add(Me.lblcapTo)
        Me.fmeSweep.Controls.Add(Me.lblCapFrom)
        Me.fmeSweep.Controls.Add(Me.lblCapInc)
        Me.fmeSweep.Location = New System.Drawing.Point(3, 69)
        Me.fmeSweep.Name = "fmeSweep"
        Me.fmeSweep.Padding = New System.Windows.Forms.Padding(0)
        Me.fmeSweep.Size = New System.Drawing.Size(328, 71)
        Me.fmeSweep.TabIndex = 17
        Me.fmeSweep.TabStop = False
        Me.fmeSweep.Text = "Sweep Number of Pulses"
        '
        'cmdChartControl
        '
        Me.cmdChartControl.Image = Global.STTRam.My.Resources.Resources.unchecked
        Me.cmdChartControl.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdChartControl.Location = New System.Drawing.Point(251, 11)
        Me.cmdChartControl.Name = "cmdChartControl"
        Me.cmdChartControl.Size = New System.Drawing.Size(74, 32)
        Me.cmdChartControl.TabIndex = 42
        Me.cmdChartControl.Text = "Chart"
        '
        'chkDiscrete
        '
        Me.chkDiscrete.Location = New System.Drawing.Point(12, 48)
        Me.chkDiscrete.Name = "chkDiscrete"
        Me.chkDiscrete.Size = New System.Drawing.Size(67, 18)
        Me.chkDiscrete.TabIndex = 22
        Me.chkDiscrete.Text = "Discrete"
        Me.chkDiscrete.UseVisualStyleBackColor = False
        '
        'txtDiscrete
        '
        Me.txtDiscrete.AcceptsReturn = True
        Me.txtDiscrete.Location = New System.Drawing.Point(85, 46)
        Me.txtDiscrete.Name = "txtDiscrete"
        Me.txtDiscrete.Size = New System.Drawing.Size(240, 20)
        Me.txtDiscrete.TabIndex = 21
        '
        'txtTo
        '
        Me.txtTo.AcceptsReturn = True
        Me.txtTo.Location = New System.Drawing.Point(97, 24)
        Me.txtTo.Name = "txtTo"
        Me.txtTo.Size = New System.Drawing.Size(49, 20)
        Me.txtTo.TabIndex = 20
        Me.txtTo.Tag = "MaxRes"
        '
        'txtFrom
        '
        Me.txtFrom.AcceptsReturn = True
        Me.txtFrom.Location = New System.Drawing.Point(12, 24)
        Me.txtFrom.Name = "txtFrom"
        Me.txtFrom.Size = New System.Drawing.Size(49, 20)
        Me.txtFrom.TabIndex = 19
        Me.txtFrom.Tag = "MaxRes"
        '
        'txtInc
        '
        Me.txtInc.AcceptsReturn = True
        Me.txtInc.Location = New System.Drawing.Point(180, 24)
        Me.txtInc.Name = "txtInc"
        Me.txtInc.Size = New System.Drawing.Size(49, 20)
        Me.txtInc.TabIndex = 18
        Me.txtInc.Tag = "MaxRes"
        '
        'lblcapTo
        '
        Me.lblcapTo.AutoSize = True
        Me.lblcapTo.Location = New System.Drawing.Point(111, 11)
        Me.lblcapTo.Name = "lblcapTo"
        Me.lblcapTo.Size = New System.Drawing.Size(20, 13)
        Me.lblcapTo.TabIndex = 25
        Me.lblcapTo.Text = "To"
        Me.lblcapTo.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblCapFrom
        '
        Me.lblCapFrom.AutoSize = True
        Me.lblCapFrom.Location = New System.Drawing.Point(24, 11)
        Me.lblCapFrom.Name = "lblCapFrom"
        Me.lblCapFrom.Size = New System.Drawing.Size(33, 13)
        Me.lblCapFrom.TabIndex = 24
        Me.lblCapFrom.Text = "From "
        Me.lblCapFrom.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblCapInc
        '
        Me.lblCapInc.AutoSize = True
        Me.lblCapInc.Location = New System.Drawing.Point(181, 11)
        Me.lblCapInc.Name = "lblCapInc"
        Me.lblCapInc.Size = New System.Drawing.Size(48, 13)
        Me.lblCapInc.TabIndex = 23
        Me.lblCapInc.Text = "Multiplier"
        Me.lblCapInc.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtVswpos
        '
        Me.txtVswpos.AcceptsReturn = True
        Me.txtVswpos.Location = New System.Drawing.Point(103, 20)
        Me.txtVswpos.Name = "txtVswpos"
        Me.txtVswpos.Size = New System.Drawing.Size(49, 20)
        Me.txtVswpos.TabIndex = 16
        '
        'txtVSwNeg
        '
        Me.txtVSwNeg.AcceptsReturn = True
        Me.txtVSwNeg.Location = New System.Drawing.Point(103, 0)
        Me.txtVSwNeg.Name = "txtVSwNeg"
        Me.txtVSwNeg.Size = New System.Drawing.Size(49, 20)
        Me.txtVSwNeg.TabIndex = 15
        Me.txtVSwNeg.Tag = "MaxRes"
        '
        'txtPulseWidth
        '
        Me.txtPulseWidth.AcceptsReturn = True
        Me.txtPulseWidth.Location = New System.Drawing.Point(262, 0)
        Me.txtPulseWidth.Name = "txtPulseWidth"
        Me.txtPulseWidth.Size = New System.Drawing.Size(49, 20)
        Me.txtPulseWidth.TabIndex = 14
        Me.txtPulseWidth.Tag = "MaxRes"
        '
        'txtHoffs
        '
        Me.txtHoffs.AcceptsReturn = True
        Me.txtHoffs.Location = New System.Drawing.Point(103, 40)
        Me.txtHoffs.Name = "txtHoffs"
        Me.txtHoffs.Size = New System.Drawing.Size(49, 20)
        Me.txtHoffs.TabIndex = 13
        Me.txtHoffs.Tag = "MaxRes"
        '
        'lblCapMaxIterations
        '
        Me.lblCapMaxIterations.AutoSize = True
        Me.lblCapMaxIterations.Location = New System.Drawing.Point(184, 23)
        Me.lblCapMaxIterations.Name = "lblCapMaxIterations"
        Me.lblCapMaxIterations.Size = New System.Drawing.Size(73, 13)
        Me.lblCapMaxIterations.TabIndex = 39
        Me.lblCapMaxIterations.Text = "Max Iterations"
        Me.lblCapMaxIterations.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblCapSwPos
        '
        Me.lblCapSwPos.AutoSize = True
        Me.lblCapSwPos.Location = New System.Drawing.Point(0, 3)
        Me.lblCapSwPos.Name = "lblCapSwPos"
        Me.lblCapSwPos.Size = New System.Drawing.Size(98, 13)
        Me.lblCapSwPos.TabIndex = 30
        Me.lblCapSwPos.Text = "Rh Pulse Amp (mV)"
        Me.lblCapSwPos.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblcapSwNeg
        '
        Me.lblcapSwNeg.AutoSize = True
        Me.lblcapSwNeg.Location = New System.Drawing.Point(3, 23)
        Me.lblcapSwNeg.Name = "lblcapSwNeg"
        Me.lblcapSwNeg.Size = New System.Drawing.Size(94, 13)
        Me.lblcapSwNeg.TabIndex = 29
        Me.lblcapSwNeg.Text = "Rl Pulse Amp (mV)"
        Me.lblcapSwNeg.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblCapOnTime
        '
        Me.lblCapOnTime.AutoSize = True
        Me.lblCapOnTime.Location = New System.Drawing.Point(173, 3)
        Me.lblCapOnTime.Name = "lblCapOnTime"
        Me.lblCapOnTime.Size = New System.Drawing.Size(84, 13)
        Me.lblCapOnTime.TabIndex = 28
        Me.lblCapOnTime.Text = "Pulse Width (us)"
        Me.lblCapOnTime.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(36, 43)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(61, 13)
        Me.Label1.TabIndex = 27
        Me.Label1.Text = "H Bias (Oe)"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'optPlot
        '
        Me.optPlot.Location = New System.Drawing.Point(0, 0)
        Me.optPlot.Name = "optPlot"
        Me.optPlot.Size = New System.Drawing.Size(121, 21)
        Me.optPlot.TabIndex = 0
        '
        'ucEnduranceTest
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.pnlParameters)
        Me.Location = New System.Drawing.Point(43, 136)
        Me.Name = "ucEnduranceTest"
        Me.Size = New System.Drawing.Size(972, 544)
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
        CType(Me.grdFailOns, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FailOnParamBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fmeSweep.ResumeLayout(False)
        Me.fmeSweep.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents chkDisplayPlots As System.Windows.Forms.CheckBox
    Friend WithEvents grdFailOns As System.Windows.Forms.DataGridView
    Friend WithEvents FailOnParamBindingSource As System.Windows.Forms.BindingSource
    Public WithEvents cmdChartControl As System.Windows.Forms.Button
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
End Class
