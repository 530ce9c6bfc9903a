' Provides the parameter and chart panel for a bias-sweep test whose owning test object is a
' clsVTransfer. RunTimeInit must run first: it casts and stores OwnerTest and sets up the
' resistance-versus-bias chart. Load then restores the saved parameters and copies them into the
' controls. Each control's event handler writes its edit back to OwnerTest and, for text boxes,
' shows the value as the property returns it. Disposal stores the parameters again and releases
' the owner.
Option Strict Off
Option Explicit On
Imports Quasi97
Public Class ucVTransfer
    Inherits ucGenericTestForm
#Region "Variables"
    ''' <summary>
    ''' Module prefix passed to ExceptionHandler so errors raised in Load identify this control.
    ''' </summary>
    Private Const ERRModID As String = "ucVTransfer:"
    ''' <summary>
    ''' Typed reference to the owning test, assigned in RunTimeInit and cleared on Disposed. Only
    ''' Load, myActivate and Disposed check it for Nothing; every other handler assumes RunTimeInit
    ''' has already run.
    ''' </summary>
    Public OwnerTest As clsVTransfer
#End Region
#Region "Superclass Methods"
    ' Perform initializations and set owner after specific constructor called
    Overrides Sub RunTimeInit(ByRef OwnerTestptr As clsQSTTestNET)
        MyBase.RunTimeInit(OwnerTestptr)
        OwnerTestKey = OwnerTestptr.Key
        ' CType on a class reference throws if the owner is not a clsVTransfer, so this control
        ' cannot be attached to another test type.
        OwnerTest = CType(OwnerTestptr, clsVTransfer)
        ' Hidden statistics are taken from the global options before the grid columns are
        ' refreshed at the end of this method.
        OwnerTestptr.StatsToHide = qst.OptionsParameters.ExportStatsFromOptions()

        InitDefaultTestForm(Me, OwnerTestptr, pnlParameters)

        With grfdata
            .PeString.YAxisLabel = "Resistance (Ohm)"
            .PeString.XAxisLabel = "Voltage (mV)"

            .PePlot.Method = CType(8, Gigasoft.ProEssentials.Enums.SGraphPlottingMethod)
            .PePlot.MethodII = CType(6, Gigasoft.ProEssentials.Enums.SGraphPlottingMethodII)
            .PeGrid.Configure.ManualScaleControlX = Gigasoft.ProEssentials.Enums.ManualScaleControl.None
            .PeGrid.Configure.ManualScaleControlY = Gigasoft.ProEssentials.Enums.ManualScaleControl.None
            .PeGrid.Configure.XAxisScaleControl = CType(1, Gigasoft.ProEssentials.Enums.ScaleControl)
            .PeGrid.Configure.YAxisScaleControl = CType(1, Gigasoft.ProEssentials.Enums.ScaleControl)
            .PeUserInterface.Allow.Zooming = Gigasoft.ProEssentials.Enums.AllowZooming.HorzAndVert
            .PeGrid.Configure.AutoMinMaxPadding = 25
            .PeUserInterface.Cursor.PromptTracking = True
            .PeUserInterface.Cursor.PromptStyle = CType(3, Gigasoft.ProEssentials.Enums.CursorPromptStyle)
            .PeConfigure.PrepareImages = True
            .PeData.SubsetByPoint = True

            ' X = 1000000 and Y = 0 are declared null values, and NullDataGaps leaves a gap in the
            ' curve at such points instead of joining across them.
            .PeData.NullDataValueX = 1000000.0
            .PeData.NullDataValue = 0
            .PePlot.Option.NullDataGaps = True
            ' The chart starts with one subset holding a single point at (0,0), an empty plot for
            ' later sweep data to replace.
            .PeData.Points = 1
            .PeData.Subsets = 1
            .PeData.X(0, -1) = 0
            .PeData.Y(0, -1) = 0
            .PeData.AutoScaleData = False
            .PePlot.Option.CurveGranularity = CType(1, Gigasoft.ProEssentials.Enums.CurveGranularity)
            .PePlot.DataShadows = Gigasoft.ProEssentials.Enums.DataShadows.None
            .PeString.MainTitle = OwnerTest.TestID & "." & OwnerTest.UserName
            .PeLegend.SubsetsToLegend(0) = -1

            ' Rebuilds the chart image so the settings above take effect, and Invalidate forces a
            ' repaint.
            .PeFunction.ReinitializeResetImage()
            .Invalidate()

        End With

        clsQSTTestNET.RefreshStatColumns(grdStats, OwnerTest.StatsToHide)
    End Sub

