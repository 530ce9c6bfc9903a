' Edits the parameters of a read-disturb test object and shows its switch-occurrence-versus-time
' chart and statistics grid. RunTimeInit must run first: it binds OwnerTest, sets up the default
' control box, configures the chart and builds the stats columns. Load then restores the stored
' parameters into the controls and sets the caption. After that, each text box writes its parsed
' value to OwnerTest on Leave and echoes back what the property kept, while combos and the
' checkbox write at once. Disposal stores the parameters and releases the test.
Imports Gigasoft.ProEssentials

Public Class ucReadDisturb
    Inherits Quasi97.ucGenericTestForm

    ''' <summary>
    ''' Set in RunTimeInit and cleared on dispose. Only Load and Disposed check it for Nothing; the
    ''' other handlers assume it is set.
    ''' </summary>
    Public OwnerTest As clsReadDisturb

    Const ERRModID As String = "ucReadDisturb:" 'The Err handling Module ID.

    Private Sub chkSmoothing_checkedchanged(eventSender As Object, eventArgs As EventArgs) Handles chkSmoothing.CheckedChanged
        ' The raw CheckState (0 or 1) is stored. Load reverses this with Math.Abs, so a stored VB
        ' True of -1 still maps to Checked (1).
        OwnerTest.Smoothing = chkSmoothing.CheckState
    End Sub

    Private Sub cmbMeasure_SelectedIndexChanged(eventSender As Object, eventArgs As EventArgs) Handles cmbMeasure.SelectedIndexChanged
        ' The combo's item order is the stored encoding, since the index itself is saved.
        OwnerTest.MeasureSign = cmbMeasure.SelectedIndex
    End Sub

    Private Sub cmbResetOption_SelectedIndexChanged(eventSender As Object, eventArgs As EventArgs) Handles cmbResetOption.SelectedIndexChanged

        OwnerTest.ResetOption = cmbResetOption.SelectedIndex

        With OwnerTest
            ' Index 1 selects the pulsed reset. Example: index 1 disables the reset-field box and
            ' enables voltage and width; index 0 does the reverse. Load sets SelectedIndex, so
            ' this also syncs the controls on open when the index changes.
            Dim blnPulsed As Boolean = (.ResetOption = 1)
            lblCapResetHh.Enabled = Not blnPulsed
            txtResetField.Enabled = Not blnPulsed
            lblCapVoltage.Enabled = blnPulsed
            lblCapWidth.Enabled = blnPulsed
            txtVoltage.Enabled = blnPulsed
            txtWidth.Enabled = blnPulsed
        End With

    End Sub

    Private Sub btnStress_ClickEvent(eventSender As Object, eventArgs As EventArgs) Handles btnStress.Click

        OwnerTest.Stress.ShowForm()

        ' The button icon shows whether any stress item is enabled once the stress form call
        ' returns.
        btnStress.Image = IIf(OwnerTest.Stress.HasEnabledStressItems, My.Resources.checked, My.Resources.unchecked)

    End Sub

    Private Sub myActivate()
        If OwnerTest Is Nothing Then Return
        ' Same TestID.UserName text that RunTimeInit puts in the chart's main title.
        Me.Text = String.Concat(OwnerTest.TestID, ".", OwnerTest.UserName)
    End Sub

    Private Sub ucReadDisturb_Disposed(sender As Object, e As System.EventArgs) Handles Me.Disposed
        If OwnerTest IsNot Nothing Then
            ' Parameters are persisted before the reference is dropped. Clearing it makes a second
            ' Disposed call do nothing.
            OwnerTest.StoreParameters()
            OwnerTest = Nothing
        End If
    End Sub

    Private Sub frmReadDisturb_Load(eventSender As Object, eventArgs As EventArgs) Handles MyBase.Load
        Try
            If OwnerTest Is Nothing Then Exit Sub
            With OwnerTest
                ' Restore runs before the copy, so the controls show the stored values rather than
                ' the current in-memory ones. Setting the combo indexes below fires their
                ' handlers, which write the same values back.
                .RestoreParameters()
                txtSweepFrom.Text = .SweepFrom
                txtSweepTo.Text = .SweepTo
                txtSweepInc.Text = .SweepInc
                txtResetField.Text = .ResetField
                cmbResetOption.SelectedIndex = .ResetOption
                txtVoltage.Text = .PulseAmp
                txtWidth.Text = .PulseWidth
                txtCycles.Text = .Cycles
                txtAverages.Text = .Averages
                txtTMR.Text = .TMR
                txtThreshold.Text = .Threshold
                txtTimeout.Text = .TimeOut
                txtBins.Text = .TimeBins
                txtHBias.Text = .HBias
                cmbMeasure.SelectedIndex = .MeasureSign
                chkSmoothing.CheckState = Math.Abs(.Smoothing)
                txtMeasVBias.Text = .MeasVBias
                btnStress.Image = IIf(.Stress.HasEnabledStressItems, My.Resources.checked, My.Resources.unchecked)
                ' Applies the saved axis options to the chart. The chart-control icon is checked
                ' if either the X or Y option is on.
                modMain.ScaleChart(Me.grfdata, .TestChartOptions)
                cmdChartControl.Image = IIf(OwnerTest.TestChartOptions.xon Or OwnerTest.TestChartOptions.yon, My.Resources.checked, My.Resources.unchecked)
            End With

            ' Puts myActivate in the Activate delegate and runs it once, so the caption is set
            ' right away.
            Activate = AddressOf myActivate
            myActivate()

        Catch ex As Exception
            ' Errors are reported with the "Load" context and this module's ID instead of
            ' propagating.
            modMain.ExceptionHandler("Load", ex, ERRModID)
        End Try
    End Sub

    Private Sub txtBins_Leave(eventSender As Object, eventArgs As EventArgs) Handles txtBins.Leave
        ' Val reads only the leading number: "12abc" gives 12, "abc" gives 0. Writing the property
        ' back into the box shows the value actually stored, after any conversion to the
        ' property's type. Every Leave handler below uses this same parse-and-echo pattern.
        OwnerTest.TimeBins = Val(txtBins.Text)
        txtBins.Text = OwnerTest.TimeBins
    End Sub

    Private Sub txtHBias_Leave(eventSender As Object, eventArgs As EventArgs) Handles txtHBias.Leave
        OwnerTest.HBias = Val(txtHBias.Text)
        txtHBias.Text = OwnerTest.HBias
    End Sub

    Private Sub txtMeasVbias_Leave(eventSender As Object, eventArgs As EventArgs) Handles txtMeasVBias.Leave
        OwnerTest.MeasVBias = Val(txtMeasVBias.Text)
        txtMeasVBias.Text = OwnerTest.MeasVBias
    End Sub

    Private Sub txtSweepFrom_Leave(eventSender As Object, eventArgs As EventArgs) Handles txtSweepFrom.Leave
        OwnerTest.SweepFrom = Val(txtSweepFrom.Text)
        txtSweepFrom.Text = OwnerTest.SweepFrom
    End Sub

    Private Sub txtAverages_Leave(eventSender As Object, eventArgs As EventArgs) Handles txtAverages.Leave
        OwnerTest.Averages = Val(txtAverages.Text)
        txtAverages.Text = OwnerTest.Averages
    End Sub

    Private Sub txtSweepTo_Leave(eventSender As Object, eventArgs As EventArgs) Handles txtSweepTo.Leave
        OwnerTest.SweepTo = Val(txtSweepTo.Text)
        txtSweepTo.Text = OwnerTest.SweepTo
    End Sub

    Private Sub txtSweepInc_Leave(eventSender As Object, eventArgs As EventArgs) Handles txtSweepInc.Leave
        OwnerTest.SweepInc = Val(txtSweepInc.Text)
        txtSweepInc.Text = OwnerTest.SweepInc
    End Sub

    Private Sub txtCycles_Leave(eventSender As Object, eventArgs As EventArgs) Handles txtCycles.Leave
        OwnerTest.Cycles = Val(txtCycles.Text)
        txtCycles.Text = OwnerTest.Cycles
    End Sub

    Private Sub txtResetField_Leave(eventSender As Object, eventArgs As EventArgs) Handles txtResetField.Leave
        OwnerTest.ResetField = Val(txtResetField.Text)
        txtResetField.Text = OwnerTest.ResetField
    End Sub

    Private Sub txtThreshold_Leave(eventSender As Object, eventArgs As EventArgs) Handles txtThreshold.Leave
        OwnerTest.Threshold = Val(txtThreshold.Text)
        txtThreshold.Text = OwnerTest.Threshold
    End Sub

    Private Sub txtTimeout_Leave(eventSender As Object, eventArgs As EventArgs) Handles txtTimeout.Leave
        OwnerTest.TimeOut = Val(txtTimeout.Text)
        txtTimeout.Text = OwnerTest.TimeOut
    End Sub

    Private Sub txtTMR_Leave(eventSender As Object, eventArgs As EventArgs) Handles txtTMR.Leave
        OwnerTest.TMR = Val(txtTMR.Text)
        txtTMR.Text = OwnerTest.TMR
    End Sub

    Private Sub txtVoltage_Leave(eventSender As Object, eventArgs As EventArgs) Handles txtVoltage.Leave
        OwnerTest.PulseAmp = Val(txtVoltage.Text)
        txtVoltage.Text = OwnerTest.PulseAmp
    End Sub

    Private Sub txtWidth_Leave(eventSender As Object, eventArgs As EventArgs) Handles txtWidth.Leave
        OwnerTest.PulseWidth = Val(txtWidth.Text)
        txtWidth.Text = OwnerTest.PulseWidth
    End Sub

    ''' <summary>
    ''' Must be called before Load. It binds the test and its key, then prepares the control box,
    ''' chart and stats grid.
    ''' </summary>
    Public Overrides Sub RunTimeInit(ByRef OwnerTestptr As Quasi97.clsQSTTestNET)
        MyBase.RunTimeInit(OwnerTestptr)
        OwnerTestKey = OwnerTestptr.Key
        OwnerTest = OwnerTestptr
        ' The global export-stats option sets which statistics are hidden. RefreshStatColumns at
        ' the end of this method uses this value.
        OwnerTestptr.StatsToHide = qst.OptionsParameters.ExportStatsFromOptions

        'Set up control box
        modMain.InitDefaultTestForm(Me, OwnerTestptr, pnlParameters)

        'Set up the graph
        With grfdata
            .PeString.YAxisLabel = "Switch Occurence (%)"
            .PeString.XAxisLabel = "Time (s)"
            .PePlot.Method = Enums.SGraphPlottingMethod.Line
            .PePlot.MethodII = Enums.SGraphPlottingMethodII.Normal
            .PePlot.PointSize = Enums.PointSize.Micro
            .PeGrid.Configure.ManualScaleControlX = Enums.ManualScaleControl.None
            .PeGrid.Configure.ManualScaleControlY = Enums.ManualScaleControl.MinMax
            ' A fixed Y range of -1 to 105 keeps the 0–100% switch occurrence fully visible with a
            ' small margin.
            .PeGrid.Configure.ManualMinY = -1
            .PeGrid.Configure.ManualMaxY = 105
            .PeGrid.Configure.XAxisScaleControl = Enums.ScaleControl.Normal
            .PeGrid.Configure.YAxisScaleControl = Enums.ScaleControl.Normal
            .PeUserInterface.Allow.Zooming = Enums.AllowZooming.HorzAndVert
            .PeGrid.Configure.AutoMinMaxPadding = 5
            .PeUserInterface.Cursor.PromptTracking = True
            .PeUserInterface.Cursor.PromptStyle = Enums.CursorPromptStyle.XYValues
            .PeConfigure.PrepareImages = True

            ' The chart starts with one subset of one point at (0, 0) as a placeholder until data
            ' arrives.
            .PeData.SubsetByPoint = True
            .PeData.NullDataValueX = 0
            ' Y values of -1 and X values of 0 count as null data. With NullDataGaps off, the line
            ' is drawn across such points rather than broken.
            .PeData.NullDataValue = -1
            .PePlot.Option.NullDataGaps = False
            .PeData.Points = 1
            .PeData.Subsets = 1
            .PeData.X(0) = 0.0#
            .PeData.Y(0) = 0.0#
            .PeData.AutoScaleData = False
            .PeLegend.Location = Enums.LegendLocation.Right
            .PePlot.Option.CurveGranularity = Enums.CurveGranularity.Medium
            .PePlot.DataShadows = Enums.DataShadows.None

            .PeString.MainTitle = String.Concat(OwnerTest.TestID, ".", OwnerTest.UserName)
            .PeLegend.SubsetsToLegend(0) = -1

            ' Rebuilds the reset image from the new settings, then Invalidate forces a redraw.
            .PeFunction.ReinitializeResetImage()
            .Invalidate()

        End With


        'Init Stats-related controls
        Quasi97.clsQSTTestNET.RefreshStatColumns(grdStats, OwnerTest.StatsToHide)

    End Sub
End Class
