' Loads a CSV of X/Y data, fits models to it and compares the fits on one ProEssentials chart. The
' raw data is chart subset 0, and each entry of the shared AllFits list is subset 1 plus its
' index. cmbCurrentFit mirrors AllFits after two fixed items, so item n is fit n - 2; every add,
' delete or clear must keep the list, the combo and the chart subsets in step. The parameter grid
' shows curParamSet, and named parameter sets from gParamSets can be copied into it. Fits, fitted
' curves and parameters can be saved together as one CSV.
Option Strict OFF
Option Explicit On
Imports Gigasoft.ProEssentials.Enums
Imports Gigasoft.ProEssentials.Api
Imports System.Diagnostics

''' <summary>
''' Works on module-level state that other code also reads: AllFits, gModels, gParamSets, XData,
''' YData, gDebugLogFile and gPlotEachStep are read and changed directly by the handlers below.
''' </summary>
Friend Class frmFit
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Prefix passed, together with the routine name, to ExceptionHandler by each Catch block
    ''' below.
    ''' </summary>
    Const ErrModID As String = "frmFit: "
    ''' <summary>
    ''' Table bound to grdFitParams. For combo items 0 and 1 it is a fresh table filled by the
    ''' chosen model; for a fit item it is that fit's Parameters. Parameter sets write column 1 of
    ''' its rows, and cmdSave reads column 2.
    ''' </summary>
    Private curParamSet As DataTable
    ''' <summary>
    ''' Filled in frmFit_Load as major.minor.build, for example 2.1.40, and used in the window
    ''' title.
    ''' </summary>
    Private RunningVersionFitUtil As String = ""

    ''' <summary>
    ''' Checking the box opens debuglogfile.csv in the application folder under a free file number,
    ''' replacing any earlier content. Unchecking closes it. gDebugLogFile = 0 marks that no log is
    ''' open, and frmFit_FormClosing tests the same marker.
    ''' </summary>
    Private Sub chkLog_checkedchanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkLog.CheckedChanged
        If chkLog.Checked Then
            gDebugLogFile = FreeFile()
            FileOpen(gDebugLogFile, My.Application.Info.DirectoryPath & "\debuglogfile.csv", OpenMode.Output)
        Else
            If gDebugLogFile <> 0 Then
                FileClose(gDebugLogFile)
            End If
            gDebugLogFile = 0
        End If
    End Sub

    Private Sub chkStep_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkStep.CheckedChanged
        ' Only sets the shared flag; frmFit_FormClosing clears it again.
        gPlotEachStep = chkStep.Checked
    End Sub

    ''' <summary>
    ''' Items 0 and 1 put the form in add mode with a new parameter table. Any later item n selects
    ''' AllFits(n - 2), switches the button to delete, and lists only the raw data and that fit,
    ''' whose chart subset is n - 1. For item 3, for example, the fit is AllFits(1), and subset 2 is
    ''' listed after subset 0.
    ''' </summary>
    Private Sub cmbCurrentFit_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbCurrentFit.SelectedIndexChanged
        Try
            ' Both lists are reset at their first entry before each branch writes its own subsets.
            grfData.PeLegend.SubsetsToLegend(0) = -1
            grfData.PeData.RandomSubsetsToGraph(0) = -1

            If cmbCurrentFit.SelectedIndex = 0 Then
                txtFitAlias.Enabled = True
                cmbFitType.Enabled = True
                grfData.PeLegend.SubsetsToLegend(0) = 0
                grfData.PeData.RandomSubsetsToGraph(0) = 0

                ' Rebuilds curParamSet for the chosen model, so switching to add mode does not
                ' leave an existing fit's table in the grid.
                Call cmbFitType_SelectedIndexChanged(cmbFitType, New System.EventArgs())
                cmdAddFit.Text = "Add Fit"
                cmdRedoFit.Enabled = False
            ElseIf cmbCurrentFit.SelectedIndex = 1 Then
                txtFitAlias.Enabled = True
                cmbFitType.Enabled = True
                ' Index -1 is what PlotData and PlotFit also write, so item 1 gives the same
                ' subset display as a fresh plot.
                grfData.PeLegend.SubsetsToLegend(-1) = 0
                grfData.PeData.RandomSubsetsToGraph(-1) = 0

                Call cmbFitType_SelectedIndexChanged(cmbFitType, New System.EventArgs())
                cmdAddFit.Text = "Add Fit"
                cmdRedoFit.Enabled = False
            Else
                txtFitAlias.Enabled = False
                cmbFitType.Enabled = False
                cmdAddFit.Text = "Delete Fit"

                grfData.PeLegend.SubsetsToLegend(0) = 0
                grfData.PeData.RandomSubsetsToGraph(0) = 0
                grfData.PeLegend.SubsetsToLegend(1) = cmbCurrentFit.SelectedIndex - 2 + 1
                grfData.PeData.RandomSubsetsToGraph(1) = cmbCurrentFit.SelectedIndex - 2 + 1

                ' The alias was stored as the text plus " [type]", so only the part before "["
                ' goes back into the text box. For example, "peak [M1]" shows "peak " with its
                ' trailing space.
                Dim tmpalias As String = AllFits(cmbCurrentFit.SelectedIndex - 2).FitAlias
                Dim i As Integer = tmpalias.IndexOf("[")
                If i >= 0 Then
                    txtFitAlias.Text = tmpalias.Substring(0, i)
                Else
                    txtFitAlias.Text = tmpalias
                End If
                ' Setting the type raises cmbFitType_SelectedIndexChanged only when the index
                ' actually changes; the next line sets curParamSet either way.
                cmbFitType.SelectedIndex = AllFits(cmbCurrentFit.SelectedIndex - 2).fittype
                curParamSet = AllFits(cmbCurrentFit.SelectedIndex - 2).Parameters
                cmdRedoFit.Enabled = True
            End If
            ' The grid's DataSource is set to Nothing first, so assigning the table again rebinds
            ' the grid even when it is the same object. The other handlers use the same pair of
            ' steps.
            grdFitParams.DataSource = Nothing
            grdFitParams.DataSource = curParamSet
            grfData.PeFunction.ReinitializeResetImage()
            grfData.Invalidate()
        Catch ex As Exception
            Call ExceptionHandler("cmdCurrentFit_Click", ex, ErrModID)
        End Try
    End Sub

    Private Sub cmbFitType_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbFitType.SelectedIndexChanged
        Dim newParamSet As DataTable = InitParamTable()
        ' In add mode the grid gets a fresh table filled by the selected model, which also becomes
        ' gCurrentModel. For a fit item, the fit's own table is shown.
        If cmbCurrentFit.SelectedIndex <= 1 Then
            ' The index is -1 while the combo has no selection.
            If cmbFitType.SelectedIndex < 0 Then
                Exit Sub
            End If
            gCurrentModel = gModels(cmbFitType.SelectedIndex)
            gCurrentModel.FillVariableNames(newParamSet)
            curParamSet = newParamSet
        Else
            curParamSet = AllFits(cmbCurrentFit.SelectedIndex - 2).Parameters
        End If
        grdFitParams.DataSource = Nothing
        grdFitParams.DataSource = curParamSet
        grdFitParams.Refresh()
        ' Reapplies the selected parameter set, so a newly built table starts from those values.
        If cmbParamSet.SelectedIndex >= 0 And cmbParamSet.SelectedIndex < gParamSets.Count Then
            Call cmbParamSet_SelectedIndexChanged(cmbParamSet, New System.EventArgs())
        End If
    End Sub

    ''' <summary>
    ''' Each gParamSets entry has the form "alias,v1,v2,...". Element 0 is the alias, and the values
    ''' from element 1 on go in order into column 1 of the rows. For example, "base,1,2.5" sets row
    ''' 0 to 1 and row 1 to 2.5. Rows beyond the values keep their contents.
    ''' </summary>
    Private Sub cmbParamSet_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbParamSet.SelectedIndexChanged
        If cmbParamSet.SelectedIndex >= 0 And cmbParamSet.SelectedIndex < gParamSets.Count And Not curParamSet Is Nothing Then
            Dim pset As String = gParamSets.Item(cmbParamSet.SelectedIndex)
            Dim parray() As String = pset.Split(","c)
            Dim i As Integer
            For i = 1 To UBound(parray)
                ' Stops when the set holds more values than the table has rows.
                If i - 1 >= curParamSet.Rows.Count Then Exit For
                curParamSet.Rows(i - 1).Item(1) = parray(i)
            Next
            grdFitParams.DataSource = Nothing
            grdFitParams.DataSource = curParamSet
        End If
    End Sub

    ''' <summary>
    ''' Add mode (items 0 and 1) fits a new clsFit with the grid's parameters and plots it. Delete
    ''' mode removes the selected fit and moves the later fits down one chart subset. The button is
    ''' disabled during the work.
    ''' </summary>
    Private Sub cmdAddFit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAddFit.Click
        Dim i As Integer
        Dim yv As Single() = Nothing
        Dim newfit As clsFit
        Dim sw As New Stopwatch

        sw.Restart()
        Try
            cmdAddFit.Enabled = False

            If cmbCurrentFit.SelectedIndex <= 1 Then
                ' Add Fit

                newfit = New clsFit()
                ' The fit is added to AllFits before fitting, so AllFits.Count - 1 is its index
                ' and PlotFit sizes the chart to include it.
                AllFits.Add(newfit)
                newfit.FitAlias = txtFitAlias.Text & " [" & cmbFitType.Text & "]"
                newfit.fittype = CShort(cmbFitType.SelectedIndex)
                newfit.Parameters = curParamSet
                ' Restarted here so the label shows the fitting time alone, in milliseconds.
                sw.Restart()
                newfit.CalculateFit(chkApproxJacob.Checked)
                lblTestTime.Text = CStr(sw.ElapsedMilliseconds)
                newfit.GetFittedYData(yv)
                PlotFit(AllFits.Count - 1, yv)
                cmbCurrentFit.Items.Add(newfit.FitAlias)
                ' Selecting the new item runs cmbCurrentFit_SelectedIndexChanged, which switches
                ' to delete mode and shows the raw data plus this fit.
                cmbCurrentFit.SelectedIndex = cmbCurrentFit.Items.Count - 1
            Else
                ' Delete Fit
                Dim i1 As Integer = cmbCurrentFit.SelectedIndex
                ' Item i1 maps to AllFits(i1 - 2), so removing both keeps the mapping intact for
                ' the remaining items.
                AllFits.RemoveAt(i1 - 2)
                cmbCurrentFit.Items.RemoveAt(i1)
                ' After the last item is removed, the selection moves to the item before it.
                ' Removing the only fit lands on item 1, which is add mode.
                If i1 >= cmbCurrentFit.Items.Count Then i1 = cmbCurrentFit.Items.Count - 1
                cmbCurrentFit.SelectedIndex = i1
                ' Fits from i1 on now sit one place lower in AllFits, so each is replotted into
                ' its new subset. For example, items 0,1,A,B,C with B deleted leave A,C; i1 = 3,
                ' and C is redrawn as subset 2. When the only fit was deleted, i1 becomes 2 and
                ' the loop does not run.
                If i1 < 2 Then i1 = 2
                For i = i1 To cmbCurrentFit.Items.Count - 1
                    AllFits(i - 2).GetFittedYData(yv)
                    PlotFit(CShort(i - 2), yv)
                Next i
                ' Drops the last subset, which no fit uses any more.
                grfData.PeData.Subsets = AllFits.Count + 1
                grfData.PeFunction.ReinitializeResetImage()
                grfData.Invalidate()
            End If
        Catch ex As Exception
            Call ExceptionHandler("cmdAddFit", ex, ErrModID)
            ' A fit that failed before its combo item was added leaves AllFits again, so item n
            ' stays fit n - 2.
            If AllFits.Count > cmbCurrentFit.Items.Count - 2 Then AllFits.RemoveAt(AllFits.Count - 1)
        End Try
        cmdAddFit.Enabled = True

    End Sub

    Private Sub cmdClearPlot_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClearPlot.Click
        ' Keeps the two fixed items and removes every fit item; AllFits is emptied next so the
        ' combo and the list stay in step.
        While cmbCurrentFit.Items.Count > 2
            cmbCurrentFit.Items.RemoveAt(2)
        End While

        AllFits.Clear()
        ' Item 1 returns the form to add mode through cmbCurrentFit_SelectedIndexChanged.
        cmbCurrentFit.SelectedIndex = 1

        ' Only one subset, the raw data, is left.
        grfData.PeData.Subsets = 1 + AllFits.Count

    End Sub

    Private Sub cmdErrorClear_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdErrorClear.Click
        lstErrors.Items.Clear()
    End Sub

    Private Sub cmdLoadCSV_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdLoadCSV.Click
        Dim baseTitle As String = AssyTitle & RunningVersionFitUtil
        With New OpenFileDialog()
            .Title = "Open Raw Data File"
            .Filter = "CSV | *.csv"
            ' The dialog result is not checked; a cancelled dialog leaves FileName empty, which
            ' the next test skips.
            .ShowDialog(Me)
            If .FileName <> "" Then
                ' On success the raw data is plotted and the fit and plot buttons are enabled. On
                ' failure the title loses any file name.
                If LoadRawDataFile(.FileName) Then
                    Me.Text = baseTitle & " | " & .FileName
                    Call PlotData()
                    cmdAddFit.Enabled = True
                    cmdRedoFit.Enabled = True
                    cmdPlotOnly.Enabled = True
                Else
                    Me.Text = baseTitle
                End If
            End If
        End With
    End Sub

    Private Sub cmdParamMinus_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdParamMinus.Click
        ' gParamSets and cmbParamSet hold the same sets at the same indexes. The combo's
        ' SelectedIndex is read again after gParamSets shrinks, but it still holds the old
        ' selection because the combo has not changed yet.
        If cmbParamSet.SelectedIndex >= 0 And cmbParamSet.SelectedIndex < gParamSets.Count Then
            gParamSets.RemoveAt(cmbParamSet.SelectedIndex)
            cmbParamSet.Items.RemoveAt(cmbParamSet.SelectedIndex)
            ' Selecting item 0 applies that set to the grid through
            ' cmbParamSet_SelectedIndexChanged.
            If cmbParamSet.Items.Count > 0 Then cmbParamSet.SelectedIndex = 0
            StoreParamSets()
        End If
    End Sub

    Private Sub cmdParamPlus_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdParamPlus.Click
        Dim i As Integer
        ' The suggested alias is the current number of sets, "3" when three exist. Cancel or an
        ' empty answer adds nothing.
        Dim setText As String = InputBox("Please enter alias for argument set", "", CStr(cmbParamSet.Items.Count))
        If setText <> "" And Not curParamSet Is Nothing Then
            cmbParamSet.Items.Add(setText)
            ' Builds the same "alias,v1,v2,..." string that cmbParamSet_SelectedIndexChanged
            ' reads, taking column 1 of each row.
            For i = 0 To curParamSet.Rows.Count - 1
                setText = setText & "," & curParamSet.Rows(i).Item(1).ToString
            Next
            gParamSets.Add(setText)
            cmbParamSet.SelectedIndex = cmbParamSet.Items.Count - 1
            StoreParamSets()
        End If
    End Sub

    ''' <summary>
    ''' For a fit item, stores the grid's parameters on the fit, calls ChartFunction rather than
    ''' CalculateFit, and redraws that fit's subset. Items 0 and 1 do nothing.
    ''' </summary>
    Private Sub cmdPlotOnly_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdPlotOnly.Click
        Dim yv As Single() = Nothing
        Dim mfit As clsFit
        Dim sw As New Stopwatch
        Try
            sw.Restart()
            If cmbCurrentFit.SelectedIndex < 2 Then Exit Sub
            mfit = AllFits(cmbCurrentFit.SelectedIndex - 2)
            mfit.Parameters = curParamSet
            sw.Restart()
            mfit.ChartFunction()
            lblTestTime.Text = CStr(sw.ElapsedMilliseconds)
            mfit.GetFittedYData(yv)
            PlotFit(CShort(cmbCurrentFit.SelectedIndex - 2), yv)
            grdFitParams.DataSource = Nothing
            grdFitParams.DataSource = curParamSet
        Catch ex As Exception
            Call ExceptionHandler("cmdPlotOnly", ex, ErrModID)
        End Try
    End Sub

    ''' <summary>
    ''' Works like cmdPlotOnly_Click but runs CalculateFit again, starting from the grid's
    ''' parameters, and times it. The button is disabled while it runs.
    ''' </summary>
    Private Sub cmdRedoFit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdRedoFit.Click
        Dim yv As Single() = Nothing
        Dim mfit As clsFit
        Dim sw As New Stopwatch
        cmdRedoFit.Enabled = False
        Try
            If cmbCurrentFit.SelectedIndex < 2 Then Exit Sub
            mfit = AllFits(cmbCurrentFit.SelectedIndex - 2)
            mfit.Parameters = curParamSet
            sw.Restart()
            mfit.CalculateFit(chkApproxJacob.Checked)
            lblTestTime.Text = CStr(sw.ElapsedMilliseconds)
            mfit.GetFittedYData(yv)
            PlotFit(cmbCurrentFit.SelectedIndex - 2, yv)
            grdFitParams.Refresh()
        Catch ex As Exception
            Call ExceptionHandler("cmdRedoFit", ex, ErrModID)
        End Try
        cmdRedoFit.Enabled = True
    End Sub

    Private Sub cmdResetPlot_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdResetPlot.Click
        grfData.PeFunction.ReinitializeResetImage()
        grfData.Invalidate()
    End Sub

    ''' <summary>
    ''' Writes one CSV with four parts: a header of units and fit aliases; one row per raw point
    ''' with X, Y and each fit's fitted Y; a blank line; then column 2 of each fit's parameter
    ''' table. The parameter block is shifted two columns right so each value sits under its fit.
    ''' Every line ends in a comma.
    ''' </summary>
    Private Sub cmdSave_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSave.Click
        Dim i, j, maxparams As Integer
        Dim outstr As String
        Dim yv As Single() = Nothing
        Dim FitVals(,) As Single
        Dim outf As Integer
        Dim paramlist(,) As String
        With New SaveFileDialog()
            Try
                .Title = "Open Raw Data File"
                .Filter = "CSV | *.csv"
                .ShowDialog()
                If .FileName <> "" Then
                    outf = FreeFile()
                    FileOpen(outf, .FileName, OpenMode.Output)

                    'Create array to store all fit data
                    ReDim FitVals(UBound(XData), AllFits.Count)
                    ' Print Headers
                    outstr = XUnits & "," & YUnits & ","
                    ' Column 0 of FitVals stays unused, and fit i goes to column 1 + i, one value
                    ' per raw point. Each fit's Y array therefore needs at least as many points as
                    ' XData.
                    For i = 0 To AllFits.Count - 1
                        outstr = outstr & AllFits(i).FitAlias & ","
                        AllFits(i).GetFittedYData(yv)
                        For j = 0 To UBound(XData)
                            FitVals(j, 1 + i) = yv(j)
                        Next
                    Next
                    PrintLine(outf, outstr)

                    ' Print Data
                    For i = 0 To UBound(XData)
                        outstr = XData(i) & "," & YData(i) & ","
                        For j = 1 To UBound(FitVals, 2)
                            outstr = outstr & FitVals(i, j) & ","
                        Next
                        PrintLine(outf, outstr)
                    Next i
                    PrintLine(outf, "")

                    ' Print Params
                    maxparams = 0
                    ' maxparams is the highest row index across all fits, so paramlist has one row
                    ' per parameter of the longest table. With tables of 3 and 2 rows it is 2; the
                    ' shorter fit's row 2 stays Nothing and prints as an empty field: ",,a3,,".
                    For i = 0 To AllFits.Count - 1
                        If maxparams < AllFits(i).Parameters.Rows.Count - 1 Then
                            maxparams = AllFits(i).Parameters.Rows.Count - 1
                        End If
                    Next
                    ReDim paramlist(maxparams, AllFits.Count - 1)
                    For i = 0 To AllFits.Count - 1
                        For j = 0 To AllFits(i).Parameters.Rows.Count - 1
                            paramlist(j, i) = AllFits(i).Parameters.Rows(j).Item(2).ToString
                        Next j
                    Next i

                    For j = 0 To UBound(paramlist)
                        outstr = ",,"
                        For i = 0 To UBound(paramlist, 2)
                            outstr = outstr & paramlist(j, i) & ","
                        Next
                        PrintLine(outf, outstr)
                    Next j
                    ' outf is zeroed after a normal close, so the Finally block only closes a file
                    ' left open by an exception.
                    FileClose(outf)
                    outf = 0
                End If
            Catch ex As Exception
                Call ExceptionHandler("cmdSave", ex, ErrModID)
            Finally
                If outf <> 0 Then
                    FileClose(outf)
                End If
            End Try
        End With
    End Sub

    Private Sub frmFit_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim i As Integer
        Try
            grdFitParams.AutoGenerateColumns = False
            ' The version comes from the file version of the executing assembly.
            Dim info As FileVersionInfo = FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly().Location)
            RunningVersionFitUtil = info.FileMajorPart & "." & info.FileMinorPart & "." & info.FileBuildPart
            curParamSet = InitParamTable()

            Me.Text = AssyTitle & " | " & RunningVersionFitUtil

            txtDelaymS.Text = CStr(gStepDelaymS)

            cmbFitType.Items.Clear()
            ' Combo items follow gModels order, so cmbFitType.SelectedIndex indexes gModels
            ' directly.
            For i = 0 To gModels.Count - 1
                cmbFitType.Items.Add(gModels.Item(i).ID)
            Next

            With grfData
                .PeString.MainTitle = ""
                .PeData.X(0, -1) = 0
                .PeData.Y(0, -1) = 0
                .PePlot.Method = CType(8, SGraphPlottingMethod)
                .PeGrid.Configure.ManualScaleControlX = ManualScaleControl.None
                .PeGrid.Configure.ManualScaleControlY = ManualScaleControl.None
                .PeGrid.Configure.XAxisScaleControl = CType(1, ScaleControl)
                .PeGrid.Configure.XAxisScaleControl = CType(1, ScaleControl)
                .PeGrid.Configure.AutoMinMaxPadding = 1
                .PeData.SubsetByPoint = True
                .PeData.NullDataValueX = -1000000
                .PeData.NullDataValue = -1000000
                .PeLegend.Location = LegendLocation.Right
                .PeUserInterface.Allow.Customization = True
                .PeUserInterface.Allow.Zooming = AllowZooming.HorzAndVert
                .PeString.SubTitle = ""
                .PeColor.Text = Color.Black
                .PeConfigure.PrepareImages = True
                .PeConfigure.AntiAliasGraphics = True
                .PeConfigure.AntiAliasText = True
                .PeColor.Text = Color.Black
                .PeColor.Desk = Color.White

                .PeFunction.ReinitializeResetImage()
                .Invalidate()
            End With

            ' Setting these selections runs their handlers. Model 0 builds the first parameter
            ' table, then item 0 puts the form in add mode and binds the grid.
            cmbFitType.SelectedIndex = 0
            cmbCurrentFit.SelectedIndex = 0

            ' cmbParamSet shows only the alias before the first comma of each stored set, at the
            ' same index the set has in gParamSets.
            For i = 0 To gParamSets.Count - 1
                Dim s As String = gParamSets.Item(i).ToString
                Dim parray() As String = s.Split(","c)
                cmbParamSet.Items.Add(parray(0))
            Next
        Catch ex As Exception
            Call ExceptionHandler("frmLoad", ex, ErrModID)
        End Try
    End Sub

    ''' <summary>
    ''' Sets the point count from XData and puts the raw data into subset 0. Every subset shares
    ''' this point count, and fit subsets are added later by PlotFit.
    ''' </summary>
    Private Sub PlotData()
        With Me.grfData
            .PeData.ScaleForXData = 0
            .PeData.ScaleForYData = 0
            .PeData.Points = UBound(XData) + 1
            .PeData.Subsets = 1 + AllFits.Count
            .PeColor.SubsetColors(0) = Color.Black
            .PePlot.SubsetLineTypes(0) = CType(2, LineType)
            .PePlot.SubsetPointTypes(0) = CType(7, PointType)
            .PeString.SubsetLabels(0) = "RAW DATA"
            .PeString.XAxisLabel = XUnits
            .PeString.YAxisLabel = YUnits
            ' The data is written at offset 0, the start of subset 0; PlotFit writes at Points
            ' times the subset number.
            PEvsetEx(.PeSpecial.HObject, 2135, 0, UBound(XData) + 1, XData, 0)
            PEvsetEx(.PeSpecial.HObject, 2140, 0, UBound(YData) + 1, YData, 0)
            .PeData.AutoScaleData = False
            .PeLegend.SubsetsToLegend(-1) = 0
            .PeData.RandomSubsetsToGraph(-1) = 0
            .PeFunction.ReinitializeResetImage()
            .Invalidate()
        End With
    End Sub

    ''' <summary>
    ''' Draws fit FitNum as subset 1 + FitNum, reusing the raw XData as its X values. Chart data is
    ''' stored subset by subset with Points values each, so with 100 points fit 2 starts at offset
    ''' 300. Colors cycle through VividColors: with 8 entries, fit 9 reuses color 1.
    ''' </summary>
    Friend Sub PlotFit(ByVal FitNum As Integer, ByRef yv() As Single)
        With Me.grfData
            ' The chart is sized from AllFits on every call, so the fit must already be in the
            ' list.
            .PeData.Subsets = 1 + AllFits.Count
            .PeColor.SubsetColors(1 + FitNum) = VividColors(FitNum Mod (UBound(VividColors) + 1))
            .PePlot.SubsetLineTypes(1 + FitNum) = CType(10, LineType)
            .PePlot.SubsetPointTypes(1 + FitNum) = CType(73, PointType)
            .PeString.SubsetLabels(1 + FitNum) = AllFits(FitNum).FitAlias
            PEvsetEx(.PeSpecial.HObject, 2135, .PeData.Points * (1 + FitNum), UBound(XData) + 1, XData, 0)
            PEvsetEx(.PeSpecial.HObject, 2140, .PeData.Points * (1 + FitNum), UBound(yv) + 1, yv, 0)
            .PeData.ScaleForXData = 0
            .PeData.ScaleForYData = 0
            .PeData.AutoScaleData = False
            .PeLegend.SubsetsToLegend(-1) = 0
            .PeData.RandomSubsetsToGraph(-1) = 0
            .PeFunction.ReinitializeResetImage()
            .Invalidate()
        End With
    End Sub

    ''' <summary>
    ''' Closes the debug log if it is open and clears the step-plot flag. Cancel is read and written
    ''' back unchanged, so this handler never blocks closing.
    ''' </summary>
    Private Sub frmFit_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim Cancel As Boolean = eventArgs.Cancel
        Dim UnloadMode As System.Windows.Forms.CloseReason = eventArgs.CloseReason

        If gDebugLogFile <> 0 Then FileClose(gDebugLogFile)
        gPlotEachStep = False

        eventArgs.Cancel = Cancel
    End Sub

    Private Sub txtDelaymS_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtDelaymS.Leave
        ' Empty or non-numeric text leaves the delay as it is, and the box shows it again.
        Dim delay As Single
        If Single.TryParse(txtDelaymS.Text, delay) Then gStepDelaymS = delay Else txtDelaymS.Text = CStr(gStepDelaymS)
    End Sub

End Class
