' Converts typed timing entries into device timing settings and shows the stored values in
' hexadecimal, and declares numbered field and register identifiers for this diagnostics form. The
' Set handler writes each parsed value to DeviceObj, then reads those same properties back to fill
' the hex boxes, so the display shows what was stored rather than what was typed.
Partial Friend Class frmPulserDiag
    Inherits System.Windows.Forms.Form


    ''' ***************************************************************************
    ''' <summary>
    ''' Sets the timing structure when the user clicks the "Set" 
    ''' button.
    ''' </summary>
    ''' <param name="sender">The sender object</param>
    ''' <param name="e">The event data</param>
    ''' ***************************************************************************
    Private Sub bSetTiming_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bSetTiming.Click

        ' Each entry is integer-divided by 5 and made non-negative; for example "-23" gives -23 \
        ' 5 = -4, then 4. Non-numeric or out-of-range text throws, and nothing here catches it.
        DeviceObj.T2 = Math.Abs(CShort(CShort(txtT2.Text) \ 5))
        ' T3 goes through UShort, so negative text throws an overflow instead of being made
        ' positive.
        DeviceObj.T3 = Math.Abs(CUShort(CUShort(txtT3.Text) \ 5))
        DeviceObj.TComp = Math.Abs(CShort(txtTComp.Text) \ 5)
        DeviceObj.T4 = Math.Abs(CShort(CShort(txtT4.Text) \ 5))
        DeviceObj.T5 = Math.Abs(CShort(CShort(txtT5.Text) \ 5))

        'display the timing information
        txtHexT2.Text = "0x" & DeviceObj.T2.ToString("X4")
        txtHexT3.Text = "0x" & DeviceObj.T3.ToString("X4")
        txtHexTComp.Text = "0x" & DeviceObj.TComp.ToString("X4")
        txtHexT4.Text = "0x" & DeviceObj.T4.ToString("X4")
        txtHexT5.Text = "0x" & DeviceObj.T5.ToString("X4")

    End Sub

    Private Enum EEspiFields As Short
        BRDID = 0
        CRCField = 1
        DacOFFS = 2
        DACGAIN = 3
        Compoffs0 = 4
        CompOffs1 = 5
        CompOffs2 = 6
        CompOffs3 = 7
        ADCBRefRes = 8
        ROutRes = 9
        QSTBOffs = 10
        MechRLYDelay = 11
        compgain0 = 12
        CompGain1 = 13
        CompGain2 = 14
        CompGain3 = 15
        ADCBRefRes2 = 16
        AutoCalVals = 17
        QSTBOffsRes2 = 18
        CompOffs1Res2 = 19
        CompOffs2Res2 = 20
        CompOffs5Res2 = 21
        CompOffs10Res2 = 22
        CompGain1Res2 = 23
        CompGain2Res2 = 24
        CompGain5Res2 = 25
        CompGain10Res2 = 26
    End Enum

    ''' <summary>
    ''' Values run 0 to 13, then skip to 20, 34 and 35.
    ''' </summary>
    Private Enum Regs As UShort
        tCTRL = 0
        tStart = 1
        eDirectDAC = 2
        Repeatlsb = 3
        Repeatmsb = 4
        DACSawMin = 5
        DACSawMax = 6
        DACSawstep = 7
        DACPhase0 = 8
        DACPhase1 = 9
        DACPhase2 = 10
        DACPhase3 = 11
        CycleCntLSB = 12
        CycleCntMSB = 13
        PulseWdth = 20
        DACCOMP = 34
        DACCOMP2 = 35
    End Enum

End Class
