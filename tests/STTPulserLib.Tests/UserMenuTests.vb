Imports Xunit
Imports STTPulserLib

' The option's User menu (frmSTTRAMCTRL): calibrations that sweep the host's bias through pulser 0
' into the cell (low, 1000 Ohm) and fit what the host's low gain reads of the board's current sense.
Public Class UserMenuTests

    Private Shared Function UserMenu(ByVal qst As Quasi97.Application) As frmSTTRAMCTRL
        ' Opens option 0's User menu and returns the newest frmSTTRAMCTRL.
        OptionOf(qst, 0).ShowUserMenu()
        Return Opened(Of frmSTTRAMCTRL)()
    End Function

    <Fact>
    Public Sub QstOffsetCalibrationFitsTheBoardsSenseResistorAndOffset()
        Dim qst = NewTester()
        Dim menu As frmSTTRAMCTRL = UserMenu(qst)
        Try
            ' Without Start the calibration stops with "The bias must be turned on", as the next
            ' test shows.
            qst.QuasiParameters.Start = True
            qst.Barx2G3Parameters.UseQSTADC = True
            menu.txtQSTVOffs.Text = "-200;200;10;20" ' mV, where the cell holds its state
            ' The resistance prompt is answered with the cell's Rlow, 1000 Ohm.
            AnsweringInputBox("STT-MRAM", qst.Tester.Cell.Rlow.ToString(), Sub() Press(menu.cmdCalibrateQSTOffs))
            Dim pulser As clsPulser = OptionOf(qst, 0).Hardware
            ' The fitted sense resistor matches the board's to 1 decimal and the offset to 2.
            Assert.Equal(qst.Tester.Boards(0).RRef(0), pulser.RRef, 1)
            Assert.Equal(qst.Tester.Boards(0).SenseOffset(0), pulser.QstBOffset, 2)
            Assert.Equal("Calibration Successful.", menu.lstCalibrateQSTVOffset.Items(0))
            ' The host's UseQSTADC is still what was set before the press.
            Assert.True(qst.Barx2G3Parameters.UseQSTADC)

            ' The resistor prompt cancelled: the calibration just made stays.
            Dim rRef As Double = pulser.RRef, offset As Double = pulser.QstBOffset
            ' An empty answer to the prompt cancels the calibration; the tighter tolerances below
            ' show nothing moved.
            AnsweringInputBox("STT-MRAM", "", Sub() Press(menu.cmdCalibrateQSTOffs))
            Assert.Equal(rRef, pulser.RRef, 2)
            Assert.Equal(offset, pulser.QstBOffset, 3)
        Finally
            menu.Close()
        End Try
    End Sub

    <Fact>
    Public Sub QstOffsetCalibrationWantsTheBiasStarted()
        Dim qst = NewTester()
        Dim menu As frmSTTRAMCTRL = UserMenu(qst)
        Try
            ' Start was never set, so the press only reports it.
            Press(menu.cmdCalibrateQSTOffs)
            Assert.StartsWith("The bias must be turned on", menu.lstCalibrateQSTVOffset.Items(0))
            ' RRef keeps 1000, its value when no calibration ran.
            Assert.Equal(1000.0, OptionOf(qst, 0).Hardware.RRef)
        Finally
            menu.Close()
        End Try
    End Sub

    <Fact>
    Public Sub AmpGainCalibrationFitsTheCurrentAndPutsTheHostsSettingsBack()
        Dim qst = NewTester()
        Dim menu As frmSTTRAMCTRL = UserMenu(qst)
        Try
            qst.QuasiParameters.Start = True
            qst.Barx2G3Parameters.UseQSTADC = True
            ' Gain select 2 and 30 mV bias are host settings both presses must leave as they were.
            qst.Barx2G3Parameters.AmplitudeGainSelect = 2
            qst.QSTHardware.SetBias(0, 30)
            menu.txtCalAmpG.Text = "-0.2;0.2" ' too few fields: nothing is changed
            Press(menu.cmdCalAmp)
            Assert.Equal(2S, qst.Barx2G3Parameters.AmplitudeGainSelect)
            Assert.Equal(30.0F, qst.QSTHardware.GetBias(0))

            ' With four fields the sweep runs from -0.2 to 0.2 in steps of 0.01.
            menu.txtCalAmpG.Text = "-0.2;0.2;0.01;0.01"
            Press(menu.cmdCalAmp)
            Assert.Equal("Amp Gain = 1", menu.lstCalibrateQSTVOffset.Items(2)) ' the host's amplitude reads the low gain's voltage
            Assert.True(qst.Barx2G3Parameters.UseQSTADC)
            Assert.Equal(2S, qst.Barx2G3Parameters.AmplitudeGainSelect)
        Finally
            menu.Close()
        End Try
    End Sub

    <Fact>
    Public Sub PulserBiasCalibrationFitsTheDacOffsetAndPutsTheFrontEndsCalibrationBack()
        Dim qst = NewTester()
        Dim menu As frmSTTRAMCTRL = UserMenu(qst)
        Try
            qst.QuasiParameters.Start = True
            Dim pulser As clsPulser = OptionOf(qst, 0).Hardware
            pulser.DACOffset = 100 ' a wrong calibration
            qst.QSTHardware.DCGainAdditional(0) = 1.05F ' the host's own calibration of its low gain
            qst.QSTHardware.LowGainOffsetAdditional(0) = 0.3F
            ' SliderType, like the low gain calibration set above, must be back after the press.
            qst.Barx2G3Parameters.SliderType = 2
            AnsweringMsgBox("Yes", Sub() Press(menu.cmdCalibrateVBias)) ' with the load: the offset alone is fitted
            Assert.Equal("Pulser VBias Calibration Successful.", menu.lstCalibrateQSTVOffset.Items(0))
            ' The wrong offset of 100 is replaced by the board's, within 1.
            Assert.Equal(qst.Tester.Boards(0).DacOffset(0), pulser.DACOffset, 1)
            Assert.Equal(1.05F, qst.QSTHardware.DCGainAdditional(0))
            Assert.Equal(0.3F, qst.QSTHardware.LowGainOffsetAdditional(0))
            Assert.Equal(2S, qst.Barx2G3Parameters.SliderType)
        Finally
            menu.Close()
        End Try
    End Sub

    <Fact>
    Public Sub AutoCalIsenseOffsetsFindsTheSenseOffset()
        Dim qst = NewTester()
        Dim menu As frmSTTRAMCTRL = UserMenu(qst)
        Try
            Dim pulser As clsPulser = OptionOf(qst, 0).Hardware
            ' Zeroed so only the calibration can bring it to the board's sense offset.
            pulser.QstBOffset = 0
            Press(menu.cmdAutoCalVOffs) ' at -40, 40 and 0 mV
            Assert.Equal("Success", menu.lstCalibrateQSTVOffset.Items(2))
            Assert.Equal(qst.Tester.Boards(0).SenseOffset(0), pulser.QstBOffset, 3)
        Finally
            menu.Close()
        End Try
    End Sub

    <Fact>
    Public Sub VDepCalibrationWithTheCellTakenOutInTheStartsWindowFindsTheOpampCoefficient()
        Dim qst = NewTester()
        ' The start's window (examples/HostRun) over this tester, with its "Cell in socket" box.
        GetType(HostRun.MainForm).Assembly.GetType("HostRun.Program").GetField("Qst").SetValue(Nothing, qst)
        Dim start As New HostRun.MainForm
        start.Show()
        Dim menu As frmSTTRAMCTRL = UserMenu(qst)
        ' Find searches nested controls too, and Single fails unless exactly one box has that
        ' name.
        Dim cellInSocket = CType(start.Controls.Find("chkCellInSocket", True).Single(), CheckBox)
        Try
            cellInSocket.Checked = False ' as the calibration asks
            Press(menu.cmdCalVDep)
            Dim pulser As clsPulser = OptionOf(qst, 0).Hardware
            ' With the cell out, the coefficient found is the board's 0.002, and the sense offset
            ' is fitted with it.
            Assert.Equal("VDep = 0.002000", menu.lstCalibrateQSTVOffset.Items(0))
            Assert.Equal(qst.Tester.Boards(0).VDep(0), pulser.OpampVDepCoef, 6)
            Assert.Equal(qst.Tester.Boards(0).SenseOffset(0), pulser.QstBOffset, 3)
            ' Back in the socket, the calibration measures the cell again.
            cellInSocket.Checked = True
            Press(menu.cmdCalVDep)
            ' The cell's current now enters the measurement, so the line shows another VDep.
            Assert.NotEqual("VDep = 0.002000", menu.lstCalibrateQSTVOffset.Items(0))
        Finally
            menu.Close()
            start.Close()
        End Try
    End Sub

    <Fact>
    Public Sub VAdjCalibrationOnTheCellFindsNoAdjustmentToMake()
        Dim qst = NewTester()
        Dim menu As frmSTTRAMCTRL = UserMenu(qst)
        Try
            ' The prompt takes Rlow; the list must hold exactly these three lines, the adjustment
            ' found being 0.
            AnsweringInputBox("OpAmp VAdjust Calibration", qst.Tester.Cell.Rlow.ToString(), Sub() Press(menu.cmdCalVAdj))
            Assert.Equal({"VAdj = 2048", "VAdj = 0.000000", "VAdj calibration success"}, menu.lstCalibrateQSTVOffset.Items.Cast(Of String)())
        Finally
            menu.Close()
        End Try
    End Sub
End Class
