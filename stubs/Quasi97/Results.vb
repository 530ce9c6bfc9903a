' Stand-in for the host program (Quasi97), written from its callers (the add-ins' test classes and
' forms): the results of a test run. A ResultNet holds the run's raw data (Data, columns as the
' test makes them), its results (Results: one row per result, its statistics and one value column
' per cycle C1, C2, ...), the parameters it ran with and its run information. CalcStats fills the
' statistics from the values, as the host computes them.

''' <summary>The results of one test run.</summary>
Public Class ResultNet
    ''' <summary>Statistics columns 1..7 of Results, in this order.</summary>
    Public Shared ReadOnly StatNames() As String = {"AVG", "MAX", "MIN", "RNG", "STD", "COV", "COD"}
    Private Const FirstValueColumn As Integer = 8

    ''' <summary>The raw data; the test makes its columns.</summary>
    Public ReadOnly Property Data As New DataTable("Data")
    ''' <summary>Name, AVG, MAX, MIN, RNG, STD, COV, COD, then the value of each cycle (C1, C2, ...).</summary>
    Public ReadOnly Property Results As New DataTable("Results")
    ''' <summary>The test's parameters at the run (Parameter, Value).</summary>
    Public ReadOnly Property Parameters As New DataTable("Parameters")
    ''' <summary>Run information (Item, Value).</summary>
    Public ReadOnly Property Info As New DataTable("Info")
    ''' <summary>Values equal to this are left out of the statistics unless UseAllDataValues.</summary>
    Public Property DataValueToIgnore As Single
    Public Property UseAllDataValues As Boolean = True

    Public Sub New()
        Results.Columns.Add("Name", GetType(String))
        For Each s In StatNames
            Results.Columns.Add(s, GetType(Object))
        Next
        Results.Columns.Add("C1", GetType(Object))
        Parameters.Columns.Add("Parameter", GetType(String))
        Parameters.Columns.Add("Value", GetType(String))
        Info.Columns.Add("Item", GetType(String))
        Info.Columns.Add("Value", GetType(String))
    End Sub

    ''' <summary>Records the value of each parameter.</summary>
    Public Sub AddParameters(ByVal params As IEnumerable(Of clsTestParam))
        For Each p In params
            Parameters.Rows.Add(p.Name, p.Value)
        Next
    End Sub

    ''' <summary>Records the stress items of a stress list (the host stand-in has none).</summary>
    Public Sub AddStressParameters(ByVal stress As clsStress, ByVal id As String)
        For Each item In stress.StressItems
            Parameters.Rows.Add(id & ": " & item, "")
        Next
    End Sub

    ''' <summary>Sets result name of the given cycle (from 1) to value; the row is added when new.</summary>
    Public Sub AddResult(ByVal name As String, ByVal value As Object, Optional ByVal cycle As Integer = 1, Optional ByVal systemResult As Boolean = False)
        Dim col As String = "C" & Math.Max(cycle, 1)
        If Not Results.Columns.Contains(col) Then Results.Columns.Add(col, GetType(Object))
        Dim row As DataRow = ResultRow(name)
        If row Is Nothing Then
            row = Results.NewRow()
            row(0) = name
            Results.Rows.Add(row)
        End If
        row(col) = value
        row(1) = value
    End Sub

    Public Sub AddResult2(ByVal name As String, ByVal value As Object, Optional ByVal cycle As Integer = 1, Optional ByVal systemResult As Boolean = False)
        AddResult(name, value, cycle, systemResult)
    End Sub

    ''' <summary>The value (AVG) of a result; Nothing if there is no such result.</summary>
    Public Function GetResult(ByVal name As String) As Object
        Dim row As DataRow = ResultRow(name)
        Return If(row Is Nothing OrElse IsDBNull(row(1)), Nothing, row(1))
    End Function

    ''' <summary>The recorded value of a parameter (by the name the grid shows); Nothing if not recorded.</summary>
    Public Function GetParameter(ByVal name As String) As String
        For Each r As DataRow In Parameters.Rows
            If String.Equals(CStr(r(0)), name, StringComparison.OrdinalIgnoreCase) Then Return CStr(r(1))
        Next
        Return Nothing
    End Function

    Private Function ResultRow(ByVal name As String) As DataRow
        For Each r As DataRow In Results.Rows
            If String.Equals(CStr(r(0)), name, StringComparison.OrdinalIgnoreCase) Then Return r
        Next
        Return Nothing
    End Function

    ''' <summary>The values of Data column idx (non-numeric entries as 0).</summary>
    Public Function GetDataColumn(ByVal idx As Integer) As Single()
        Return Data.Rows.Cast(Of DataRow)().Select(Function(r) If(IsNumeric(r(idx)), CSng(r(idx)), 0.0F)).ToArray()
    End Function

    ''' <summary>Records the run information: test, time taken (s), the host's info.</summary>
    Public Sub AddInfo(ByVal test As clsQSTTestNET, ByVal seconds As Single, ByVal curInfo As String)
        Info.Rows.Clear()
        Info.Rows.Add("Test", test.TestID & "." & test.UserName)
        Info.Rows.Add("Setup", test.Setup.ToString())
        Info.Rows.Add("Date", DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss"))
        Info.Rows.Add("Test Time (s)", seconds.ToString("0.000"))
        If curInfo <> "" Then Info.Rows.Add("Info", curInfo)
    End Sub

    Public Sub AddInfo2(ByVal test As clsQSTTestNET, ByVal seconds As Single, ByVal curInfo As String)
        AddInfo(test, seconds, curInfo)
    End Sub

    ''' <summary>
    ''' Fills the statistics of Results. "Data": result row i from Data column i + StrtCol (each
    ''' value of the column counts); "Result": each row from its cycle values C1, C2, ...  A row
    ''' whose values are not all numbers gets its distinct texts joined by "_" instead.
    ''' </summary>
    Public Sub CalcStats(ByVal source As String, Optional ByVal StrtCol As Integer = 1)
        If String.Equals(source, "Data", StringComparison.OrdinalIgnoreCase) Then
            For i As Integer = 0 To Math.Min(Results.Rows.Count, Data.Columns.Count - StrtCol) - 1
                Dim col As Integer = i + StrtCol
                FillStats(Results.Rows(i), Data.Rows.Cast(Of DataRow)().Select(Function(r) r(col)))
                If Not IsDBNull(Results.Rows(i)(1)) Then Results.Rows(i)(FirstValueColumn) = Results.Rows(i)(1)
            Next
        Else
            For Each row As DataRow In Results.Rows
                FillStats(row, Enumerable.Range(FirstValueColumn, Results.Columns.Count - FirstValueColumn).Select(Function(c) row(c)))
            Next
        End If
    End Sub

    ''' <summary>fromData True: as CalcStats("Data", StrtCol); False (what the add-ins pass, after results per cycle): as CalcStats("Result").</summary>
    Public Sub CalcStats2(ByVal fromData As Boolean, ByVal StrtCol As Integer)
        CalcStats(If(fromData, "Data", "Result"), StrtCol)
    End Sub

    Private Sub FillStats(ByVal row As DataRow, ByVal values As IEnumerable(Of Object))
        Dim present = values.Where(Function(v) v IsNot Nothing AndAlso Not IsDBNull(v) AndAlso CStr(v) <> "").ToList()
        If present.Count = 0 Then Exit Sub
        If present.Any(Function(v) Not IsNumeric(v)) Then
            Dim text As String = String.Join("_", present.Select(Function(v) CStr(v)).Distinct())
            For c As Integer = 1 To StatNames.Length
                row(c) = text
            Next
            Exit Sub
        End If
        Dim nums = present.Select(Function(v) CDbl(v)).Where(Function(v) UseAllDataValues OrElse v <> DataValueToIgnore).ToList()
        If nums.Count = 0 Then
            For c As Integer = 1 To StatNames.Length
                row(c) = 0.0
            Next
            Exit Sub
        End If
        Dim avg As Double = nums.Average(), mx As Double = nums.Max(), mn As Double = nums.Min()
        Dim std As Double = If(nums.Count > 1, Math.Sqrt(nums.Sum(Function(v) (v - avg) ^ 2) / (nums.Count - 1)), 0.0)
        row(1) = avg : row(2) = mx : row(3) = mn : row(4) = mx - mn : row(5) = std
        row(6) = If(avg <> 0, std / avg, 0.0)
        row(7) = If(avg <> 0, (mx - mn) / avg, 0.0)
    End Sub
End Class

''' <summary>The name of one result a test gives.</summary>
Public Class ResultName
    Public Property ResultID As String
    ''' <summary>A result measured on the head (graded and normalised per head).</summary>
    Public Property HeadResult As Boolean = True
    ''' <summary>A result of the system rather than of the head.</summary>
    Public Property SystemResult As Boolean

    Public Sub New(ByVal id As String)
        ResultID = id
    End Sub
End Class

''' <summary>A result, as grading and fail-on limits name its statistic.</summary>
Public Class Result
    ''' <summary>The statistics of a result (their column in ResultNet.Results).</summary>
    Public Enum ResultStats As Short
        AVG = 1
        MAX = 2
        MIN = 3
        RNG = 4
        STD = 5
        COV = 6
        COD = 7
    End Enum
End Class

''' <summary>
''' The results a test reports: its native results (the data columns it measures), which the user
''' may switch off (ucResultDefinition). The host stand-in keeps the choice for the session.
''' </summary>
Public Class clsResultsDefinition
    ''' <summary>One native result and whether it is reported.</summary>
    Public Class ResultItem
        Public Property Name As String
        Public Property Enabled As Boolean = True
    End Class

    Public ReadOnly Property NativeResults As New List(Of ResultItem)
    Public Property OwnerTestID As String = ""
    Public Property OwnerSetupNumber As Short

    ''' <summary>Each public String field and property of nameHolder names a native result.</summary>
    Public Sub RegisterAllNativeResults(ByVal nameHolder As Object)
        For Each n As String In clsQSTTestNET.ResultNamesOf(nameHolder)
            If Not NativeResults.Any(Function(r) r.Name = n) Then NativeResults.Add(New ResultItem With {.Name = n})
        Next
    End Sub

    ''' <summary>Adds native result name (value at cycle) to rslt when it is reported.</summary>
    Public Sub AddNativeResult(ByVal rslt As ResultNet, ByVal name As String, ByVal value As Object, ByVal cycle As Integer, ByVal customFormula As Object)
        Dim item As ResultItem = NativeResults.FirstOrDefault(Function(r) r.Name = name)
        If item Is Nothing OrElse item.Enabled Then rslt.AddResult(name, value, cycle)
    End Sub

    ''' <summary>The names of the reported results.</summary>
    Public Sub FillColResultNames(ByVal names As List(Of ResultName))
        names.Clear()
        For Each r In NativeResults.Where(Function(x) x.Enabled)
            names.Add(New ResultName(r.Name))
        Next
    End Sub

    ''' <summary>The choice is not stored: the host stand-in has no setup database.</summary>
    Public Sub SetDBase(ByVal NewDBase As String)
    End Sub

    Public Sub RestoreParameters()
    End Sub

    Public Sub StoreParameters()
    End Sub
End Class
