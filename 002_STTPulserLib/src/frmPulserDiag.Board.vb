' Drives a pulser device through DeviceObj from a diagnostic form. It reads and writes raw
' registers at a hex address, sets test mode, comparator gain and continuous mode, aborts a
' running sequence or a calibration, and opens an advanced I/O form on the device's Root
' interface. Handlers that talk to the hardware either return early when DeviceObj is Nothing or
' wrap the call in Try, passing failures to ExceptionHandler with errModID and a short handler
' tag. Changing the test mode writes it to the device, reads it back and then enables only the
' inputs that mode uses.
Option Strict Off
Option Explicit On
Partial Friend Class frmPulserDiag
	Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
	''' <summary>
	''' WithEvents lets Handles clauses bind to these controls, for example cmdAbort2.Click in
	''' cmdAbort_Click.
	''' </summary>
	Public WithEvents lblRepeat As System.Windows.Forms.TextBox
	Public WithEvents lblPhaseWidth As System.Windows.Forms.TextBox
	Public WithEvents lblCompThreshHex As System.Windows.Forms.TextBox
	Public WithEvents _lblHexDAC_0 As System.Windows.Forms.TextBox
	Public WithEvents _lblHexDAC_3 As System.Windows.Forms.TextBox
	Public WithEvents _lblHexDAC_2 As System.Windows.Forms.TextBox
	Public WithEvents _lblHexDAC_1 As System.Windows.Forms.TextBox
	Public WithEvents _lblHexDAC_7 As System.Windows.Forms.TextBox
	Public WithEvents _lblHexDAC_6 As System.Windows.Forms.TextBox
	Public WithEvents _lblHexDAC_5 As System.Windows.Forms.TextBox
	Public WithEvents _lblHexDAC_4 As System.Windows.Forms.TextBox
	Public WithEvents lblCalHexVal As System.Windows.Forms.TextBox
	Public WithEvents GroupBox1 As System.Windows.Forms.GroupBox
	Public WithEvents txtCalCompDacHex As System.Windows.Forms.TextBox
	Public WithEvents txtCompAvg As System.Windows.Forms.TextBox
	Public WithEvents cmdAbort2 As System.Windows.Forms.Button
	Public WithEvents chkCalnoDMM As System.Windows.Forms.CheckBox
	Public WithEvents txtCalCompInp As System.Windows.Forms.TextBox
	Public WithEvents cmdSubmit2 As System.Windows.Forms.Button
	Public WithEvents txtCompSteps As System.Windows.Forms.TextBox
	Public WithEvents Label7 As System.Windows.Forms.Label
	Public WithEvents Label8 As System.Windows.Forms.Label
	Public WithEvents txtScanResHex As System.Windows.Forms.TextBox
	Public WithEvents tbSwitchDOWN As System.Windows.Forms.TextBox
	Public WithEvents tbReadOUT As System.Windows.Forms.TextBox
	Public WithEvents tbSwitchUP As System.Windows.Forms.TextBox
	Public WithEvents GroupBox3 As System.Windows.Forms.GroupBox
	Public WithEvents txtHexTComp As System.Windows.Forms.TextBox
	Public WithEvents txtTComp As System.Windows.Forms.TextBox
	Public WithEvents Label13 As System.Windows.Forms.Label
	Public WithEvents bSetTiming As System.Windows.Forms.Button
	Public WithEvents bGetTiming As System.Windows.Forms.Button
	Public WithEvents txtHexT5 As System.Windows.Forms.TextBox
	Public WithEvents txtHexT4 As System.Windows.Forms.TextBox
	Public WithEvents txtHexT3 As System.Windows.Forms.TextBox
	Public WithEvents txtHexT2 As System.Windows.Forms.TextBox
	Public WithEvents txtT4 As System.Windows.Forms.TextBox
	Public WithEvents txtT3 As System.Windows.Forms.TextBox
	Public WithEvents txtT2 As System.Windows.Forms.TextBox
	Public WithEvents txtT5 As System.Windows.Forms.TextBox
	Public WithEvents Label9 As System.Windows.Forms.Label
	Public WithEvents Label10 As System.Windows.Forms.Label
	Public WithEvents Label11 As System.Windows.Forms.Label
	Public WithEvents Label12 As System.Windows.Forms.Label
