' Stand-in for the host program (Quasi97), written from its callers (the add-ins' start-up code,
' control panels and tests): a parameter set (clsParameterSet), the stress lists of a test
' (clsStress, which has no stress items here) and the host's database helpers (ADOUtils: the host
' stand-in has no database).
Imports System.Data.OleDb
Imports System.Text.RegularExpressions

''' <summary>
''' A named set of parameters shared by tests (its TestID is its name). A parameter is a value or a
''' formula of x, x being a result of a test setup; a custom parameter is one of its keywords.
''' </summary>
Public Class clsParameterSet
    Inherits clsQSTTestNET

    ''' <summary>One parameter of the set.</summary>
    Public Class paramItem
        Public Property ParamName As String = ""
        ''' <summary>A number, or a formula of x (the linked result), or (custom) one of FormulaKeywords.</summary>
        Public Property FormulaOrValue As String = ""
        Public Property Registered As Boolean
        ''' <summary>The test, setup and result x stands for.</summary>
        Public Property TestID As String = ""
        Public Property TestSetup As Short
        Public Property ResultID As String = ""
        ''' <summary>The choices of a custom parameter.</summary>
        Public Property FormulaKeywords As String()
    End Class

    Public ReadOnly Property ParamList As New List(Of paramItem)
    Public ReadOnly Property CustomList As New List(Of paramItem)
    ''' <summary>The tests' parameters that may be left empty (registered by the tests).</summary>
    Public ReadOnly Property NullableParams As New List(Of clsTestParam)
    ''' <summary>The host's parameters, where x finds its test (set when the set is registered).</summary>
    Friend Property Host As QuasiParameters

    Public Overrides ReadOnly Property TestID As String
        Get
            Return UserName
        End Get
    End Property

    ''' <summary>The values are read again from the setup (none here, the values stay) and RestoreParams is raised.</summary>
    Public Overrides Sub RestoreParameters()
        RaiseRestoreParams()
    End Sub

    Public Sub RegisterNullableParams(ByVal params As List(Of clsTestParam))
        For Each p In params.Where(Function(x) x.AllowNull)
            If Not NullableParams.Contains(p) Then NullableParams.Add(p)
            p.ParamSet = Me
        Next
    End Sub

    Private Function Item(ByVal name As String) As paramItem
        Return ParamList.Concat(CustomList).FirstOrDefault(Function(p) String.Equals(p.ParamName, name, StringComparison.OrdinalIgnoreCase))
    End Function

    ''' <summary>The position of a custom parameter's value among its keywords (-1 if none).</summary>
    Public Function GetCustomParamInteger(ByVal name As String) As Integer
        Dim p As paramItem = Item(name)
        If p Is Nothing OrElse p.FormulaKeywords Is Nothing Then Return -1
        Return Array.FindIndex(p.FormulaKeywords, Function(k) String.Equals(k, p.FormulaOrValue, StringComparison.OrdinalIgnoreCase))
    End Function

    ''' <summary>Sets a custom parameter to its keyword number value.</summary>
    Public Sub setCustomParamInteger(ByVal name As String, ByVal value As Integer)
        Dim p As paramItem = Item(name)
        p.FormulaOrValue = p.FormulaKeywords(value)
    End Sub

    ''' <summary>
    ''' The value of a parameter: a custom one gives its keyword number; otherwise the number, or the
    ''' formula with x replaced by the linked result of the newest run of its test setup. Nothing
    ''' when the parameter is missing or x has no value yet.
    ''' </summary>
    Public Function GetCurrentValue(ByVal name As String) As Object
        Dim p As paramItem = Item(name)
        If p Is Nothing Then Return Nothing
        If CustomList.Contains(p) Then Return GetCustomParamInteger(name)
        Dim formula As String = p.FormulaOrValue.Trim()
        If IsNumeric(formula) Then Return CDbl(formula)
        If Regex.IsMatch(formula, "\bx\b", RegexOptions.IgnoreCase) Then
            Dim x As Object = LinkedResult(p)
            If x Is Nothing OrElse Not IsNumeric(x) Then Return Nothing
            formula = Regex.Replace(formula, "\bx\b", CDbl(x).ToString("R", Globalization.CultureInfo.InvariantCulture), RegexOptions.IgnoreCase)
        End If
        Return CDbl(New DataTable().Compute(formula, ""))
    End Function

    Private Function LinkedResult(ByVal p As paramItem) As Object
        If Host Is Nothing Then Return Nothing
        Dim t As clsQSTTestNET = Host.Test(p.TestID, p.TestSetup)
        If t Is Nothing OrElse t.colResults.Count = 0 Then Return Nothing
        Return t.colResults(0).GetResult(p.ResultID)
    End Function

    Public Sub Dispose()
        ParamList.Clear()
        CustomList.Clear()
        NullableParams.Clear()
        Host = Nothing
    End Sub
End Class

''' <summary>The stress items a test runs at the points of its run: the host stand-in has none.</summary>
Public Class clsStress
    ''' <summary>The points of a run at which stress items run.</summary>
    Public Enum StressMode As Short
        PreTest = 1
        PostTest = 2
        PostSetup = 3
    End Enum

    ''' <summary>The same points as some tests name them: before the run, after its set-up, at its end.</summary>
    Public Enum eCallPoint As Short
        atBefore = StressMode.PreTest
        atAfter = StressMode.PostSetup
        atForever = StressMode.PostTest
    End Enum

    Public Property ID As String = "Stress"
    Public Property OwnerTestID As String = ""
    Public Property OwnerSetupNumber As Short
    ''' <summary>Run the stress items on both channels.</summary>
    Public Property EnableDualChannel As Boolean
    ''' <summary>The stress items (none).</summary>
    Public ReadOnly Property StressItems As IList(Of String) = New List(Of String)().AsReadOnly()

    Public Function HasEnabledStressItems() As Boolean
        Return StressItems.Count > 0
    End Function

    ''' <summary>Runs the stress items of a point of the run (StressTest): there are none.</summary>
    Public Sub RunStress(ByVal point As Integer)
    End Sub

    Public Sub RunStress2(ByVal point As StressMode)
        RunStress(point)
    End Sub

    Public Sub SetDBase(ByVal NewDBase As String, Optional ByVal voidParam As Object = Nothing)
    End Sub

    Public Sub RestoreParameters(ByVal TestID As String, ByVal Setup As Short)
    End Sub

    Public Sub StoreParametersNew(ByVal TestID As String, ByVal Setup As Short)
    End Sub

    Public Sub DeleteStressFromDB()
    End Sub

    ''' <summary>The stress list editor: says the list is empty.</summary>
    Public Sub ShowForm()
        MessageBox.Show("No stress items: the host stand-in has none to add.", ID & " - " & OwnerTestID & " setup " & OwnerSetupNumber)
    End Sub
End Class

''' <summary>The host's setup database helpers; the host stand-in has no database.</summary>
Public Module ADOUtils
    ''' <summary>True when the database of conn has the table: no database, so False.</summary>
    Public Function TableExists(ByVal conn As OleDbConnection, ByVal table As String) As Boolean
        Return False
    End Function

    ''' <summary>Brings the setup file's tables up to the add-in's template database: no database, nothing to do.</summary>
    Public Sub SynchronizeDatabases(ByVal templateDB As String, ByVal setupFile As String)
    End Sub
End Module
