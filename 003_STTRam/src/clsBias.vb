Imports Quasi97
Imports STTPulserLib

''' <summary>
''' A class to abstract control of read and write bias levels and
''' also current and voltage measurement.
''' </summary>
Public Class clsBias
    Private Const ERRModID As String = "clsBias: "
    Private Const LowRangeThreshold As Single = 100.0F
    Private Const ISOLowRangeThreshold As Single = 5.0F

    ''' <summary>Used to define channels for which the TMR (Read) can be selected and configured</summary>
    Public Enum eDevices As Short
        ''' <summary>Defaults to "Reader" for read operations and to "aux" for write operations</summary>
        Def = -1
        ''' <summary>The read element of the TMR device</summary>
        Reader = 0
        ''' <summary>The write element (MTJ) of the TMR device</summary>
        aux = 1
        ''' <summary>The reference cell ton input "a" on the ELG output board (It varies from row to row with Nominal ~200K)</summary>
        elga = 2
        ''' <summary>The reference cell ton input "b" on the ELG output board (It varies from row to row with Nominal ~100K)</summary>
        elgb = 3
        ''' <summary>The reference cell connected directly to selected Pad (It varies from row to row with Nominal ~75K)</summary>
        elgc = 4
        ''' <summary>The connection to the DFH pad </summary>
        elgd = 5
    End Enum

    ''' <summary>Used to Allow a check for supported bias modes</summary>
    Public Enum eSuppModes As Short
        ''' <summary>A Supported V bias mode</summary>
        vBias = 1
        ''' <summary>A Supported I bias mode</summary>
        iBias = 2
        ''' <summary>Supported V and I bias modes</summary>
        bothBias = 3
    End Enum

    ''' <summary>Checks the supported bias modes for a specific channel</summary>
    ''' <param name="CurChan">The channel in the quasi97 to check the bias modes for</param>
    ''' <value>Returns an <see cref="clsBias.eSuppModes">Supported Mode</see> for the channel</value>
    Default Public ReadOnly Property SupportedBias(ByVal CurChan As Short) As eSuppModes
        Get
            ' Single-output pulsers take voltage or current bias and dual-output pulsers only
            ' voltage. Any other type throws rather than returning a mode.
            Select Case Pulsers(CurChan).PulserType
                Case iQSTPulser.PulserSysType.SingleOutputPulserSys
                    Return eSuppModes.bothBias

                Case iQSTPulser.PulserSysType.DualOutputPulserSys
                    Return eSuppModes.vBias

                Case Else
                    Throw New Exception("Unhandled pulser type in clsBias.SupportedBias: " & Pulsers(CurChan).PulserType.ToString)
            End Select
        End Get
    End Property

#Region "Class to support saving bias selection before changing things "
    ''' <summary>
    ''' Sets the bias on the selected channel
    ''' </summary>
    ''' <param name="vbias">
    ''' A Bias voltage in millivolts
    ''' </param>
    Public Sub SetBias(ByVal CurChan As Short, ByVal vbias As Single)
        Select Case Pulsers(CurChan).PulserType
            Case iQSTPulser.PulserSysType.SingleOutputPulserSys
                qst.QSTHardware.SetBias(CurChan, vbias)

            Case iQSTPulser.PulserSysType.DualOutputPulserSys
                ' The aux DAC for pulser N is eDACCHAN 2+N. SetBias, GetBias and SelDev_ExtGen
                ' must all use this same mapping.
                qst.Barx2G3Parameters.AuxBias(CType(2 + CurChan, cls2xBarG3.eDACCHAN)) = vbias

            Case Else
                Throw New Exception("Unhandled pulser type in clsBias.SetBias: " & Pulsers(CurChan).PulserType.ToString)
        End Select
    End Sub

    ''' <summary>
    ''' Gets the bias of the selected channel
    ''' </summary>
    ''' <returns>The current Bias in millivolts</returns>
    Public Function GetBias(ByVal CurChan As Short) As Single
        Select Case Pulsers(CurChan).PulserType
            Case iQSTPulser.PulserSysType.SingleOutputPulserSys
                Return (qst.QSTHardware.GetReadBias(CurChan))

            Case iQSTPulser.PulserSysType.DualOutputPulserSys
                Return (qst.Barx2G3Parameters.AuxBias(CType(2 + CurChan, cls2xBarG3.eDACCHAN)))

            Case Else
                Throw New Exception("Unhandled pulser type in clsBias.GetBias: " & Pulsers(CurChan).PulserType.ToString)
        End Select
    End Function


    ''' <summary>
    ''' The channel given to the last InitNSave, which Restore uses again.
    ''' </summary>
    Private m_savedChannel As eDevices = eDevices.Reader

    ''' <summary>
    ''' Index 0 of each pair holds DAC channel 2+CurChan with the A/B ELG1 biases. Index 1 holds DAC
    ''' channel CurChan with the A/B DFH1 biases.
    ''' </summary>
    Private Class ELGSaveT
        Public SavedELGPins(1) As cls2xBarG3.eELGPins
        Public SavedAuxBiasON(1) As Short
        Public SavedDfhBias(1) As Single
        Public SavedELGBias(1) As Single
        Public SavedMuxAddr As Short
        Public SavedIsoMux As Short
        Public SavedBiasMode(1) As cls2xBarG3.EAuxMode
        Public SavedRBias As Single
    End Class

    ''' <summary>
    ''' There is one save slot. A second InitNSave before Restore overwrites the saved state, so
    ''' calls must be paired and not nested.
    ''' </summary>
    Private m_savedStates As New ELGSaveT()
    ''' <summary>
    ''' Holds the ResistanceGainSelect in force before MeasureI_mA changed it.
    ''' </summary>
    Private m_savedMeasRng As Short

    ''' <summary>
    ''' DualChanMode must not change between InitNSave and Restore, or the state is skipped or
    ''' restored without having been saved. On a single-output pulser nothing is saved or switched.
    ''' </summary>
    Public Sub InitNSave(Optional ByVal Channel As eDevices = eDevices.Def)
        'Save the read channel so that we can restore it later.
        If Not qst.QSTHardware.DualChanMode Then
            'Save the channel for later restore... Probably unnecessary but let's be safe
            m_savedChannel = Channel
            VBiasSelectDeviceUnderTest(qst.QSTHardware.MRChannel, m_savedStates, Channel)
        End If
    End Sub

    Public Sub Restore()
        'Restore the bias device to the earlier channel.
        If Not qst.QSTHardware.DualChanMode Then
            ' The saved channel decides whether the saved read bias is reapplied.
            VBiasSelectDeviceUnderTest(qst.QSTHardware.MRChannel, m_savedStates, m_savedChannel, True)
        End If
    End Sub

    ''' <summary>Measure the voltage on the selected device</summary>
    ''' <param name="CurChan">The Pulser Number to be used</param>
    ''' <param name="Rconst">Allows resetting of the result if used with the curve code</param>
    ''' <returns>The measured voltage in millivolts.</returns>
    Public Function MeasureV_mV(ByVal CurChan As Short, ByVal Avg As Short, ByRef Rconst As Single) As Single
        Select Case Pulsers(CurChan).PulserType
            Case iQSTPulser.PulserSysType.SingleOutputPulserSys
                Return (MeasureVBias(CurChan, Avg, Rconst))

            Case iQSTPulser.PulserSysType.DualOutputPulserSys
                ' On this pulser the voltage is the set-point read back through GetBias, not a
                ' measurement. Rconst is zeroed and Avg is not used.
                Rconst = 0
                Return GetBias(CurChan)

            Case Else
                Throw New Exception("Unhandled pulser type in clsBias.MeasureVBias: " & Pulsers(CurChan).PulserType.ToString)
        End Select
    End Function

    ''' <summary>Measure the current on the selected device based on its channel</summary>
    ''' <param name="CurChan">The Pulser Number to be used</param>
    ''' <returns>The measured current in milliAmps.</returns>
    Public Function MeasureI_mA(ByVal CurChan As Short, ByVal Avg As Short, ByVal VB As Single) As Single
        Select Case Pulsers(CurChan).PulserType
            Case iQSTPulser.PulserSysType.SingleOutputPulserSys
                Return (MeasureQSTIBias(Avg, VB, CurChan))

            Case iQSTPulser.PulserSysType.DualOutputPulserSys
                'Select the iso measuring range
                m_savedMeasRng = -1
                VBiasSelectMeasRange(CurChan, m_savedMeasRng)

                Dim ADVal As Single
                Try
                    ADVal = qst.QSTHardware.HReadLoGain(CurChan, 10, 0) - 0.001F * qst.Barx2G3Parameters.ISOAmpOffset(CurChan)
                    'Convert the adval to mA using the iso gain
                    Dim rtnval As Single
                    ' Example: ADVal 0.05 with ISOMeasureGain(0) of 100 gives 1000*0.05/100 = 0.5
                    ' mA.
                    rtnval = 1000 * ADVal / qst.Barx2G3Parameters.ISOMeasureGain(0)
                    'Prevent divide by zero
                    If rtnval = 0 Then
                        MeasureI_mA = 0.00001 'Not zero
                    Else
                        Return (rtnval)
                    End If

                Catch ex As Exception
                    ' A failed read returns the same placeholder after reporting, so the
                    ' resistance comes out very large rather than the error surfacing here.
                    MeasureI_mA = 0.00001
                    ExceptionHandler("MeasureI_mA", ex, ERRModID)

                Finally
                    ' Runs on success and on failure, and puts back the range captured by the
                    ' earlier call.
                    VBiasSelectMeasRange(CurChan, m_savedMeasRng)
                End Try

            Case Else
                Throw New Exception("Unhandled pulser type in clsBias.MeasureI_mA: " & Pulsers(CurChan).PulserType.ToString)
        End Select

    End Function

    ''' <summary>Measures the resistance of the selected device in units of ohms.</summary>
    ''' <param name="Channel">The device under Test channel</param>
    ''' <param name="CurChan">The Pulser Number to be used</param>
    ''' <returns>The measured resistance in units of ohms.</returns>
    Public Function MeasureR_ohm(ByVal CurChan As Short, ByVal Avg As Short, Optional ByVal Channel As eDevices = eDevices.Def) As Single
        Dim Chan As eDevices = DefaultChannel(CurChan)

        Select Case Pulsers(CurChan).PulserType
            Case iQSTPulser.PulserSysType.SingleOutputPulserSys
                ' Def keeps the Reader default. Chan is used only on this path.
                If Channel <> eDevices.Def Then Chan = Channel
                Return (MeasureQSTRes(Avg, CurChan, Chan))

            Case iQSTPulser.PulserSysType.DualOutputPulserSys
                Dim RConst As Single
                Dim TMRV As Single
                'Do a voltage measurement. sets up the bias etc
                TMRV = MeasureV_mV(CurChan, Avg, RConst)

                'Measure the current
                Dim TMRCurrent As Single = MeasureI_mA(CurChan, Avg, TMRV)
                ' mV divided by mA gives ohms, so 100 mV at 0.5 mA is 200 ohms before the offset.
                ' Channel is passed as given, so Def takes the non-Reader branch of ISOResOffset.
                Return (TMRV / TMRCurrent - ISOResOffset(CType(CurChan, Byte), Channel))

            Case Else
                Throw New Exception("Unhandled pulser type in clsBias.MeasureR_ohm: " & Pulsers(CurChan).PulserType.ToString)
        End Select

    End Function

