<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucNormMagFldDiag
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ucNormMagFldDiag))
        Me.txtCalibFile = New System.Windows.Forms.TextBox()
        Me.ttpObj = New System.Windows.Forms.ToolTip(Me.components)
        Me.chkFwdCalc = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnOpenCalibFile = New System.Windows.Forms.Button()
        Me.ofdObj = New System.Windows.Forms.OpenFileDialog()
        Me.btnOpenAndCalc = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.btnCalc = New System.Windows.Forms.Button()
        Me.txtAdjX = New System.Windows.Forms.TextBox()
        Me.txtYValue = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.txtXValue = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.txtBwdRight = New System.Windows.Forms.TextBox()
        Me.txtFwdRight = New System.Windows.Forms.TextBox()
        Me.txtBwdLeft = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtBwdRightR2 = New System.Windows.Forms.TextBox()
        Me.txtBwdLinearR2 = New System.Windows.Forms.TextBox()
        Me.txtFwdRightR2 = New System.Windows.Forms.TextBox()
        Me.txtBwdLeftR2 = New System.Windows.Forms.TextBox()
        Me.txtFwdLinearR2 = New System.Windows.Forms.TextBox()
        Me.txtFwdLeftR2 = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.txtFwdLeft = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtBwdLinear = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtFwdLinear = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.chkAppNorm = New System.Windows.Forms.CheckBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.txtFwdFrom = New System.Windows.Forms.TextBox()
        Me.txtFwdTo = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.txtBwdTo = New System.Windows.Forms.TextBox()
        Me.txtBwdFrom = New System.Windows.Forms.TextBox()
        Me.GroupBox1.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'txtCalibFile
        '
        Me.txtCalibFile.Location = New System.Drawing.Point(92, 12)
        Me.txtCalibFile.Name = "txtCalibFile"
        Me.txtCalibFile.Size = New System.Drawing.Size(298, 20)
        Me.txtCalibFile.TabIndex = 1
        '
        'chkFwdCalc
        '
        Me.chkFwdCalc.AutoSize = True
        Me.chkFwdCalc.Checked = True
        Me.chkFwdCalc.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkFwdCalc.Location = New System.Drawing.Point(459, 243)
        Me.chkFwdCalc.Name = "chkFwdCalc"
        Me.chkFwdCalc.Size = New System.Drawing.Size(64, 17)
        Me.chkFwdCalc.TabIndex = 35
        Me.chkFwdCalc.Text = "Forward"
        Me.ttpObj.SetToolTip(Me.chkFwdCalc, "Checked: use Forward equations.  Unchecked: use Backward equations")
        Me.chkFwdCalc.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(11, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(75, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Calibration File"
        '
        'btnOpenCalibFile
        '
        Me.btnOpenCalibFile.AutoSize = True
        Me.btnOpenCalibFile.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnOpenCalibFile.Location = New System.Drawing.Point(396, 6)
        Me.btnOpenCalibFile.Name = "btnOpenCalibFile"
        Me.btnOpenCalibFile.Size = New System.Drawing.Size(34, 30)
        Me.btnOpenCalibFile.TabIndex = 2
        Me.btnOpenCalibFile.Text = "..."
        Me.btnOpenCalibFile.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.btnOpenCalibFile.UseVisualStyleBackColor = True
        '
        'ofdObj
        '
        Me.ofdObj.Filter = "csv files (*.csv)|*.csv|All files (*.*)|*.*"
        '
        'btnOpenAndCalc
        '
        Me.btnOpenAndCalc.AutoSize = True
        Me.btnOpenAndCalc.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnOpenAndCalc.Location = New System.Drawing.Point(92, 38)
        Me.btnOpenAndCalc.Name = "btnOpenAndCalc"
        Me.btnOpenAndCalc.Size = New System.Drawing.Size(180, 42)
        Me.btnOpenAndCalc.TabIndex = 3
        Me.btnOpenAndCalc.Text = "Open File and Calc Coeff"
        Me.btnOpenAndCalc.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label15)
        Me.GroupBox1.Controls.Add(Me.Label16)
        Me.GroupBox1.Controls.Add(Me.txtBwdTo)
        Me.GroupBox1.Controls.Add(Me.txtBwdFrom)
        Me.GroupBox1.Controls.Add(Me.Label14)
        Me.GroupBox1.Controls.Add(Me.Label13)
        Me.GroupBox1.Controls.Add(Me.Label12)
        Me.GroupBox1.Controls.Add(Me.chkFwdCalc)
        Me.GroupBox1.Controls.Add(Me.btnCalc)
        Me.GroupBox1.Controls.Add(Me.txtAdjX)
        Me.GroupBox1.Controls.Add(Me.txtYValue)
        Me.GroupBox1.Controls.Add(Me.Label10)
        Me.GroupBox1.Controls.Add(Me.txtXValue)
        Me.GroupBox1.Controls.Add(Me.Label11)
        Me.GroupBox1.Controls.Add(Me.Label9)
        Me.GroupBox1.Controls.Add(Me.PictureBox1)
        Me.GroupBox1.Controls.Add(Me.txtBwdRight)
        Me.GroupBox1.Controls.Add(Me.txtFwdRight)
        Me.GroupBox1.Controls.Add(Me.txtBwdLeft)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.txtBwdRightR2)
        Me.GroupBox1.Controls.Add(Me.txtBwdLinearR2)
        Me.GroupBox1.Controls.Add(Me.txtFwdRightR2)
        Me.GroupBox1.Controls.Add(Me.txtBwdLeftR2)
        Me.GroupBox1.Controls.Add(Me.txtFwdLinearR2)
        Me.GroupBox1.Controls.Add(Me.txtFwdTo)
        Me.GroupBox1.Controls.Add(Me.txtFwdFrom)
        Me.GroupBox1.Controls.Add(Me.txtFwdLeftR2)
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Controls.Add(Me.txtFwdLeft)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.txtBwdLinear)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.txtFwdLinear)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Location = New System.Drawing.Point(14, 86)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(581, 283)
        Me.GroupBox1.TabIndex = 5
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Equations"
        '
        'btnCalc
        '
        Me.btnCalc.Location = New System.Drawing.Point(459, 187)
        Me.btnCalc.Name = "btnCalc"
        Me.btnCalc.Size = New System.Drawing.Size(75, 23)
        Me.btnCalc.TabIndex = 30
        Me.btnCalc.Text = "&Calculate"
        Me.btnCalc.UseVisualStyleBackColor = True
        '
        'txtAdjX
        '
        Me.txtAdjX.Location = New System.Drawing.Point(353, 215)
        Me.txtAdjX.Name = "txtAdjX"
        Me.txtAdjX.ReadOnly = True
        Me.txtAdjX.Size = New System.Drawing.Size(100, 20)
        Me.txtAdjX.TabIndex = 32
        '
        'txtYValue
        '
        Me.txtYValue.Location = New System.Drawing.Point(353, 241)
        Me.txtYValue.Name = "txtYValue"
        Me.txtYValue.ReadOnly = True
        Me.txtYValue.Size = New System.Drawing.Size(100, 20)
        Me.txtYValue.TabIndex = 34
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(324, 244)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(23, 13)
        Me.Label10.TabIndex = 33
        Me.Label10.Text = "Y ="
        '
        'txtXValue
        '
        Me.txtXValue.Location = New System.Drawing.Point(353, 189)
        Me.txtXValue.Name = "txtXValue"
        Me.txtXValue.Size = New System.Drawing.Size(100, 20)
        Me.txtXValue.TabIndex = 29
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(309, 218)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(38, 13)
        Me.Label11.TabIndex = 31
        Me.Label11.Text = "AdjX ="
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(324, 192)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(23, 13)
        Me.Label9.TabIndex = 28
        Me.Label9.Text = "&X ="
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(56, 157)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(184, 112)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox1.TabIndex = 2
        Me.PictureBox1.TabStop = False
        '
        'txtBwdRight
        '
        Me.txtBwdRight.Location = New System.Drawing.Point(324, 37)
        Me.txtBwdRight.Name = "txtBwdRight"
        Me.txtBwdRight.ReadOnly = True
        Me.txtBwdRight.Size = New System.Drawing.Size(184, 20)
        Me.txtBwdRight.TabIndex = 18
        '
        'txtFwdRight
        '
        Me.txtFwdRight.Location = New System.Drawing.Point(56, 37)
        Me.txtFwdRight.Name = "txtFwdRight"
        Me.txtFwdRight.ReadOnly = True
        Me.txtFwdRight.Size = New System.Drawing.Size(184, 20)
        Me.txtFwdRight.TabIndex = 3
        '
        'txtBwdLeft
        '
        Me.txtBwdLeft.Location = New System.Drawing.Point(324, 89)
        Me.txtBwdLeft.Name = "txtBwdLeft"
        Me.txtBwdLeft.ReadOnly = True
        Me.txtBwdLeft.Size = New System.Drawing.Size(184, 20)
        Me.txtBwdLeft.TabIndex = 22
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.Tomato
        Me.Label4.Location = New System.Drawing.Point(8, 40)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(37, 13)
        Me.Label4.TabIndex = 2
        Me.Label4.Text = "Right"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(321, 21)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(55, 13)
        Me.Label6.TabIndex = 16
        Me.Label6.Text = "Backward"
        '
        'txtBwdRightR2
        '
        Me.txtBwdRightR2.Location = New System.Drawing.Point(514, 37)
        Me.txtBwdRightR2.Name = "txtBwdRightR2"
        Me.txtBwdRightR2.ReadOnly = True
        Me.txtBwdRightR2.Size = New System.Drawing.Size(58, 20)
        Me.txtBwdRightR2.TabIndex = 19
        '
        'txtBwdLinearR2
        '
        Me.txtBwdLinearR2.Location = New System.Drawing.Point(514, 63)
        Me.txtBwdLinearR2.Name = "txtBwdLinearR2"
        Me.txtBwdLinearR2.ReadOnly = True
        Me.txtBwdLinearR2.Size = New System.Drawing.Size(58, 20)
        Me.txtBwdLinearR2.TabIndex = 21
        '
        'txtFwdRightR2
        '
        Me.txtFwdRightR2.Location = New System.Drawing.Point(246, 37)
        Me.txtFwdRightR2.Name = "txtFwdRightR2"
        Me.txtFwdRightR2.ReadOnly = True
        Me.txtFwdRightR2.Size = New System.Drawing.Size(58, 20)
        Me.txtFwdRightR2.TabIndex = 4
        '
        'txtBwdLeftR2
        '
        Me.txtBwdLeftR2.Location = New System.Drawing.Point(514, 89)
        Me.txtBwdLeftR2.Name = "txtBwdLeftR2"
        Me.txtBwdLeftR2.ReadOnly = True
        Me.txtBwdLeftR2.Size = New System.Drawing.Size(58, 20)
        Me.txtBwdLeftR2.TabIndex = 23
        '
        'txtFwdLinearR2
        '
        Me.txtFwdLinearR2.Location = New System.Drawing.Point(246, 63)
        Me.txtFwdLinearR2.Name = "txtFwdLinearR2"
        Me.txtFwdLinearR2.ReadOnly = True
        Me.txtFwdLinearR2.Size = New System.Drawing.Size(58, 20)
        Me.txtFwdLinearR2.TabIndex = 7
        '
        'txtFwdLeftR2
        '
        Me.txtFwdLeftR2.Location = New System.Drawing.Point(246, 89)
        Me.txtFwdLeftR2.Name = "txtFwdLeftR2"
        Me.txtFwdLeftR2.ReadOnly = True
        Me.txtFwdLeftR2.Size = New System.Drawing.Size(58, 20)
        Me.txtFwdLeftR2.TabIndex = 10
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(511, 21)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(27, 13)
        Me.Label8.TabIndex = 17
        Me.Label8.Text = "R^2"
        '
        'txtFwdLeft
        '
        Me.txtFwdLeft.Location = New System.Drawing.Point(56, 89)
        Me.txtFwdLeft.Name = "txtFwdLeft"
        Me.txtFwdLeft.ReadOnly = True
        Me.txtFwdLeft.Size = New System.Drawing.Size(184, 20)
        Me.txtFwdLeft.TabIndex = 9
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(243, 21)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(27, 13)
        Me.Label7.TabIndex = 1
        Me.Label7.Text = "R^2"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(53, 21)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(45, 13)
        Me.Label5.TabIndex = 0
        Me.Label5.Text = "Forward"
        '
        'txtBwdLinear
        '
        Me.txtBwdLinear.Location = New System.Drawing.Point(324, 63)
        Me.txtBwdLinear.Name = "txtBwdLinear"
        Me.txtBwdLinear.ReadOnly = True
        Me.txtBwdLinear.Size = New System.Drawing.Size(184, 20)
        Me.txtBwdLinear.TabIndex = 20
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.MediumSeaGreen
        Me.Label3.Location = New System.Drawing.Point(8, 92)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(29, 13)
        Me.Label3.TabIndex = 8
        Me.Label3.Text = "Left"
        '
        'txtFwdLinear
        '
        Me.txtFwdLinear.Location = New System.Drawing.Point(56, 63)
        Me.txtFwdLinear.Name = "txtFwdLinear"
        Me.txtFwdLinear.ReadOnly = True
        Me.txtFwdLinear.Size = New System.Drawing.Size(184, 20)
        Me.txtFwdLinear.TabIndex = 6
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.DodgerBlue
        Me.Label2.Location = New System.Drawing.Point(8, 66)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(42, 13)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "Linear"
        '
        'chkAppNorm
        '
        Me.chkAppNorm.AutoSize = True
        Me.chkAppNorm.Location = New System.Drawing.Point(278, 52)
        Me.chkAppNorm.Name = "chkAppNorm"
        Me.chkAppNorm.Size = New System.Drawing.Size(118, 17)
        Me.chkAppNorm.TabIndex = 4
        Me.chkAppNorm.Text = "Apply Normalization"
        Me.chkAppNorm.UseVisualStyleBackColor = True
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(8, 117)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(42, 31)
        Me.Label12.TabIndex = 11
        Me.Label12.Text = "Linear Region"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(53, 124)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(30, 13)
        Me.Label13.TabIndex = 12
        Me.Label13.Text = "From"
        '
        'txtFwdFrom
        '
        Me.txtFwdFrom.Location = New System.Drawing.Point(89, 121)
        Me.txtFwdFrom.Name = "txtFwdFrom"
        Me.txtFwdFrom.ReadOnly = True
        Me.txtFwdFrom.Size = New System.Drawing.Size(58, 20)
        Me.txtFwdFrom.TabIndex = 13
        '
        'txtFwdTo
        '
        Me.txtFwdTo.Location = New System.Drawing.Point(182, 121)
        Me.txtFwdTo.Name = "txtFwdTo"
        Me.txtFwdTo.ReadOnly = True
        Me.txtFwdTo.Size = New System.Drawing.Size(58, 20)
        Me.txtFwdTo.TabIndex = 15
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(156, 124)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(20, 13)
        Me.Label14.TabIndex = 14
        Me.Label14.Text = "To"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(424, 124)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(20, 13)
        Me.Label15.TabIndex = 26
        Me.Label15.Text = "To"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(321, 124)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(30, 13)
        Me.Label16.TabIndex = 24
        Me.Label16.Text = "From"
        '
        'txtBwdTo
        '
        Me.txtBwdTo.Location = New System.Drawing.Point(450, 121)
        Me.txtBwdTo.Name = "txtBwdTo"
        Me.txtBwdTo.ReadOnly = True
        Me.txtBwdTo.Size = New System.Drawing.Size(58, 20)
        Me.txtBwdTo.TabIndex = 27
        '
        'txtBwdFrom
        '
        Me.txtBwdFrom.Location = New System.Drawing.Point(357, 121)
        Me.txtBwdFrom.Name = "txtBwdFrom"
        Me.txtBwdFrom.ReadOnly = True
        Me.txtBwdFrom.Size = New System.Drawing.Size(58, 20)
        Me.txtBwdFrom.TabIndex = 25
        '
        'ucNormMagFldDiag
        '
        Me.AcceptButton = Me.btnCalc
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(605, 377)
        Me.Controls.Add(Me.chkAppNorm)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.btnOpenAndCalc)
        Me.Controls.Add(Me.btnOpenCalibFile)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtCalibFile)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.MaximizeBox = False
        Me.Name = "ucNormMagFldDiag"
        Me.Text = "Normalized Magnetic Field"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtCalibFile As System.Windows.Forms.TextBox
    Friend WithEvents ttpObj As System.Windows.Forms.ToolTip
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnOpenCalibFile As System.Windows.Forms.Button
    Friend WithEvents ofdObj As System.Windows.Forms.OpenFileDialog
    Friend WithEvents btnOpenAndCalc As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents txtFwdRight As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtFwdLeft As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtFwdLinear As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtBwdRight As System.Windows.Forms.TextBox
    Friend WithEvents txtBwdLeft As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtBwdLinear As System.Windows.Forms.TextBox
    Friend WithEvents txtFwdLeftR2 As System.Windows.Forms.TextBox
    Friend WithEvents txtBwdRightR2 As System.Windows.Forms.TextBox
    Friend WithEvents txtBwdLinearR2 As System.Windows.Forms.TextBox
    Friend WithEvents txtFwdRightR2 As System.Windows.Forms.TextBox
    Friend WithEvents txtBwdLeftR2 As System.Windows.Forms.TextBox
    Friend WithEvents txtFwdLinearR2 As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents txtYValue As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents txtXValue As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents chkAppNorm As System.Windows.Forms.CheckBox
    Friend WithEvents chkFwdCalc As System.Windows.Forms.CheckBox
    Friend WithEvents btnCalc As System.Windows.Forms.Button
    Friend WithEvents txtAdjX As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents txtBwdTo As System.Windows.Forms.TextBox
    Friend WithEvents txtBwdFrom As System.Windows.Forms.TextBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents txtFwdTo As System.Windows.Forms.TextBox
    Friend WithEvents txtFwdFrom As System.Windows.Forms.TextBox
End Class
