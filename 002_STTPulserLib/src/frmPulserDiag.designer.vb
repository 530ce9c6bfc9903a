Imports Gigasoft.ProEssentials
Imports Gigasoft.ProEssentials.Enums
Partial Friend Class frmPulserDiag
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "

    Public WithEvents lblCapNumSteps As System.Windows.Forms.Label
    Public WithEvents fmeCalibrate As System.Windows.Forms.GroupBox
    Public WithEvents _txtDAC_1 As System.Windows.Forms.TextBox
    Public WithEvents _txtDAC_2 As System.Windows.Forms.TextBox
    Public WithEvents _txtDAC_3 As System.Windows.Forms.TextBox
    Public WithEvents lblCapSawInc As System.Windows.Forms.Label
    Public WithEvents fmeDACSaw As System.Windows.Forms.GroupBox
    Public WithEvents txtClosedLoop As System.Windows.Forms.TextBox
    Public WithEvents cmdCloseLoop As System.Windows.Forms.Button
    Public WithEvents txtDirectDAC As System.Windows.Forms.TextBox
    Public WithEvents lblCapDirectDac As System.Windows.Forms.Label
    Public WithEvents Frame1 As System.Windows.Forms.GroupBox
    Public WithEvents _txtDAC_6 As System.Windows.Forms.TextBox
    Public WithEvents _txtDAC_5 As System.Windows.Forms.TextBox
    Public WithEvents _txtDAC_4 As System.Windows.Forms.TextBox
    Public WithEvents _txtDAC_7 As System.Windows.Forms.TextBox
    Public WithEvents _lblCapPhase_2 As System.Windows.Forms.Label
    Public WithEvents _lblCapPhase_1 As System.Windows.Forms.Label
    Public WithEvents _lblCapPhase_0 As System.Windows.Forms.Label
    Public WithEvents _lblCapPhase_3 As System.Windows.Forms.Label
    Public WithEvents Frame2 As System.Windows.Forms.GroupBox
    Public WithEvents txtPhaseWidth As System.Windows.Forms.TextBox
    Public WithEvents cmdTestStart As System.Windows.Forms.Button
    Public WithEvents cmdAbortSequence As System.Windows.Forms.Button
    Public WithEvents cmbTestMode As System.Windows.Forms.ComboBox
    Public WithEvents txtRepeatitions As System.Windows.Forms.TextBox
    Public WithEvents chkRunContinuous As System.Windows.Forms.CheckBox
    Public WithEvents lblCapSetReps As System.Windows.Forms.Label
    Public WithEvents lblCapSetWidth As System.Windows.Forms.Label
    Public WithEvents lblRunStatus As System.Windows.Forms.Label
    Public WithEvents shpPulser As System.Windows.Forms.Label
    Public WithEvents lblcapTestMode As System.Windows.Forms.Label
    Public WithEvents fmeControl As System.Windows.Forms.GroupBox
    Public WithEvents cmdLoadTestResults As System.Windows.Forms.Button
    Public WithEvents _txtComThresh_2 As System.Windows.Forms.TextBox
    Public WithEvents cmdScanAVG As System.Windows.Forms.Button
    Public WithEvents txtRepeatSamples As System.Windows.Forms.TextBox
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents Frame4 As System.Windows.Forms.GroupBox
    Public WithEvents cmdScanThr As System.Windows.Forms.Button
    Public WithEvents cmbScanMode As System.Windows.Forms.ComboBox
    Public WithEvents txtScanResult As System.Windows.Forms.TextBox
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Frame3 As System.Windows.Forms.GroupBox
    Public WithEvents cmdGetCompOut As System.Windows.Forms.Button
    Public WithEvents cmbCompGain As System.Windows.Forms.ComboBox
    Public WithEvents _txtComThresh_1 As System.Windows.Forms.TextBox
    Public WithEvents lblGetCompOut As System.Windows.Forms.Label
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents cmbManual As System.Windows.Forms.ComboBox
    Public WithEvents _optAddtCtrl_1 As System.Windows.Forms.RadioButton
    Public WithEvents _optAddtCtrl_0 As System.Windows.Forms.RadioButton
    Public WithEvents lstStatus As System.Windows.Forms.ListBox
    Public WithEvents lblFirmwareRev As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents lblCount As System.Windows.Forms.Label
    Public WithEvents lblSingleRead As System.Windows.Forms.Label
    Public WithEvents lblCapRead As System.Windows.Forms.Label
    Public WithEvents lblData As System.Windows.Forms.Label
    Public WithEvents lblAddr As System.Windows.Forms.Label
    Public WithEvents lblMeter As System.Windows.Forms.Label
#End Region
End Class
