' Drives a pulser device from its diagnostic form. Activation copies device state into the
' controls, and Load wires the register and EEPROM sub-controls. Edited boxes turn EditColor until
' Enter or leaving the box sends the value to the device and restores SubmitColor. VerifyCal steps
' the direct DAC across its range and reads a meter for each step through PrepareInputDevice and
' GetInputValue, which must be called with Disconnect False first and Disconnect True afterwards.
' The meter is chosen by cmbManual: typed entry, a serial meter on com232, or a COM automation
' object. It then fits a line and writes a CSV.
#Region "Imports"
Imports Quasi97.regress
Imports Microsoft.Win32
Imports Reflection
Imports System.Math
Imports System.IO 'Needed for file manipulation
Imports System.Data.OleDb

Imports System.Runtime.InteropServices
#End Region
Partial Friend Class frmPulserDiag
	Inherits System.Windows.Forms.Form


	''' <summary>
	''' Sends a query to the serial meter and returns the first carriage-return-delimited piece of
	''' whatever reply has arrived after a fixed wait. The result stays "" if anything throws, and
	''' callers pass it through Val, so a failed read becomes 0.
	''' </summary>
	Function FlukeRead(ByRef command As String) As String
		Dim st As New Quasi97.CStopWatchMM
		FlukeRead = ""
		Try
			' Drops any unread bytes first, so a late reply to an earlier command is not taken as
			' the answer to this one.
			com232.DiscardInBuffer()
			com232.WriteLine(command)
			st.Reset()
			' Busy-waits 100 units of the stopwatch without pumping messages, so the form is
			' frozen meanwhile. Bytes that arrive after this are not read now and are discarded by
			' the next call.
			Do Until st.ElapsedTime >= 100
			Loop

			FlukeRead = ParseNext(com232.ReadExisting, vbCr)
		Catch ex As Exception
			ExceptionHandler(ex, errModID, "FlukeRead")
		End Try
	End Function
	''' <summary>
	''' Has no error handling of its own and needs com232 already open. Exceptions reach the caller,
	''' which in PrepareInputDevice is its Catch.
	''' </summary>
	Sub FlukeWrite(ByRef command As String)
		com232.WriteLine(command)
	End Sub

	''' <summary>
	''' Runs every time the form regains focus, so it reloads the device values and overwrites any
	''' edit that was not submitted.
	''' </summary>
	Private Sub frmPulserDiag_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Activated
		Try
			If DeviceObj Is Nothing Then Exit Sub
			cmbTestMode.SelectedIndex = DeviceObj.TestMode
			txtPhaseWidth.Text = DeviceObj.PhaseWidth
			txtRepeatitions.Text = DeviceObj.Repeatitions
			' Shows two 16-bit registers, the one at BaseAddress+4 first, as for example "0x0001
			' 0002".
			lblRepeat.Text = "0x" & DeviceObj.Root.GetRegB(DeviceObj.BaseAddress + 4, &HFFFF).ToString("X4") & " " & DeviceObj.Root.GetRegB(DeviceObj.BaseAddress + 3, &HFFFF).ToString("X4")
			lblFirmwareRev.Text = DeviceObj.FirmwareRevision.ToString("X4")


			' Setting Text above raised TextChanged, which painted the boxes EditColor. They are
			' reset to SubmitColor afterwards, so freshly loaded values do not look pending.
			RefreshDependants(DeviceObj.TestMode)
			txtPhaseWidth.BackColor = System.Drawing.ColorTranslator.FromOle(SubmitColor)
			txtRepeatitions.BackColor = System.Drawing.ColorTranslator.FromOle(SubmitColor)
		Catch ex As Exception
			ExceptionHandler(ex, errModID, "form_Activate")
		End Try
	End Sub

	Private Sub frmPulserDiag_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load


		Try
			' Colours are set before the null check because the TextChanged handlers use them. RGB
			' gives an OLE colour integer that FromOle converts later.
			EditColor = RGB(255, 160, 160)
			SubmitColor = RGB(255, 255, 255)

			If DeviceObj Is Nothing Then Exit Sub


			reg.OwnerDevice = DeviceObj
			reg.Intrf = DeviceObj.Root
			reg.InitControl()

			' The EEPROM control gets a fresh list holding the I2C device first and the SPI device
			' second.
			ee.ColEEPROMS.Clear()
			ee.lstStatus = [lstStatus]
			ee.ColEEPROMS.Add(DeviceObj.EEI2C)
			ee.ColEEPROMS.Add(DeviceObj.EESPI)

			'''control\display value init

			ee.initControl()
			' Checking option 0 fires optAddtCtrl_CheckedChanged, which shows the EEPROM panel and
			' hides the register panel.
			optAddtCtrl(0).Checked = True

			Me.Text = DeviceObj.DeviceName & "   <" & DeviceObj.SerialNumber & ">"
			cmbCompGain.SelectedIndex = DeviceObj.CompGainSelecT
			cmbScanMode.SelectedIndex = 2
			cmbManual.SelectedIndex = 0

		Catch ex As Exception
			ExceptionHandler(ex, errModID, "form_load")
		End Try


	End Sub
	''' <summary>
	''' Releases the device and interface references held by the sub-controls and closes the plot
	''' window along with the form.
	''' </summary>
	Private Sub frmPulserDiag_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
		reg.OwnerDevice = Nothing
		reg.Intrf = Nothing
		ee.ColEEPROMS = Nothing
		DiagPlot.Close()
	End Sub

	''' <summary>
	''' Connects (Disconnect False) or releases (Disconnect True) the meter chosen in cmbManual and
	''' can show a prompt. It returns the message box result, or 0 when no prompt was shown, and
	''' VerifyCal compares that result with Cancel. RNG 0 means auto-range on the serial meter and
	''' is passed straight to the COM tool. VnI True selects voltage and False selects current.
	''' </summary>
	Private Function PrepareInputDevice(ByRef Disconnect As Boolean, ByRef VnI As Boolean, Optional ByRef RNG As Single = 0, Optional ByRef USerMessage As String = "") As Integer
		Dim st As New Quasi97.CStopWatchMM
		PrepareInputDevice = 0
		Try
			Select Case cmbManual.SelectedIndex
				Case 0 'manual
					If USerMessage <> "" Then PrepareInputDevice = gUserMsgBox(USerMessage, MsgBoxStyle.OkCancel, "STTPulser")
				Case 1 'Fluke
					If Disconnect = False Then
						com232.Open()
						If VnI Then
							FlukeWrite("VDC")
						Else : FlukeWrite("ADC")
						End If
						If RNG = 0 Then
							FlukeWrite("AUTO")
						End If
						FlukeWrite("RATE S") 'take 2.5 readings per second. 

						st.Reset()
						' The stopwatch was reset before this modal prompt, so time spent
						' answering it counts toward the 3000 ms settle. A reply slower than 3 s
						' skips the wait entirely.
						If USerMessage <> "" Then PrepareInputDevice = gUserMsgBox(USerMessage, MsgBoxStyle.OkCancel, "STTPulser")
						While st.ElapsedTimems < 3000
							Application.DoEvents()
						End While

						' Val of an empty or failed read is also 0, so a silent meter raises this
						' warning too. Resetting the result to 0 discards a Cancel the user chose
						' at the prompt.
						If Val(FlukeRead("VAL?")) = 0 Then
							gUserMsgBox("Measuring 0 mA. Check that the ECHO is turned off.", MsgBoxStyle.SystemModal Or MsgBoxStyle.Critical, "STTPulser")
							PrepareInputDevice = 0
						End If
					Else 'disconnect
						com232.Close()
					End If
				Case 2 'agilent
					If Disconnect = False Then
						' A new automation object is created on each connect, and on release it is
						' only dropped. The prompt below shows in both directions whenever a
						' message is given.
						AgilentTool = CreateObject("agilenttool.application")
						AgilentTool.Initialize()
						AgilentTool.Accuracy = 2
						If VnI Then
							AgilentTool.SetVoltageMeasure(RNG)
						Else : AgilentTool.SetCurrentMeasure(RNG)
						End If
					Else
						AgilentTool = Nothing
					End If
					If USerMessage <> "" Then PrepareInputDevice = gUserMsgBox(USerMessage, MsgBoxStyle.OkCancel, "STTPulser")
			End Select
		Catch ex As Exception
			ExceptionHandler(ex, errModID, "Prepareinputdevice")
		End Try
	End Function
	''' <summary>
	''' Returns one reading as text. For both instruments the value is scaled by 1000 and shown
	''' rounded to 3 decimals, so 0.0125 read gives "12.5". In manual mode the box is selected and
	''' focused, and the method pumps messages until the submitted or Abortcalibration flag is set.
	''' It then returns whatever the user typed.
	''' </summary>
	Private Function GetInputValue(ByRef ctrl As System.Windows.Forms.TextBox, Optional ByRef stringforuser As String = "", Optional ByRef avg As Short = 1) As String
		Dim vRange() As Double = Nothing
		Select Case cmbManual.SelectedIndex
			Case 1
				' Waits 2000 before every serial reading while keeping the form responsive.
				GTimer.WaitDoEvents(2000.0F) 'fluke needs to settle for a moment in case ECHO disabled
				GetInputValue = Val(FlukeRead("VAL?")) * 1000
				ctrl.Text = Math.Round(CDbl(GetInputValue), 3)
			Case 2
				GetInputValue = AgilentTool.Measure(vRange, 1) * 1000
				ctrl.Text = Math.Round(CDbl(GetInputValue), 3)
			Case Else
				ctrl.SelectionStart = 0
				ctrl.SelectionLength = Len(ctrl.Text)

				ctrl.Focus()
				' Cleared before the wait, so a submit from an earlier point cannot end this one.
				submitted = False
				While Not submitted And Not Abortcalibration
					System.Windows.Forms.Application.DoEvents()
				End While
				GetInputValue = ctrl.Text
		End Select
	End Function

	Private Sub lstStatus_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles [lstStatus].DoubleClick
		If MsgBox("Do you wish to clear the listbox area?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
			[lstStatus].Items.Clear()
		End If
	End Sub

	Private Sub optAddtCtrl_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _optAddtCtrl_1.CheckedChanged, _optAddtCtrl_0.CheckedChanged
		If DeviceObj Is Nothing Then Exit Sub
		' Acts only on the button that became checked, so each switch updates the panels once. The
		' sender's Tag picks which panel to show.
		If eventSender.Checked Then
			Dim Index As Short = eventSender.tag

			ee.Visible = False
			reg.Visible = False
			Select Case Index
				Case 0
					ee.Visible = True
				Case 1
					reg.Visible = True
			End Select
		End If
	End Sub

	Private Sub tmrRunStatus_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles tmrRunStatus.Tick
		If DeviceObj Is Nothing Then Exit Sub
		' When the run stops, the timer switches itself off, and something else has to enable it
		' again.
		If Not DeviceObj.CheckRunStatus Then
			tmrRunStatus.Enabled = False
			shpPulser.ForeColor = System.Drawing.Color.Red
			lblRunStatus.Text = "Test has stopped..."

		Else
			' The Static value survives between ticks and alternates 0 and 1. IIf treats 1 as
			' true, so the indicator blinks green and yellow while the test runs.
			Static a As Short
			a = (a + 1) Mod 2
			shpPulser.ForeColor = IIf(a, System.Drawing.Color.Green, System.Drawing.Color.Yellow)

		End If
	End Sub
	Private Sub txtComThresh_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtComThresh_2.TextChanged, _txtComThresh_1.TextChanged
		If DeviceObj Is Nothing Then Exit Sub
		Dim Index As Short = eventSender.tag
		' The Tag value indexes the txtComThresh array, so each box's Tag must match its array
		' index.
		txtComThresh(Index).BackColor = System.Drawing.ColorTranslator.FromOle(EditColor)

	End Sub
	Private Sub txtComThresh_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles _txtComThresh_2.KeyUp, _txtComThresh_1.KeyUp
		Dim Index As Short = eventSender.tag

		If eventArgs.KeyCode = System.Windows.Forms.Keys.Return Then
			Updatecomparator(Index)
		End If
	End Sub
	Private Sub Updatecomparator(ByRef Index As UShort)
		' Text that is not a number is not sent; the box shows the threshold the device holds.
		If IsNumeric(txtComThresh(Index).Text) Then DeviceObj.ComparatorThreshold(Index) = Single.Parse(txtComThresh(Index).Text)
		txtComThresh(Index).Text = Round(DeviceObj.ComparatorThreshold(Index), 2).ToString
		' Only indices 0 and 1 show the raw 12-bit register, at BaseAddress+&H22+Index. Index 1
		' reads &H23, the register DetermineCompCalRange drives.
		If Index < 2 Then lblCompThreshHex.Text = "0x" & DeviceObj.Root.GetRegB(DeviceObj.BaseAddress + &H22S + Index, &HFFF).ToString("X3")
		txtComThresh(Index).BackColor = System.Drawing.ColorTranslator.FromOle(SubmitColor)
	End Sub

	Private Sub txtComThresh_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtComThresh_2.Leave, _txtComThresh_1.Leave
		Dim Index As UShort = eventSender.tag
		Call Updatecomparator(Index)
	End Sub

	Private Sub txtDAC_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtDAC_6.TextChanged, _txtDAC_5.TextChanged, _txtDAC_4.TextChanged, _txtDAC_3.TextChanged, _txtDAC_2.TextChanged, _txtDAC_1.TextChanged, _txtDAC_7.TextChanged
		If DeviceObj Is Nothing Then Exit Sub
		Dim Index As Short
		Index = eventSender.tag
		txtDAC(Index).BackColor = System.Drawing.ColorTranslator.FromOle(EditColor)
	End Sub


	Private Sub txtDAC_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles _txtDAC_6.KeyUp, _txtDAC_5.KeyUp, _txtDAC_4.KeyUp, _txtDAC_3.KeyUp, _txtDAC_2.KeyUp, _txtDAC_1.KeyUp, _txtDAC_7.KeyUp
		Dim Index As Short = eventSender.tag

		If eventArgs.KeyCode = System.Windows.Forms.Keys.Return Then
			' Boxes tagged below 4 belong to the SAW DAC and the others to the phase pattern.
			' Leaving a box also submits, even when nothing changed.
			If Index < 4 Then SetSAWDAC() Else SetPhasePattern()
		End If
	End Sub
	Private Sub txtDAC_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _txtDAC_6.Leave, _txtDAC_5.Leave, _txtDAC_4.Leave, _txtDAC_3.Leave, _txtDAC_2.Leave, _txtDAC_1.Leave, _txtDAC_7.Leave
		Dim Index As Short = eventSender.tag
		If Index < 4 Then SetSAWDAC() Else SetPhasePattern()
	End Sub

	Private Sub txtDirectDAC_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtDirectDAC.TextChanged
		If DeviceObj Is Nothing Then Exit Sub
		txtDirectDAC.BackColor = System.Drawing.ColorTranslator.FromOle(EditColor)
	End Sub

	Private Sub txtDirectDAC_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles txtDirectDAC.KeyUp
		If eventArgs.KeyCode = System.Windows.Forms.Keys.Return Then
			SetDirectDAC()
		End If
	End Sub
	Private Sub txtDirectDAC_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtDirectDAC.Leave
		SetDirectDAC()
	End Sub
	Private Sub txtPhaseWidth_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtPhaseWidth.TextChanged
		If DeviceObj Is Nothing Then Exit Sub
		txtPhaseWidth.BackColor = System.Drawing.ColorTranslator.FromOle(EditColor)
	End Sub

	Private Sub txtPhaseWidth_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles txtPhaseWidth.KeyUp
		If eventArgs.KeyCode = System.Windows.Forms.Keys.Return Then
			SetPulseWidth()
		End If

	End Sub

	Private Sub txtPhaseWidth_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtPhaseWidth.Leave
		SetPulseWidth()
	End Sub

	Private Sub txtRepeatitions_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtRepeatitions.TextChanged
		If DeviceObj Is Nothing Then Exit Sub
		txtRepeatitions.BackColor = System.Drawing.ColorTranslator.FromOle(EditColor)
	End Sub

	Private Sub txtRepeatitions_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles txtRepeatitions.KeyUp
		If eventArgs.KeyCode = System.Windows.Forms.Keys.Return Then
			SetRepeats()
		End If
	End Sub
	Private Sub txtRepeatitions_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtRepeatitions.Leave
		SetRepeats()
	End Sub

	''' <summary>
	''' Enter in either box runs the Submit button's handler directly, just as a click would.
	''' </summary>
	Private Sub txtUserVal_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles txtUserVal.KeyUp, txtCalCompInp.KeyUp
		If eventArgs.KeyCode = System.Windows.Forms.Keys.Return Then
			cmdSubmit_Click(cmdSubmit, New System.EventArgs())
		End If
	End Sub
	''' <summary>
	''' Steps the direct DAC from 0 upward in NumSteps+1 equal codes. For Index 0 it records the
	''' device's readback as the output. It takes one input reading per step and fits the inputs
	''' against the outputs with linear regression. It logs gain, offset and R-squared and saves the
	''' pairs to a per-FAB CSV file.
	''' </summary>
	Private Sub VerifyCal(ByRef Index As Short)
		Dim Slope As Double
		Dim Offset As Double
		Dim RSq As Double
		Dim ln As Short
		Dim NumSteps As Short
		Dim StepVal As Short

		Dim IR As String
		Dim InpV() As Double
		Dim OpV() As Double

		Dim Sw As System.IO.StreamWriter

		Try
			' Forces test mode 1 before any DAC writes.
			cmbTestMode.SelectedIndex = 1

			NumSteps = Short.Parse(txtNumSteps.Text)
			If NumSteps < 2 Then
				lstStatus.Items.Insert(0, "Number of calibration points should be more than 2")
				Exit Sub
			End If
			' Arrays run 0..NumSteps, which is one slot per DAC step.
			ReDim InpV(NumSteps)
			ReDim OpV(NumSteps)

			If PrepareInputDevice(False, True, 10, "Please ensure that there is no load. Also the Rref and Rout are set in the eeprom") = MsgBoxResult.Cancel Then Exit Try

			' The division is rounded into a Short. NumSteps 7 gives 512 and codes 0..3584, and
			' NumSteps 4 gives 819.2, which becomes 819, with codes 0..3276, so every code stays
			' below 4096.
			StepVal = 4096 / (NumSteps + 1)
			cmdCalibrate.Enabled = False
			cmdSubmit.Enabled = True
			txtUserVal.Enabled = True
			lblCalHexVal.Enabled = True
			For ln = 0 To NumSteps
				DeviceObj.DirectDAC(True) = ln * StepVal
				' Only Index 0 fills OpV. For other indices the outputs stay 0.
				If Index = 0 Then OpV(ln) = DeviceObj.DirectDAC(False)

				lblCalHexVal.Text = "0x" & CInt(DeviceObj.DirectDAC(True)).ToString("X4")
				IR = GetInputValue(txtUserVal, "", Short.Parse(txtAverageOf.Text))
				' On abort the loop exits before storing point ln, so that slot stays unfilled.
				If Abortcalibration Then Exit For
				InpV(ln) = Val(IR)
				System.Windows.Forms.Application.DoEvents()
			Next
			' After a full loop ln is NumSteps+1, and after an abort it is the unfilled step.
			' Subtracting 1 makes it the last filled index either way, and a fit needs it to be at
			' least 2.
			ln -= 1
			If ln >= 2 Then
				' The parentheses pass the arrays as expressions, so ByRef parameters cannot
				' replace the local arrays.
				Quasi97.regress.RegressionLin((InpV), (OpV), ln, Offset, Slope, RSq)
				lstStatus.Items.Insert(0, Index & " Gain = " & FormatEENum(Slope, 8))
				lstStatus.Items.Insert(0, Index & " Offs = " & FormatEENum(Offset, 8))
				lstStatus.Items.Insert(0, Index & " Rsq= " & FormatEENum(RSq, 8))

				If Not IO.Directory.Exists(AppDataPath & "\Files") Then IO.Directory.CreateDirectory(AppDataPath & "\Files")

				' The same name is reused for each FAB number, so a new run overwrites the earlier
				' file.
				Sw = New System.IO.StreamWriter(AppDataPath & "\Files\" & DeviceObj.FABNum & " " & "Calibration.csv")

				Using Sw
					' StepVal is reused as the row counter. Rows start at index 1 and hold one
					' "input,output" pair each.
					For StepVal = 1 To UBound(InpV)
						Sw.WriteLine(InpV(StepVal) & "," & OpV(StepVal))
					Next
				End Using
			End If

		Catch ex As Exception
			ExceptionHandler(ex, errModID, "VerifyCalc")
		End Try
		' Runs after normal completion, a Cancel at the prompt or a caught exception: it releases
		' the instrument and restores the buttons.
		PrepareInputDevice(True, True, 1, "")
		cmdSubmit.Enabled = False
		txtUserVal.Enabled = False
		lblCalHexVal.Enabled = False
		cmdCalibrate.Enabled = True
	End Sub
	''' <summary>
	''' Sends the first DAC box's value and then immediately writes back the saved level. The result
	''' is only a momentary excursion, with no lasting change. cmdPulseMax does the same with the
	''' second box.
	''' </summary>
	Private Sub cmdPulseMin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPulseMin.Click
		Dim Si As Single
		Try
			Si = DeviceObj.DirectDAC(False)
			DeviceObj.DirectDAC(False) = Val(_txtDAC_1.Text)
			DeviceObj.DirectDAC(False) = Si
		Catch ex As Exception
			ExceptionHandler(ex, errModID, "cmdPulseMin")
		End Try
	End Sub

	Private Sub cmdPulseMax_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPulseMax.Click
		Dim Si As Single
		Try
			Si = DeviceObj.DirectDAC(False)
			DeviceObj.DirectDAC(False) = Val(_txtDAC_2.Text)
			DeviceObj.DirectDAC(False) = Si
		Catch ex As Exception
			ExceptionHandler(ex, errModID, "cmdPulseMax")
		End Try
	End Sub

	Private Sub TabPage1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabPage1.Click

	End Sub
	''' <summary>
	''' Drives the register at BaseAddress+&amp;H23 to its 12-bit extremes 0 and &amp;HFFF and scans
	''' for a comparator change at each. It orders the two results and returns True only when they
	''' differ. If a scan finds nothing, that ByRef argument keeps the caller's value. Scans of 3000
	''' and 200 give vmin 200, vmax 3000 and True.
	''' </summary>
	Private Function DetermineCompCalRange(ByRef vmin As UShort, ByRef vmax As UShort) As Boolean
		Dim vtemp As UShort
		Try

			With DeviceObj
				.Root.SetRegB(.BaseAddress + &H23S, &HFFF, 0)

				If .ScanForComparatorChange(1, vtemp, False, 0, 1) Then
					vmin = vtemp
				End If

				.Root.SetRegB(.BaseAddress + &H23S, &HFFF, &HFFF)

				If .ScanForComparatorChange(1, vtemp, False, 0, 1) Then
					vmax = vtemp
				End If

				If vmin > vmax Then
					vtemp = vmin
					vmin = vmax
					vmax = vtemp
				End If
			End With
			DetermineCompCalRange = vmin <> vmax
		Catch ex As Exception
			ExceptionHandler(ex, errModID, "DetermineCompCalRange")
			DetermineCompCalRange = False
		End Try
	End Function
	Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSubmit2.Click

	End Sub

	Private Sub rb6phase_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rb6phase.CheckedChanged
		If DeviceObj Is Nothing Then Exit Sub
		DeviceObj.EightPhaseMode = 0
	End Sub
	Private Sub rb8phase_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rb8phase.CheckedChanged
		If DeviceObj Is Nothing Then Exit Sub
		DeviceObj.EightPhaseMode = 1
	End Sub

	Private Sub chkHighInitState_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkHighInitState.CheckedChanged
		If DeviceObj Is Nothing Then Exit Sub
		DeviceObj.HighInitStateMode = chkHighInitState.Checked
	End Sub
	Private Sub chkFBRes_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkFBRes.CheckedChanged
		If DeviceObj Is Nothing Then Exit Sub
		DeviceObj.IncreasedRange = chkFBRes.Checked
	End Sub

	Private Sub cmdSetThreshold_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSetThreshold.Click
		Dim Thresh As Short
		Dim gain As Single
		Dim offset As Single

		' Disabled for the duration, so repeated clicks cannot start overlapping threshold
		' searches.
		cmdSetThreshold.Enabled = False
		Try
			If DeviceObj Is Nothing Then Exit Sub
			' The SPI EEPROM holds offset fields from 4 and gain fields from &HC, each indexed by
			' the current gain select.
			offset = Single.Parse(DeviceObj.EESPI.EEGetField(CShort(&H4S + DeviceObj.CompGainSelecT)))
			gain = Single.Parse(DeviceObj.EESPI.EEGetField(CShort(&HCS + DeviceObj.CompGainSelecT)))

			DeviceObj.GetThreshold(Short.Parse(tbSwitchUP.Text), Short.Parse(tbSwitchDOWN.Text), Short.Parse(tbReadOUT.Text), True, 50, Thresh)

			lblCompThreshHex.Text = "0x" & Thresh.ToString("X3")

			' Converts the raw code to units. With code 1024, offset 24 and gain 100 it shows
			' "10.000", rounded to 2 places and printed with 3.
			_txtComThresh_1.Text = Round((Thresh - offset) / gain, 2).ToString("F3")
		Catch ex As Exception
			ExceptionHandler(ex, errModID, "cmdSetThreshold")
		End Try
		cmdSetThreshold.Enabled = True
	End Sub

	''' <summary>
	''' Shows each timing register as hex and as the raw value times 5. 0x0010, for example, shows
	''' as 80.
	''' </summary>
	Private Sub bGetTiming_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bGetTiming.Click
		txtHexT2.Text = "0x" & DeviceObj.T2.ToString("X4")
		txtT2.Text = DeviceObj.T2 * 5
		txtHexT3.Text = "0x" & DeviceObj.T3.ToString("X4")
		txtT3.Text = DeviceObj.T3 * 5
		txtHexTComp.Text = "0x" & DeviceObj.TComp.ToString("X4")
		txtTComp.Text = DeviceObj.TComp * 5
		txtHexT4.Text = "0x" & DeviceObj.T4.ToString("X4")
		txtT4.Text = DeviceObj.T4 * 5
		txtHexT5.Text = "0x" & DeviceObj.T5.ToString("X4")
		txtT5.Text = DeviceObj.T5 * 5

	End Sub
End Class