#End Region
#Region "Test Specific methods - Parameters"
    Private Sub cmbDevice_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbDevice.SelectedIndexChanged
        ' The combo index is stored directly as the channel number, so the item order must match
        ' the channel numbering.
        OwnerTest.Channel = cmbDevice.SelectedIndex
        If OwnerTest.Channel > 0 Then
            ' VBiasMode is cleared here directly because setting SelectedIndex to 1 raises no
            ' change event when it is already 1. When the index does change,
            ' cmbBiasMode_SelectedIndexChanged runs and relabels the controls for current bias.
            OwnerTest.VBiasMode = False
            cmbBiasMode.SelectedIndex = 1
        End If
        ' Bias mode can only be chosen when the RD channel is selected; other channels keep
        ' current bias.
        cmbBiasMode.Enabled = OwnerTest.Channel = Application.Channels.RD
    End Sub
    Private Sub CheckBias()
        Dim oldSetting As ValidateOptions = gValidateOption
        gValidateOption = ValidateOptions.eQuiet
        ' Each sweep value is passed back through its own property setter while the global
        ' validation option is quiet, so no prompts appear. The text boxes are then reloaded with
        ' whatever the setters kept. The saved option is restored last.
        OwnerTest.SweepFrom = OwnerTest.SweepFrom
        OwnerTest.SweepTo = OwnerTest.SweepTo
        OwnerTest.SweepInc = OwnerTest.SweepInc
        OwnerTest.SkipBias = OwnerTest.SkipBias

        txtFrom.Text = OwnerTest.SweepFrom
        txtTo.Text = OwnerTest.SweepTo
        txtInc.Text = OwnerTest.SweepInc
        txtBiasOmit.Text = OwnerTest.SkipBias
        gValidateOption = oldSetting
    End Sub
    Private Sub cmbBiasMode_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbBiasMode.SelectedIndexChanged
        ' Index 0 means voltage bias and index 1 means current bias. Sweep values are rechecked
        ' before the labels switch units.
        OwnerTest.VBiasMode = cmbBiasMode.SelectedIndex = 0
        CheckBias()
        If OwnerTest.VBiasMode Then
            lblCapVFrom.Text = "VBias From (mV)"
            lblCapVBiasTo.Text = "VBias To (mV)"
            lblCapVInc.Text = "VBias Inc (mV)"
            lblbiasOmit.Text = "Skip VBias (+/-mV)"
            ' Plot option item 1 names the quantity opposite to the bias: current under voltage
            ' bias, voltage under current bias.
            cmbPlotOption.Items(1) = "Current (uA)"
            grfdata.PeString.XAxisLabel = "Bias (mV)"
        Else
            lblCapVFrom.Text = "IBias From (uA)"
            lblCapVBiasTo.Text = "IBias To (uA)"
            lblCapVInc.Text = "IBias Inc (uA)"
            lblbiasOmit.Text = "Skip IBias (+/-uA)"
            cmbPlotOption.Items(1) = "Voltage (mV)"
            grfdata.PeString.XAxisLabel = "Bias (uA)"
        End If
    End Sub
    Private Sub chkStoponThreshold_checkedchanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkStoponThreshold.CheckedChanged
        OwnerTest.StopOnThreshold = chkStoponThreshold.Checked
    End Sub
    Private Sub cmbMeasureGain_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbMeasureGain.SelectedIndexChanged
        OwnerTest.MeasureGain = cmbMeasureGain.SelectedIndex
        RefreshMinResValue()
    End Sub
    Private Sub RefreshMinResValue()
        Dim tempBiasVoltage As Single
        ' Takes whichever sweep end has the larger magnitude, keeping its sign; on equal
        ' magnitudes SweepTo wins because the comparison is strict.
        If (Math.Abs(OwnerTest.SweepFrom) > Math.Abs(OwnerTest.SweepTo)) Then
            tempBiasVoltage = OwnerTest.SweepFrom
        Else
            tempBiasVoltage = OwnerTest.SweepTo
        End If
        ' The label value is bias divided by (MaxVoltage / RRef) of the MR channel pulser, rounded
        ' to a whole number. Example: From -200, To 150, MaxVoltage 1000 and RRef 50 give -200 /
        ' 20 = -10. When both ends are 0, the label shows "-" and no division takes place.
        If Math.Abs(tempBiasVoltage) > 0 Then lblMinres.Text = Math.Round(tempBiasVoltage / (OwnerTest.MaxVoltage / Pulsers(qst.QSTHardware.MRChannel).RRef), 0) Else lblMinres.Text = "-"
    End Sub
    Private Sub cmbPlotOption_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbPlotOption.SelectedIndexChanged
        ' Returns without writing when the index already matches, as happens when Load sets the
        ' combo from the stored value.
        If OwnerTest.PlotOption = cmbPlotOption.SelectedIndex Then Exit Sub
        OwnerTest.PlotOption = cmbPlotOption.SelectedIndex
    End Sub
    Private Sub cmdChartControl_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdChartControl.Click

    End Sub
