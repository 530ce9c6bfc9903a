' Calibrates a pulser channel held in DeviceObj and reports each result at the top of
' lstCalibrateQSTVOffset, newest first. The three sweep handlers share one pattern. Each parses
' "bottom;top;increment[;range]" text and counts the sweep points, then saves the hardware
' settings it alters. It steps the bias through the points while reading the measurement channel,
' fits a line with regress.RegressionLin, and accepts the fit only when the goodness value squared
' (r2) is at least 0.95, writing results to EEPROM with EESend. Their Finally blocks put back
' bias, sense mode, UseQSTADC and SkipAutoLoGainCal whether or not the fit passes. The other
' handlers call DeviceObj's automatic calibration routines and report what they return.
Imports Quasi97

Friend Class frmSTTRAMCTRL
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Prefix passed with the handler name to ExceptionHandler, so reported errors identify this
    ''' form.
    ''' </summary>
    Private Const errModID As String = "frmSTTRAMCTRL: "

    ''' <summary>
    ''' Pulser that every calibration handler works on. It is read without a null check, so it must
    ''' be assigned before any calibration button is used.
    ''' </summary>
    Public DeviceObj As clsPulser

    ''' <summary>
    ''' Field indexes for DeviceObj.EESPI. VoltageMult is the pulser's DACGAIN field: it is held at
    ''' 1 during the VBias sweep and replaced by the fitted slope when that calibration passes.
    ''' </summary>
    Private Enum EEFields As Short
        VoltageMult = clsPulser.EEspiFields.DACGAIN 'DAC counts per mV of bias
    End Enum


    ''' <summary>
    ''' Fits the amplifier gain from readings taken in pulser mode with fixed gain selections, and
    ''' stores it in field 12 of the motherboard EEPROM when the fit passes.
    ''' </summary>
    Private Sub cmdCalAmp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCalAmp.Click
        ' The settings Finally writes back are read here as well, so text that fails to parse
        ' leaves them as they are.
        Dim oldamp As Int16 = DeviceObj.QST.Barx2G3Parameters.AmplitudeGainSelect
        Dim oldresistance As Int16 = DeviceObj.QST.Barx2G3Parameters.ResistanceGainSelect
        Dim i As Short
        Dim v As Single
        Dim vInit As Single = DeviceObj.QST.QSTHardware.GetBias(DeviceObj.AssignedChannel)
        Dim OffsetToplimit, OffsetBotlimit, OffsetInc, OffsetRange, Offset As Double

        Dim GainToplimit, GainBotlimit, GainInc, GainRange As Single
        Dim Gain, RegressionOffset, gooness As Double
        Dim c As Short
        Dim arg(), arI() As Double
        Dim args() As String
        Dim useqstadc As Boolean = DeviceObj.QST.Barx2G3Parameters.UseQSTADC
        Dim oldstatus As Boolean
        Dim skiploval As Boolean = DeviceObj.QST.QSTHardware.SkipAutoLoGainCal
        Dim vSaved As Single
        Dim SliderType As String

        ' Checked before the Try, so this exit needs no restore because nothing has been changed
        ' yet.
        If Not DeviceObj.QST.QuasiParameters.Start Then
            Me.lstCalibrateQSTVOffset.Items.Insert(0, "The bias must be turned on, please redo the calibration procedure. Calibration not set.")
            Exit Sub
        End If

        Try
            oldstatus = DeviceObj.CurrentSenseMode

            'get the cal values
            args = txtCalAmpG.Text.Split(";")
            ' Fields are bottom, top, increment and range. Implicit conversion to Single throws on
            ' a non-numeric field, and fewer than four fields throws on indexing. The Catch below
            ' handles both.
            GainBotlimit = args(0)
            GainToplimit = args(1)
            GainInc = args(2)
            GainRange = args(3)

            ' Counting pass with the same stepping and filter as the sweep, so the arrays are
            ' sized to exactly the points kept. Only offsets with magnitude above the range are
            ' kept. For example, -1000;1000;100;200 steps through 21 points, drops -200 to 200 and
            ' keeps 16.
            c = 0
            i = 0
            ' The half-step margin in the end test keeps the top value despite rounding: with top
            ' 1000 and increment 100, the loop stops at c = 21 because 1100 > 1050. The increment
            ' must be positive for the loop to end.
            Do
                Offset = GainBotlimit + c * GainInc
                If Offset < -GainRange Or Offset > GainRange Then i = i + 1
                c = c + 1
            Loop Until GainBotlimit + c * GainInc > GainToplimit + GainInc * 0.5

            ' i is now the number of kept points, so the arrays run from 0 to i - 1.
            ReDim arg(i - 1)
            ReDim arI(i - 1)


            DeviceObj.CurrentSenseMode = False 'using pulser mode
            Dim calstr As String
            ' Field 12 is saved as text so a rejected fit can write back exactly what was there.
            calstr = DeviceObj.QST.QSTHardware.MainEE.EEGetField(12)
            ' Re-read inside the Try, so the Finally puts back the values current when the sweep
            ' starts.
            vInit = DeviceObj.QST.QSTHardware.GetBias(DeviceObj.AssignedChannel)
            c = 0
            i = 0
            useqstadc = DeviceObj.QST.Barx2G3Parameters.UseQSTADC
            skiploval = DeviceObj.QST.QSTHardware.SkipAutoLoGainCal
            DeviceObj.QST.Barx2G3Parameters.UseQSTADC = False
            DeviceObj.QST.QSTHardware.SkipAutoLoGainCal = False
            ' Bias goes to zero before the gain selections change and AdjustOffset runs.
            DeviceObj.QST.QSTHardware.SetBias(DeviceObj.AssignedChannel, 0)

            oldamp = DeviceObj.QST.Barx2G3Parameters.AmplitudeGainSelect
            oldresistance = DeviceObj.QST.Barx2G3Parameters.ResistanceGainSelect

            ' Fixed gain selections for the sweep. The Finally puts back oldamp and oldresistance.
            DeviceObj.QST.Barx2G3Parameters.AmplitudeGainSelect = 4
            DeviceObj.QST.Barx2G3Parameters.ResistanceGainSelect = 3
            DeviceObj.QST.QSTHardware.AdjustOffset()

            DeviceObj.QST.QSTHardware.ADCSaturatedFlag = True
            ' Field 12 stays at "1" while reading. Afterwards it is either replaced by the fitted
            ' gain or restored from calstr.
            DeviceObj.QST.QSTHardware.MainEE.EESetField(12, "1")

            Do
                Offset = GainBotlimit + c * GainInc
                ' Same filter as the counting pass, so i never runs past the end of the arrays.
                If Offset < -GainRange Or Offset > GainRange Then
                    DeviceObj.QST.QSTHardware.SetBias(DeviceObj.AssignedChannel, Offset)
                    arg(i) = DeviceObj.QST.QSTHardware.HReadLoGain(DeviceObj.MeasChannel, 255, 0)
                    arI(i) = DeviceObj.QST.QSTHardware.HReadAmp(DeviceObj.AssignedChannel, 255)

                    ' Negating for negative bias makes the sign of arI follow the bias sign.
                    If Offset < 0 Then
                        arI(i) = -arI(i)
                    End If
                    i = i + 1
                End If
                c = c + 1
            Loop Until GainBotlimit + c * GainInc > GainToplimit + 0.5 * GainInc

            ' i - 1 is the last filled index. The goodness value is squared below to give r2.
            regress.RegressionLin(arg, arI, i - 1, RegressionOffset, Gain, gooness)
            lstCalibrateQSTVOffset.Items.Insert(0, "Amp Gain = " & Math.Round(Gain, 2))
            lstCalibrateQSTVOffset.Items.Insert(0, "V R2 = " & Math.Round(gooness ^ 2, 2))
            If gooness ^ 2 < 0.95 Then
                lstCalibrateQSTVOffset.Items.Insert(0, "The r2 is too low, please redo the calibration procedure. Calibration not set.")
                DeviceObj.QST.QSTHardware.MainEE.EESetField(12, calstr)
            Else
                lstCalibrateQSTVOffset.Items.Insert(0, "Calibration Successful. Please update the gain value in the motherboard eeprom")
                ' Gain is rounded to two decimals before being stored, and EESend writes the
                ' motherboard EEPROM.
                DeviceObj.QST.QSTHardware.MainEE.EESetField(12, Math.Round(Gain, 2))
                DeviceObj.QST.QSTHardware.MainEE.EESend()
            End If

        Catch ex As Exception
            ExceptionHandler(ex, errModID, "cmdCalAmp_Click")
        Finally
            DeviceObj.QST.Barx2G3Parameters.AmplitudeGainSelect = oldamp
            DeviceObj.QST.Barx2G3Parameters.ResistanceGainSelect = oldresistance
            DeviceObj.CurrentSenseMode = oldstatus
            DeviceObj.QST.QSTHardware.SkipAutoLoGainCal = skiploval
            DeviceObj.QST.Barx2G3Parameters.UseQSTADC = useqstadc
            DeviceObj.QST.QSTHardware.SetBias(DeviceObj.AssignedChannel, vInit)
        End Try
    End Sub

    ''' <summary>
    ''' Fits a V-I line through a user-entered resistor and stores the intercept as QstBOffset and
    ''' the slope as RRef in the pulser EEPROM.
    ''' </summary>
    Private Sub cmdCalibrateQSTOffs_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCalibrateQSTOffs.Click
        ' What Finally and a failed calibration put back is read here as well, so a failure
        ' before the sweep leaves the settings as they are.
        Dim i As Short
        Dim v As Single
        Dim vInit As Single = DeviceObj.QST.QSTHardware.GetBias(DeviceObj.AssignedChannel)
        Dim OffsetToplimit, OffsetBotlimit, OffsetInc, OffsetRange, Offset As Double
        Dim RFactorInit As Single = DeviceObj.RRef, RR As Single
        Dim OffsetInit As Double = DeviceObj.QstBOffset
        Dim RegressionOffset, VIGain, gooness As Double
        Dim c As Short
        Dim arg(), arI() As Double
        Dim args() As String
        Dim useqstadc As Boolean = DeviceObj.QST.Barx2G3Parameters.UseQSTADC
        Dim oldstatus As Boolean
        Dim skiploval As Boolean = DeviceObj.QST.QSTHardware.SkipAutoLoGainCal
        Dim vSaved As Single
        Dim vDeposit, vDepositAdjust As Single

        If Not DeviceObj.QST.QuasiParameters.Start Then
            Me.lstCalibrateQSTVOffset.Items.Insert(0, "The bias must be turned on, please redo the calibration procedure. Calibration not set.")
            Exit Sub
        End If
        oldstatus = DeviceObj.CurrentSenseMode

        Try

            'get the cal values
            args = txtQSTVOffs.Text.Split(";")
            ' Fields are bottom, top, increment and range, read in a different order here but with
            ' the same meaning as in the amplifier calibration.
            OffsetBotlimit = args(0)
            OffsetRange = args(3)
            OffsetInc = args(2)
            OffsetToplimit = args(1)

            ' Counting pass identical to the sweep's filter. For example, with range 200 no point
            ' between -200 and 200 is kept.
            c = 0
            i = 0
            Do
                Offset = OffsetBotlimit + c * OffsetInc
                If Offset < -OffsetRange Or Offset > OffsetRange Then i = i + 1
                c = c + 1
            Loop Until OffsetBotlimit + c * OffsetInc > OffsetToplimit + OffsetInc * 0.5

            ReDim arg(i - 1)
            ReDim arI(i - 1)

            RFactorInit = DeviceObj.RRef
            ' Zeroed and set to 1 for the sweep. A passing fit replaces them; a rejected fit or an
            ' error puts the saved values back.
            DeviceObj.QstBOffset = 0
            DeviceObj.RRef = 1
            DeviceObj.CurrentSenseMode = True 'using sense mode
            vDepositAdjust = DeviceObj.QST.QSTHardware.DCGainAdditional(DeviceObj.MeasChannel)
            vDeposit = DeviceObj.QST.QSTHardware.LowGainOffsetAdditional(DeviceObj.MeasChannel)
            ' Output resistance, added to the user's resistor to give the total resistance the
            ' current is computed over.
            RR = DeviceObj.ROut
            Dim R As Single
            ' Default is 500. Conversion to Single throws on non-numeric input, and the Catch then
            ' restores QstBOffset and RRef.
            R = InputBox("Please enter resistor that is currently connected.", "STT-MRAM", 500)


            c = 0
            i = 0
            useqstadc = DeviceObj.QST.Barx2G3Parameters.UseQSTADC
            skiploval = DeviceObj.QST.QSTHardware.SkipAutoLoGainCal
            vInit = DeviceObj.QST.QSTHardware.GetBias(DeviceObj.AssignedChannel)
            DeviceObj.QST.Barx2G3Parameters.UseQSTADC = False
            DeviceObj.QST.QSTHardware.SkipAutoLoGainCal = False

            Do
                Offset = OffsetBotlimit + c * OffsetInc
                If Offset < -OffsetRange Or Offset > OffsetRange Then
                    DeviceObj.QST.QSTHardware.SetBias(DeviceObj.AssignedChannel, Offset)
                    ' arg is the read-back bias divided by total resistance. For example, bias
                    ' 1000 with R = 500 and ROut = 0 gives 2.
                    arg(i) = DeviceObj.QST.QSTHardware.GetBias(DeviceObj.AssignedChannel) / (R + RR)
                    ' The mux address is set before every read in the sweep.
                    DeviceObj.QST.Barx2G3Parameters.MuxAddr = &HE7
                    ' Reading times 1000, minus the read-back bias times OpampVDepCoef (arg times
                    ' R + RR gives the bias again). For example, a reading of 0.8, bias 1000 and
                    ' coefficient 0.01 give 800 - 10 = 790.
                    arI(i) = (DeviceObj.QST.QSTHardware.HReadLoGain(DeviceObj.MeasChannel, 255, 0) * 1000) - arg(i) * (R + RR) * DeviceObj.OpampVDepCoef


                    ' The first read runs with SkipAutoLoGainCal False, as set before the loop.
                    ' Every later read runs with it True.
                    If i = 0 Then DeviceObj.QST.QSTHardware.SkipAutoLoGainCal = True
                    i = i + 1
                End If
                c = c + 1
            Loop Until OffsetBotlimit + c * OffsetInc > OffsetToplimit + 0.5 * OffsetInc

            ' The intercept becomes QstBOffset and the slope becomes RRef.
            regress.RegressionLin(arg, arI, i - 1, RegressionOffset, VIGain, gooness)
            lstCalibrateQSTVOffset.Items.Insert(0, "V Offs = " & Math.Round(RegressionOffset, 3))
            lstCalibrateQSTVOffset.Items.Insert(0, "V-I Gain = " & Math.Round(VIGain, 3))
            lstCalibrateQSTVOffset.Items.Insert(0, "V R2 = " & Math.Round(gooness ^ 2, 2))
            If gooness ^ 2 < 0.95 Then
                lstCalibrateQSTVOffset.Items.Insert(0, "The r2 is too low, please redo the calibration procedure. Calibration not set.")
                ' Exit Sub still runs the Finally, which puts back sense mode, ADC flags and bias.
                DeviceObj.QstBOffset = OffsetInit
                DeviceObj.RRef = RFactorInit
                Exit Sub
            Else
                ' Rounded to three and two decimals, then EESend writes the pulser EEPROM.
                DeviceObj.QstBOffset = Math.Round(RegressionOffset, 3)
                DeviceObj.RRef = Math.Round(VIGain, 2)
                DeviceObj.EESPI.EESend()
                lstCalibrateQSTVOffset.Items.Insert(0, "Calibration Successful.")
            End If

        Catch ex As Exception
            ExceptionHandler(ex, errModID, "cmdCalibrateQSTOffs_Click")
            ' Same restore as a rejected fit, so an exception never leaves the zeroed sweep values
            ' in place.
            DeviceObj.QstBOffset = OffsetInit
            DeviceObj.RRef = RFactorInit

        Finally
            ' QstBOffset and RRef are not touched here. The pass, reject and Catch branches each
            ' set them.
            DeviceObj.CurrentSenseMode = oldstatus
            DeviceObj.QST.QSTHardware.SkipAutoLoGainCal = skiploval
            DeviceObj.QST.Barx2G3Parameters.UseQSTADC = useqstadc
            DeviceObj.QST.QSTHardware.SetBias(DeviceObj.AssignedChannel, vInit)
        End Try
    End Sub

    ''' <summary>
    ''' Fits requested bias against measured millivolts and stores the intercept as DACOffset. The
    ''' slope is stored as VoltageMult only when calibrating without the load.
    ''' </summary>
    Private Sub cmdCalibrateVBias_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCalibrateVBias.Click
        ' Checked before anything is saved or changed.
        If Not DeviceObj.QST.QuasiParameters.Start Then
            Me.lstCalibrateQSTVOffset.Items.Insert(0, "Click START first.")
            Exit Sub
        End If

        Dim i As Short
        Dim v As Single
        Dim oldstatus As Boolean = DeviceObj.CurrentSenseMode
        Dim vInit As Single = DeviceObj.QST.QSTHardware.GetBias(DeviceObj.AssignedChannel)
        Dim OffsetToplimit, OffsetBotlimit, OffsetInc, OffsetRange, Offset As Double
        Dim RFactorInit, RR As Single
        Dim RegressionOffset, gooness As Double
        Dim arg(), arI() As Double
        Dim args() As String
        Dim useqstadc As Boolean = DeviceObj.QST.Barx2G3Parameters.UseQSTADC
        Dim skiploval As Boolean = DeviceObj.QST.QSTHardware.SkipAutoLoGainCal
        Dim vSaved As Single
        ' These are captured at declaration so the Finally can restore them even if parsing fails
        ' early.
        Dim vDeposit As Single = DeviceObj.QST.QSTHardware.LowGainOffsetAdditional(DeviceObj.MeasChannel)
        Dim vDepositAdjust As Single = DeviceObj.QST.QSTHardware.DCGainAdditional(DeviceObj.MeasChannel)
        Dim SliderType As String = DeviceObj.QST.Barx2G3Parameters.SliderType
        Dim chnnl As Short
        Dim usecal As Boolean
        Dim oldcal As String = DeviceObj.EESPI.EEGetField(EEFields.VoltageMult)
        Dim oldoffset As String = DeviceObj.DACOffset
        Dim vSlope As Double
        Dim oldacum As Int16
        Try

            'get the cal values
            args = txtPulserVBiasCal.Text.Split(";")
            ' Only three fields are used, with no range, so every step is measured.
            OffsetBotlimit = args(0)
            OffsetToplimit = args(1)
            OffsetInc = args(2)


            ' usecal is True when the user answers No, and only then is the gain written.
            usecal = Not (MsgBox("Are you calibrating with the load?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes)

            ' Counts every step. For example, -500;500;250 gives 5 points, ending at i = 5 because
            ' 750 > 625.
            i = 0
            Do
                Offset = OffsetBotlimit + i * OffsetInc
                i = i + 1
            Loop Until OffsetBotlimit + i * OffsetInc > OffsetToplimit + OffsetInc * 0.5

            ReDim arg(i - 1)
            ReDim arI(i - 1)

            chnnl = DeviceObj.QST.QSTHardware.MRChannel
            oldstatus = DeviceObj.CurrentSenseMode

            DeviceObj.CurrentSenseMode = True 'using sense mode
            oldcal = DeviceObj.EESPI.EEGetField(EEFields.VoltageMult)
            oldoffset = DeviceObj.DACOffset
            vInit = DeviceObj.QST.QSTHardware.GetBias(DeviceObj.AssignedChannel)

            ' DACOffset is cleared to 0 and VoltageMult set to 1 for the sweep. Both are put back
            ' right after the fit, before it is judged.
            DeviceObj.DACOffset = 0
            DeviceObj.EESPI.EESetField(EEFields.VoltageMult, 1)
            DeviceObj.QST.Barx2G3Parameters.SliderType = 0

            ' The combo selects the mux address: index 0 gives &H54 and any other index gives
            ' &HF7.
            If cmbPulserDacCal.SelectedIndex = 0 Then
                DeviceObj.QST.Barx2G3Parameters.MuxAddr = &H54
            Else
                DeviceObj.QST.Barx2G3Parameters.MuxAddr = &HF7
            End If
            ' Per-channel gain is set to 1 and offset to 0 for the sweep. The Finally restores
            ' both from vDepositAdjust and vDeposit.
            DeviceObj.QST.QSTHardware.DCGainAdditional(DeviceObj.MeasChannel) = 1
            DeviceObj.QST.QSTHardware.LowGainOffsetAdditional(DeviceObj.MeasChannel) = 0
            RR = DeviceObj.ROut
            Dim diffI As Single
            i = 0
            useqstadc = DeviceObj.QST.Barx2G3Parameters.UseQSTADC
            DeviceObj.QST.Barx2G3Parameters.UseQSTADC = False
            DeviceObj.QST.QSTHardware.SkipAutoLoGainCal = False
            If cmbPulserDacCal.SelectedIndex = 0 Then
                DeviceObj.QST.Barx2G3Parameters.MuxAddr = &H54
                diffI = 0
            Else
                DeviceObj.QST.Barx2G3Parameters.MuxAddr = &HF7
                ' Only the non-zero combo index reads this box. Single.Parse throws if it is not a
                ' number.
                diffI = Single.Parse(txt2PtDACCal.Text)
            End If

            Do
                Offset = OffsetBotlimit + i * OffsetInc
                DeviceObj.QST.QSTHardware.SetBias(DeviceObj.AssignedChannel, Offset)
                arg(i) = Offset
                ' Reading times 1000, minus diffI. For example, 0.25 with diffI 10 gives 240.
                arI(i) = (DeviceObj.QST.QSTHardware.HReadLoGain(DeviceObj.MeasChannel, 255, 0) * 1000) - diffI

                ' After the first read, the remaining reads run with SkipAutoLoGainCal True.
                If i = 0 Then DeviceObj.QST.QSTHardware.SkipAutoLoGainCal = True
                i = i + 1
            Loop Until OffsetBotlimit + i * OffsetInc > OffsetToplimit + 0.5 * OffsetInc

            ' The arrays are passed in the opposite order from the other two handlers: readings
            ' first, requested offsets second.
            regress.RegressionLin(arI, arg, i - 1, RegressionOffset, vSlope, gooness)
            lstCalibrateQSTVOffset.Items.Insert(0, "VBias Offs = " & Math.Round(RegressionOffset, 2))
            If usecal Then
                lstCalibrateQSTVOffset.Items.Insert(0, "VBias Gain = " & Math.Round(vSlope, 5))
            Else
                lstCalibrateQSTVOffset.Items.Insert(0, "VBias Gain = N/A")
            End If

            lstCalibrateQSTVOffset.Items.Insert(0, "V R2 = " & Math.Round(gooness ^ 2, 2))
            ' Restoring before the check means a rejected fit leaves the earlier calibration in
            ' place.
            DeviceObj.DACOffset = oldoffset
            DeviceObj.EESPI.EESetField(EEFields.VoltageMult, oldcal)
            If gooness ^ 2 < 0.95 Then
                lstCalibrateQSTVOffset.Items.Insert(0, "The r2 is too low, please redo the calibration procedure. Calibration not set.")
                Exit Sub
            Else
                DeviceObj.DACOffset = Math.Round(RegressionOffset, 2)
                ' When usecal is False, VoltageMult keeps the value restored above, and EESend
                ' writes it unchanged.
                If usecal Then DeviceObj.EESPI.EESetField(EEFields.VoltageMult, Math.Round(vSlope, 5))
                DeviceObj.EESPI.EESend()
                lstCalibrateQSTVOffset.Items.Insert(0, "Pulser VBias Calibration Successful.")
            End If


        Catch ex As Exception
            ExceptionHandler(ex, errModID, "cmdCalibrateVBias")
            ' Catch restores the same two values the sweep altered in EEPROM fields.
            DeviceObj.DACOffset = oldoffset
            DeviceObj.EESPI.EESetField(EEFields.VoltageMult, oldcal)
        Finally
            DeviceObj.CurrentSenseMode = oldstatus
            DeviceObj.QST.QSTHardware.SkipAutoLoGainCal = skiploval
            DeviceObj.QST.Barx2G3Parameters.UseQSTADC = useqstadc
            DeviceObj.QST.QSTHardware.SetBias(DeviceObj.AssignedChannel, vInit)
            ' Slider type and the two per-channel values are put back along with the shared
            ' settings.
            DeviceObj.QST.Barx2G3Parameters.SliderType = SliderType
            DeviceObj.QST.QSTHardware.DCGainAdditional(DeviceObj.MeasChannel) = vDepositAdjust
            DeviceObj.QST.QSTHardware.LowGainOffsetAdditional(DeviceObj.MeasChannel) = vDeposit
        End Try
    End Sub


    ''' <summary>
    ''' Runs DeviceObj.AutoCalIsenseOffsets and reports the result, the new QstBOffset and the
    ''' elapsed time.
    ''' </summary>
    Private Sub cmdAutoCalVOffs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAutoCalVOffs.Click
        Dim stpwtch As New CStopWatchMM
        stpwtch.Start()
        Dim voltarr() As Double = Nothing
        Dim comarr() As String
        comarr = txtAutoCalAt.Text.Split(",")
        ' Only lists with two or more comma-separated values are converted. A single value or
        ' empty text passes Nothing. CDbl throws on non-numeric text, and there is no Try here.
        If UBound(comarr) > 0 Then
            ReDim voltarr(UBound(comarr))
            Dim i As Integer
            For i = 0 To UBound(voltarr)
                voltarr(i) = CDbl(comarr(i))
            Next
        End If
        If DeviceObj.AutoCalIsenseOffsets(voltarr) Then
            Me.lstCalibrateQSTVOffset.Items.Insert(0, "Success")
        Else
            Me.lstCalibrateQSTVOffset.Items.Insert(0, "Failed, please check eeprom Auto Cal Vals and start button")
        End If
        ' QstBOffset is reported whether or not the calibration succeeded.
        Me.lstCalibrateQSTVOffset.Items.Insert(0, "QST Offs: " & DeviceObj.QstBOffset)
        Me.lstCalibrateQSTVOffset.Items.Insert(0, "Elapsed " & stpwtch.ElapsedMilliseconds.ToString & " ms")
    End Sub

    Private Sub frmSTTRAMCTRL_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Setting index 0 raises SelectedIndexChanged, which disables txt2PtDACCal.
        cmbPulserDacCal.SelectedIndex = 0

    End Sub

    Private Sub cmbPulserDacCal_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbPulserDacCal.SelectedIndexChanged
        ' The text box is enabled only for non-zero indexes, the only mode in which the VBias
        ' calibration parses it.
        If CType(sender, ComboBox).SelectedIndex = 0 Then
            txt2PtDACCal.Enabled = False
        Else
            txt2PtDACCal.Enabled = True
        End If
    End Sub

    Private Sub cmdCalVDep_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCalVDep.Click
        ' qstrtd is True when QST was stopped. In that case it is started for AutoCalVdep and
        ' stopped again afterwards. Cancel exits before anything changes.
        Dim qstrtd As Boolean = Not QSt.quasiparameters.start
        If gUserMsgBox("Please disconnect load and click ok when ready.", MsgBoxStyle.OkCancel, "STT Pulser") = MsgBoxResult.Cancel Then Exit Sub
        If qstrtd Then QSt.quasiparameters.start = True
        If DeviceObj.AutoCalVdep() Then
            Me.lstCalibrateQSTVOffset.Items.Insert(0, "VDep calibration success")
            ' Shown to six decimals. The offset calibration subtracts this coefficient times the
            ' bias from each reading.
            Me.lstCalibrateQSTVOffset.Items.Insert(0, "VDep = " & DeviceObj.OpampVDepCoef.ToString("F6"))
        Else
            Me.lstCalibrateQSTVOffset.Items.Insert(0, "VDep calibration Failed")
        End If
        If qstrtd Then QSt.quasiparameters.start = False
    End Sub


    Private Sub cmdCalVAdj_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCalVAdj.Click
        Dim ir As String = ""
        ' Same start-and-stop pattern as the VDep handler.
        Dim qstWasStopped As Boolean = Not QSt.quasiparameters.start
        ' Non-numeric input or Cancel skips the calibration, but QST is still started and then
        ' stopped again.
        ir = InputBox("Please enter resistance that is currently on DUT", "OpAmp VAdjust Calibration", ir)
        Dim nwOff As Single
        If qstWasStopped Then QSt.quasiparameters.start = True
        If IsNumeric(ir) Then
            ' nwOff receives the value autoCalVAdj computes, and it is shown and optionally
            ' applied below.
            If DeviceObj.autoCalVAdj(Single.Parse(ir), nwOff) Then
                Me.lstCalibrateQSTVOffset.Items.Insert(0, "VAdj calibration success")
                Me.lstCalibrateQSTVOffset.Items.Insert(0, "VAdj = " & nwOff.ToString("F6"))
                If gUserMsgBox("Would you like to apply this offset to DAC Calibration?", MsgBoxStyle.YesNo, "STTPulser") = MsgBoxResult.Yes Then
                    ' Subtracts nwOff times VoltageMult divided by RRef + ROut, after FormatEENum
                    ' with 8 and CSng. For example, nwOff 2, VoltageMult 3 and RRef + ROut 4
                    ' subtract 1.5. No EESend is made here.
                    DeviceObj.DACOffset = DeviceObj.DACOffset - CSng(FormatEENum(nwOff * CSng(DeviceObj.EESPI.EEGetField(EEFields.VoltageMult)) * (1 / (DeviceObj.RRef + DeviceObj.ROut)), 8))
                    ' Shows the new DACOffset under the "VAdj" label.
                    Me.lstCalibrateQSTVOffset.Items.Insert(0, "VAdj = " & DeviceObj.DACOffset)
                End If
            Else
                Me.lstCalibrateQSTVOffset.Items.Insert(0, "VAdj calibration Failed")
            End If
        End If
        If qstWasStopped Then QSt.quasiparameters.start = False
    End Sub
End Class
