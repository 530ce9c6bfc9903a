<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmChartControl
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
    Public WithEvents _txtManualMinMax_3 As System.Windows.Forms.TextBox
    Public WithEvents _cmdPlus_3 As System.Windows.Forms.Button
    Public WithEvents _cmdMinus_3 As System.Windows.Forms.Button
    Public WithEvents _chkManualMinMax_2 As System.Windows.Forms.CheckBox
    Public WithEvents _txtManualMinMax_2 As System.Windows.Forms.TextBox
    Public WithEvents _cmdPlus_2 As System.Windows.Forms.Button
    Public WithEvents _cmdMinus_2 As System.Windows.Forms.Button
    Public WithEvents _txtManualMinMax_1 As System.Windows.Forms.TextBox
    Public WithEvents _cmdPlus_1 As System.Windows.Forms.Button
    Public WithEvents _cmdMinus_1 As System.Windows.Forms.Button
    Public WithEvents _chkManualMinMax_0 As System.Windows.Forms.CheckBox
    Public WithEvents _txtManualMinMax_0 As System.Windows.Forms.TextBox
    Public WithEvents _cmdPlus_0 As System.Windows.Forms.Button
    Public WithEvents _cmdMinus_0 As System.Windows.Forms.Button
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    '
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmChartControl))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me._txtManualMinMax_3 = New System.Windows.Forms.TextBox()
        Me._cmdPlus_3 = New System.Windows.Forms.Button()
        Me._cmdMinus_3 = New System.Windows.Forms.Button()
        Me._chkManualMinMax_2 = New System.Windows.Forms.CheckBox()
        Me._txtManualMinMax_2 = New System.Windows.Forms.TextBox()
        Me._cmdPlus_2 = New System.Windows.Forms.Button()
        Me._cmdMinus_2 = New System.Windows.Forms.Button()
        Me._txtManualMinMax_1 = New System.Windows.Forms.TextBox()
        Me._cmdPlus_1 = New System.Windows.Forms.Button()
        Me._cmdMinus_1 = New System.Windows.Forms.Button()
        Me._chkManualMinMax_0 = New System.Windows.Forms.CheckBox()
        Me._txtManualMinMax_0 = New System.Windows.Forms.TextBox()
        Me._cmdPlus_0 = New System.Windows.Forms.Button()
        Me._cmdMinus_0 = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        '_txtManualMinMax_3
        '
        Me._txtManualMinMax_3.AcceptsReturn = True
        Me._txtManualMinMax_3.Enabled = False
        Me._txtManualMinMax_3.Location = New System.Drawing.Point(162, 80)
        Me._txtManualMinMax_3.Name = "_txtManualMinMax_3"
        Me._txtManualMinMax_3.Size = New System.Drawing.Size(55, 19)
        Me._txtManualMinMax_3.TabIndex = 13
        Me._txtManualMinMax_3.Text = "0"
        '
        '_cmdPlus_3
        '
        Me._cmdPlus_3.Enabled = False
        Me._cmdPlus_3.Location = New System.Drawing.Point(122, 80)
        Me._cmdPlus_3.Name = "_cmdPlus_3"
        Me._cmdPlus_3.Size = New System.Drawing.Size(33, 19)
        Me._cmdPlus_3.TabIndex = 12
        Me._cmdPlus_3.Text = "+"
        Me._cmdPlus_3.UseVisualStyleBackColor = True
        '
        '_cmdMinus_3
        '
        Me._cmdMinus_3.Enabled = False
        Me._cmdMinus_3.Location = New System.Drawing.Point(90, 80)
        Me._cmdMinus_3.Name = "_cmdMinus_3"
        Me._cmdMinus_3.Size = New System.Drawing.Size(33, 19)
        Me._cmdMinus_3.TabIndex = 11
        Me._cmdMinus_3.Text = "-"
        Me._cmdMinus_3.UseVisualStyleBackColor = True
        '
        '_chkManualMinMax_2
        '
        Me._chkManualMinMax_2.Location = New System.Drawing.Point(2, 63)
        Me._chkManualMinMax_2.Name = "_chkManualMinMax_2"
        Me._chkManualMinMax_2.Size = New System.Drawing.Size(47, 17)
        Me._chkManualMinMax_2.TabIndex = 10
        Me._chkManualMinMax_2.Text = "Fix Y"
        Me._chkManualMinMax_2.UseVisualStyleBackColor = False
        '
        '_txtManualMinMax_2
        '
        Me._txtManualMinMax_2.AcceptsReturn = True
        Me._txtManualMinMax_2.Enabled = False
        Me._txtManualMinMax_2.Location = New System.Drawing.Point(162, 58)
        Me._txtManualMinMax_2.Name = "_txtManualMinMax_2"
        Me._txtManualMinMax_2.Size = New System.Drawing.Size(55, 19)
        Me._txtManualMinMax_2.TabIndex = 9
        Me._txtManualMinMax_2.Text = "0"
        '
        '_cmdPlus_2
        '
        Me._cmdPlus_2.Enabled = False
        Me._cmdPlus_2.Location = New System.Drawing.Point(122, 58)
        Me._cmdPlus_2.Name = "_cmdPlus_2"
        Me._cmdPlus_2.Size = New System.Drawing.Size(33, 19)
        Me._cmdPlus_2.TabIndex = 8
        Me._cmdPlus_2.Text = "+"
        Me._cmdPlus_2.UseVisualStyleBackColor = True
        '
        '_cmdMinus_2
        '
        Me._cmdMinus_2.Enabled = False
        Me._cmdMinus_2.Location = New System.Drawing.Point(90, 58)
        Me._cmdMinus_2.Name = "_cmdMinus_2"
        Me._cmdMinus_2.Size = New System.Drawing.Size(33, 19)
        Me._cmdMinus_2.TabIndex = 7
        Me._cmdMinus_2.Text = "-"
        Me._cmdMinus_2.UseVisualStyleBackColor = True
        '
        '_txtManualMinMax_1
        '
        Me._txtManualMinMax_1.AcceptsReturn = True
        Me._txtManualMinMax_1.Enabled = False
        Me._txtManualMinMax_1.Location = New System.Drawing.Point(162, 36)
        Me._txtManualMinMax_1.Name = "_txtManualMinMax_1"
        Me._txtManualMinMax_1.Size = New System.Drawing.Size(55, 19)
        Me._txtManualMinMax_1.TabIndex = 6
        Me._txtManualMinMax_1.Text = "0"
        '
        '_cmdPlus_1
        '
        Me._cmdPlus_1.Enabled = False
        Me._cmdPlus_1.Location = New System.Drawing.Point(122, 36)
        Me._cmdPlus_1.Name = "_cmdPlus_1"
        Me._cmdPlus_1.Size = New System.Drawing.Size(33, 19)
        Me._cmdPlus_1.TabIndex = 5
        Me._cmdPlus_1.Text = "+"
        Me._cmdPlus_1.UseVisualStyleBackColor = True
        '
        '_cmdMinus_1
        '
        Me._cmdMinus_1.Enabled = False
        Me._cmdMinus_1.Location = New System.Drawing.Point(90, 36)
        Me._cmdMinus_1.Name = "_cmdMinus_1"
        Me._cmdMinus_1.Size = New System.Drawing.Size(33, 19)
        Me._cmdMinus_1.TabIndex = 4
        Me._cmdMinus_1.Text = "-"
        Me._cmdMinus_1.UseVisualStyleBackColor = True
        '
        '_chkManualMinMax_0
        '
        Me._chkManualMinMax_0.Location = New System.Drawing.Point(2, 24)
        Me._chkManualMinMax_0.Name = "_chkManualMinMax_0"
        Me._chkManualMinMax_0.Size = New System.Drawing.Size(45, 17)
        Me._chkManualMinMax_0.TabIndex = 3
        Me._chkManualMinMax_0.Text = "Fix X"
        Me._chkManualMinMax_0.UseVisualStyleBackColor = False
        '
        '_txtManualMinMax_0
        '
        Me._txtManualMinMax_0.AcceptsReturn = True
        Me._txtManualMinMax_0.Enabled = False
        Me._txtManualMinMax_0.Location = New System.Drawing.Point(162, 14)
        Me._txtManualMinMax_0.Name = "_txtManualMinMax_0"
        Me._txtManualMinMax_0.Size = New System.Drawing.Size(55, 19)
        Me._txtManualMinMax_0.TabIndex = 2
        Me._txtManualMinMax_0.Text = "0"
        '
        '_cmdPlus_0
        '
        Me._cmdPlus_0.Enabled = False
        Me._cmdPlus_0.Location = New System.Drawing.Point(122, 14)
        Me._cmdPlus_0.Name = "_cmdPlus_0"
        Me._cmdPlus_0.Size = New System.Drawing.Size(33, 19)
        Me._cmdPlus_0.TabIndex = 1
        Me._cmdPlus_0.Text = "+"
        Me._cmdPlus_0.UseVisualStyleBackColor = True
        '
        '_cmdMinus_0
        '
        Me._cmdMinus_0.Enabled = False
        Me._cmdMinus_0.Location = New System.Drawing.Point(90, 14)
        Me._cmdMinus_0.Name = "_cmdMinus_0"
        Me._cmdMinus_0.Size = New System.Drawing.Size(33, 19)
        Me._cmdMinus_0.TabIndex = 0
        Me._cmdMinus_0.Text = "-"
        Me._cmdMinus_0.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(47, 39)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(37, 13)
        Me.Label4.TabIndex = 18
        Me.Label4.Text = "Max X"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(50, 61)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(34, 13)
        Me.Label3.TabIndex = 17
        Me.Label3.Text = "Min Y"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(47, 83)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(37, 13)
        Me.Label2.TabIndex = 16
        Me.Label2.Text = "Max Y"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(50, 17)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(34, 13)
        Me.Label1.TabIndex = 15
        Me.Label1.Text = "Min X"
        '
        'frmChartControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(234, 112)
        Me.Controls.Add(Me._txtManualMinMax_3)
        Me.Controls.Add(Me._cmdPlus_3)
        Me.Controls.Add(Me._cmdMinus_3)
        Me.Controls.Add(Me._chkManualMinMax_2)
        Me.Controls.Add(Me._txtManualMinMax_2)
        Me.Controls.Add(Me._cmdPlus_2)
        Me.Controls.Add(Me._cmdMinus_2)
        Me.Controls.Add(Me._txtManualMinMax_1)
        Me.Controls.Add(Me._cmdPlus_1)
        Me.Controls.Add(Me._cmdMinus_1)
        Me.Controls.Add(Me._chkManualMinMax_0)
        Me.Controls.Add(Me._txtManualMinMax_0)
        Me.Controls.Add(Me._cmdPlus_0)
        Me.Controls.Add(Me._cmdMinus_0)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(4, 23)
        Me.Name = "frmChartControl"
        Me.Text = "Chart Scale Control"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region 
End Class
