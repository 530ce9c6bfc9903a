<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFit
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
	Public WithEvents grfData As Gigasoft.ProEssentials.Pesgo
    Public WithEvents ScrollPanel3 As System.Windows.Forms.Panel
    Public WithEvents cmdParamMinus As System.Windows.Forms.Button
    Public WithEvents cmdParamPlus As System.Windows.Forms.Button
    Public WithEvents cmbParamSet As System.Windows.Forms.ComboBox
    Public WithEvents txtDelaymS As System.Windows.Forms.TextBox
    Public WithEvents chkStep As System.Windows.Forms.CheckBox
    Public WithEvents chkLog As System.Windows.Forms.CheckBox
    Public WithEvents chkApproxJacob As System.Windows.Forms.CheckBox
    Public WithEvents cmdSave As System.Windows.Forms.Button
    Public WithEvents cmdPlotOnly As System.Windows.Forms.Button
    Public WithEvents cmdRedoFit As System.Windows.Forms.Button
    Public WithEvents cmdErrorClear As System.Windows.Forms.Button
    Public WithEvents cmdAddFit As System.Windows.Forms.Button
    Public WithEvents cmdClearPlot As System.Windows.Forms.Button
    Public WithEvents cmdResetPlot As System.Windows.Forms.Button
    Public WithEvents cmbCurrentFit As System.Windows.Forms.ComboBox
    Public WithEvents txtFitAlias As System.Windows.Forms.TextBox
    Public WithEvents cmbFitType As System.Windows.Forms.ComboBox
    Public WithEvents cmdLoadCSV As System.Windows.Forms.Button
    Public WithEvents grdFitParams As System.Windows.Forms.DataGridView
    Public WithEvents lblParameterSet As System.Windows.Forms.Label
    Public WithEvents lblCapDelay As System.Windows.Forms.Label
    Public WithEvents lblTestTime As System.Windows.Forms.Label
    Public WithEvents lblCapCurrentFit As System.Windows.Forms.Label
    Public WithEvents lblCapFitAlias As System.Windows.Forms.Label
    Public WithEvents lblCapFitType As System.Windows.Forms.Label
    Public WithEvents ScrollPanel2 As System.Windows.Forms.Panel
    Public WithEvents lstErrors As System.Windows.Forms.ListBox
    Public WithEvents ScrollPanel1 As System.Windows.Forms.Panel
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmFit))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ScrollPanel3 = New System.Windows.Forms.Panel()
        Me.grfData = New Gigasoft.ProEssentials.Pesgo()
        Me.ScrollPanel2 = New System.Windows.Forms.Panel()
        Me.cmdParamMinus = New System.Windows.Forms.Button()
        Me.cmdParamPlus = New System.Windows.Forms.Button()
        Me.cmbParamSet = New System.Windows.Forms.ComboBox()
        Me.txtDelaymS = New System.Windows.Forms.TextBox()
        Me.chkStep = New System.Windows.Forms.CheckBox()
        Me.chkLog = New System.Windows.Forms.CheckBox()
        Me.chkApproxJacob = New System.Windows.Forms.CheckBox()
        Me.cmdSave = New System.Windows.Forms.Button()
        Me.cmdPlotOnly = New System.Windows.Forms.Button()
        Me.cmdRedoFit = New System.Windows.Forms.Button()
        Me.cmdErrorClear = New System.Windows.Forms.Button()
        Me.cmdAddFit = New System.Windows.Forms.Button()
        Me.cmdClearPlot = New System.Windows.Forms.Button()
        Me.cmdResetPlot = New System.Windows.Forms.Button()
        Me.cmbCurrentFit = New System.Windows.Forms.ComboBox()
        Me.txtFitAlias = New System.Windows.Forms.TextBox()
        Me.cmbFitType = New System.Windows.Forms.ComboBox()
        Me.cmdLoadCSV = New System.Windows.Forms.Button()
        Me.grdFitParams = New System.Windows.Forms.DataGridView()
        Me.lblParameterSet = New System.Windows.Forms.Label()
        Me.lblCapDelay = New System.Windows.Forms.Label()
        Me.lblTestTime = New System.Windows.Forms.Label()
        Me.lblCapCurrentFit = New System.Windows.Forms.Label()
        Me.lblCapFitAlias = New System.Windows.Forms.Label()
        Me.lblCapFitType = New System.Windows.Forms.Label()
        Me.ScrollPanel1 = New System.Windows.Forms.Panel()
        Me.lstErrors = New System.Windows.Forms.ListBox()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer()
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        CType(Me.grdFitParams, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        Me.SuspendLayout()
        '
        'ScrollPanel3
        '
        Me.ScrollPanel3.Location = New System.Drawing.Point(282, 136)
        Me.ScrollPanel3.Name = "ScrollPanel3"
        Me.ScrollPanel3.Size = New System.Drawing.Size(557, 408)
        Me.ScrollPanel3.TabIndex = 3
        '
        'grfData
        '
        Me.grfData.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grfData.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grfData.Location = New System.Drawing.Point(0, 0)
        Me.grfData.Name = "grfData"
        Me.grfData.Size = New System.Drawing.Size(588, 401)
        Me.grfData.TabIndex = 30
        '
        'ScrollPanel2
        '
        Me.ScrollPanel2.Location = New System.Drawing.Point(2, 2)
        Me.ScrollPanel2.Name = "ScrollPanel2"
        Me.ScrollPanel2.Size = New System.Drawing.Size(273, 542)
        Me.ScrollPanel2.TabIndex = 2
        '
        'cmdParamMinus
        '
        Me.cmdParamMinus.BackColor = System.Drawing.SystemColors.Control
        Me.cmdParamMinus.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdParamMinus.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdParamMinus.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdParamMinus.Location = New System.Drawing.Point(194, 121)
        Me.cmdParamMinus.Name = "cmdParamMinus"
        Me.cmdParamMinus.Size = New System.Drawing.Size(20, 21)
        Me.cmdParamMinus.TabIndex = 29
        Me.cmdParamMinus.Text = "-"
        Me.cmdParamMinus.UseVisualStyleBackColor = True
        '
        'cmdParamPlus
        '
        Me.cmdParamPlus.BackColor = System.Drawing.SystemColors.Control
        Me.cmdParamPlus.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdParamPlus.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdParamPlus.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdParamPlus.Location = New System.Drawing.Point(215, 121)
        Me.cmdParamPlus.Name = "cmdParamPlus"
        Me.cmdParamPlus.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdParamPlus.Size = New System.Drawing.Size(20, 21)
        Me.cmdParamPlus.TabIndex = 28
        Me.cmdParamPlus.Text = "+"
        Me.cmdParamPlus.UseVisualStyleBackColor = True
        '
        'cmbParamSet
        '
        Me.cmbParamSet.BackColor = System.Drawing.SystemColors.Window
        Me.cmbParamSet.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbParamSet.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbParamSet.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbParamSet.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbParamSet.Location = New System.Drawing.Point(91, 120)
        Me.cmbParamSet.Name = "cmbParamSet"
        Me.cmbParamSet.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbParamSet.Size = New System.Drawing.Size(97, 22)
        Me.cmbParamSet.TabIndex = 27
        '
        'txtDelaymS
        '
        Me.txtDelaymS.AcceptsReturn = True
        Me.txtDelaymS.BackColor = System.Drawing.SystemColors.Window
        Me.txtDelaymS.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtDelaymS.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDelaymS.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtDelaymS.Location = New System.Drawing.Point(10, 419)
        Me.txtDelaymS.MaxLength = 0
        Me.txtDelaymS.Name = "txtDelaymS"
        Me.txtDelaymS.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtDelaymS.Size = New System.Drawing.Size(61, 20)
        Me.txtDelaymS.TabIndex = 25
        Me.txtDelaymS.Text = "100"
        '
        'chkStep
        '
        Me.chkStep.AutoSize = True
        Me.chkStep.BackColor = System.Drawing.SystemColors.Control
        Me.chkStep.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkStep.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkStep.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkStep.Location = New System.Drawing.Point(10, 479)
        Me.chkStep.Name = "chkStep"
        Me.chkStep.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkStep.Size = New System.Drawing.Size(95, 18)
        Me.chkStep.TabIndex = 23
        Me.chkStep.Text = "Plot Each Step"
        Me.chkStep.UseVisualStyleBackColor = False
        '
        'chkLog
        '
        Me.chkLog.AutoSize = True
        Me.chkLog.BackColor = System.Drawing.SystemColors.Control
        Me.chkLog.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkLog.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkLog.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkLog.Location = New System.Drawing.Point(10, 461)
        Me.chkLog.Name = "chkLog"
        Me.chkLog.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkLog.Size = New System.Drawing.Size(151, 18)
        Me.chkLog.TabIndex = 22
        Me.chkLog.Text = "Log Jacobian (debugging)"
        Me.chkLog.UseVisualStyleBackColor = False
        '
        'chkApproxJacob
        '
        Me.chkApproxJacob.AutoSize = True
        Me.chkApproxJacob.BackColor = System.Drawing.SystemColors.Control
        Me.chkApproxJacob.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkApproxJacob.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkApproxJacob.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkApproxJacob.Location = New System.Drawing.Point(10, 443)
        Me.chkApproxJacob.Name = "chkApproxJacob"
        Me.chkApproxJacob.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkApproxJacob.Size = New System.Drawing.Size(182, 18)
        Me.chkApproxJacob.TabIndex = 21
        Me.chkApproxJacob.Text = "Numeric Jacobian Approximation"
        Me.chkApproxJacob.UseVisualStyleBackColor = False
        '
        'cmdSave
        '
        Me.cmdSave.BackColor = System.Drawing.SystemColors.Control
        Me.cmdSave.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdSave.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSave.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdSave.Image = CType(resources.GetObject("cmdSave.Image"), System.Drawing.Image)
        Me.cmdSave.Location = New System.Drawing.Point(198, 461)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdSave.Size = New System.Drawing.Size(41, 36)
        Me.cmdSave.TabIndex = 20
        Me.cmdSave.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdSave.UseVisualStyleBackColor = True
        '
        'cmdPlotOnly
        '
        Me.cmdPlotOnly.BackColor = System.Drawing.SystemColors.Control
        Me.cmdPlotOnly.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdPlotOnly.Enabled = False
        Me.cmdPlotOnly.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdPlotOnly.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdPlotOnly.Location = New System.Drawing.Point(161, 402)
        Me.cmdPlotOnly.Name = "cmdPlotOnly"
        Me.cmdPlotOnly.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdPlotOnly.Size = New System.Drawing.Size(81, 23)
        Me.cmdPlotOnly.TabIndex = 19
        Me.cmdPlotOnly.Text = "Plot Function"
        Me.cmdPlotOnly.UseVisualStyleBackColor = True
        '
        'cmdRedoFit
        '
        Me.cmdRedoFit.BackColor = System.Drawing.SystemColors.Control
        Me.cmdRedoFit.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdRedoFit.Enabled = False
        Me.cmdRedoFit.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdRedoFit.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdRedoFit.Location = New System.Drawing.Point(91, 402)
        Me.cmdRedoFit.Name = "cmdRedoFit"
        Me.cmdRedoFit.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdRedoFit.Size = New System.Drawing.Size(64, 23)
        Me.cmdRedoFit.TabIndex = 17
        Me.cmdRedoFit.Text = "Redo Fit"
        Me.cmdRedoFit.UseVisualStyleBackColor = True
        '
        'cmdErrorClear
        '
        Me.cmdErrorClear.BackColor = System.Drawing.SystemColors.Control
        Me.cmdErrorClear.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdErrorClear.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdErrorClear.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdErrorClear.Location = New System.Drawing.Point(123, 3)
        Me.cmdErrorClear.Name = "cmdErrorClear"
        Me.cmdErrorClear.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdErrorClear.Size = New System.Drawing.Size(119, 22)
        Me.cmdErrorClear.TabIndex = 16
        Me.cmdErrorClear.Text = "Clear"
        Me.cmdErrorClear.UseVisualStyleBackColor = True
        '
        'cmdAddFit
        '
        Me.cmdAddFit.BackColor = System.Drawing.SystemColors.Control
        Me.cmdAddFit.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdAddFit.Enabled = False
        Me.cmdAddFit.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAddFit.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAddFit.Location = New System.Drawing.Point(91, 376)
        Me.cmdAddFit.Name = "cmdAddFit"
        Me.cmdAddFit.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdAddFit.Size = New System.Drawing.Size(151, 23)
        Me.cmdAddFit.TabIndex = 10
        Me.cmdAddFit.Text = "Add Fit"
        Me.cmdAddFit.UseVisualStyleBackColor = True
        '
        'cmdClearPlot
        '
        Me.cmdClearPlot.BackColor = System.Drawing.SystemColors.Control
        Me.cmdClearPlot.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdClearPlot.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdClearPlot.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdClearPlot.Location = New System.Drawing.Point(123, 27)
        Me.cmdClearPlot.Name = "cmdClearPlot"
        Me.cmdClearPlot.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdClearPlot.Size = New System.Drawing.Size(119, 23)
        Me.cmdClearPlot.TabIndex = 9
        Me.cmdClearPlot.Text = "Clear Results"
        Me.cmdClearPlot.UseVisualStyleBackColor = True
        '
        'cmdResetPlot
        '
        Me.cmdResetPlot.BackColor = System.Drawing.SystemColors.Control
        Me.cmdResetPlot.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdResetPlot.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdResetPlot.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdResetPlot.Location = New System.Drawing.Point(3, 27)
        Me.cmdResetPlot.Name = "cmdResetPlot"
        Me.cmdResetPlot.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdResetPlot.Size = New System.Drawing.Size(117, 23)
        Me.cmdResetPlot.TabIndex = 8
        Me.cmdResetPlot.Text = "Reset Plot"
        Me.cmdResetPlot.UseVisualStyleBackColor = True
        '
        'cmbCurrentFit
        '
        Me.cmbCurrentFit.BackColor = System.Drawing.SystemColors.Window
        Me.cmbCurrentFit.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbCurrentFit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbCurrentFit.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbCurrentFit.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbCurrentFit.Items.AddRange(New Object() {"New Fit", "Show All"})
        Me.cmbCurrentFit.Location = New System.Drawing.Point(91, 56)
        Me.cmbCurrentFit.Name = "cmbCurrentFit"
        Me.cmbCurrentFit.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbCurrentFit.Size = New System.Drawing.Size(147, 22)
        Me.cmbCurrentFit.TabIndex = 7
        '
        'txtFitAlias
        '
        Me.txtFitAlias.AcceptsReturn = True
        Me.txtFitAlias.BackColor = System.Drawing.SystemColors.Window
        Me.txtFitAlias.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtFitAlias.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtFitAlias.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtFitAlias.Location = New System.Drawing.Point(91, 78)
        Me.txtFitAlias.MaxLength = 0
        Me.txtFitAlias.Name = "txtFitAlias"
        Me.txtFitAlias.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtFitAlias.Size = New System.Drawing.Size(147, 20)
        Me.txtFitAlias.TabIndex = 6
        '
        'cmbFitType
        '
        Me.cmbFitType.BackColor = System.Drawing.SystemColors.Window
        Me.cmbFitType.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbFitType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFitType.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbFitType.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbFitType.Items.AddRange(New Object() {"Lin ax+b", "Lin ax2+bx+c", "NonLin ax+b", "NonLin ax2+bx+c", "Gauss", "Gauss2", "Sin(ax+b)+cx+d"})
        Me.cmbFitType.Location = New System.Drawing.Point(91, 98)
        Me.cmbFitType.Name = "cmbFitType"
        Me.cmbFitType.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbFitType.Size = New System.Drawing.Size(147, 22)
        Me.cmbFitType.TabIndex = 5
        '
        'cmdLoadCSV
        '
        Me.cmdLoadCSV.BackColor = System.Drawing.SystemColors.Control
        Me.cmdLoadCSV.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdLoadCSV.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdLoadCSV.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdLoadCSV.Location = New System.Drawing.Point(3, 3)
        Me.cmdLoadCSV.Name = "cmdLoadCSV"
        Me.cmdLoadCSV.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdLoadCSV.Size = New System.Drawing.Size(117, 23)
        Me.cmdLoadCSV.TabIndex = 4
        Me.cmdLoadCSV.Text = "Load Raw Data"
        Me.cmdLoadCSV.UseVisualStyleBackColor = True
        '
        'grdFitParams
        '
        Me.grdFitParams.AllowUserToAddRows = False
        Me.grdFitParams.AllowUserToDeleteRows = False
        Me.grdFitParams.AllowUserToResizeRows = False
        Me.grdFitParams.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column1, Me.Column2, Me.Column3})
        Me.grdFitParams.Location = New System.Drawing.Point(7, 145)
        Me.grdFitParams.Name = "grdFitParams"
        Me.grdFitParams.RowHeadersVisible = False
        Me.grdFitParams.Size = New System.Drawing.Size(235, 228)
        Me.grdFitParams.TabIndex = 11
        '
        'lblParameterSet
        '
        Me.lblParameterSet.AutoSize = True
        Me.lblParameterSet.BackColor = System.Drawing.SystemColors.Control
        Me.lblParameterSet.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblParameterSet.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblParameterSet.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblParameterSet.Location = New System.Drawing.Point(17, 123)
        Me.lblParameterSet.Name = "lblParameterSet"
        Me.lblParameterSet.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblParameterSet.Size = New System.Drawing.Size(62, 14)
        Me.lblParameterSet.TabIndex = 26
        Me.lblParameterSet.Text = "Parameters"
        '
        'lblCapDelay
        '
        Me.lblCapDelay.AutoSize = True
        Me.lblCapDelay.BackColor = System.Drawing.SystemColors.Control
        Me.lblCapDelay.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCapDelay.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCapDelay.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCapDelay.Location = New System.Drawing.Point(9, 402)
        Me.lblCapDelay.Name = "lblCapDelay"
        Me.lblCapDelay.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCapDelay.Size = New System.Drawing.Size(34, 14)
        Me.lblCapDelay.TabIndex = 24
        Me.lblCapDelay.Text = "Delay"
        '
        'lblTestTime
        '
        Me.lblTestTime.BackColor = System.Drawing.SystemColors.Window
        Me.lblTestTime.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblTestTime.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblTestTime.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTestTime.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblTestTime.Location = New System.Drawing.Point(7, 379)
        Me.lblTestTime.Name = "lblTestTime"
        Me.lblTestTime.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblTestTime.Size = New System.Drawing.Size(71, 18)
        Me.lblTestTime.TabIndex = 18
        Me.lblTestTime.Text = "ms"
        '
        'lblCapCurrentFit
        '
        Me.lblCapCurrentFit.AutoSize = True
        Me.lblCapCurrentFit.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCapCurrentFit.Location = New System.Drawing.Point(17, 59)
        Me.lblCapCurrentFit.Name = "lblCapCurrentFit"
        Me.lblCapCurrentFit.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCapCurrentFit.Size = New System.Drawing.Size(55, 13)
        Me.lblCapCurrentFit.TabIndex = 14
        Me.lblCapCurrentFit.Text = "Current Fit"
        '
        'lblCapFitAlias
        '
        Me.lblCapFitAlias.AutoSize = True
        Me.lblCapFitAlias.BackColor = System.Drawing.SystemColors.Control
        Me.lblCapFitAlias.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCapFitAlias.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCapFitAlias.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCapFitAlias.Location = New System.Drawing.Point(17, 81)
        Me.lblCapFitAlias.Name = "lblCapFitAlias"
        Me.lblCapFitAlias.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCapFitAlias.Size = New System.Drawing.Size(31, 14)
        Me.lblCapFitAlias.TabIndex = 13
        Me.lblCapFitAlias.Text = "Alias"
        '
        'lblCapFitType
        '
        Me.lblCapFitType.AutoSize = True
        Me.lblCapFitType.BackColor = System.Drawing.SystemColors.Control
        Me.lblCapFitType.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCapFitType.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCapFitType.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCapFitType.Location = New System.Drawing.Point(17, 101)
        Me.lblCapFitType.Name = "lblCapFitType"
        Me.lblCapFitType.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCapFitType.Size = New System.Drawing.Size(44, 14)
        Me.lblCapFitType.TabIndex = 12
        Me.lblCapFitType.Text = "Fit Type"
        '
        'ScrollPanel1
        '
        Me.ScrollPanel1.Location = New System.Drawing.Point(282, 2)
        Me.ScrollPanel1.Name = "ScrollPanel1"
        Me.ScrollPanel1.Size = New System.Drawing.Size(557, 127)
        Me.ScrollPanel1.TabIndex = 1
        '
        'lstErrors
        '
        Me.lstErrors.BackColor = System.Drawing.SystemColors.Window
        Me.lstErrors.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstErrors.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstErrors.Location = New System.Drawing.Point(0, 0)
        Me.lstErrors.Name = "lstErrors"
        Me.lstErrors.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstErrors.Size = New System.Drawing.Size(588, 98)
        Me.lstErrors.TabIndex = 15
        '
        'SplitContainer1
        '
        Me.SplitContainer1.BackColor = System.Drawing.SystemColors.Window
        Me.SplitContainer1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.BackColor = System.Drawing.SystemColors.Control
        Me.SplitContainer1.Panel1.Controls.Add(Me.grfData)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.BackColor = System.Drawing.SystemColors.Control
        Me.SplitContainer1.Panel2.Controls.Add(Me.lstErrors)
        Me.SplitContainer1.Size = New System.Drawing.Size(590, 507)
        Me.SplitContainer1.SplitterDistance = 403
        Me.SplitContainer1.TabIndex = 31
        '
        'SplitContainer2
        '
        Me.SplitContainer2.BackColor = System.Drawing.SystemColors.Window
        Me.SplitContainer2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer2.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer2.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer2.Name = "SplitContainer2"
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.BackColor = System.Drawing.SystemColors.Control
        Me.SplitContainer2.Panel1.Controls.Add(Me.cmdErrorClear)
        Me.SplitContainer2.Panel1.Controls.Add(Me.cmdParamMinus)
        Me.SplitContainer2.Panel1.Controls.Add(Me.lblCapFitType)
        Me.SplitContainer2.Panel1.Controls.Add(Me.cmdParamPlus)
        Me.SplitContainer2.Panel1.Controls.Add(Me.lblCapFitAlias)
        Me.SplitContainer2.Panel1.Controls.Add(Me.cmbParamSet)
        Me.SplitContainer2.Panel1.Controls.Add(Me.lblCapCurrentFit)
        Me.SplitContainer2.Panel1.Controls.Add(Me.txtDelaymS)
        Me.SplitContainer2.Panel1.Controls.Add(Me.lblTestTime)
        Me.SplitContainer2.Panel1.Controls.Add(Me.chkStep)
        Me.SplitContainer2.Panel1.Controls.Add(Me.lblCapDelay)
        Me.SplitContainer2.Panel1.Controls.Add(Me.chkLog)
        Me.SplitContainer2.Panel1.Controls.Add(Me.lblParameterSet)
        Me.SplitContainer2.Panel1.Controls.Add(Me.chkApproxJacob)
        Me.SplitContainer2.Panel1.Controls.Add(Me.grdFitParams)
        Me.SplitContainer2.Panel1.Controls.Add(Me.cmdSave)
        Me.SplitContainer2.Panel1.Controls.Add(Me.cmdLoadCSV)
        Me.SplitContainer2.Panel1.Controls.Add(Me.cmdPlotOnly)
        Me.SplitContainer2.Panel1.Controls.Add(Me.cmbFitType)
        Me.SplitContainer2.Panel1.Controls.Add(Me.cmdRedoFit)
        Me.SplitContainer2.Panel1.Controls.Add(Me.txtFitAlias)
        Me.SplitContainer2.Panel1.Controls.Add(Me.cmbCurrentFit)
        Me.SplitContainer2.Panel1.Controls.Add(Me.cmdAddFit)
        Me.SplitContainer2.Panel1.Controls.Add(Me.cmdResetPlot)
        Me.SplitContainer2.Panel1.Controls.Add(Me.cmdClearPlot)
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.BackColor = System.Drawing.SystemColors.Control
        Me.SplitContainer2.Panel2.Controls.Add(Me.SplitContainer1)
        Me.SplitContainer2.Size = New System.Drawing.Size(841, 507)
        Me.SplitContainer2.SplitterDistance = 247
        Me.SplitContainer2.TabIndex = 32
        '
        'Column1
        '
        Me.Column1.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.Column1.DataPropertyName = "Param"
        Me.Column1.HeaderText = "Param"
        Me.Column1.Name = "Column1"
        Me.Column1.ReadOnly = True
        '
        'Column2
        '
        Me.Column2.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.Column2.DataPropertyName = "Guess"
        Me.Column2.HeaderText = "Guess"
        Me.Column2.Name = "Column2"
        '
        'Column3
        '
        Me.Column3.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.Column3.DataPropertyName = "Fit"
        Me.Column3.HeaderText = "Fit"
        Me.Column3.Name = "Column3"
        Me.Column3.ReadOnly = True
        '
        'frmFit
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(841, 507)
        Me.Controls.Add(Me.SplitContainer2)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(4, 23)
        Me.Name = "frmFit"
        Me.Text = "Fit Utility NET"
        CType(Me.grdFitParams, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel1.PerformLayout()
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
#End Region
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents SplitContainer2 As System.Windows.Forms.SplitContainer
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column3 As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