#End Region

	''' <summary>
	''' The button is disabled for the whole read and re-enabled on both the success and the Catch
	''' paths, so an exception cannot leave it greyed out.
	''' </summary>
	Private Sub btnSingleRead_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnSingleRead.Click
        Try
            btnSingleRead.Enabled = False
            If chkBurstMode.Checked = True Then
                ' VB array bounds are upper indexes, so a count of 3 makes Buff(0..2), and Buff(2)
                ' is then shown as four hex digits. A count of 0 makes an empty array, and the
                ' index below throws into the Catch.
                Dim Buff(Short.Parse(txtCount.Text) - 1) As UInt16
                DeviceObj.Root.GetRegBlock(UInt16.Parse(txtAddr.Text, Globalization.NumberStyles.HexNumber), Buff, 1)
                lblSingleRead.Text = Buff(Integer.Parse(txtCount.Text) - 1).ToString("X4")
            Else
                ' Each pass reads the same address again, and only the last word stays in the
                ' label. A count of 0 or less skips the loop and leaves the label unchanged.
                For j As Integer = 0 To Integer.Parse(txtCount.Text) - 1
                    Dim I As UInt16 = DeviceObj.Root.GetRegWord(UInt16.Parse(txtAddr.Text, Globalization.NumberStyles.HexNumber))
                    lblSingleRead.Text = I.ToString("X4")
                Next j
            End If
            btnSingleRead.Enabled = True
        Catch ex As Exception
            ExceptionHandler(ex, errModID, "btnSingleread")
            btnSingleRead.Enabled = True
        End Try
		
	End Sub
	
	''' <summary>
	''' Writes the same data word count times, either as one block or as separate word writes. For
	''' example, data "FF" with count 2 in burst mode sends {&amp;HFF, &amp;HFF} in a single
	''' SetRegBlock call.
	''' </summary>
	Private Sub btnSingleWrite_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnSingleWrite.Click
		
        If DeviceObj Is Nothing Then
            Exit Sub
        End If

        Try
            btnSingleWrite.Enabled = False
            If chkBurstMode.Checked Then
                Dim Buff(Integer.Parse(txtCount.Text) - 1) As UInt16
                For I As Integer = 0 To Integer.Parse(txtCount.Text) - 1
                    Buff(I) = UInt16.Parse(txtData.Text, Globalization.NumberStyles.HexNumber)
                Next
                DeviceObj.Root.SetRegBlock(UInt16.Parse(txtAddr.Text, Globalization.NumberStyles.HexNumber), Buff, 1)
            Else
                For I As Integer = 0 To Integer.Parse(txtCount.Text) - 1
                    DeviceObj.Root.SetRegWord(UInt16.Parse(txtAddr.Text, Globalization.NumberStyles.HexNumber), UInt16.Parse(txtData.Text, Globalization.NumberStyles.HexNumber))
                Next I
            End If
            btnSingleWrite.Enabled = True
        Catch ex As Exception
            ExceptionHandler(ex, errModID, "singleWrite")
            btnSingleWrite.Enabled = True
        End Try
    End Sub
	
	''' <summary>
	''' CShort of a Boolean gives -1 for True and 0 for False, so ContinuousMode receives -1 or 0,
	''' not 1 or 0.
	''' </summary>
	Private Sub chkRunContinuous_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkRunContinuous.CheckedChanged
		If DeviceObj Is Nothing Then Exit Sub
		DeviceObj.ContinuousMode = CShort(chkRunContinuous.Checked)
	End Sub
	
	Private Sub cmbCompGain_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbCompGain.SelectedIndexChanged
		If DeviceObj Is Nothing Then Exit Sub
		' The combo index is converted to Byte, so it must lie between 0 and 255 for CByte to
		' succeed.
		DeviceObj.CompGainSelecT = CByte(cmbCompGain.SelectedIndex)
	End Sub
	
	Private Sub cmbTestMode_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbTestMode.SelectedIndexChanged
		If DeviceObj Is Nothing Then Exit Sub
		
		DeviceObj.TestMode = CShort(cmbTestMode.SelectedIndex)
		
		' The mode is read back from the device rather than taken from the combo. The extra
		' parentheses pass it as an expression, so the ByRef parameter cannot write back into the
		' property.
		RefreshDependants((DeviceObj.TestMode))
		
	End Sub
	
	''' <summary>
	''' Enables controls by mode. For example, mode 8 enables the direct DAC, DACs 1 to 7 and the
	''' timing inputs, and relabels the capture phases. Mode 3 enables only DACs 4 and 5 plus the
	''' timing inputs and keeps the existing captions.
	''' </summary>
	Private Sub RefreshDependants(ByRef tmode As Short)
		
		' Each hex box follows the enabled state of its paired decimal box, so the two always
		' match.
		txtDirectDAC.Enabled = (tmode <= 1) Or (tmode >= 7)
		txtDACHex(0).Enabled = txtDirectDAC.Enabled
		
		txtDAC(1).Enabled = (tmode = 2) Or (tmode = 8)
		txtDACHex(1).Enabled = txtDAC(1).Enabled
		txtDAC(2).Enabled = (tmode = 2) Or (tmode = 8)
		txtDACHex(2).Enabled = txtDAC(2).Enabled
		txtDAC(3).Enabled = (tmode = 2) Or (tmode = 8)
		txtDACHex(3).Enabled = txtDAC(3).Enabled
		
		txtDAC(4).Enabled = (tmode = 3) Or (tmode = 4) Or (tmode = 7) Or (tmode = 8) Or (tmode = 9)
		txtDACHex(4).Enabled = txtDAC(4).Enabled
		txtDAC(5).Enabled = (tmode = 3) Or (tmode = 4) Or (tmode = 7) Or (tmode = 8) Or (tmode = 9)
		txtDACHex(5).Enabled = txtDAC(5).Enabled
		
		txtDAC(6).Enabled = (tmode = 4) Or (tmode = 7) Or (tmode = 8) Or (tmode = 9)
		txtDACHex(6).Enabled = txtDAC(6).Enabled
		txtDAC(7).Enabled = (tmode = 4) Or (tmode = 7) Or (tmode = 8) Or (tmode = 9)
		txtDACHex(7).Enabled = txtDAC(7).Enabled
		
		' Modes 0 and 1 disable phase width, repetitions and continuous run together.
		txtPhaseWidth.Enabled = tmode > 1
		txtRepeatitions.Enabled = tmode > 1
		lblRepeat.Enabled = tmode > 1
		lblPhaseWidth.Enabled = tmode > 1
		chkRunContinuous.Enabled = tmode > 1
		
		' Only modes 4 and 7 or higher rewrite the captions. Every other mode keeps whatever text
		' the previous mode left.
		If tmode >= 7 Then
			lblCapPhase(0).Text = "0mV Level"
			lblCapPhase(1).Text = "Phase 1"
			lblCapPhase(2).Text = "Meas Level"
			lblCapPhase(3).Text = "Phase 3"
		ElseIf tmode = 4 Then 
			lblCapPhase(0).Text = "Phase 1"
			lblCapPhase(1).Text = "Phase 2"
			lblCapPhase(2).Text = "Phase 3"
			lblCapPhase(3).Text = "Phase 4"
		End If
	End Sub
	
	''' <summary>
	''' Both abort buttons share this handler. It only raises the Abortcalibration flag and makes no
	''' device call.
	''' </summary>
	Private Sub cmdAbort_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAbort.Click, cmdAbort2.Click
		Abortcalibration = True
	End Sub
	
    ''' <summary>
    ''' The device abort runs first. If it throws, the lines after it are skipped, so the status
    ''' timer keeps running and the status text stays unchanged.
    ''' </summary>
    Private Sub cmdAbortSequence_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAbortSequence.Click
        Try
            DeviceObj.AbortSequence()
            tmrRunStatus.Enabled = False
            lblRunStatus.Text = "Sequence aborted..."
            shpPulser.ForeColor = Drawing.Color.Red
        Catch ex As Exception
            ExceptionHandler(ex, errModID, "cmdAbortSequence")
        End Try
	End Sub

    ''' <summary>
    ''' Each click opens a new non-modal frmAdvancedIO that shares the device's Root interface, so
    ''' several can be open at once.
    ''' </summary>
    Private Sub cmdAdvancedIO_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAdvancedIO.Click

        If DeviceObj Is Nothing Then Exit Sub
        Dim f As New frmAdvancedIO
        f.Intrf = DeviceObj.Root
        f.Show()

    End Sub

End Class
