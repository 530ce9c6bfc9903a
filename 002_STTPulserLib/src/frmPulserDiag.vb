Option Strict Off
Option Explicit On
Imports System.IO.Ports
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class frmPulserDiag
	Inherits System.Windows.Forms.Form
	
	'Declare serial communication port used to communicate with board
	Public com232 As New System.IO.Ports.SerialPort With {.NewLine = Chr(13)}
	'Declare PulserDeviceObject
	Public DeviceObj As clsPulser
	'Declare Child Plot Form
	Private DiagPlot As New frmDistr
	'Declare module string used to identify module when displaying error MsgBoxes
	Const errModID As String = "frmPulserDiag: "
	'Submitted is used to identify whether a DAC number has been modified on the screen
	Dim submitted As Boolean
	'Declare a dynamic reference to the Agilent 34401A for calibration purposes
	Dim AgilentTool As Object
	'Used to abort calibration if so desired
	Dim Abortcalibration As Boolean
	
	'Define the array of Phase Capture Lable objects
	Public lblCapPhase() As System.Windows.Forms.Label
	'Define the array of DAC Hex Text Box objects
	Public txtDACHex() As System.Windows.Forms.TextBox
	'Define an array of Agilent Digital Pot wiper control objects
	Public optAddtCtrl() As System.Windows.Forms.RadioButton
	'Define an array of Comparator Threshold Text Box objects
	Public txtComThresh() As System.Windows.Forms.TextBox
	'Define a array of DAC ratio Text Box objects
	Public txtDAC() As System.Windows.Forms.TextBox
	
	'Declare the edit color of a DAC when the user types a new value into it
	Dim EditColor As Integer
	'Declare the submit color of a DAC when the user enters a DAC value with a keyboard
	Dim SubmitColor As Integer

#Region "Windows Form Designer generated code "
	''' <summary>
	''' DebuggerNonUserCode makes the debugger step over this constructor by default.
	''' </summary>
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
		' The control arrays are filled only after InitializeComponent, because the named controls
		' are Nothing until it has created them. In lblCapPhase, txtDACHex and optAddtCtrl, index
		' n is the control whose name ends in _n, so a handler can find a control by its index.
		Me.lblCapPhase = New System.Windows.Forms.Label() {_lblCapPhase_0, _lblCapPhase_1, _lblCapPhase_2, _lblCapPhase_3}
		' txtDACHex is typed TextBox and is built from the _lblHexDAC_ boxes, even though they
		' have the lbl prefix; it holds eight entries, indices 0 to 7.
		Me.txtDACHex = New System.Windows.Forms.TextBox() {_lblHexDAC_0, _lblHexDAC_1, _lblHexDAC_2, _lblHexDAC_3, _lblHexDAC_4, _lblHexDAC_5, _lblHexDAC_6, _lblHexDAC_7}
		' optAddtCtrl holds exactly two options, indices 0 and 1.
		Me.optAddtCtrl = New System.Windows.Forms.RadioButton() {_optAddtCtrl_0, _optAddtCtrl_1}
		Me.txtComThresh = New System.Windows.Forms.TextBox() {_txtComThresh_1, _txtComThresh_1, _txtComThresh_2}
		Me.txtDAC = New System.Windows.Forms.TextBox() {_txtDAC_1, _txtDAC_1, _txtDAC_2, _txtDAC_3, _txtDAC_4, _txtDAC_5, _txtDAC_6, _txtDAC_7}
	End Sub

	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		' Managed components are released only on an explicit Dispose. On the finalizer path,
		' where Disposing is False, they are left alone because they may already have been
		' collected.
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		' The base Form dispose runs on both paths, so the form's own resources are always
		' released.
		MyBase.Dispose(Disposing)
	End Sub

	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	''' <summary>
	''' ToolTip1 is not declared WithEvents, so no Handles clause can bind to it.
	''' </summary>
	Public ToolTip1 As System.Windows.Forms.ToolTip
	''' <summary>
	''' reg and ee are WithEvents so handlers elsewhere in this partial class can attach with
	''' Handles. Assigning a new instance to the field moves those handlers to the new object.
	''' </summary>
	Public WithEvents reg As ctrlReg
	Public WithEvents ee As ctrlEE
	''' <summary>
	''' A Windows Forms Timer raises Tick on the UI thread. Its handler can touch controls directly,
	''' but the window stays blocked until the handler returns.
	''' </summary>
	Public WithEvents tmrRunStatus As System.Windows.Forms.Timer
	Public WithEvents cmdAdvancedIO As System.Windows.Forms.Button
	Public WithEvents txtCount As System.Windows.Forms.TextBox
	Public WithEvents chkBurstMode As System.Windows.Forms.CheckBox
	Public WithEvents btnSingleRead As System.Windows.Forms.Button
	Public WithEvents btnSingleWrite As System.Windows.Forms.Button
	Public WithEvents txtData As System.Windows.Forms.TextBox
	Public WithEvents txtAddr As System.Windows.Forms.TextBox
	Public WithEvents txtAverageOf As System.Windows.Forms.TextBox
	Public WithEvents cmdAbort As System.Windows.Forms.Button
	Public WithEvents chkVerify As System.Windows.Forms.CheckBox
	Public WithEvents txtUserVal As System.Windows.Forms.TextBox
	Public WithEvents cmdSubmit As System.Windows.Forms.Button
	Public WithEvents txtNumSteps As System.Windows.Forms.TextBox
	Public WithEvents cmdCalibrateComp As System.Windows.Forms.Button
	Public WithEvents cmdCalibrate As System.Windows.Forms.Button
	Public WithEvents lblCapAvg As System.Windows.Forms.Label
	Friend WithEvents cmdPulseMax As System.Windows.Forms.Button
	Friend WithEvents cmdPulseMin As System.Windows.Forms.Button
	Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
	Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
	Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
	Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
	Friend WithEvents chkFBRes As System.Windows.Forms.CheckBox
	Friend WithEvents chkHighInitState As System.Windows.Forms.CheckBox
	Friend WithEvents rb8phase As System.Windows.Forms.RadioButton
	Friend WithEvents rb6phase As System.Windows.Forms.RadioButton
	Friend WithEvents cmdSetThreshold As System.Windows.Forms.Button
#End Region 
End Class
