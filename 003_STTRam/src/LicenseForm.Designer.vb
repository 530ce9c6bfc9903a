<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LicenseForm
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
	Public WithEvents BackDoorText As System.Windows.Forms.TextBox
	Public WithEvents _Icons_2 As System.Windows.Forms.PictureBox
	Public WithEvents _Icons_0 As System.Windows.Forms.PictureBox
	Public WithEvents _Icons_1 As System.Windows.Forms.PictureBox
	Public WithEvents OkBtn As System.Windows.Forms.Button
	Public WithEvents BackDoor As System.Windows.Forms.PictureBox
	Public WithEvents LicErrPnl As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(LicenseForm))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.BackDoorText = New System.Windows.Forms.TextBox()
		Me._Icons_2 = New System.Windows.Forms.PictureBox()
		Me._Icons_0 = New System.Windows.Forms.PictureBox()
		Me._Icons_1 = New System.Windows.Forms.PictureBox()
		Me.OkBtn = New System.Windows.Forms.Button()
		Me.BackDoor = New System.Windows.Forms.PictureBox()
		Me.LicErrPnl = New System.Windows.Forms.Label()
		CType(Me._Icons_2, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me._Icons_0, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me._Icons_1, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.BackDoor, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'BackDoorText
		'
		Me.BackDoorText.AcceptsReturn = True
		Me.BackDoorText.ImeMode = System.Windows.Forms.ImeMode.Disable
		Me.BackDoorText.Location = New System.Drawing.Point(111, 80)
		Me.BackDoorText.Name = "BackDoorText"
		Me.BackDoorText.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
		Me.BackDoorText.Size = New System.Drawing.Size(229, 23)
		Me.BackDoorText.TabIndex = 5
		'
		'_Icons_2
		'
		Me._Icons_2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me._Icons_2.Image = CType(resources.GetObject("_Icons_2.Image"), System.Drawing.Image)
		Me._Icons_2.Location = New System.Drawing.Point(168, 108)
		Me._Icons_2.Name = "_Icons_2"
		Me._Icons_2.Size = New System.Drawing.Size(34, 34)
		Me._Icons_2.TabIndex = 4
		Me._Icons_2.Visible = False
		'
		'_Icons_0
		'
		Me._Icons_0.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me._Icons_0.Image = CType(resources.GetObject("_Icons_0.Image"), System.Drawing.Image)
		Me._Icons_0.Location = New System.Drawing.Point(72, 108)
		Me._Icons_0.Name = "_Icons_0"
		Me._Icons_0.Size = New System.Drawing.Size(34, 34)
		Me._Icons_0.TabIndex = 3
		Me._Icons_0.Visible = False
		'
		'_Icons_1
		'
		Me._Icons_1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me._Icons_1.Image = CType(resources.GetObject("_Icons_1.Image"), System.Drawing.Image)
		Me._Icons_1.Location = New System.Drawing.Point(120, 108)
		Me._Icons_1.Name = "_Icons_1"
		Me._Icons_1.Size = New System.Drawing.Size(34, 34)
		Me._Icons_1.TabIndex = 2
		Me._Icons_1.Visible = False
		'
		'OkBtn
		'
		Me.OkBtn.Location = New System.Drawing.Point(400, 8)
		Me.OkBtn.Name = "OkBtn"
		Me.OkBtn.Size = New System.Drawing.Size(69, 25)
		Me.OkBtn.TabIndex = 0
		Me.OkBtn.Text = "OK"
		Me.OkBtn.UseVisualStyleBackColor = True
		'
		'BackDoor
		'
		Me.BackDoor.Image = CType(resources.GetObject("BackDoor.Image"), System.Drawing.Image)
		Me.BackDoor.Location = New System.Drawing.Point(20, 20)
		Me.BackDoor.Name = "BackDoor"
		Me.BackDoor.Size = New System.Drawing.Size(32, 32)
		Me.BackDoor.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
		Me.BackDoor.TabIndex = 1
		'
		'LicErrPnl
		'
		Me.LicErrPnl.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.LicErrPnl.Location = New System.Drawing.Point(68, 10)
		Me.LicErrPnl.Name = "LicErrPnl"
		Me.LicErrPnl.Size = New System.Drawing.Size(329, 59)
		Me.LicErrPnl.TabIndex = 6
		Me.LicErrPnl.Text = "Label1"
		'
		'LicenseForm
		'
		Me.AcceptButton = Me.OkBtn
		Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 14.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.ClientSize = New System.Drawing.Size(486, 79)
		Me.Controls.Add(Me.BackDoorText)
		Me.Controls.Add(Me._Icons_2)
		Me.Controls.Add(Me._Icons_0)
		Me.Controls.Add(Me._Icons_1)
		Me.Controls.Add(Me.OkBtn)
		Me.Controls.Add(Me.BackDoor)
		Me.Controls.Add(Me.LicErrPnl)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.KeyPreview = True
		Me.Location = New System.Drawing.Point(69, 142)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "LicenseForm"
		Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
		Me.Text = "FAST License Error"
		CType(Me._Icons_2, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me._Icons_0, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me._Icons_1, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.BackDoor, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
#End Region 
End Class
