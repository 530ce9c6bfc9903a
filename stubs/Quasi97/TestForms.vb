' Stand-in for the host program (Quasi97), written from its callers (the add-ins' test forms and
' their designers): the base forms of the tests and the host's small grid helpers. A test form
' shows the test's parameters (grdTestParam, or the form's own panel), its chart (grfdata) and the
' newest results (grdStats, grdInfo); the host creates it by its registered name and calls
' RunTimeInit with the test, after which the form follows the test's events.
Imports Gigasoft.ProEssentials
Imports Gigasoft.ProEssentials.Enums

''' <summary>Base of the test forms with a chart.</summary>
Public Class ucGenericTestForm
    Inherits UserControl

    ''' <summary>Chooses the plotting method of data column col of result set row (ColResultsCount).</summary>
    Public Delegate Function PlottingMethodDelegate(ByVal row As Integer, ByVal col As Integer) As SGraphPlottingMethods

    ''' <summary>Left: info and chart (pnlInfoPlot); right: parameters over results (pnlParamResult).</summary>
    Public WithEvents pnlMain As New SplitContainer With {.Dock = DockStyle.Fill}
    Public WithEvents pnlInfoPlot As New SplitContainer With {.Dock = DockStyle.Fill, .Orientation = Orientation.Horizontal}
    Public WithEvents pnlParamResult As New SplitContainer With {.Dock = DockStyle.Fill, .Orientation = Orientation.Horizontal}
    Public WithEvents tbResults As New TabControl With {.Dock = DockStyle.Fill}
    Public WithEvents grdTestParam As New DataGridView With {.Dock = DockStyle.Fill}
    Public WithEvents grdStats As New DataGridView With {.Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False}
    Public WithEvents grdInfo As New DataGridView With {.Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False}
    Public WithEvents grfdata As New Pesgo With {.Dock = DockStyle.Fill}
    ''' <summary>The context menu of the parameter area.</summary>
    Public contextMenuParams As New ContextMenuStrip
    ''' <summary>Called by the host when the form becomes the current one.</summary>
    Public Activate As MethodInvoker
    Public GetPlottingMethod As PlottingMethodDelegate
    ''' <summary>False after the chart was changed and not yet redrawn.</summary>
    Public grfDataRefreshed As Boolean
    Public Property OwnerTestKey As String = ""

    Private WithEvents test As clsQSTTestNET

    Public Sub New()
        MyBase.New()
        grdTestParam.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
        grdTestParam.AllowUserToAddRows = False
        grdTestParam.ContextMenuStrip = contextMenuParams
        pnlParamResult.Panel1.Controls.Add(grdTestParam)
        Dim page As New TabPage("Results")
        page.Controls.Add(grdStats)
        tbResults.TabPages.Add(page)
        pnlParamResult.Panel2.Controls.Add(tbResults)
        pnlInfoPlot.Panel1.Controls.Add(grdInfo)
        pnlInfoPlot.Panel2.Controls.Add(grfdata)
        ' The run information keeps a strip of its own; the chart takes the rest.
        pnlInfoPlot.Size = New Size(300, 500)
        pnlInfoPlot.SplitterDistance = 110
        pnlInfoPlot.FixedPanel = FixedPanel.Panel1
        pnlMain.Panel1.Controls.Add(pnlInfoPlot)
        pnlMain.Panel2.Controls.Add(pnlParamResult)
        Controls.Add(pnlMain)
        Size = New Size(900, 500)
    End Sub

    ''' <summary>The test the form shows.</summary>
    Public ReadOnly Property OwnerTestObject As clsQSTTestNET
        Get
            Return test
        End Get
    End Property

    ''' <summary>The host hands the form its test; the form shows its parameters and newest results.</summary>
    Public Overridable Sub RunTimeInit(ByRef OwnerTestptr As clsQSTTestNET)
        test = OwnerTestptr
        OwnerTestKey = OwnerTestptr.Key
        Text = OwnerTestptr.TestID & "." & OwnerTestptr.UserName
        grdTestParam.DataSource = OwnerTestptr.colParameters
        If OwnerTestptr.colResults.Count > 0 Then test_NewResultsAvailable({0})
    End Sub

    ''' <summary>
    ''' Plots data column colIDX (against column 0) of result set colResults(Count - ColResultsCount)
    ''' as subset subsnum (-1: one subset per column and result set); DataPointNum -1 plots every row.
    ''' </summary>
    Public Overridable Sub AddSubset(ByVal ColResultsCount As Integer, ByVal colIDX As Integer, Optional ByVal DataPointNum As Integer = -1, Optional ByVal subsnum As Short = -1)
        If test Is Nothing Then Exit Sub
        Dim idx As Integer = test.colResults.Count - ColResultsCount
        If idx < 0 OrElse idx >= test.colResults.Count Then Exit Sub
        Dim data As DataTable = test.colResults(idx).Data
        If colIDX < 1 OrElse colIDX >= data.Columns.Count Then Exit Sub
        Dim s As Integer = If(subsnum >= 0, subsnum, (ColResultsCount - 1) * (data.Columns.Count - 1) + colIDX - 1)
        With grfdata
            If s >= .PeData.Subsets Then .PeData.Subsets = s + 1
            If data.Rows.Count > .PeData.Points Then .PeData.Points = data.Rows.Count
            For p As Integer = 0 To .PeData.Points - 1
                If DataPointNum >= 0 AndAlso p <> DataPointNum Then Continue For
                Dim inData As Boolean = p < data.Rows.Count AndAlso IsNumeric(data.Rows(p)(0)) AndAlso IsNumeric(data.Rows(p)(colIDX))
                .PeData.X(s, p) = If(inData, CDbl(data.Rows(p)(0)), .PeData.NullDataValueX)
                .PeData.Y(s, p) = If(inData, CDbl(data.Rows(p)(colIDX)), .PeData.NullDataValue)
            Next
            Dim cl As Color, lineType As Integer
            test.GetSeriesColor(ColResultsCount, colIDX, cl, lineType)
            .PePlot.SubsetColors(s) = cl
            .PeString.SubsetLabels(s) = data.Columns(colIDX).ColumnName
            If GetPlottingMethod IsNot Nothing Then .PePlot.Methods(s) = GetPlottingMethod(ColResultsCount, colIDX)
            .PeFunction.ReinitializeResetImage()
            .Invalidate()
        End With
        grfDataRefreshed = False
    End Sub

    ''' <summary>Draws the chart again from the result sets colResults(i), i in rslist: each data column.</summary>
    Protected Overridable Sub ShowSubsets(ByVal rslist() As Integer)
        grfdata.PeData.Subsets = 0
        grfdata.PeData.Points = 0
        For Each i In rslist
            If i < 0 OrElse i >= test.colResults.Count Then Continue For
            For c As Integer = 1 To test.colResults(i).Data.Columns.Count - 1
                AddSubset(test.colResults.Count - i, c)
            Next
        Next
    End Sub

    Private Sub test_NewDataAvailable(ByVal ColResultsCount As Integer, ByVal colIDX As Integer, ByVal DataPointNum As Integer, ByVal subsnum As Integer) Handles test.NewDataAvailable
        AddSubset(ColResultsCount, colIDX, DataPointNum, CShort(subsnum))
    End Sub

    Private Sub test_NewResultsAvailable(ByVal rslist() As Integer) Handles test.NewResultsAvailable
        If rslist.Length = 0 OrElse rslist(0) < 0 OrElse rslist(0) >= test.colResults.Count Then Exit Sub
        grdStats.DataSource = test.colResults(rslist(0)).Results
        grdInfo.DataSource = test.colResults(rslist(0)).Info
        clsQSTTestNET.RefreshStatColumns(grdStats, test.StatsToHide)
    End Sub

    Private Sub test_NewInfoAvailable() Handles test.NewInfoAvailable
        If test.colResults.Count > 0 Then grdInfo.DataSource = test.colResults(0).Info
    End Sub

    Private Sub test_ResultsCleared(ByVal doRefreshPlot As Boolean) Handles test.ResultsCleared
        grdStats.DataSource = Nothing
        grdInfo.DataSource = Nothing
        grfdata.PeData.Subsets = 0
        grfdata.PeData.Points = 0
        grfdata.Invalidate()
    End Sub

    Private Sub ucGenericTestForm_Disposed(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Disposed
        test = Nothing
    End Sub
End Class

''' <summary>Base of the test forms without a chart.</summary>
Public Class ucGenericNoGraph
    Inherits UserControl

    ''' <summary>Top: run information; bottom: parameters (pnlParamSplit) beside results (tbResults).</summary>
    Public WithEvents pnlMain As New SplitContainer With {.Dock = DockStyle.Fill, .Orientation = Orientation.Horizontal}
    Public WithEvents pnlParamResultSplit As New SplitContainer With {.Dock = DockStyle.Fill}
    Public WithEvents pnlParamSplit As New TableLayoutPanel With {.Dock = DockStyle.Fill, .ColumnCount = 1, .RowCount = 1}
    Public WithEvents tbResults As New TabControl With {.Dock = DockStyle.Fill}
    Public WithEvents grdTestParam As New DataGridView With {.Dock = DockStyle.Fill}
    Public WithEvents grdStats As New DataGridView With {.Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False}
    Public WithEvents grdInfo As New DataGridView With {.Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False}
    Public Activate As MethodInvoker
    Public Property OwnerTestKey As String = ""

    Private WithEvents test As clsQSTTestNET

    Public Sub New()
        MyBase.New()
        grdTestParam.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
        grdTestParam.AllowUserToAddRows = False
        pnlParamSplit.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 100))
        pnlParamSplit.RowStyles.Add(New RowStyle(SizeType.Percent, 100))
        pnlParamSplit.Controls.Add(grdTestParam, 0, 0)
        Dim page As New TabPage("Results")
        page.Controls.Add(grdStats)
        tbResults.TabPages.Add(page)
        pnlParamResultSplit.Panel1.Controls.Add(pnlParamSplit)
        pnlParamResultSplit.Panel2.Controls.Add(tbResults)
        pnlMain.Panel1.Controls.Add(grdInfo)
        pnlMain.Panel2.Controls.Add(pnlParamResultSplit)
        Controls.Add(pnlMain)
        Size = New Size(900, 500)
    End Sub

    Public ReadOnly Property OwnerTestObject As clsQSTTestNET
        Get
            Return test
        End Get
    End Property

    Public Overridable Sub RunTimeInit(ByRef OwnerTestptr As clsQSTTestNET)
        test = OwnerTestptr
        OwnerTestKey = OwnerTestptr.Key
        Text = OwnerTestptr.TestID & "." & OwnerTestptr.UserName
        If OwnerTestptr.colResults.Count > 0 Then test_NewResultsAvailable({0})
    End Sub

    Private Sub test_NewResultsAvailable(ByVal rslist() As Integer) Handles test.NewResultsAvailable
        If rslist.Length = 0 OrElse rslist(0) < 0 OrElse rslist(0) >= test.colResults.Count Then Exit Sub
        grdStats.DataSource = test.colResults(rslist(0)).Results
        grdInfo.DataSource = test.colResults(rslist(0)).Info
        clsQSTTestNET.RefreshStatColumns(grdStats, test.StatsToHide)
    End Sub

    Private Sub test_NewInfoAvailable() Handles test.NewInfoAvailable
        If test.colResults.Count > 0 Then grdInfo.DataSource = test.colResults(0).Info
    End Sub

    Private Sub test_ResultsCleared(ByVal doRefreshPlot As Boolean) Handles test.ResultsCleared
        grdStats.DataSource = Nothing
        grdInfo.DataSource = Nothing
    End Sub

    Private Sub ucGenericNoGraph_Disposed(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Disposed
        test = Nothing
    End Sub
End Class

''' <summary>
''' The host's form of a parameter set: each parameter with its value (a custom one chooses among its
''' keywords). A change is kept in the set; Restore restores the set (its RestoreParams handlers
''' apply the values).
''' </summary>
Public Class ucGenParamSet
    Inherits UserControl

    Private ReadOnly grid As New DataGridView With {.Dock = DockStyle.Fill, .AllowUserToAddRows = False, .AllowUserToDeleteRows = False, .RowHeadersVisible = False}
    Private ReadOnly btnRestore As New Button With {.Text = "Restore set", .Dock = DockStyle.Bottom}
    Private paramSet As clsParameterSet

    Public Sub New()
        grid.Columns.Add("Parameter", "Parameter")
        grid.Columns.Add("Value", "Value")
        grid.Columns(0).ReadOnly = True
        grid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
        Controls.Add(grid)
        Controls.Add(btnRestore)
        AddHandler grid.CellValueChanged, AddressOf grid_CellValueChanged
        AddHandler grid.CurrentCellDirtyStateChanged, Sub() If grid.IsCurrentCellDirty Then grid.CommitEdit(DataGridViewDataErrorContexts.Commit)
        AddHandler btnRestore.Click, Sub() paramSet.RestoreParameters()
        Size = New Size(420, 300)
    End Sub

    Public Sub RunTimeInit(ByRef OwnerTestptr As clsQSTTestNET)
        paramSet = CType(OwnerTestptr, clsParameterSet)
        Text = paramSet.TestID
        grid.Rows.Clear()
        For Each p In paramSet.ParamList.Concat(paramSet.CustomList)
            Dim r As Integer = grid.Rows.Add(p.ParamName, p.FormulaOrValue)
            If p.FormulaKeywords IsNot Nothing Then
                Dim cell As New DataGridViewComboBoxCell
                cell.Items.AddRange(p.FormulaKeywords)
                grid.Rows(r).Cells(1) = cell
                cell.Value = p.FormulaOrValue
            End If
            grid.Rows(r).Tag = p
        Next
    End Sub

    Private Sub grid_CellValueChanged(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs)
        If e.RowIndex < 0 OrElse e.ColumnIndex <> 1 Then Exit Sub
        Dim p As clsParameterSet.paramItem = CType(grid.Rows(e.RowIndex).Tag, clsParameterSet.paramItem)
        If p IsNot Nothing Then p.FormulaOrValue = CStr(grid.Rows(e.RowIndex).Cells(1).Value)
    End Sub
End Class

''' <summary>Customize Results: which native results of a test are reported.</summary>
Public Class ucResultDefinition
    Inherits UserControl

    Private ReadOnly grid As New DataGridView With {.Dock = DockStyle.Fill, .AllowUserToAddRows = False, .AllowUserToDeleteRows = False}
    Private owner As clsResultsDefinition

    Public Sub New()
        Controls.Add(grid)
    End Sub

    Public Property ownerObj As clsResultsDefinition
        Get
            Return owner
        End Get
        Set(ByVal value As clsResultsDefinition)
            owner = value
            grid.DataSource = New BindingSource With {.DataSource = value.NativeResults}
        End Set
    End Property
End Class

''' <summary>A text column whose editor suggests values (its Items).</summary>
Public Class clsDGVSuggestColumn
    Inherits DataGridViewTextBoxColumn

    Public Sub New()
        CellTemplate = New SuggestCell
    End Sub

    Private Class SuggestCell
        Inherits DataGridViewTextBoxCell

        Public Overrides ReadOnly Property EditType As Type
            Get
                Return GetType(dgvEditControl)
            End Get
        End Property

        Public Overrides Sub InitializeEditingControl(ByVal rowIndex As Integer, ByVal initialFormattedValue As Object, ByVal dataGridViewCellStyle As DataGridViewCellStyle)
            MyBase.InitializeEditingControl(rowIndex, initialFormattedValue, dataGridViewCellStyle)
            DataGridView.EditingControl.Text = CStr(If(initialFormattedValue, ""))
        End Sub
    End Class
End Class

''' <summary>The editor of a clsDGVSuggestColumn cell: free text with a list of suggestions.</summary>
Public Class dgvEditControl
    Inherits DataGridViewComboBoxEditingControl

    Public Sub New()
        DropDownStyle = ComboBoxStyle.DropDown
    End Sub
End Class

''' <summary>Pastes tab-separated text (Ctrl+V) into a grid from its current cell.</summary>
Public Class clsGridCopyPaste
    Private WithEvents grid As DataGridView

    Public Sub New(ByVal target As DataGridView)
        grid = target
    End Sub

    Private Sub grid_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles grid.KeyDown
        If Not (e.Control AndAlso e.KeyCode = Keys.V) OrElse grid.CurrentCell Is Nothing OrElse Not Clipboard.ContainsText() Then Exit Sub
        Dim lines() As String = Clipboard.GetText().TrimEnd(ControlChars.Cr, ControlChars.Lf).Split({vbCrLf, vbLf}, StringSplitOptions.None)
        For i As Integer = 0 To lines.Length - 1
            Dim r As Integer = grid.CurrentCell.RowIndex + i
            If r >= grid.RowCount Then Exit For
            Dim cells() As String = lines(i).Split(ControlChars.Tab)
            For j As Integer = 0 To cells.Length - 1
                Dim c As Integer = grid.CurrentCell.ColumnIndex + j
                If c < grid.ColumnCount AndAlso Not grid.Columns(c).ReadOnly Then grid.Rows(r).Cells(c).Value = cells(j)
            Next
        Next
        e.Handled = True
    End Sub
End Class
