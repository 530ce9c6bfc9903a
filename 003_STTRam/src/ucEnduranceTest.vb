' Edits the settings of an endurance test object and charts its results on a ProEssentials graph.
' RunTimeInit stores the owning test and sets up the chart; the Load handler only acts once that
' test is set, so RunTimeInit has to run first. Load then restores the saved parameters, copies
' them into the text boxes, builds the lookup lists and binds the fail-on grid. Each text box's
' Leave handler writes its parsed value to the test and shows back what the test kept. When the
' test raises StartingTheTest, the chart is rebuilt with one subset and one Y axis for each
' fail-on parameter marked for plotting.
Option Strict Off
Option Explicit On
Imports Quasi97
Imports System.Windows.Forms

Partial Public Class ucEnduranceTest
    <System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
        MyBase.New()

        'Required by Windows Form Designer
        InitializeComponent()
    End Sub
#Region "Declarations"
    ''' <summary>
    ''' Declared WithEvents so that OwnerTest_StartingTheTest is wired to it. It is set in
    ''' RunTimeInit and cleared on Disposed, and most handlers use it without checking for Nothing.
    ''' </summary>
    Public WithEvents OwnerTest As clsEnduranceTest
    Const ERRModID = "ucEnduranceTest: "
    Dim ComboMirror() As Short
    ''' <summary>
    ''' Scratch list that is cleared or refilled each time a fail-on combo editor opens.
    ''' </summary>
    Dim SCResults As New ArrayList
    ''' <summary>
    ''' Gets its TestKey and TestID columns in Load and is then filled by myActivate as the data
    ''' source of colTest.
    ''' </summary>
    Dim TestLUT As New DataTable
    Dim GridExtend As clsGridCopyPaste
#End Region
    ''' <summary>
    ''' Runs in two passes: the first counts the plotted parameters to size Subsets, and the second
    ''' gives each plotted parameter its own axis holding one subset. For example, with four
    ''' parameters where only 1 and 3 have ePlot set, Subsets becomes 2, and the axes are labelled
    ''' with the eResult of 1 followed by " [1]" and of 3 followed by " [3]". The bracket holds the
    ''' FailOnParams index, not the axis index.
    ''' </summary>
    Private Sub OwnerTest_StartingTheTest() Handles OwnerTest.StartingThetest
        Dim PlotChannels As Integer
        Dim I As Integer
        With grfdata
            ' Lets pending window messages run before the chart is reconfigured.
            System.Windows.Forms.Application.DoEvents()
            PlotChannels = 0
            For I = 0 To OwnerTest.FailOnParams.Count - 1 ' This allows getting results from FailOns immediately
                If OwnerTest.FailOnParams(I).ePlot Then PlotChannels = PlotChannels + 1
            Next I
            .PeData.Subsets = PlotChannels
            PlotChannels = 0
            For I = 0 To OwnerTest.FailOnParams.Count - 1
                If OwnerTest.FailOnParams(I).ePlot Then
                    .PeGrid.MultiAxesSubsets(PlotChannels) = 1
                    .PeGrid.WorkingAxis = PlotChannels
                    .PeString.YAxisLabel = OwnerTest.FailOnParams(I).eResult & " [" & I.ToString & "]"
                    PlotChannels = PlotChannels + 1
                End If
            Next I
            .PeGrid.Option.MultiAxesSeparators = Gigasoft.ProEssentials.Enums.MultiAxesSeparators.Medium
            ' Resets the working axis so that later per-axis settings go to the first axis.
            .PeGrid.WorkingAxis = 0
            .Invalidate()
        End With
    End Sub
    Public Overrides Sub RunTimeInit(ByRef OwnerTestptr As clsQSTTestNET)
        MyBase.RunTimeInit(OwnerTestptr)
        Me.OwnerTestKey = OwnerTestptr.Key
        OwnerTest = OwnerTestptr
        ' Has to be set before RefreshStatColumns at the end of this method reads it.
        OwnerTestptr.StatsToHide = qst.OptionsParameters.ExportStatsFromOptions
        'fill combos/options
        InitDefaultTestForm(Me, OwnerTestptr, Me.pnlParameters)
        '==Init plot
        With grfdata
            .PeString.YAxisLabel = ""
            .PeString.XAxisLabel = "Cycles"
            .PePlot.Method = Gigasoft.ProEssentials.Enums.SGraphPlottingMethod.Line
            .PePlot.MethodII = Gigasoft.ProEssentials.Enums.SGraphPlottingMethodII.Line
            .PeGrid.Configure.ManualScaleControlX = Gigasoft.ProEssentials.Enums.ManualScaleControl.None
            .PeGrid.Configure.ManualScaleControlY = Gigasoft.ProEssentials.Enums.ManualScaleControl.None
            .PeGrid.Configure.XAxisScaleControl = Gigasoft.ProEssentials.Enums.ScaleControl.Log
            .PeGrid.Configure.YAxisScaleControl = Gigasoft.ProEssentials.Enums.ScaleControl.Log
            .PeUserInterface.Allow.Zooming = Gigasoft.ProEssentials.Enums.AllowZooming.HorzAndVert
            .PeGrid.Configure.AutoMinMaxPadding = 25
            .PeUserInterface.Cursor.PromptTracking = True
            .PeUserInterface.Cursor.PromptStyle = Gigasoft.ProEssentials.Enums.CursorPromptStyle.XYValues
            .PeConfigure.PrepareImages = True
            .PeData.SubsetByPoint = True
            ' With NullDataGaps on, a Y of 0 or an X of 1000000 counts as missing and leaves a gap
            ' in the line instead of a plotted point.
            .PeData.NullDataValueX = 1000000.0
            .PeData.NullDataValue = 0.0
            .PePlot.Option.NullDataGaps = True ' And instruct the plot option to ignore the nulls when calculating gap widths.
            ' Seeds one subset with one point at zero so the chart has data before any run.
            .PeData.Points = 1
            .PeData.Subsets = 1
            .PeData.X(0, -1) = 0
            .PeData.Y(0, -1) = 0
            .PeData.AutoScaleData = False
            ' Overrides the Log setting made a few lines above, so the X axis ends with no scale
            ' control.
            .PeGrid.Configure.XAxisScaleControl = Gigasoft.ProEssentials.Enums.ScaleControl.None
            .PePlot.Option.CurveGranularity = Gigasoft.ProEssentials.Enums.CurveGranularity.Medium
            .PePlot.DataShadows = Gigasoft.ProEssentials.Enums.DataShadows.None
            .PeString.MainTitle = OwnerTest.TestID & "." & OwnerTest.UserName
            .PeLegend.SubsetsToLegend(0) = -1
            .PeFunction.ReinitializeResetImage()
            .Invalidate()
        End With
        Call clsQSTTestNET.RefreshStatColumns(grdStats, OwnerTest.StatsToHide)
    End Sub
    Private Sub chkDiscrete_checkedchanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkDiscrete.CheckedChanged
        ' The CheckState is 0 when unchecked, 1 when checked and 2 when indeterminate, so the
        ' taking of Abs and CBool makes any non-unchecked state true.
        OwnerTest.DiscreteSw = CBool(System.Math.Abs(chkDiscrete.CheckState))
    End Sub
    Private Sub cmdChartControl_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdChartControl.Click
        ScaleChart(grfdata, OwnerTest.TestChartOptions)
        ' Shows the checked image when manual scaling is on for either axis.
        cmdChartControl.Image = CType(IIf(OwnerTest.TestChartOptions.xon Or OwnerTest.TestChartOptions.yon, My.Resources.checked, My.Resources.unchecked), System.Drawing.Image)
    End Sub
    ''' <summary>
    ''' Load assigns this to Activate, so the test list is rebuilt each time the control is
    ''' activated. It does nothing until an owning test is set.
    ''' </summary>
    Private Sub myActivate()
        If OwnerTest Is Nothing Then Exit Sub
        Me.Text = OwnerTest.TestID & "." & OwnerTest.UserName
        Try
            ' Needs the TestKey and TestID columns that Load adds before its first call.
            FillTestValueItems(TestLUT, "")
            Me.colTest.DataSource = TestLUT
            Me.colTest.ValueMember = "TestKey"
            Me.colTest.DisplayMember = "TestID"
        Catch exc As Exception
            ExceptionHandler("filltests", exc, ERRModID)
        End Try

    End Sub
    ''' <summary>
    ''' Saves the parameters before the test reference is dropped, so edits made in the control are
    ''' kept.
    ''' </summary>
    Private Sub ucEnduranceTest_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        If Not OwnerTest Is Nothing Then
            OwnerTest.StoreParameters()
            OwnerTest = Nothing
        End If
    End Sub
    Private Sub frmEnduranceTest_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        If OwnerTest Is Nothing Then Exit Sub
        With OwnerTest
            Try
                ' Restores the parameters first so that the text boxes below show the saved
                ' values.
                .RestoreParameters()
                CreateEnumDSource(GetType(Result.ResultStats), colStat)
                CreateEnumDSource(GetType(FailOnParam.eDeltaDir), colDeltaDir)
                txtTo.Text = CStr(.SweepTo)
                txtInc.Text = CStr(.SweepInc)
                txtFrom.Text = CStr(.SweepFrom)
                txtDiscrete.Text = .DiscreteVals
                chkDiscrete.Checked = .DiscreteSw
                txtVswpos.Text = CStr(.RlPulseAmp)
                txtVSwNeg.Text = CStr(.RhPulseAmp)
                txtPulseWidth.Text = CStr(.PulseWidth)
                txtHoffs.Text = CStr(.HBias)
                chkDisplayPlots.Checked = .PlotAllTests
                txtMaxIterations.Text = CStr(.MaxIterations)
                ScaleChart(grfdata, OwnerTest.TestChartOptions)
                cmdChartControl.Image = CType(IIf(OwnerTest.TestChartOptions.xon Or OwnerTest.TestChartOptions.yon, My.Resources.checked, My.Resources.unchecked), System.Drawing.Image)
                ' The columns are added here, ahead of the myActivate call below that fills them.
                TestLUT.Columns.Add("TestKey") 'Fill colTests
                TestLUT.Columns.Add("TestID")
                Activate = AddressOf myActivate
                myActivate()
                GridExtend = New clsGridCopyPaste(grdFailOns)
                ' The grid edits the FailOnParams collection directly through this binding.
                FailOnParamBindingSource.DataSource = .FailOnParams
                Call OwnerTest.QuasiTestsUpdated("", "")
            Catch exc As Exception
                ExceptionHandler("Load", exc, ERRModID)
            End Try
        End With
    End Sub

    ''' <summary>
    ''' Reads Checked late-bound from the sender and acts only when it is true. Index 0 hides the
    ''' chart and clears PlotAllTests; any other index shows the chart and sets PlotAllTests.
    ''' </summary>
    Private Sub optPlot_SelecteDIndexChanged(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles optPlot.SelectedIndexChanged
        If CBool(eventSender.Checked) Then
            Dim Index As Short = optPlot.SelectedIndex
            If Index = 0 Then
                grfdata.Visible = False
            Else
                grfdata.Visible = True
            End If
            OwnerTest.PlotAllTests = (Index <> 0)
        End If
    End Sub
    ''' <summary>
    ''' Each Leave handler writes to the test and then reads back, so the box shows the value as the
    ''' test stored it.
    ''' </summary>
    Private Sub txtDiscrete_Leave(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles txtDiscrete.Leave
        OwnerTest.DiscreteVals = txtDiscrete.Text
        txtDiscrete.Text = OwnerTest.DiscreteVals
    End Sub
    Private Sub txtFrom_Leave(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles txtFrom.Leave
        ' Val reads only the leading number, so "12abc" becomes 12 and text with no number becomes
        ' 0.
        OwnerTest.SweepFrom = CSng(Val(txtFrom.Text))
        txtFrom.Text = CStr(OwnerTest.SweepFrom)
    End Sub
    Private Sub txtHoffs_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtHoffs.Leave
        OwnerTest.HBias = CSng(Val(txtHoffs.Text))
        txtHoffs.Text = CStr(OwnerTest.HBias)
    End Sub
    Private Sub txtInc_Leave(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles txtInc.Leave
        OwnerTest.SweepInc = CSng(Val(txtInc.Text))
        txtInc.Text = CStr(OwnerTest.SweepInc)
    End Sub
    Private Sub txtMaxIterations_Leave(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles txtMaxIterations.Leave
        OwnerTest.MaxIterations = CDbl(Val(txtMaxIterations.Text))
        txtMaxIterations.Text = CStr(OwnerTest.MaxIterations)
    End Sub
    Private Sub txtPulseWidth_Leave(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles txtPulseWidth.Leave
        OwnerTest.PulseWidth = CSng(Val(txtPulseWidth.Text))
        txtPulseWidth.Text = CStr(OwnerTest.PulseWidth)
    End Sub
    Private Sub txtVSwNeg_Leave(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles txtVSwNeg.Leave
        ' This box feeds RhPulseAmp, and txtVswpos below feeds RlPulseAmp.
        OwnerTest.RhPulseAmp = CSng(Val(txtVSwNeg.Text))
        txtVSwNeg.Text = CStr(OwnerTest.RhPulseAmp)
    End Sub
    Private Sub txtVswpos_Leave(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles txtVswpos.Leave
        OwnerTest.RlPulseAmp = CSng(Val(txtVswpos.Text))
        txtVswpos.Text = CStr(OwnerTest.RlPulseAmp)
    End Sub
    Private Sub txtTo_Leave(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles txtTo.Leave
        OwnerTest.SweepTo = CSng(Val(txtTo.Text))
        txtTo.Text = CStr(OwnerTest.SweepTo)
    End Sub

    ''' <summary>
    ''' Handling this event stops the grid's default error dialog, and Cancel keeps an invalid value
    ''' from being committed.
    ''' </summary>
    Private Sub grdFailOns_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles grdFailOns.DataError
        e.Cancel = True
    End Sub

    ''' <summary>
    ''' Rebuilds the combo items whenever a dgvEditControl editor opens, based on the current row's
    ''' eTest. A row that points at this test itself offers only "Resistance (Ohm)", another test
    ''' key offers that test's result items, and an empty key gives an empty list.
    ''' </summary>
    Private Sub grdFailOns_EditingControlShowing(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs) Handles grdFailOns.EditingControlShowing
        Try
            If TypeOf e.Control Is dgvEditControl Then
                With CType(e.Control, dgvEditControl)
                    .Items.Clear()
                    Try
                        Dim pr As FailOnParam = CType(grdFailOns.CurrentRow.DataBoundItem, FailOnParam)
                        If pr.eTest = OwnerTestKey Then
                            SCResults.Clear()
                            SCResults.Add("Resistance (Ohm)")
                        Else
                            If pr.eTest <> "" Then FillResultValueItems(SCResults, pr.eTest, True, True) Else SCResults.Clear() ' string does not like inout parameters
                        End If
                        ' Copies the list into the editor, so later reuse of SCResults does not
                        ' change these items.
                        .Items.AddRange(SCResults.ToArray)
                    Catch exc As Exception
                        ExceptionHandler("grdFailOns_Edit ", exc, ERRModID)
                    End Try
                End With
            End If
        Catch exc As Exception
            ExceptionHandler("grdGrading_Edit ", exc, ERRModID)
        End Try
    End Sub

End Class
