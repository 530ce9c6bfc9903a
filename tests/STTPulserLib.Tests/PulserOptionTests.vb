Imports Xunit
Imports STTPulserLib

' The pulser options are made as examples/HostRun makes them: by ProgID through the host
' stand-in's HOptionManager, one per channel with its board serial. No board answers yet (the
' board's USB library is not there), so each option reports its board missing.
Public Class PulserOptionTests

    Private Shared Function NewTester() As Quasi97.Application
        Quasi97.Application.Scripted = True
        Dim qst As New Quasi97.Application
        qst.HOptionManager.AddModule("STTPulserLib.clsHOption", "0", "STTPulser", "1")
        qst.HOptionManager.AddModule("sttpulserlib.CLSHOPTION", "1", "STTPulser", "2")
        Return qst
    End Function

    <Fact>
    Public Sub OptionsAreMadeByProgIDOnTheirChannelsAndReportTheBoardMissing()
        Dim qst = NewTester()
        Dim opts As New Collection
        qst.HOptionManager.GetAddInsByChannel("STTPulser", opts)

        Assert.Equal(2, opts.Count)
        For ch As Short = 0 To 1
            Dim opt As clsHOption = Assert.IsType(Of clsHOption)(opts(ch + 1).GetHandle)
            Assert.Equal(ch, opt.Hardware.AssignedChannel)
            Assert.Equal(CShort(clsHOption.HDWOptStat.Missing), opt.Status())
        Next
    End Sub

    <Fact>
    Public Sub InCurrentSenseModeThePulserTakesTheHostBiasOfItsOwnChannel()
        Dim qst = NewTester()
        Dim pulser As clsPulser = qst.HOptionManager.GetAddInsbyFunction("STTPulser")(1).GetHandle.Hardware
        pulser.EESPI.EESetField(EEPROM.eVCalGain, "3") ' 3 DAC counts per mV
        pulser.CurrentSenseMode = True

        qst.QSTHardware.SetBias(1, 100.5F)
        qst.QSTHardware.SetBias(0, 100.5F)

        Assert.Equal(302, CInt(pulser.Root(pulser.BaseAddress + 2))) ' its direct DAC took channel 1's bias
        Assert.Equal(302 / 3, qst.QSTHardware.GetBias(1), 4) ' read back as the pulser set it
        Assert.Equal(100.5F, qst.QSTHardware.GetBias(0)) ' another channel's stays the host's
    End Sub
End Class