#End Region

    ''' <summary>Select the default channel type</summary>
    ''' <param name="CurChan">The Pulser Number to be used</param>
    Private Function DefaultChannel(ByVal CurChan As Short) As eDevices
        Select Case Pulsers(CurChan).PulserType
            Case iQSTPulser.PulserSysType.SingleOutputPulserSys
                Return eDevices.Reader

            Case iQSTPulser.PulserSysType.DualOutputPulserSys
                Return eDevices.aux

            Case Else
                Throw New Exception("Unhandled pulser type in clsBias.VBiasSelectDeviceUnderTest: " & Pulsers(CurChan).PulserType.ToString)
        End Select
    End Function

    ''' <summary>Selects the Read/Write Channel to be measured with the ELG Selectors</summary>
    Private Sub SelDev_ExtGen(ByVal CurChan As Short, ByRef Saved As ELGSaveT, ByVal Channel As eDevices, Optional ByVal Restoreparams As Boolean = False)
        Dim ELGChVal As eDevices

        ' Def resolves to Reader on single-output pulsers and to aux on dual-output pulsers.
        If Channel <> eDevices.Def Then
            ELGChVal = Channel
        Else
            ELGChVal = DefaultChannel(CurChan)
        End If

        With qst.Barx2G3Parameters
            ' CH is the aux DAC that SetBias drives; ln is DAC channel CurChan itself.
            Dim CH As cls2xBarG3.eDACCHAN = CType(2 + CurChan, cls2xBarG3.eDACCHAN)
            Dim ln As cls2xBarG3.eDACCHAN = CType(CurChan, cls2xBarG3.eDACCHAN)
            If Restoreparams Then
                With qst.Barx2G3Parameters
                    .MuxAddr = Saved.SavedMuxAddr                   'Assign MuxAddress
                    .ISOMuxAddr = Saved.SavedIsoMux
                    .SafeSwitch(CH, Saved.SavedELGPins(0), Saved.SavedBiasMode(0), Saved.SavedELGBias(0), Saved.SavedELGBias(1), Saved.SavedAuxBiasON(0))
                    .SafeSwitch(ln, Saved.SavedELGPins(1), Saved.SavedBiasMode(1), Saved.SavedDfhBias(0), Saved.SavedDfhBias(1), Saved.SavedAuxBiasON(1))

                    ' The read bias was forced to zero only when the Reader was selected, so only
                    ' then is the saved value written back.
                    If ELGChVal = eDevices.Reader Then
                        qst.QSTHardware.SetBias(CurChan, Saved.SavedRBias)
                    End If
                End With
            Else
                'Save the current state from the pins shown
                Saved.SavedMuxAddr = qst.Barx2G3Parameters.MuxAddr
                Saved.SavedIsoMux = qst.Barx2G3Parameters.ISOMuxAddr

                Saved.SavedELGPins(0) = qst.Barx2G3Parameters.ELGPins(CH)
                Saved.SavedBiasMode(0) = qst.Barx2G3Parameters.AuxBiasMode(CH)
                Saved.SavedELGBias(0) = qst.Barx2G3Parameters.AuxBias(cls2xBarG3.eDACCHAN.A_ELG1)
                Saved.SavedELGBias(1) = qst.Barx2G3Parameters.AuxBias(cls2xBarG3.eDACCHAN.B_ELG1)
                Saved.SavedAuxBiasON(0) = qst.Barx2G3Parameters.AuxBiasEnable(CH)

                Saved.SavedELGPins(1) = qst.Barx2G3Parameters.ELGPins(ln)
                Saved.SavedBiasMode(1) = qst.Barx2G3Parameters.AuxBiasMode(ln)
                Saved.SavedDfhBias(0) = qst.Barx2G3Parameters.AuxBias(cls2xBarG3.eDACCHAN.A_DFH1)
                Saved.SavedDfhBias(1) = qst.Barx2G3Parameters.AuxBias(cls2xBarG3.eDACCHAN.B_DFH1)
                Saved.SavedAuxBiasON(1) = qst.Barx2G3Parameters.AuxBiasEnable(ln)

                ' Saved before the Reader case below drives the read bias to zero.
                Saved.SavedRBias = qst.QSTHardware.GetBias(CurChan)

                'Disable EACH CHANNEL to Change to AuxBias mode
                'Or whatever we are using for bias at the time.
                .AuxBiasEnable(ln) = 0
                .ELGPins(ln) = 0
                .AuxBiasMode(ln) = cls2xBarG3.EAuxMode.ExtMeasure
                .AuxBiasEnable(ln) = 1                      'enable each channel bias drive
                .AuxBiasOnInReadMode(ln) = 1

                .AuxBiasEnable(CH) = 0
                .ELGPins(CH) = 0
                .AuxBiasMode(CH) = cls2xBarG3.EAuxMode.ExtMeasure
                .AuxBiasEnable(CH) = 1                      'enable each channel bias drive
                .AuxBiasOnInReadMode(CH) = 1

                If qst.Barx2G3Parameters.Gen3B Then
                    ' -32768 is the Short with only bit 15 set.
                    qst.Barx2G3Parameters.SetRegBits(58, -32768, -32768)  'Set bit 15 to allow adjustment of bias polarity
                End If
                ' 64 is bit 6, passed as both arguments like the bit 15 call above.
                qst.Barx2G3Parameters.SetRegBits(58, 64, 64)
                .ISOGroundOutputs = 0

                ' ELGChVal is never Def here, so every path sets both ISOMuxAddr and
                ' ISOGroundReturns. Each return value is a single bit: Reader 1, elgc 2, aux 4,
                ' elga 16, elgb 32, elgd 64.
                Select Case ELGChVal
                    Case eDevices.Reader
                        If .SliderType = 0 Then
                            .ISOMuxAddr = 2       'This is the reader position on the slider
                        Else
                            .ISOMuxAddr = 7       'This is the reader position for the new slider
                        End If
                        .ISOGroundReturns = 1
                        'Set the bias to zero. Zero does not need a measrange sel because it is enforced by both the high gain and low gain reads.
                        qst.QSTHardware.SetBias(CurChan, 0.0)

                    Case eDevices.aux
                        .ISOMuxAddr = 1    'This is the aux position
                        .ISOGroundReturns = 4     '(0x04)

                    Case eDevices.elga
                        .ISOMuxAddr = 3    'This is the elga position
                        .ISOGroundReturns = 16 '(0x10)

                    Case eDevices.elgb
                        .ISOMuxAddr = 4    'This is the elgb position
                        .ISOGroundReturns = 32     '(0x20)

                    Case eDevices.elgc
                        .ISOMuxAddr = 5    'This is the elgc position
                        .ISOGroundReturns = 2      '(0x02)

                    Case eDevices.elgd
                        .ISOMuxAddr = 6    'This is the elgd position
                        .ISOGroundReturns = 64     '(0x40)

                End Select

                ' Written last, after the ISO routing. The earlier value comes back from
                ' SavedMuxAddr on restore.
                .MuxAddr = 248
            End If
        End With
    End Sub

    Private Sub MeasRange_ExtGen(ByVal CurChan As Short, Optional ByRef RestoreVal As Short = -1, Optional ByRef lgain As Short = -1)
        Dim LRValue As Single = 0      'Below this the lo gain selects

        'This value is used to switch the ELG to the high gain range.
        LRValue = CSng(Pulsers(CurChan).GetCustom("MeasureRange_uA"))
        ' A non-negative RestoreVal means restore mode. It is written back as is and no range is
        ' computed, so a fresh selection needs -1.
        If RestoreVal >= 0 Then
            qst.Barx2G3Parameters.ResistanceGainSelect = RestoreVal
        Else
            If lgain < 0 Then
                ' CShort(True) is -1 in VB, so Abs makes lgain 1 when MeasureRange_uA is at least
                ' 5 and 0 below it.
                lgain = Math.Abs(CShort(LRValue >= 5.0F))
            End If

            Dim setting As Single

            ' The low-gain path is scaled by LowRangeThreshold before the common x20. For example,
            ' 2 uA gives 2*100*20 = 4000 and selects 4, while 50 uA on high gain gives 50*20 =
            ' 1000 and selects 1.
            If lgain = 0 Then
                setting = LRValue * LowRangeThreshold
            Else
                setting = LRValue
            End If
            setting = Math.Abs(setting) * 20
            ' The previous selection goes back through the ByRef RestoreVal, so the caller can
            ' pass it in again later to undo this change.
            RestoreVal = qst.Barx2G3Parameters.ResistanceGainSelect
            If setting <= LowRangeThreshold Then
                qst.Barx2G3Parameters.ResistanceGainSelect = 3        'LR
            ElseIf setting <= 300 Then
                qst.Barx2G3Parameters.ResistanceGainSelect = 2
            ElseIf setting <= 1000 Then
                qst.Barx2G3Parameters.ResistanceGainSelect = 1
            ElseIf setting <= 3000 Then
                qst.Barx2G3Parameters.ResistanceGainSelect = 0      'HR
            Else
                qst.Barx2G3Parameters.ResistanceGainSelect = 4
            End If
        End If
        ' Amplitude gain always follows resistance gain, on both the select and the restore path.
        qst.Barx2G3Parameters.AmplitudeGainSelect = qst.Barx2G3Parameters.ResistanceGainSelect
    End Sub

    Private Sub VBiasSelectDeviceUnderTest(ByVal CurChan As Short, ByRef Saved As ELGSaveT, ByVal Channel As eDevices, Optional ByVal Restoreparams As Boolean = False)
        Select Case Pulsers(CurChan).PulserType
            Case iQSTPulser.PulserSysType.SingleOutputPulserSys
                'Do Nothing...

            Case iQSTPulser.PulserSysType.DualOutputPulserSys
                SelDev_ExtGen(CurChan, Saved, Channel, Restoreparams)

            Case Else
                Throw New Exception("Unhandled pulser type in clsBias.VBiasSelectDeviceUnderTest: " & Pulsers(CurChan).PulserType.ToString)
        End Select
    End Sub

    Private Sub VBiasSelectMeasRange(ByVal CurChan As Short, Optional ByRef RestoreVal As Short = -1, Optional ByRef lgain As Short = -1)
        Select Case Pulsers(CurChan).PulserType
            Case iQSTPulser.PulserSysType.SingleOutputPulserSys
                'Do Nothing...

            Case iQSTPulser.PulserSysType.DualOutputPulserSys
                MeasRange_ExtGen(CurChan, RestoreVal, lgain)

            Case Else
                Throw New Exception("Unhandled pulser type in clsBias.VBiasSelectMeasRange: " & Pulsers(CurChan).PulserType.ToString)
        End Select
    End Sub

    ''' <summary>
    ''' The previous MuxAddr and ISOMuxAddr go back through the ByRef arguments before they change,
    ''' so the caller can restore both. Only elgd also changes ISOMuxAddr.
    ''' </summary>
    Private Sub VBiasSetMuxforVMeasure(ByVal devtype As eDevices, ByRef savedMux As Short, ByRef savedISO As Short)
        With qst.Barx2G3Parameters
            savedMux = .MuxAddr
            savedISO = .ISOMuxAddr
            Select Case devtype
                Case eDevices.Reader
                    ' The Reader address depends on slider type, as it does in SelDev_ExtGen.
                    If .SliderType = 0 Then
                        .MuxAddr = 84 'This is the Reader On TMRPad
                    Else
                        .MuxAddr = 50 'This is the Reader On TMRPad
                    End If

                Case eDevices.aux
                    .MuxAddr = 153 'This is the Write on ReaderPad

                Case eDevices.elga
                    .MuxAddr = 186 'This is the ref cell

                Case eDevices.elgb
                    .MuxAddr = 219 'This is the ref cell

                Case eDevices.elgc
                    .MuxAddr = 102 'This is the ref cell

                Case eDevices.elgd
                    .MuxAddr = 152 'This is the DFH pad
                    .ISOMuxAddr = 48
            End Select
        End With
    End Sub


    Private Function ISOResOffset(ByVal channum As Byte, ByVal devtype As eDevices) As Single
        Dim HasMosCap As Boolean = qst.Barx2G3Parameters.CheckFeatureBit(64)
        'Find the expected offset for when the Reader is measured.

        If devtype = eDevices.Reader Then
            ' Only bit 0 of the pulser number picks the offset entry, so pulsers 0 and 2 share
            ' entry 0. The Reader always gets the extra 1000; an offset of 25 gives 1025. Other
            ' devices get it only without feature bit 64.
            ISOResOffset = qst.Barx2G3Parameters.ISOMeasureOffset(channum And &H1) + 1000
        Else
            If HasMosCap Then
                ISOResOffset = qst.Barx2G3Parameters.ISOMeasureOffset(channum And &H1)
            Else
                ISOResOffset = qst.Barx2G3Parameters.ISOMeasureOffset(channum And &H1) + 1000
            End If
        End If

    End Function

End Class
