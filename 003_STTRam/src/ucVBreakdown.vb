' Provides the editing and charting screen for a voltage breakdown test object: text boxes, option
' buttons, a device combo and a fail-on grid read their values from the owning test and write user
' edits straight back into it. RunTimeInit must run first, because it stores the owning test and
' sets up a one-point placeholder chart; Load then restores the saved parameters, fills the
' controls and binds the fail-on list. When a run starts, the legend and one Y axis per plotted
' fail-on entry are prepared. Each incoming data point is then added through AddSubset. Disposing
' the control stores the parameters and releases the test.
Option Strict Off
Option Explicit On

Imports Quasi97

Public Class ucVBreakdown

    ''' <summary>
    ''' Prefix passed to ExceptionHandler so that logged errors name this control.
    ''' </summary>
    Private Const ERRModID As String = "ucVBreakdown: "

    ''' <summary>
    ''' Built in Load in the order {option 0, option 1}. optTestOption_CheckedChanged uses
    ''' Array.IndexOf on it, so a button's position in this array becomes the stored TestOption
    ''' value.
    ''' </summary>
    Private optTestOption() As RadioButton
    ''' <summary>
    ''' Scratch list reused each time a fail-on result editor opens. It is cleared or refilled
    ''' before its items are copied into the editor.
    ''' </summary>
    Dim SCResults As New ArrayList
    ''' <summary>
    ''' Lookup of tests shown in the fail-on test column. Load adds its TestKey and TestID columns
    ''' once, before myActivate fills it.
    ''' </summary>
    Dim TestLUT As New DataTable
    'Declare a copy paste object
    Private GridExtend As clsGridCopyPaste

    ''' <summary>
    ''' Declared WithEvents so that OwnerTest_StartingTheTest is wired. It is set in RunTimeInit and
    ''' set back to Nothing on dispose.
    ''' </summary>
    Public WithEvents OwnerTest As clsVBreakDown

    ''' <summary>
    ''' Must precede Load: the Load handler exits early when OwnerTest is still Nothing. The chart
    ''' starts with one subset holding a single point at (0,0), so it has valid data before any
    ''' result arrives.
    ''' </summary>
    Public Overrides Sub RunTimeInit(ByRef OwnerTestptr As Quasi97.clsQSTTestNET)
        MyBase.RunTimeInit(OwnerTestptr)
        OwnerTestKey = OwnerTestptr.Key
        OwnerTest = OwnerTestptr
        OwnerTestptr.StatsToHide = modMain.qst.OptionsParameters.ExportStatsFromOptions()
        modMain.InitDefaultTestForm(Me, OwnerTestptr, pnlParameters)
        With grfdata
            .PeString.XAxisLabel = "Voltage (mV)"
            .PePlot.Method = CType(8, Gigasoft.ProEssentials.Enums.SGraphPlottingMethod)
            .PePlot.MethodII = CType(6, Gigasoft.ProEssentials.Enums.SGraphPlottingMethodII)
            .PeGrid.Configure.ManualScaleControlX = Gigasoft.ProEssentials.Enums.ManualScaleControl.None
            .PeGrid.Configure.ManualScaleControlY = Gigasoft.ProEssentials.Enums.ManualScaleControl.None
            .PeGrid.Configure.XAxisScaleControl = CType(1, Gigasoft.ProEssentials.Enums.ScaleControl)
            .PeGrid.Configure.YAxisScaleControl = CType(1, Gigasoft.ProEssentials.Enums.ScaleControl)
            .PeUserInterface.Allow.Zooming = Gigasoft.ProEssentials.Enums.AllowZooming.HorzAndVert  ' Allow the user to zoom.
            .PeGrid.Configure.AutoMinMaxPadding = 25                                                ' Give a little breathing room for autominmax
            .PeUserInterface.Cursor.PromptTracking = True                                           'Turn on Tracking Prompt Display         
            .PeUserInterface.Cursor.PromptStyle = Gigasoft.ProEssentials.Enums.CursorPromptStyle.XYValues ' display the X,Y data value below the cursor
            .PeConfigure.PrepareImages = True                                                       ' Required when doing real-time using partial reinit and resets
            .PeData.SubsetByPoint = True                                                            ' Subset data by point
            ' Points whose X equals 1,000,000 are treated as null and are not drawn.
            .PeData.NullDataValueX = 1.0F * 10 ^ 6 ' supress null x values
            ' Y values equal to 0 count as null data. Because NullDataGaps is on, such values
            ' break the line instead of being plotted.
            .PeData.NullDataValue = CDbl(0)
            .PePlot.Option.NullDataGaps = True
            .PeData.Points = 1
            .PeData.Subsets = 1
            .PeData.X(0, -1) = 0.0F
            .PeData.Y(0, -1) = 0.0F
            .PeData.AutoScaleData = False                                                        'Turn off auto scaling for 2D charts.
            .PePlot.Option.CurveGranularity = Gigasoft.ProEssentials.Enums.CurveGranularity.Medium
            .PePlot.DataShadows = Gigasoft.ProEssentials.Enums.DataShadows.None ' No 3D effect
            .PeString.MainTitle = OwnerTest.TestID & "." & OwnerTest.UserName
            .PeLegend.SubsetsToLegend(0) = -1
            .PeFunction.ReinitializeResetImage()                                                    ' Reintialise the control
            .Invalidate()
        End With
        'clear the stats col
        clsQSTTestNET.RefreshStatColumns(Me.grdStats, OwnerTest.StatsToHide)
    End Sub


    ''' <summary>
    ''' Handling this event stops the grid from showing its default error dialog for bad cell
    ''' values.
    ''' </summary>
    Private Sub grdFailOns_DataError(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles grdFailOns.DataError
        ' Just swallow up the error
        e.Cancel = True
    End Sub

    Private Sub cmbDevice_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbDevice.SelectedIndexChanged
        ' The channel number is the combo position, so the order of the list items must match the
        ' channel numbering.
        OwnerTest.Channel = CByte(Me.cmbDevice.SelectedIndex())
    End Sub

    Private Sub btnStress_ClickEvent(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnStress.Click
        OwnerTest.Stress.ShowForm()
        ' The image is refreshed after ShowForm returns, so it shows a check when any stress item
        ' is left enabled.
        Me.btnStress.Image = IIf(OwnerTest.Stress.HasEnabledStressItems = True, My.Resources.checked, My.Resources.unchecked)
    End Sub

    ''' <summary>
    ''' Re-syncs the test lookup, the title, the plot check box and the option buttons from the
    ''' test. The inner Try lets the rest of the screen update even if filling the test list fails.
    ''' </summary>
    Private Sub myActivate()
        'update the form title
        If OwnerTest Is Nothing Then Exit Sub
        Try

            Try
                FillTestValueItems(TestLUT, "")
                With Me.colTest
                    .DataSource = TestLUT
                    .ValueMember = "TestKey"
                    .DisplayMember = "TestID"
                End With
            Catch ex As Exception
                modMain.ExceptionHandler("filltests", ex, ERRModID)
            End Try

            Me.Text = OwnerTest.TestID & "." & OwnerTest.UserName

            chkDisplayPlots.Checked = OwnerTest.PlotAllTests
            ' TestOption 0 selects the sweep button; any other value selects the cycle button.
            If Me.OwnerTest.TestOption = 0 Then
                _optTestOption_0.Checked = True
            Else
                _optTestOption_1.Checked = True
            End If
            ' Called directly because setting Checked raises CheckedChanged only when the value
            ' actually changes. Without this call, an already-checked button would leave the field
            ' enabling unapplied.
            SetOptDisplay(Me.OwnerTest.TestOption)
        Catch ex As Exception
            modMain.ExceptionHandler("MyActivate", ex, ERRModID)
        End Try
    End Sub

    ''' <summary>
    ''' Persists the edited parameters and then drops the reference. Handlers that test OwnerTest
    ''' for Nothing then do nothing.
    ''' </summary>
    Private Sub ucVBreakdown_Disposed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        If OwnerTest Is Nothing Then Exit Sub
        OwnerTest.StoreParameters()
        OwnerTest = Nothing
    End Sub

    ''' <summary>
    ''' Order matters. The option array must exist before myActivate sets Checked, because that
    ''' raises optTestOption_CheckedChanged, which searches the array. RestoreParameters must run
    ''' before the values are copied into the text boxes.
    ''' </summary>
    Private Sub frmBreakV_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim Me_Activated As New Object()
        With Me
            If OwnerTest Is Nothing Then Exit Sub
            Try
                Me.optTestOption = New System.Windows.Forms.RadioButton() {Me._optTestOption_0, Me._optTestOption_1}

                modMain.CreateEnumDSource(GetType(Result.ResultStats), colStat)
                modMain.CreateEnumDSource(GetType(FailOnParam.eDeltaDir), colDeltaDir)

                'post all the values to the form
                OwnerTest.RestoreParameters()
                .txtResetField.Text = CStr(OwnerTest.ResetField)
                .txtTestBias.Text = CStr(OwnerTest.TestBias)
                .txtStressTime.Text = CStr(OwnerTest.StressTime)
                txtFrom.Text = CStr(OwnerTest.SweepFrom)
                txtTo.Text = CStr(OwnerTest.SweepTo)
                txtInc.Text = CStr(OwnerTest.LowInc)
                txtCycles.Text = CStr(OwnerTest.StressCycles)
                txtStressBias.Text = CStr(OwnerTest.StressBias)
                txtStressField.Text = CStr(OwnerTest.StressField)
                TxtStressDelay.Text = CStr(OwnerTest.StressDelay)

                ' Setting these controls raises their change handlers, which write the same values
                ' back into the test.
                .cmbDevice.SelectedIndex = CInt(OwnerTest.Channel)
                chkDisplayPlots.Checked = OwnerTest.PlotAllTests()
                ChkAlternatePolarity.Checked = OwnerTest.AlternateBiasPolarity()
                ' Round-trips the sweep and stress-bias boxes through the test, so that the text
                ' and the stored values agree from the start.
                UpdateBiasFields()

                ' These columns must exist before FillTestValueItems runs in myActivate. Load adds
                ' them only here.
                TestLUT.Columns.Add("TestKey")
                TestLUT.Columns.Add("TestID")

                myActivate()

                GridExtend = New clsGridCopyPaste(grdFailOns)

                ' The grid edits the test's own FailOnParam objects through this binding source.
                FailOnParamBindingSource.DataSource = OwnerTest.FailOnParams
                OwnerTest.QuasiTestsUpdated("", "")

            Catch ex As Exception
                modMain.ExceptionHandler("Load", ex, ERRModID)
            End Try
        End With
    End Sub

    Private Sub chkDisplayPlots_checkedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkDisplayPlots.CheckedChanged
        ' The Checked property is reached by late binding, which compiles only because Option
        ' Strict is Off.
        OwnerTest.PlotAllTests = eventSender.checked

    End Sub

    ''' <summary>
    ''' Index 0 enables the sweep fields and disables the cycle fields; any other index does the
    ''' reverse. The axis label is chosen from OwnerTest.TestOption rather than Index, so callers
    ''' set TestOption before calling.
    ''' </summary>
    Private Sub SetOptDisplay(ByRef Index As Short)

        txtCycles.Enabled = Not (Index = 0)
        lblcapCycles.Enabled = Not (Index = 0)
        txtStressBias.Enabled = Not (Index = 0)
        lblCapStressBias.Enabled = Not (Index = 0)

        txtFrom.Enabled = Index = 0
        lblCapFrom.Enabled = Index = 0
        txtTo.Enabled = Index = 0
        lblcapTo.Enabled = Index = 0
        txtInc.Enabled = Index = 0
        lblCapInc.Enabled = Index = 0
        frmSweep.Enabled = Index = 0

        frmCycle.Enabled = Not (Index = 0)

        If OwnerTest.TestOption = 0 Then
            grfdata.PeString.XAxisLabel = "Voltage (mV)"
        Else
            grfdata.PeString.XAxisLabel = "Cycle"
        End If
    End Sub

    Private Sub txtCycles_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtCycles.Leave
        ' Each Leave handler follows the same pattern. Val parses the leading number, so "12abc"
        ' gives 12 and "abc" gives 0. The value kept by the test is then echoed back. Here CInt
        ' also rounds: "2.5" is stored and shown as 2.
        OwnerTest.StressCycles = CInt(Val(txtCycles.Text))
        txtCycles.Text = CStr(OwnerTest.StressCycles)
    End Sub

    Private Sub txtFrom_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtFrom.Leave
        ' CSng keeps fractions, so "1.5" stays 1.5. Text with no leading number becomes 0.
        OwnerTest.SweepFrom = CSng(Val(txtFrom.Text))
        txtFrom.Text = CStr(OwnerTest.SweepFrom)
    End Sub

    Private Sub txtInc_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtInc.Leave
        OwnerTest.LowInc = CSng(Val(txtInc.Text))
        txtInc.Text = CStr(OwnerTest.LowInc)
    End Sub

    Private Sub txtResetField_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtResetField.Leave
        OwnerTest.ResetField = CSng(Val(txtResetField.Text))
        txtResetField.Text = CStr(OwnerTest.ResetField)
    End Sub

    Private Sub txtStressBias_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtStressBias.Leave
        OwnerTest.StressBias = CSng(Val(txtStressBias.Text))
        txtStressBias.Text = CStr(OwnerTest.StressBias)
    End Sub


    Private Sub TxtStressDelay_Leave(ByVal eventSender As System.Object, ByVal e As System.EventArgs) Handles TxtStressDelay.Leave
        With Me.OwnerTest
            .StressDelay = CSng(Val(Me.TxtStressDelay.Text))
            Me.TxtStressDelay.Text = CStr(.StressDelay)
        End With
    End Sub

    Private Sub txtStressField_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtStressField.Leave
        OwnerTest.StressField = CSng(Val(txtStressField.Text))
        txtStressField.Text = CStr(OwnerTest.StressField)
    End Sub

    Private Sub txtStressTime_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtStressTime.Leave
        OwnerTest.StressTime = CSng(Val(txtStressTime.Text))
        txtStressTime.Text = CStr(OwnerTest.StressTime)
    End Sub

    Private Sub txtTestBias_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtTestBias.Leave
        OwnerTest.TestBias = CSng(Val(txtTestBias.Text))
        txtTestBias.Text = CStr(OwnerTest.TestBias)
    End Sub

    Private Sub txtTo_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtTo.Leave
        OwnerTest.SweepTo = CSng(Val(txtTo.Text))
        txtTo.Text = CStr(OwnerTest.SweepTo)
    End Sub
    ''' <summary>
    ''' Re-parses the sweep range, stress bias and increment with the same Val and echo rule as the
    ''' Leave handlers, so each box shows exactly what the test holds.
    ''' </summary>
    Private Sub UpdateBiasFields()
        OwnerTest.SweepTo = CSng(Val(txtTo.Text))
        txtTo.Text = CStr(OwnerTest.SweepTo)
        OwnerTest.SweepFrom = CSng(Val(txtFrom.Text))
        txtFrom.Text = CStr(OwnerTest.SweepFrom)
        OwnerTest.StressBias = CSng(Val(txtStressBias.Text))
        txtStressBias.Text = CStr(OwnerTest.StressBias)
        OwnerTest.LowInc = CSng(Val(txtInc.Text))
        txtInc.Text = CStr(OwnerTest.LowInc)
    End Sub


    ''' <summary>
    ''' Rebuilds the drop-down items of the result editor from the current row's test. A row naming
    ''' this test offers only "Resistance (Ohm)". A row naming another test offers that test's
    ''' result names. A row with no test offers nothing.
    ''' </summary>
    Private Sub grdFailOns_EditingControlShowing(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs) Handles grdFailOns.EditingControlShowing
        Try
            'fill the resutl selector with the result format
            If TypeOf e.Control Is dgvEditControl Then
                With CType(e.Control, Quasi97.dgvEditControl)
                    .Items.Clear()
                    Try

                        With CType(grdFailOns.CurrentRow.DataBoundItem, FailOnParam)
                            ' OwnerTestKey is set in RunTimeInit from the owning test's key.
                            If .eTest = OwnerTestKey Then
                                SCResults.Clear()
                                SCResults.Add("Resistance (Ohm)")
                            ElseIf .eTest <> "" Then
                                FillResultValueItems(SCResults, .eTest, True, True)
                            Else
                                SCResults.Clear()
                            End If
                        End With
                        .Items.AddRange(SCResults.ToArray)
                    Catch ex As Exception
                        ExceptionHandler("grdFailOns_Edit ", ex, ERRModID)
                    End Try
                End With
            End If
        Catch ex As Exception
            ExceptionHandler("grdGrading_Edit ", ex, ERRModID)
        End Try

    End Sub

    ''' <summary>
    ''' Both buttons raise this event on every switch, once when unchecked and once when checked.
    ''' Only the newly checked one acts, so TestOption is written once with its array position: 0
    ''' for the sweep option, 1 for the cycle option.
    ''' </summary>
    Private Sub optTestOption_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _optTestOption_1.CheckedChanged, _optTestOption_0.CheckedChanged
        Dim Index As Integer
        If OwnerTest Is Nothing Then Exit Sub
        If CType(sender, RadioButton).Checked Then
            Index = Array.IndexOf(optTestOption, sender)
            OwnerTest.TestOption = CByte(Index)
            SetOptDisplay(Index)
        End If
    End Sub

    ''' <summary>
    ''' Prepares the chart when a run starts. The legend annotations, blue "NEG PULSE" and red "POS
    ''' PULSE", match the point colors AddSubset picks from the sign of each reading.
    ''' </summary>
    Private Sub OwnerTest_StartingTheTest() Handles OwnerTest.StartingTheTest
        Dim index As Integer
        Dim FirstScaledAxis As Integer

        With grfdata
            FirstScaledAxis = 0
            ' Lets pending window messages be processed before the chart is reconfigured.
            System.Windows.Forms.Application.DoEvents()
            Dim SubsetIDX As Integer = 0
            For index = 0 To OwnerTest.FailOnParams.Count - 1
                If OwnerTest.FailOnParams(index).ePlot() = True Then SubsetIDX += 1
            Next index

            .PeData.Subsets = 2
            SubsetIDX = 0
            .PeLegend.SubsetsToLegend(0) = -1
            .PeLegend.Show = True
            .PeLegend.AnnotationType(-1) = 0
            .PeLegend.AnnotationType(0) = 43
            .PeLegend.AnnotationText(0) = "NEG PULSE"
            .PeLegend.AnnotationColor(0) = System.Drawing.Color.Blue
            .PeLegend.AnnotationType(1) = 43
            .PeLegend.AnnotationText(1) = "POS PULSE"
            .PeLegend.AnnotationColor(1) = System.Drawing.Color.Red

            ' Gives each fail-on entry with plotting enabled its own Y axis, in list order. The
            ' axis is labeled with the result name and the entry's list index, for example
            ' "Resistance (Ohm) [2]" for the third entry.
            For index = 0 To OwnerTest.FailOnParams.Count - 1
                If OwnerTest.FailOnParams(index).ePlot() = True Then
                    .PeGrid.MultiAxesSubsets(SubsetIDX) = 1  'plot each subset on separate axis
                    .PeGrid.WorkingAxis = SubsetIDX
                    .PeString.YAxisLabel = OwnerTest.FailOnParams(index).eResult() & " [" & index.ToString & "]"
                    SubsetIDX += 1
                End If
            Next index
            .PeGrid.Option.MultiAxesSeparators = CType(2, Gigasoft.ProEssentials.Enums.MultiAxesSeparators)
            ' Resets the working axis to the first one, so later axis settings do not land on the
            ' last axis configured above.
            .PeGrid.WorkingAxis = FirstScaledAxis
            .PeAnnotation.Show = True
            .PeFunction.ReinitializeResetImage()
            .Invalidate()
        End With


    End Sub

    ''' <summary>
    ''' Plots one row of the newest result. ColResultsCount counts back from the end of colResults:
    ''' with 5 results, 1 gives index 4, while 0 gives index 5 and returns. Only a count of 1 draws
    ''' anything. The subset then equals subsnum, which defaults to colIDX - 1, so column 3 goes to
    ''' subset 2.
    ''' </summary>
    Public Overrides Sub AddSubset(ByVal ColResultsCount As Integer, ByVal colIDX As Integer, Optional ByVal DataPointNum As Integer = -1, Optional ByVal subsnum As Short = -1)
        Dim subsetIDX As Integer
        Dim ForceRefresh As Boolean
        Dim ColResultIdx As Integer
        Dim ColResults As ResultNet
        Dim TestResult As Single

        Try
            ColResultIdx = OwnerTest.colResults.Count - ColResultsCount
            If ColResultIdx < 0 Then Exit Sub
            If ColResultIdx >= OwnerTest.colResults.Count Then Exit Sub
            With Me.grfdata
                ColResults = OwnerTest.colResults(ColResultIdx)
                If subsnum < 0 Then
                    subsnum = CShort(colIDX - 1)
                End If

                Dim GraphXNullValue As Single = CSng(.PeData.NullDataValueX)
                Dim GraphYNullValue As Single = CSng(.PeData.NullDataValue)
                Dim numSubsets As Integer = .PeData.Subsets
                If ColResultsCount > 1 Then Exit Sub

                subsetIDX = ColResultsCount - 1 + subsnum * 1

                ' Grows the point count so that DataPointNum is a valid index: point 7 makes at
                ' least 8 points.
                If DataPointNum >= .PeData.Points Then .PeData.Points = DataPointNum + 1
                ' Column 0 holds the signed reading. Its sign picks the point color and its
                ' magnitude becomes X, so -250 is drawn at X 250 in blue.
                TestResult = CSng(ColResults.Data.Rows(DataPointNum)(0))

                ' change color to red / blue depending pos / neg w W, R
                If TestResult < 0 Then
                    .PePlot.PointColors(subsetIDX, DataPointNum) = System.Drawing.Color.Blue
                Else
                    .PePlot.PointColors(subsetIDX, DataPointNum) = System.Drawing.Color.Red

                End If
                .PeData.X(subsetIDX, DataPointNum) = System.Math.Abs(TestResult)
                .PeData.Y(subsetIDX, DataPointNum) = CSng(ColResults.Data.Rows(DataPointNum)(colIDX))


                ' Subset style is applied only with the first point of a run. Because only a count
                ' of 1 reaches here, the first argument passed to GetSeriesColor is always 1.
                If DataPointNum = 0 Then

                    Dim clr As System.Drawing.Color
                    Dim line As Integer
                    OwnerTest.GetSeriesColor(OwnerTest.colResults.Count - ColResultIdx, colIDX, clr, line)
                    .PePlot.SubsetLineTypes(subsetIDX) = CType(line, Gigasoft.ProEssentials.Enums.LineType)
                    .PePlot.SubsetColors(subsetIDX) = clr

                    .PeData.RandomSubsetsToGraph(subsetIDX) = subsetIDX 'be sure it is turned on

                    ' A plotting-method provider, when present, decides the method per subset.
                    ' Method sorting is turned off so that this choice is kept.
                    If Not Me.GetPlottingMethod Is Nothing Then
                        .PePlot.Option.SortPlotMethods = False
                        .PePlot.Methods(subsetIDX) = GetPlottingMethod(OwnerTest.colResults.Count - ColResultIdx, colIDX)
                    Else
                        .PePlot.Methods(subsetIDX) = CType(17, Gigasoft.ProEssentials.Enums.SGraphPlottingMethods)
                    End If

                End If

                ' ForceRefresh is always True here, so every point triggers a full chart
                ' reinitialization.
                ForceRefresh = True

                If ForceRefresh Then
                    .PeFunction.ReinitializeResetImage()
                Else
                    .PeConfigure.CacheBmp = True
                    .PeSpecial.AutoImageReset = False                                   ' make sure that cached image is not refreshed
                    .PeFunction.PartialReinitializeResetImage()                         ' do full reinit until numdem > 1
                End If
                grfdata.Invalidate()
                Me.grfDataRefreshed = False

            End With
        Catch ex As Exception
            ExceptionHandler("AddSubset", ex, ERRModID)
        End Try
    End Sub

    Private Sub ChkAlternatePolarity_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChkAlternatePolarity.CheckedChanged
        ' Late-bound read of Checked, allowed by Option Strict Off. It stores whether the bias
        ' polarity alternates.
        OwnerTest.AlternateBiasPolarity = sender.checked
    End Sub
End Class
