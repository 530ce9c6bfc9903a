' Lets the user edit a single-pulse test's settings, with each control bound to a property of
' OwnerTest. RunTimeInit must run before Load, because it sets OwnerTest and picks either a
' parameter panel or a bound grid. Load restores the stored parameters and fills the controls.
' Each text box's leave handler parses the text into the test and writes back what was stored, so
' the box shows the accepted value. Disposal saves the parameters again and drops the reference.
#Region "Imports and options"
Option Explicit On
Imports Quasi97.modMain
Imports Quasi97.clsQSTTestNET
Imports Quasi97.REnums
#End Region

Public Class ucSinglePulse
    Inherits Quasi97.ucGenericNoGraph

#Region "Variables and MemberData, Constructor and Shutdown"
    ''' <summary>
    ''' Set only by RunTimeInit. Load and myActivate return early when it is Nothing, but the other
    ''' handlers use it without checking.
    ''' </summary>
    Public OwnerTest As clsSinglePulse
    ''' <summary>
    ''' Prefix passed to ExceptionHandler so errors raised in Load can be traced to this control.
    ''' </summary>
    Const ERRModID As String = "frmSinglePulse: "
#End Region

    ''' <summary>
    ''' Load sets CheckState from the test, which also raises this handler and writes the same value
    ''' back.
    ''' </summary>
    Private Sub chkCalcErrorRate_checkedchanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkCalcErrorRate.CheckedChanged
        OwnerTest.CalcErrorRate = Me.chkCalcErrorRate.Checked
    End Sub

    Private Sub btnStress_ClickEvent(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnStress.Click
        OwnerTest.Stress.ShowForm()
        ' Refreshed after ShowForm returns: the checked image if any stress item is enabled,
        ' otherwise the unchecked one.
        btnStress.Image = IIf(OwnerTest.Stress.HasEnabledStressItems, My.Resources.checked, My.Resources.unchecked)
    End Sub

    ''' <summary>
    ''' Builds a caption such as "5.Pulse" from TestID and UserName. Load assigns it to Activate so
    ''' it can be called again later.
    ''' </summary>
    Private Sub myActivate()
        If OwnerTest Is Nothing Then Return
        Me.Text = OwnerTest.TestID & "." & OwnerTest.UserName
    End Sub


    Private Sub btnClearResultsPlot_Click()
        OwnerTest.ClearResults(False)
    End Sub

    ''' <summary>
    ''' Saves parameters before clearing the reference. The Nothing check covers a control that was
    ''' disposed without RunTimeInit.
    ''' </summary>
    Private Sub ucSinglePulse_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        If OwnerTest IsNot Nothing Then
            OwnerTest.StoreParameters()
            OwnerTest = Nothing
        End If
    End Sub
    ''' <summary>
    ''' CType fails with an invalid cast if the passed test is not a clsSinglePulse. Statistic
    ''' columns hidden in the options are removed from grdStats here.
    ''' </summary>
    Overrides Sub RunTimeInit(ByRef OwnerTestptr As Quasi97.clsQSTTestNET)
        MyBase.RunTimeInit(OwnerTestptr)
        OwnerTestKey = OwnerTestptr.Key
        OwnerTest = CType(OwnerTestptr, clsSinglePulse)
        OwnerTest.StatsToHide = qst.OptionsParameters.ExportStatsFromOptions()
        RefreshStatColumns(grdStats, OwnerTest.StatsToHide)

        ' When a parameter panel exists, it replaces grdTestParam in cell (0,0) of the split.
        ' Splitters are sized from the control's size: a height of 500 puts the main splitter at
        ' 100.
        If Not pnlParameters Is Nothing Then
            With pnlParamSplit
                .Controls.Remove(grdTestParam)
                .Controls.Add(pnlParameters, 0, 0)

                Me.Controls.Remove(pnlParameters)

                Me.pnlMain.Dock = System.Windows.Forms.DockStyle.Fill
                Me.pnlMain.SplitterDistance = CInt(0.2 * Me.Height)
                Me.pnlParamResultSplit.SplitterDistance = CInt(0.5 * Me.Width)
                Me.pnlParameters.Dock = System.Windows.Forms.DockStyle.Fill
                .AutoScroll = True
            End With
        Else
            ' Without a panel, the grid edits the test's parameter collection directly.
            grdTestParam.DataSource = OwnerTest.colParameters
        End If

    End Sub


    Private Sub frmSinglePulse_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Load
        If OwnerTest Is Nothing Then Exit Sub
        Try

            ' Must come before the reads below, so the boxes show the restored values rather than
            ' defaults.
            OwnerTest.RestoreParameters()

            txtBias.Text = DisplayNullable(OwnerTest.VBias)
            txtAvg.Text = CStr(OwnerTest.Averages)
            ' Shown to three decimals, so 1.23456 appears as 1.235.
            txtPulseON.Text = CStr(System.Math.Round(OwnerTest.PulseWidth, 3))
            txtPulses.Text = CStr(OwnerTest.Pulses)
            txtHoffs.Text = DisplayNullable(OwnerTest.HBias)
            txtPulseAmp.Text = CStr(OwnerTest.PulseAmplitude)
            txtTMR.Text = DisplayNullable(OwnerTest.TMR)
            ' Maps True/False to 1/0, which are CheckState Checked and Unchecked.
            chkCalcErrorRate.CheckState = CInt(IIf(OwnerTest.CalcErrorRate, 1, 0))
            txtThreshold.Text = CStr(OwnerTest.OverrideThreshold)
            btnStress.Image = IIf(OwnerTest.Stress.HasEnabledStressItems, My.Resources.checked, My.Resources.unchecked)

            txtResetPulseAmp.Text = CStr(OwnerTest.ResetPulseAmp)

            ' A nonzero override reveals the threshold controls. With zero, their visibility is
            ' left unchanged.
            If OwnerTest.OverrideThreshold <> 0 Then
                txtThreshold.Visible = True
                lblThreshold.Visible = True
            End If

            Activate = New System.Windows.Forms.MethodInvoker(AddressOf myActivate)
            myActivate()
        Catch ex As Exception
            ExceptionHandler("Load", ex, ERRModID)
        End Try
    End Sub

    Private Sub pnlParams_DblClick()
        Dim Password As String
        Password = (InputBox("Password"))
        txtThreshold.Visible = Password = "Quasi97"
        lblThreshold.Visible = Password = "Quasi97"
    End Sub

    Private Sub txtAvg_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtAvg.Leave
        ' Val reads only the leading number, so "12abc" gives 12 and "abc" gives 0. CShort rounds
        ' half to even, so "2.5" gives 2; values outside the Short range are clamped first.
        OwnerTest.Averages = CShort(Math.Max(Short.MinValue, Math.Min(Short.MaxValue, Val(txtAvg.Text))))
        txtAvg.Text = CStr(OwnerTest.Averages)
    End Sub

    Private Sub txtBias_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtBias.Leave
        ' The nullable bias is set from the text, then redisplayed through DisplayNullable, so an
        ' empty or null value shows in its display form.
        AssignNullable(txtBias.Text, OwnerTest.VBias, GetType(Single))
        txtBias.Text = DisplayNullable(OwnerTest.VBias)
    End Sub

    Private Sub txtHoffs_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtHoffs.Leave
        AssignNullable(txtHoffs.Text, OwnerTest.HBias, GetType(Single))
        txtHoffs.Text = DisplayNullable(OwnerTest.HBias)
    End Sub
    Private Sub txtPulseAmp_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtPulseAmp.Leave
        ' Val keeps the leading number, so "3.5V" becomes 3.5. Unlike the Short fields, no range
        ' clamp is applied.
        OwnerTest.PulseAmplitude = CSng(Val(txtPulseAmp.Text))
        txtPulseAmp.Text = CStr(OwnerTest.PulseAmplitude)
    End Sub

    Private Sub txtPulseON_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtPulseON.Leave
        OwnerTest.PulseWidth = CSng(Val(txtPulseON.Text))
        txtPulseON.Text = CStr(System.Math.Round(OwnerTest.PulseWidth, 3))
    End Sub

    Private Sub txtPulses_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtPulses.Leave
        ' Clamped like Averages, so "40000" is stored and shown as 32767.
        OwnerTest.Pulses = CShort(Math.Max(Short.MinValue, Math.Min(Short.MaxValue, Val(txtPulses.Text))))
        txtPulses.Text = CStr(OwnerTest.Pulses)
    End Sub


    Private Sub txtTMR_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtTMR.Leave
        AssignNullable(txtTMR.Text, OwnerTest.TMR, GetType(Single))
        txtTMR.Text = DisplayNullable(OwnerTest.TMR)
    End Sub


    Private Sub txtResetPulseAmp_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtResetPulseAmp.LostFocus
        ' Handled on LostFocus rather than Leave, but parsed and echoed back the same way as
        ' PulseAmplitude.
        OwnerTest.ResetPulseAmp = CSng(Val(txtResetPulseAmp.Text))
        txtResetPulseAmp.Text = CStr(OwnerTest.ResetPulseAmp)
    End Sub

    Private Sub txtResetPulseAmp_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtResetPulseAmp.TextChanged

    End Sub

    Private Sub txtTMR_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTMR.TextChanged

    End Sub

    Private Sub txtBias_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtBias.TextChanged

    End Sub
End Class
