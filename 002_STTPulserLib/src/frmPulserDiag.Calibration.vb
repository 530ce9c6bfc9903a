' Diagnostic form handlers for a pulser device: two calibration routines, comparator threshold
' scans, helpers that write DAC and timing settings, and a test start. Each calibration steps a
' DAC across a range and pairs every code with a reading, either from an input device or computed
' from a resistance. It then fits a straight line with RegressionLin and writes the gain and
' offset back into EEPROM fields or DeviceObj. The handlers share DeviceObj, the Abortcalibration
' and submitted flags, and lstStatus, where index 0 always receives the newest message so the log
' reads newest first. The setter helpers push text box values to the device and show the rounded
' read-back with the raw register words in hex.
Option Strict Off
Option Explicit On
Imports Quasi97.regress
Imports System.Math
Partial Friend Class frmPulserDiag
    Inherits System.Windows.Forms.Form
#Region "Calibration"
    ''' <summary>
    ''' Output DAC calibration. step_num is only declared here and never assigned, so it stays 0:
    ''' the Case 0 branches run, the DAC steps from zero, and the fit result goes to eVCalGain and
    ''' DACOffset. A fit needs at least three accepted readings.
    ''' </summary>
    Private Sub cmdCalibrate_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCalibrate.Click
        Dim A, B, Rsq As Double
        Dim caldac As Short, j As Short
        Dim step_num As Short
        Dim i As Short
        Dim input_data As String
        Dim CalPts As Short
        Dim Volts() As Double
        Dim DACValue() As Double

        Try
            Abortcalibration = False
            ' In verify mode the handler hands off and returns before any button is disabled, so
            ' the shared cleanup at the end is not needed on this path.
            If chkVerify.CheckState <> CheckState.Unchecked Then
                VerifyCal(step_num)
                Exit Sub
            Else
                cmbTestMode.SelectedIndex = 1
            End If


            'Get the number of calibration steps from the textbox
            'And select output voltage for measurement
            CalPts = CShort(txtNumSteps.Text)
            ' This early exit, like the cancel exits below, happens before controls change state.
            ' The final cleanup is therefore skipped without harm.
            If CalPts < 2 Then
                lstStatus.Items.Insert(0, "Number of calibration points should be more than 2")
                Exit Sub
            End If
            ReDim Volts(CalPts - 1)
            ReDim DACValue(CalPts - 1)
            ' Cancel on the preparation prompt aborts the calibration. Any other answer continues.
            If step_num < 2 Then
                If Not PrepareInputDevice(False, True, 10, "Please ensure that there is no load. " & _
                       "Also the Rref and Rout are set in the eeprom") = MsgBoxResult.Cancel Then
                Else
                    Exit Sub
                End If
            Else
                If Not PrepareInputDevice(True, True, , "Please ensure that there is no load. " & _
                        "Also the Rref and Rout are set in the eeprom") = MsgBoxResult.Cancel Then
                Else
                    Exit Sub
                End If
            End If

            'Determine Step Size in DAC
            If step_num < 2 Then
                ' The range is split into CalPts+1 equal gaps so that no point lands on code 0 or
                ' 4096. With CalPts = 7, caldac = 512 and the points are 512, 1024 … 3584. The
                ' 522-wide alternative starts at 1782 in the loop below.
                caldac = CShort(4096 / (CalPts + 1))
            Else
                caldac = CShort(522 / (CalPts + 1))
            End If

            'Set Slope at 1:1
            B = 1

            ' While readings are collected, only the submit path and the value entry stay active,
            ' which keeps a second calibration from starting.
            cmdCalibrate.Enabled = False
            cmdCalibrateComp.Enabled = False
            cmdSubmit.Enabled = True
            txtUserVal.Enabled = True
            lblCalHexVal.Enabled = True
            Select Case step_num

                ' Gain 1 and offset 0 are stored before measuring, so the fit starts from an
                ' identity calibration rather than on top of an older one.
                Case 0
                    'Set VCalGain to 1
                    DeviceObj.EESPI.EESetField(EEPROM.eVCalGain, CStr(1))
                    DeviceObj.DACOffset = 0
            End Select
            For i = 1 To CalPts
                If step_num = 2 Then
                    DeviceObj.DirectDAC = 1782 + (i - 1) * caldac
                Else
                    DeviceObj.DirectDAC = i * caldac
                End If
                ' The DAC code is captured as read back from DeviceObj and shown in hex, so the
                ' operator can see which point is being measured.
                If step_num = 0 Then
                    DACValue(j) = DeviceObj.DirectDAC
                    lblCalHexVal.Text = "0x" & CInt(DACValue(j)).ToString("X4")
                End If
                Application.DoEvents()
                'input_device
                input_data = GetInputValue((txtUserVal), , CShort(txtAverageOf.Text))
                ' Abortcalibration is cleared at entry. If it is set while waiting for a reading,
                ' the loop stops but the fit below still runs on the points gathered so far.
                If Abortcalibration Then Exit For
                A = Val(input_data)
                ' Readings outside ±10000 are dropped without advancing j, so Volts and DACValue
                ' stay paired index by index.
                If A < -10000 Or A > 10000 Then GoTo EndOfFor
                Select Case step_num
                    Case 0
                        Volts(j) = Val(input_data)
                        j = j + 1
                End Select
EndOfFor:
            Next
            ' j counts accepted points. It is reduced by one before the threshold test and passed
            ' on as the count, so three accepted points give j = 2, which is the minimum for a
            ' fit.
            j = j - 1
            If j >= 2 Then
                RegressionLin(Volts, DACValue, CInt(j), A, B, Rsq)
                lstStatus.Items.Insert(0, CStr(step_num) & " Pts = " & Val(CStr(j)))
                lstStatus.Items.Insert(0, CStr(step_num) & " Gain = " & FormatEENum(B))
                lstStatus.Items.Insert(0, CStr(step_num) & " Offs = " & FormatEENum(A))
                lstStatus.Items.Insert(0, CStr(step_num) & " Rsq = " & FormatEENum(Rsq))
                ' The intercept A becomes DACOffset and the slope B becomes eVCalGain. cmdScanThr
                ' later converts codes back with (code − offset) / slope.
                Select Case step_num
                    Case 0
                        DeviceObj.EESPI.EESetField(EEPROM.eVCalGain, FormatEENum(B))
                        DeviceObj.DACOffset = CSng(A)
                End Select
            Else
                lstStatus.Items.Insert(0, "Not enough PTS " & CStr(j))
            End If
        Catch tempException As Exception
            ' After an exception is reported, execution falls through to the restoring steps
            ' below, so the buttons come back on error as well as on abort or success.
            ExceptionHandler(tempException, errModID, ("cmdCalibrate"))
        End Try


        ' Closes the input device session and restores the idle button state whenever the Try
        ' block was entered.
        PrepareInputDevice(True, True)

        cmdSubmit.Enabled = False
        txtUserVal.Enabled = False
        lblCalHexVal.Enabled = False

        cmdCalibrate.Enabled = True
        cmdCalibrateComp.Enabled = True

    End Sub
    ''' <summary>
    ''' Comparator calibration for the gain selected by CompGainSelecT. The stored gain and offset
    ''' are used in the IncreasedRange field set ("L" fields) or in the normal set. At each DAC
    ''' point the comparator threshold code is averaged and paired with a value that is either
    ''' measured or computed.
    ''' </summary>
    Private Sub cmdCalibrateComp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCalibrateComp.Click
        Dim A, B, Rsq As Double
        Dim caldac As Short, j As Short
        Const step_num As Short = 1
        Dim i As Short
        Dim input_data As String
        Dim out_scale As Single
        Dim CalPts As Short
        Dim Volts() As Double
        Dim DACValue() As Double
        Dim DACMin As UShort, DACMax As UShort, Thresh As UShort
        Dim k As Integer, loopcount As Integer
        Dim ComThresh As UShort
        Dim res_val As Single

        Try
            Abortcalibration = False
            cmbTestMode.SelectedIndex = 1

            'Get the number of calibration steps from the textbox
            'And select output voltage for measurement
            CalPts = CShort(txtCompSteps.Text)
            If CalPts < 2 Then
                lstStatus.Items.Insert(0, "Number of calibration points should be more than 2")
                Exit Sub
            End If
            ReDim Volts(CalPts - 1)
            ReDim DACValue(CalPts - 1)
            ' Without a meter, the user supplies a load resistance (default 10000), and each
            ' point's value is computed from it instead of being read.
            If chkCalnoDMM.Checked Then
                res_val = CSng(InputBox("Please Enter Resistance", "SttPulserLib", CStr(10000)))
            Else
                If Not PrepareInputDevice(False, True, , "Please ensure that there is a load. " & _
                        "Also the Rref and Rout are set in the eeprom") = MsgBoxResult.Cancel Then
                Else
                    Exit Sub
                End If
            End If

            'Set Slope at 1:1
            B = 1

            cmdCalibrate.Enabled = False
            cmdCalibrateComp.Enabled = False
            cmdSubmit.Enabled = True
            txtCalCompInp.Enabled = True
            lblCalHexVal.Enabled = True
            With DeviceObj
                If DeviceObj.IncreasedRange Then
                    ' Each EEPROM field is addressed as a base field plus CompGainSelecT.
                    ' Resetting to gain 1 and offset 0 means the new fit is not layered on an
                    ' older one.
                    .EESPI.EESetField(EEPROM.eVCompGainL + DeviceObj.CompGainSelecT, CStr(1))
                    .EESPI.EESetField(EEPROM.eVCompOSL + DeviceObj.CompGainSelecT, CStr(0))
                Else
                    .EESPI.EESetField(EEPROM.eVCompGain + DeviceObj.CompGainSelecT, CStr(1))
                    .EESPI.EESetField(EEPROM.eVCompOS + DeviceObj.CompGainSelecT, CStr(0))
                End If

                ' If auto-ranging fails, the full 12-bit span 0..4095 is used.
                If DetermineCompCalRange(DACMin, DACMax) Then
                    lstStatus.Items.Insert(0, "VBias DAC Min found at DAC 0x" & DACMin.ToString("X3"))
                    lstStatus.Items.Insert(0, "VBias DAC Max found at DAC 0x" & DACMax.ToString("X3"))
                Else
                    lstStatus.Items.Insert(0, "Auto-Range failed setting to 0x0 and 0xFFF" & DACMin.ToString("X3"))
                    DACMin = 0
                    DACMax = 4095
                End If
                Application.DoEvents()

                'Determine Step Size in DAC
                caldac = CShort((DACMax - DACMin) / CalPts)

                ' Points sit at the centres of CalPts equal cells. For the range 0..4095 with
                ' CalPts = 4, caldac = CShort(1023.75) = 1024, giving codes 512, 1536, 2560 and
                ' 3584.
                For i = 1 To CalPts
                    .DirectDAC(True) = CSng(DACMin + caldac / 2 + (i - 1) * caldac)
                    out_scale = 0
                    loopcount = 0
                    Thresh = 0
                    ' Alternates an upward and a downward scan and averages both crossings. Each
                    ' later scan starts 128 codes short of the last crossing, within 0..4095, to
                    ' save time.
                    For k = 0 To CShort(txtCompAvg.Text) - 1
                        If .ScanForComparatorChange(1, ComThresh, True, Thresh) Then
                            out_scale = out_scale + ComThresh
                            Thresh = CUShort(Min(ComThresh + 128, 4095))
                            loopcount = loopcount + 1
                        End If
                        If .ScanForComparatorChange(-1, ComThresh, True, Thresh) Then
                            out_scale = out_scale + ComThresh
                            Thresh = CUShort(Max(ComThresh - 128, 0))
                            loopcount = loopcount + 1
                        End If
                    Next
                    ' A point where no scan found a change is skipped, leaving j unchanged.
                    If loopcount = 0 Then Continue For
                    ' A point where every scan failed was skipped above. Otherwise out_scale
                    ' becomes the mean of up to two crossings per txtCompAvg pass, and that mean
                    ' threshold code is the DACValue for this point.
                    out_scale = out_scale / loopcount
                    DACValue(j) = out_scale
                    lstStatus.Items.Insert(0, "DAC 0x" & CUShort(.DirectDAC(True)).ToString("X3") & _
                            " Thresh=0x" & CUShort(out_scale).ToString("X3"))

                    ' Computed value = 1000 · DirectDAC / (ROut + res_val). For example, DirectDAC
                    ' 500, ROut 100 and res_val 10000 give about 49.5.
                    If chkCalnoDMM.Checked Then
                        input_data = CStr(1000 * .DirectDAC / (.ROut + res_val))
                        Volts(j) = Val(input_data)
                        j = j + 1
                    Else
                        ' The meter reading is scaled by 1000 so it is on the same scale as the
                        ' computed no-meter value.
                        input_data = CStr(1000 * CSng(GetInputValue((txtCalCompInp), , CShort(txtCompAvg.Text))))
                        If Abortcalibration Then Exit For
                        ' An out-of-range reading leaves j unchanged, so this point's DACValue(j)
                        ' is overwritten by the next point.
                        If Val(input_data) > -10000 And Val(input_data) < 10000 Then
                            Volts(j) = Val(input_data)
                            j = j + 1
                        End If
                    End If
                    Application.DoEvents()
                Next i
                ' The same count rule applies as in cmdCalibrate: j must reach 2 after the
                ' decrement.
                j = j - 1
                If j >= 2 Then
                    RegressionLin(Volts, DACValue, CInt(j), A, B, Rsq)
                    lstStatus.Items.Insert(0, CStr(step_num) & " Pts = " & Val(CStr(j)))
                    lstStatus.Items.Insert(0, CStr(step_num) & " Gain = " & FormatEENum(B))
                    lstStatus.Items.Insert(0, CStr(step_num) & " Offs = " & FormatEENum(A))
                    lstStatus.Items.Insert(0, CStr(step_num) & " Rsq = " & FormatEENum(Rsq))
                    ' The fit is written to the same field set that was reset to 1 and 0 above,
                    ' selected by IncreasedRange and offset by CompGainSelecT.
                    If DeviceObj.IncreasedRange Then
                        .EESPI.EESetField(EEPROM.eVCompGainL + DeviceObj.CompGainSelecT, FormatEENum(B))
                        .EESPI.EESetField(EEPROM.eVCompOSL + DeviceObj.CompGainSelecT, FormatEENum(A))
                    Else
                        .EESPI.EESetField(EEPROM.eVCompGain + DeviceObj.CompGainSelecT, FormatEENum(B))
                        .EESPI.EESetField(EEPROM.eVCompOS + DeviceObj.CompGainSelecT, FormatEENum(A))
                    End If
                Else
                    lstStatus.Items.Insert(0, "Not enough PTS " & CStr(j))
                End If
            End With
        Catch tempException As Exception
            ExceptionHandler(tempException, errModID, ("cmdCalibrate"))
        End Try

        ' Runs after success, abort or a caught exception, and restores the controls disabled at
        ' the start.
        PrepareInputDevice(True, True)

        cmdSubmit.Enabled = False
        txtCalCompInp.Enabled = False
        lblCalHexVal.Enabled = False

        cmdCalibrate.Enabled = True
        cmdCalibrateComp.Enabled = True
    End Sub
    ''' <summary>
    ''' Asks DeviceObj to settle VBias at the typed target, averaging the given number of readings.
    ''' It then shows the resulting DAC setting in decimal and 4-digit hex.
    ''' </summary>
    Private Sub cmdCloseLoop_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCloseLoop.Click
        Dim result As Single
        With DeviceObj
            result = .SetVBias(CSng(txtClosedLoop.Text), CShort(txtAverageOf.Text))
            txtDirectDAC.Text = CStr(.DirectDAC)
            txtDACHex(0).Text = "0x" & CLng(.DirectDAC).ToString("X4")
        End With
    End Sub
    ''' <summary>
    ''' Shows the current comparator output as read from DeviceObj.
    ''' </summary>
    Private Sub cmdGetCompOut_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdGetCompOut.Click
        lblGetCompOut.Text = CStr(DeviceObj.Comparator)
    End Sub