#End Region
#Region "QST Specific methods - form"
    Public Sub myActivate()
        If OwnerTest Is Nothing Then
            Exit Sub
        End If
        ' Shows the same TestID.UserName text in the window title and the chart title; it runs
        ' through the Activate delegate set in Load.
        Text = OwnerTest.TestID & "." & OwnerTest.UserName
        grfdata.PeString.MainTitle = Text
    End Sub
    Private Sub ucVTransfer_Disposed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Disposed
        If Not OwnerTest Is Nothing Then
            ' Parameters are saved before the reference is dropped, so edits made in the controls
            ' survive the panel closing.
            OwnerTest.StoreParameters()
        End If
        OwnerTest = Nothing
    End Sub
    Private Sub frmResDelta_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        If OwnerTest Is Nothing Then Exit Sub

        Try
            ' The item order defines MeasureGain: index 0 is the system default, and indices 1 to
            ' 5 run from ±6500 mV down to ±100 mV.
            cmbMeasureGain.Items.Clear()
            cmbMeasureGain.Items.Add("System Default")
            cmbMeasureGain.Items.Add("+/- 6500 mV")
            cmbMeasureGain.Items.Add("+/- 3000 mV")
            cmbMeasureGain.Items.Add("+/- 1000 mV")
            cmbMeasureGain.Items.Add("+/- 300 mV")
            cmbMeasureGain.Items.Add("+/- 100 mV")

            'initialize variables
            OwnerTest.RestoreParameters()

            ' Bias mode is set before the sweep boxes so that its handler's CheckBias and
            ' relabelling run first.
            cmbBiasMode.SelectedIndex = IIf(OwnerTest.VBiasMode, 0, 1)
            txtAvg.Text = OwnerTest.Average
            txtFrom.Text = OwnerTest.SweepFrom
            txtTo.Text = OwnerTest.SweepTo
            txtInc.Text = OwnerTest.SweepInc
            txtField.Text = DisplayNullable(OwnerTest.HBias)
            txtBiasOmit.Text = OwnerTest.SkipBias
            txtHlReset.Text = OwnerTest.ResetHl
            txtHAssist.Text = OwnerTest.HAssist
            txtDelayMs.Text = OwnerTest.StepDelayms
            cmbMeasureGain.SelectedIndex = OwnerTest.MeasureGain
            cmbPlotOption.SelectedIndex = OwnerTest.PlotOption
            txtTMR.Text = DisplayNullable(OwnerTest.TMR)
            txtRThreshold.Text = OwnerTest.ResistanceThreshold
            chkStoponThreshold.Checked = OwnerTest.StopOnThreshold
            txtExtraSteps.Text = OwnerTest.ExtraSteps
            ' The device is set last; a channel above 0 forces current-bias mode through
            ' cmbDevice_SelectedIndexChanged, overriding the bias mode restored earlier.
            cmbDevice.SelectedIndex = OwnerTest.Channel
            LostFocusinProcess = False
            RefreshMinResValue()
            ' The chart is passed to ScaleChart through a local variable and assigned back, so any
            ' reference ScaleChart leaves in the variable becomes grfdata.
            Dim GrfPtr As Gigasoft.ProEssentials.Pesgo = grfdata
            ScaleChart(GrfPtr, OwnerTest.TestChartOptions)
            grfdata = GrfPtr
            ' The chart-control button shows a checked image when either axis has a saved option
            ' switched on.
            cmdChartControl.Image = IIf(OwnerTest.TestChartOptions.xon Or OwnerTest.TestChartOptions.yon, My.Resources.checked, My.Resources.unchecked)
            Me.Activate = New MethodInvoker(AddressOf myActivate)

        Catch ex As Exception
            ExceptionHandler("Load", ex, ERRModID)
        End Try


    End Sub
    Private Sub txtAvg_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtAvg.Leave
        ' With Option Strict Off the text converts implicitly to the property type, and reading
        ' the value back shows the user what the property actually kept.
        OwnerTest.Average = txtAvg.Text
        txtAvg.Text = OwnerTest.Average
    End Sub
    Private Sub txtBiasOmit_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtBiasOmit.Leave
        OwnerTest.SkipBias = txtBiasOmit.Text
        txtBiasOmit.Text = OwnerTest.SkipBias
    End Sub
    Private Sub txtDelayMs_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtDelayMs.Leave
        OwnerTest.StepDelayms = txtDelayMs.Text
        txtDelayMs.Text = OwnerTest.StepDelayms
    End Sub
    Private Sub txtExtraSteps_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtExtraSteps.Leave
        OwnerTest.ExtraSteps = txtExtraSteps.Text
        txtExtraSteps.Text = OwnerTest.ExtraSteps
    End Sub
    Private Sub txtField_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtField.Leave
        ' HBias and TMR are nullable, so they go through AssignNullable as Single and are shown
        ' with DisplayNullable rather than assigned directly.
        AssignNullable(txtField.Text, OwnerTest.HBias, GetType(Single))
        txtField.Text = DisplayNullable(OwnerTest.HBias)
    End Sub
    Private Sub txtFrom_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtFrom.Leave
        OwnerTest.SweepFrom = txtFrom.Text
        txtFrom.Text = OwnerTest.SweepFrom
        ' A change to either sweep end can change the larger-magnitude end, so the
        ' minimum-resistance label is recomputed.
        RefreshMinResValue()
    End Sub
    Private Sub txtHAssist_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtHAssist.Leave
        OwnerTest.HAssist = txtHAssist.Text
        txtHAssist.Text = OwnerTest.HAssist
    End Sub
    Private Sub txtHlReset_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtHlReset.Leave
        OwnerTest.ResetHl = txtHlReset.Text
        txtHlReset.Text = OwnerTest.ResetHl
    End Sub
    Private Sub txtInc_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtInc.Leave
        OwnerTest.SweepInc = txtInc.Text
        txtInc.Text = OwnerTest.SweepInc
    End Sub
    Private Sub txtRThreshold_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtRThreshold.Leave
        OwnerTest.ResistanceThreshold = txtRThreshold.Text
        txtRThreshold.Text = OwnerTest.ResistanceThreshold
    End Sub
    Private Sub txtTMR_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtTMR.Leave
        AssignNullable(txtTMR.Text, OwnerTest.TMR, GetType(Single))
        txtTMR.Text = DisplayNullable(OwnerTest.TMR)
    End Sub
    Private Sub txtTo_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtTo.Leave
        OwnerTest.SweepTo = txtTo.Text
        txtTo.Text = OwnerTest.SweepTo
        RefreshMinResValue()
    End Sub
#End Region

    Private Sub txtField_ReadOnlyChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtField.ReadOnlyChanged

    End Sub

    Private Sub txtField_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtField.TextChanged

    End Sub

    Private Sub txtHlReset_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtHlReset.TextChanged

    End Sub

    Private Sub txtTMR_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtTMR.TextChanged

    End Sub
End Class