#End Region

#Region "Test Code"
    ''' <summary>
    ''' Lists stored test errors. Each ErrArray row holds a type in column 0 and a location in
    ''' column 1.
    ''' </summary>
    Private Sub cmdLoadTestResults_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdLoadTestResults.Click
        Dim testcounter As Short
        Dim num_tests As Short
        Dim ErrArray(,) As Integer
        Dim i As Short
        If DeviceObj Is Nothing Then Exit Sub
        num_tests = DeviceObj.LoadTestResults(ErrArray)
        If num_tests > 0 Then
            lstStatus.Items.Insert(0, "#, Type, Location")
            ' Every row is inserted at index 1, just under the header, so the last result appears
            ' first below it.
            For i = 0 To num_tests - 1
                lstStatus.Items.Insert(1, i.ToString("D3") & ", " & CStr(ErrArray(i, 0)) & ", " & CStr(ErrArray(i, 1)))
            Next
        Else
            lstStatus.Items.Insert(0, "No Results")
        End If
    End Sub
	''' <summary>
	''' Repeats a comparator-change scan num_samples times and plots the crossing values in
	''' DiagPlot, recreating that window if it was closed.
	''' </summary>
	Private Sub cmdScanAVG_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdScanAVG.Click
		Dim Addr As UShort
		Dim inc As Short
		Dim I As Short
		Dim num_samples As Short, ScanStart As Short
		Dim SearchStep As UShort
		Dim Scale As Short
		Dim idx As Short
		Dim data As Single
		Try
			cmdScanAVG.Enabled = False
			If DiagPlot.IsDisposed Then
				DiagPlot = New frmDistr
			End If
			DiagPlot.Show()
			Application.DoEvents()
			' Modes 0 and 1 step the register at offset 2 and record DirectDAC. Modes 2 and 3 step
			' offset 35 and record ComparatorThreshold(0).
			If cmbScanMode.SelectedIndex < 2 Then
				SearchStep = 2
			Else
				SearchStep = 35
			End If
			' Odd scan modes scan upward (+1) and even modes scan downward (−1). A negative
			' eVCompRef reverses this.
			inc = (cmbScanMode.SelectedIndex And 1)
			If inc = 0 Then inc = -1

			Addr = DeviceObj.BaseAddress
			DeviceObj.ComparatorThreshold(0) = CSng(txtComThresh(2).Text)
			' The first sample starts from the register's current value.
			ScanStart = DeviceObj.Root.GetRegWord(CUShort(Addr + SearchStep))
			' The comparator state before scanning. A scan stops at the first code where the
			' comparator differs from it.
			Scale = DeviceObj.Comparator
			If CShort(DeviceObj.EESPI.EEGetField(EEPROM.eVCompRef)) < 0 Then inc = -inc
			num_samples = CShort(txtRepeatSamples.Text)
			txtScanResHex.Text = "-"
			' The plot buffer is only grown, never shrunk, so it can hold every sample.
			If DiagPlot.grfData.PeData.Points < num_samples Then
				DiagPlot.grfData.PeData.Points = num_samples
			End If
			DiagPlot.ResetStats()
			DiagPlot.grfData.PeData.RandomSubsetsToGraph(0) = -1
			DiagPlot.grfData.PeConfigure.PrepareImages = True
			If inc = 1 Then
				For idx = 0 To (num_samples - 1)
					For I = ScanStart To 4095
						DeviceObj.Root.SetRegWord(CUShort(Addr + SearchStep), CShort(I))
						If DeviceObj.Comparator <> Scale Then Exit For
					Next
					If cmbScanMode.SelectedIndex < 2 Then
						data = DeviceObj.DirectDAC
					Else
						data = DeviceObj.ComparatorThreshold(0)
					End If
					DiagPlot.AddSample(data)
					' Later samples restart 128 codes before the first crossing to shorten each
					' scan. For example, a first crossing at 1000 gives later starts at 872.
					If idx = 0 Then
						ScanStart = CShort(I - 128)
					End If
				Next
				' The register is left 64 codes on the near side of the first crossing, so with
				' that crossing at 1000 it is left at 936.
				DeviceObj.Root.SetRegWord(CUShort(Addr + SearchStep), CShort(ScanStart + 64))
			Else
				For idx = 0 To (num_samples - 1)
					For I = ScanStart To 0 Step -1
						DeviceObj.Root.SetRegWord(CUShort(Addr + SearchStep), CShort(I))
						If DeviceObj.Comparator <> Scale Then Exit For
					Next
					If cmbScanMode.SelectedIndex < 2 Then
						data = DeviceObj.DirectDAC
					Else
						data = DeviceObj.ComparatorThreshold(0)
					End If
					DiagPlot.AddSample(data)
					If idx = 0 Then
						ScanStart = CShort(I + 128)
					End If
				Next
				DeviceObj.Root.SetRegWord(CUShort(Addr + SearchStep), CShort(ScanStart - 64))
			End If
		Catch tempException As Exception
			ExceptionHandler(tempException, errModID, ("cmdRepeatScanAvg"))
		End Try
		cmdScanAVG.Enabled = True
	End Sub
	''' <summary>
	''' Single threshold scan, converted to physical units. Even modes pass −1 as the direction
	''' because CShort(True) is −1, and odd modes pass 0. Modes 2 and 3 also pass True as the third
	''' argument.
	''' </summary>
	Private Sub cmdScanThr_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdScanThr.Click
		Dim old_thresh As UShort
		Dim slope As Single, offset As Single

		Try
			If DeviceObj Is Nothing Then Exit Sub
			cmdScanThr.Enabled = False
			' DAC modes use the pair written by cmdCalibrate. Comparator modes get theirs from
			' GetCompDACoffs.
			If cmbScanMode.SelectedIndex < 2 Then
				offset = DeviceObj.DACOffset
				slope = Single.Parse(DeviceObj.EESPI.EEGetField(EEPROM.eVCalGain))
			Else
				DeviceObj.GetCompDACoffs(offset, slope)
			End If
			If DeviceObj.ScanForComparatorChange(CShort((cmbScanMode.SelectedIndex And 1) = 0), old_thresh, cmbScanMode.SelectedIndex > 1) Then
				txtScanResHex.Text = "0x" & old_thresh.ToString("X3")
				' The code is inverted through code = offset + slope·value. With code 0x400 =
				' 1024, offset 24 and slope 100, the result is 10, rounded to 2 places and shown
				' as "10.000".
				txtScanResult.Text = System.Math.Round(CDbl((old_thresh - offset) / slope), 2).ToString("F3")
			Else
				txtScanResHex.Text = "-"
			End If
		Catch tempException As Exception
			ExceptionHandler(tempException, errModID, ("cmdScanThr"))
		End Try
		cmdScanThr.Enabled = True
	End Sub
#End Region
#Region "DAC Interaction"
	''' <summary>
	''' Writes the typed DAC value, then shows DeviceObj's read-back rounded to 2 places and in hex.
	''' The box is recoloured with SubmitColor to mark it as applied.
	''' </summary>
	Private Sub SetDirectDAC()
		Dim TestMode As Short

		If DeviceObj Is Nothing Then Exit Sub
		TestMode = DeviceObj.TestMode
        DeviceObj.DirectDAC = CSng(txtDirectDAC.Text)
        txtDirectDAC.Text = CStr(Round(DeviceObj.DirectDAC, 2))
        txtDACHex(0).Text = "0x" & CLng(DeviceObj.DirectDAC).ToString("X3")
        txtDirectDAC.BackColor = System.Drawing.ColorTranslator.FromOle(SubmitColor)
        ' For modes above 1, the mode is switched to 1 and back to the saved value, so it is
        ' applied again after the DAC change.
        If TestMode > 1 Then
            DeviceObj.TestMode = 1
            DeviceObj.TestMode = TestMode
        End If
	End Sub
	''' <summary>
	''' Sends the four phase levels, reads them back, and shows the raw words at register offsets 8
	''' through 11 beside the matching boxes 4 through 7.
	''' </summary>
	Private Sub SetPhasePattern()

		Dim dat(3) As Single
		If DeviceObj Is Nothing Then Exit Sub
        DeviceObj.SetPhasePattern(CSng(txtDAC(4).Text), CSng(txtDAC(5).Text), CSng(txtDAC(6).Text), CSng(txtDAC(7).Text))

        DeviceObj.GetPhasePattern(dat(0), dat(1), dat(2), dat(3))
        txtDAC(4).Text = CStr(Round(dat(0), 2))
        txtDAC(5).Text = CStr(Round(dat(1), 2))
        txtDAC(6).Text = CStr(Round(dat(2), 2))
        txtDAC(7).Text = CStr(Round(dat(3), 2))
        ' Root(address) reads a register word relative to BaseAddress. These hex labels show what
        ' the hardware holds rather than the typed value.
        txtDACHex(4).Text = "0x" & CLng(DeviceObj.Root(CUShort(DeviceObj.BaseAddress + 8))).ToString("X3")
        txtDACHex(5).Text = "0x" & CLng(DeviceObj.Root(CUShort(DeviceObj.BaseAddress + 9))).ToString("X3")
        txtDACHex(6).Text = "0x" & CLng(DeviceObj.Root(CUShort(DeviceObj.BaseAddress + 10))).ToString("X3")
        txtDACHex(7).Text = "0x" & CLng(DeviceObj.Root(CUShort(DeviceObj.BaseAddress + 11))).ToString("X3")
        txtDAC(4).BackColor = System.Drawing.ColorTranslator.FromOle(SubmitColor)
        txtDAC(5).BackColor = System.Drawing.ColorTranslator.FromOle(SubmitColor)
        txtDAC(6).BackColor = System.Drawing.ColorTranslator.FromOle(SubmitColor)
        txtDAC(7).BackColor = System.Drawing.ColorTranslator.FromOle(SubmitColor)
    End Sub
    ''' <summary>
    ''' Writes the phase width and shows DeviceObj's read-back value.
    ''' </summary>
    Private Sub SetPulseWidth()
        If DeviceObj Is Nothing Then Exit Sub

        DeviceObj.PhaseWidth = CSng(txtPhaseWidth.Text)
        txtPhaseWidth.Text = CStr(DeviceObj.PhaseWidth)
        txtPhaseWidth.BackColor = System.Drawing.ColorTranslator.FromOle(SubmitColor)
        ' The label joins the high byte of the word at offset 19 (masked with &HFF00 and shifted
        ' down 8) with the full word at offset 20, giving 6 hex digits.
        lblPhaseWidth.Text = "0x" & _
           (DeviceObj.Root(CUShort(DeviceObj.BaseAddress + 20 - 1), &HFF00) >> 8).ToString("X2") & _
           " " & DeviceObj.Root(CUShort(DeviceObj.BaseAddress + 20)).ToString("X4")

    End Sub

    ''' <summary>
    ''' Writes the repeat count, then shows the word at offset 4 followed by the word at offset 3.
    ''' </summary>
    Private Sub SetRepeats()
        If DeviceObj Is Nothing Then Exit Sub
        DeviceObj.Repeatitions = CSng(txtRepeatitions.Text)
        lblRepeat.Text = "0x" & DeviceObj.Root(CUShort(DeviceObj.BaseAddress + 4)).ToString("X4") & _
            " " & DeviceObj.Root(CUShort(DeviceObj.BaseAddress + 3)).ToString("X4")
        txtRepeatitions.BackColor = System.Drawing.ColorTranslator.FromOle(SubmitColor)
    End Sub
    ''' <summary>
    ''' Sends the saw pattern levels, reads them back rounded, and shows the raw words at offsets 5
    ''' through 7 for boxes 1 through 3.
    ''' </summary>
    Private Sub SetSAWDAC()
        Dim leveloff, updown, deltalev As Single


        If DeviceObj Is Nothing Then Exit Sub
        DeviceObj.SetSAWPattern(CSng(txtDAC(1).Text), CSng(txtDAC(2).Text), CSng(txtDAC(3).Text), True)

        DeviceObj.GetSawPattern(leveloff, updown, deltalev)
        txtDAC(1).Text = CStr(Round(leveloff, 2))
        txtDAC(2).Text = CStr(Round(updown, 2))
        txtDAC(3).Text = CStr(Round(deltalev, 2))
        txtDACHex(1).Text = "0x" & DeviceObj.Root(CUShort(DeviceObj.BaseAddress + 5)).ToString("X3")
        txtDACHex(2).Text = "0x" & DeviceObj.Root(CUShort(DeviceObj.BaseAddress + 6)).ToString("X3")
        txtDACHex(3).Text = "0x" & DeviceObj.Root(CUShort(DeviceObj.BaseAddress + 7)).ToString("X3")
        txtDAC(1).BackColor = System.Drawing.ColorTranslator.FromOle(SubmitColor)
        txtDAC(2).BackColor = System.Drawing.ColorTranslator.FromOle(SubmitColor)
        txtDAC(3).BackColor = System.Drawing.ColorTranslator.FromOle(SubmitColor)
    End Sub
	''' <summary>
	''' Both submit buttons only raise the shared submitted flag. The calibration handlers enable
	''' cmdSubmit only while their measurement loops run.
	''' </summary>
	Private Sub cmdSubmit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSubmit.Click, cmdSubmit2.Click
		submitted = True
	End Sub
#End Region
#Region "Test"
	''' <summary>
	''' Starts the device sequence, turns the indicator green and enables tmrRunStatus to follow the
	''' run. A failure is reported and leaves the indicator unchanged.
	''' </summary>
	Private Sub cmdTestStart_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdTestStart.Click

		If DeviceObj Is Nothing Then Exit Sub
		Try
			DeviceObj.StartSequence()
			shpPulser.ForeColor = Color.Green
			lblRunStatus.Text = "Test is running..."
			tmrRunStatus.Enabled = True
		Catch ex As Exception
			ExceptionHandler(ex, errModID, "TestStart")
		End Try

	End Sub

#End Region
End Class
