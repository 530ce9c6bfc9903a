' Stand-in for the host program (Quasi97), written from its callers (the add-ins' test classes and
' start-up code, and the start examples/HostRun): the test framework. An add-in registers its test
' classes, forms, parameter sets and peripherals with QuasiParameters; the host creates the test
' objects and their forms by the names registered (case-insensitively, like ProgIDs), keeps every
' test object in its test list (TestShell) and runs them through TestShell.RunTestNET.
Imports System.ComponentModel
Imports System.Data.OleDb
Imports System.Reflection

''' <summary>Base class of the add-ins' .NET tests.</summary>
Public Class clsQSTTestNET
    ''' <summary>Channels of a two-channel test: the reader and the left/right pulser channel.</summary>
    Public Enum Channels As Short
        RD = 0
        ChanLeft = 0
        ChanRight = 1
    End Enum

    ''' <summary>colResults(colResults.Count - ColResultsCount) has new data in column colIDX (row DataPointNum, -1 all).</summary>
    Public Event NewDataAvailable(ByVal ColResultsCount As Integer, ByVal colIDX As Integer, ByVal DataPointNum As Integer, ByVal subsnum As Integer)
    ''' <summary>The results of colResults(i) for each i in rslist are complete.</summary>
    Public Event NewResultsAvailable(ByVal rslist() As Integer)
    Public Event NewInfoAvailable()
    Public Event ResultsCleared(ByVal doRefreshPlot As Boolean)
    ''' <summary>The parameters were restored (read again from the setup).</summary>
    Public Event RestoreParams()

    Private mvarCycles As Integer = 1

    ''' <summary>The test's parameters, as the host shows and logs them.</summary>
    Public ReadOnly Property colParameters As New List(Of clsTestParam)
    ''' <summary>The results of the runs, newest first.</summary>
    Public ReadOnly Property colResults As New List(Of ResultNet)
    ''' <summary>The names of the results the test gives.</summary>
    Public ReadOnly Property colResultNames As New List(Of ResultName)
    ''' <summary>Setup number of this test object among the tests of its TestID (from 1).</summary>
    Public Property Setup As Short
    ''' <summary>The key of this test object in the host's test list.</summary>
    Public Property Key As String = ""
    ''' <summary>The name the user gave this setup.</summary>
    Public Property UserName As String = ""
    Public Property AbortTest As Boolean
    ''' <summary>Names of the statistics columns the result grid hides.</summary>
    Public Property StatsToHide As New List(Of String)

    Public Overridable ReadOnly Property TestID() As String
        Get
            Return ""
        End Get
    End Property

    Public Overridable Sub RunTest()
    End Sub

    Public Overridable Sub StoreParameters()
    End Sub

    Public Overridable Sub RestoreParameters()
    End Sub

    Public Overridable Sub RemoveRecord()
    End Sub

    Public Overridable Sub SetDBase(ByRef NewDBase As String, Optional ByRef voidParam As Object = Nothing)
    End Sub

    Public Overridable ReadOnly Property ContainsGraph() As Short
        Get
            Return 0
        End Get
    End Property

    Public Overridable ReadOnly Property TestNotAvailable() As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overridable ReadOnly Property FeatureVector() As UInteger
        Get
            Return 0
        End Get
    End Property

    Public Overridable ReadOnly Property DualChannelCapable() As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overridable ReadOnly Property ContainsResultPerCycle() As Boolean
        Get
            Return False
        End Get
    End Property

    ''' <summary>The host's test list changed: TestUniqueKey was removed (Substitute replaces it).</summary>
    Public Overridable Sub QuasiTestsUpdated(ByRef TestUniqueKey As String, ByRef Substitute As String)
    End Sub

    Public Overridable Sub ClearResults(Optional ByVal doRefreshPlot As Boolean = False)
        colResults.Clear()
        RaiseResultsCleared(doRefreshPlot)
    End Sub

    ''' <summary>True when this test still needs the test TestUniqueKey (the host asks before removing it).</summary>
    Public Overridable Function TestActionPending(ByRef TestUniqueKey As String) As Boolean
        Return False
    End Function

    ''' <summary>The setups of this test stored in the database NewDBase.</summary>
    Public Overridable Function CheckRecords(ByVal NewDBase As String) As List(Of Short)
        Return GenericCheckRecords(NewDBase, "")
    End Function

    Public Overridable Property Cycles() As Integer
        Get
            Return mvarCycles
        End Get
        Set(ByVal value As Integer)
            mvarCycles = value
        End Set
    End Property

    ''' <summary>Colour and line type of data column dataColIDX of result Ridx in the chart.</summary>
    Public Overridable Sub GetSeriesColor(ByVal Ridx As Integer, ByVal dataColIDX As Integer, ByRef cl As Color, ByRef LineType As Integer)
        Dim palette() As Color = {Color.Blue, Color.Red, Color.Green, Color.DarkOrange, Color.Purple, Color.Teal, Color.Black}
        cl = palette((Math.Abs(Ridx) + Math.Max(dataColIDX - 1, 0)) Mod palette.Length)
        LineType = 0
    End Sub

    ''' <summary>Adds the value of each public String field and property of nameHolder to colResultNames.</summary>
    Public Sub RegisterResults(ByVal nameHolder As Object)
        For Each name As String In ResultNamesOf(nameHolder)
            colResultNames.Add(New ResultName(name))
        Next
    End Sub

    Public Sub RegisterResults2(ByVal nameHolder As Object)
        RegisterResults(nameHolder)
    End Sub

    Friend Shared Function ResultNamesOf(ByVal nameHolder As Object) As List(Of String)
        Dim names As New List(Of String)
        Dim t As Type = nameHolder.GetType()
        For Each m As MemberInfo In t.GetMembers(BindingFlags.Public Or BindingFlags.Instance).OrderBy(Function(x) x.MetadataToken)
            Dim v As Object = Nothing
            If TypeOf m Is FieldInfo AndAlso CType(m, FieldInfo).FieldType Is GetType(String) Then v = CType(m, FieldInfo).GetValue(nameHolder)
            If TypeOf m Is PropertyInfo AndAlso CType(m, PropertyInfo).PropertyType Is GetType(String) AndAlso CType(m, PropertyInfo).GetIndexParameters().Length = 0 Then v = CType(m, PropertyInfo).GetValue(nameHolder)
            If v IsNot Nothing Then names.Add(CStr(v))
        Next
        Return names
    End Function

    Public Sub RaiseNewDataAvailable(ByVal ColResultsCount As Integer, ByVal colIDX As Integer, Optional ByVal DataPointNum As Integer = -1, Optional ByVal subsnum As Integer = -1)
        RaiseEvent NewDataAvailable(ColResultsCount, colIDX, DataPointNum, subsnum)
    End Sub

    Public Sub RaiseNewResultsAvailable(ByVal ParamArray rslist() As Integer)
        RaiseEvent NewResultsAvailable(rslist)
    End Sub

    Public Sub RaiseNewInfoAvailable()
        RaiseEvent NewInfoAvailable()
    End Sub

    Public Sub RaiseResultsCleared(ByVal doRefreshPlot As Boolean)
        RaiseEvent ResultsCleared(doRefreshPlot)
    End Sub

    Public Sub RaiseRestoreParams()
        RaiseEvent RestoreParams()
    End Sub

    ''' <summary>The setups of a test table in a setup database: the host has no database, so none.</summary>
    Public Function GenericCheckRecords(ByVal NewDBase As String, ByVal TableName As String) As List(Of Short)
        Return New List(Of Short)
    End Function

    ''' <summary>Deletes this setup's row of a test table: nothing to delete without a database.</summary>
    Public Sub GenericRemoveRecord(ByRef DBptr As OleDbConnection, ByVal TableName As String)
    End Sub

    ''' <summary>The test's connection to the setup database: the host has no database, so Nothing.</summary>
    Public Sub GenericSetDBase(ByRef DBptr As OleDbConnection, ByVal NewDBase As String)
        DBptr = Nothing
    End Sub

    ''' <summary>Shows the statistics columns of a result grid, hiding those named in statsToHide.</summary>
    Public Shared Sub RefreshStatColumns(ByVal grid As DataGridView, ByVal statsToHide As IEnumerable(Of String))
        If grid Is Nothing Then Exit Sub
        For Each c As DataGridViewColumn In grid.Columns
            c.Visible = statsToHide Is Nothing OrElse Not statsToHide.Contains(c.Name, StringComparer.OrdinalIgnoreCase)
        Next
    End Sub
End Class

''' <summary>One parameter of a test: a row of the parameter grid, bound to a property of the test.</summary>
Public Class clsTestParam
    ''' <summary>Gives the text a value is shown as (e.g. "uA" for False).</summary>
    Public Delegate Function iValConverter(ByVal v As Object) As String

    Private ReadOnly owner As Object
    Private ReadOnly converter As iValConverter

    ''' <summary>The text the grid shows for the parameter.</summary>
    Public ReadOnly Property Name As String
    <Browsable(False)> Public ReadOnly Property PropertyName As String
    <Browsable(False)> Public ReadOnly Property ParamType As Type
    ''' <summary>The parameter may be swept by the host.</summary>
    <Browsable(False)> Public ReadOnly Property Sweepable As Boolean
    ''' <summary>The parameter may be set from a parameter set.</summary>
    <Browsable(False)> Public ReadOnly Property Adaptive As Boolean
    <Browsable(False)> Public ReadOnly Property Options As Object
    ''' <summary>"-" (no value) is accepted.</summary>
    <Browsable(False)> Public Property AllowNull As Boolean
    ''' <summary>The parameter set the parameter is registered with (RegisterNullableParams).</summary>
    Friend ParamSet As clsParameterSet

    Public Sub New(ByVal DisplayName As String, ByVal PropName As String, ByVal ownerObj As Object, ByVal valueType As Type,
                   Optional ByVal isSweepable As Boolean = False, Optional ByVal isAdaptive As Boolean = False,
                   Optional ByVal paramOptions As Object = Nothing, Optional ByVal valConverter As iValConverter = Nothing)
        Name = DisplayName : PropertyName = PropName : owner = ownerObj : ParamType = valueType
        Sweepable = isSweepable : Adaptive = isAdaptive : Options = paramOptions : converter = valConverter
    End Sub

    Private ReadOnly Property Target As PropertyInfo
        Get
            Return owner.GetType().GetProperty(PropertyName, BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.IgnoreCase)
        End Get
    End Property

    ''' <summary>The value of the test's property (Nothing when the test has no property PropertyName).</summary>
    <Browsable(False)> Public ReadOnly Property RawValue As Object
        Get
            Dim p As PropertyInfo = Target
            Return If(p Is Nothing, Nothing, p.GetValue(owner))
        End Get
    End Property

    ''' <summary>The value as shown; set: the text is converted and given to the test's property, whose setter checks it.</summary>
    Public Property Value As String
        Get
            Dim v As Object = RawValue
            If v Is Nothing Then Return If(Target Is Nothing, "", "-")
            Return If(converter IsNot Nothing, converter(v), v.ToString())
        End Get
        Set(ByVal text As String)
            Dim p As PropertyInfo = Target
            If p Is Nothing Then Throw New MissingMemberException(owner.GetType().Name, PropertyName)
            p.SetValue(owner, Parse(text, p.PropertyType))
        End Set
    End Property

    ''' <summary>Gives the test's property value (Nothing: empty) through its setter.</summary>
    Friend Sub Assign(ByVal v As Object)
        Dim p As PropertyInfo = Target
        p.SetValue(owner, If(v Is Nothing, Nothing, Convert.ChangeType(v, If(Nullable.GetUnderlyingType(p.PropertyType), p.PropertyType))))
    End Sub

    Private Function Parse(ByVal text As String, ByVal t As Type) As Object
        text = If(text, "").Trim()
        Dim baseType As Type = If(Nullable.GetUnderlyingType(t), t)
        If text = "" OrElse text = "-" Then
            If Nullable.GetUnderlyingType(t) IsNot Nothing OrElse Not t.IsValueType Then Return Nothing
        End If
        If converter IsNot Nothing Then
            ' A value shown through the converter is found among the values of its type (one the
            ' converter cannot show is no choice).
            For Each candidate In CandidatesOf(baseType)
                Dim shown As String = Nothing
                Try
                    shown = converter(candidate)
                Catch ex As Exception
                End Try
                If String.Equals(shown, text, StringComparison.OrdinalIgnoreCase) Then Return candidate
            Next
        End If
        If baseType.IsEnum Then Return [Enum].Parse(baseType, text, True)
        Return CTypeDynamic(text, baseType)
    End Function

    Private Shared Function CandidatesOf(ByVal t As Type) As IEnumerable(Of Object)
        If t Is GetType(Boolean) Then Return New Object() {True, False}
        If t.IsEnum Then Return [Enum].GetValues(t).Cast(Of Object)()
        If t Is GetType(String) Then Return New Object() {}
        Return Enumerable.Range(0, 256).Select(Function(i) CTypeDynamic(i, t))
    End Function
End Class

''' <summary>One test object in the host's test list.</summary>
Public Class TestShell
    Public ReadOnly Property Key As String
    Public ReadOnly Property TestID As String
    Public ReadOnly Property Setup As Short
    ''' <summary>True: TestPtr is a .NET test (clsQSTTestNET).</summary>
    Public ReadOnly Property NETOBJ As Boolean
    Public ReadOnly Property TestPtr As Object

    Friend Sub New(ByVal testKey As String, ByVal id As String, ByVal setupNum As Short, ByVal test As Object)
        Key = testKey : TestID = id : Setup = setupNum : TestPtr = test
        NETOBJ = TypeOf test Is clsQSTTestNET
    End Sub

    Public ReadOnly Property UserName As String
        Get
            Return CStr(TestPtr.UserName)
        End Get
    End Property

    Public Sub RunTest()
        If NETOBJ Then RunTestNET(CType(TestPtr, clsQSTTestNET)) Else TestPtr.RunTest()
    End Sub

    ''' <summary>
    ''' Runs a .NET test once, as the host's run (and its scripted run) does. Its empty parameters
    ''' registered with a parameter set take, for the run, the set's current value of the same name
    ''' when it has one (e.g. "H Bias (Oe)" from the linked H-Transfer result), and are empty again
    ''' after it.
    ''' </summary>
    Public Shared Sub RunTestNET(ByVal testPtr As clsQSTTestNET)
        Dim filled As New List(Of clsTestParam)
        For Each p In testPtr.colParameters.Where(Function(x) x.ParamSet IsNot Nothing AndAlso x.RawValue Is Nothing)
            Dim v As Object = p.ParamSet.GetCurrentValue(p.Name)
            If v Is Nothing Then Continue For
            p.Assign(v)
            filled.Add(p)
        Next
        Try
            testPtr.RunTest()
        Finally
            For Each p In filled
                p.Assign(Nothing)
            Next
        End Try
    End Sub
End Class

''' <summary>A test class (and its form) an add-in registered.</summary>
Public Class RegisteredTestClass
    Public Property TestID As String
    Public Property Group As String
    Public Property ClassName As String
    Public Property FormClassName As String
    Public Property Icon As Icon
End Class

''' <summary>A peripheral an add-in registered: the host calls MethodName on Owner to open it.</summary>
Public Class RegisteredPeripheral
    Public Property Name As String
    Public Property Owner As Object
    Public Property MethodName As String
    Public Property Argument As String
End Class

Partial Public Class QuasiParameters
    Private ReadOnly classRegistry As New Dictionary(Of String, RegisteredTestClass)(StringComparer.OrdinalIgnoreCase)
    Private ReadOnly formRegistry As New Dictionary(Of String, RegisteredTestClass)(StringComparer.OrdinalIgnoreCase)
    Private ReadOnly testIcons As New Dictionary(Of String, Icon)(StringComparer.OrdinalIgnoreCase)
    Private ReadOnly peripheralList As New List(Of RegisteredPeripheral)
    Private ReadOnly testList As New List(Of TestShell)

    ''' <summary>Every test object by its key.</summary>
    Public ReadOnly Property TestListLegacy As New SortedList(Of String, TestShell)(StringComparer.OrdinalIgnoreCase)
    ''' <summary>The open test forms by test key.</summary>
    Public ReadOnly Property TestControls As New Dictionary(Of String, Control)(StringComparer.OrdinalIgnoreCase)
    ''' <summary>The setup database: the host stand-in opens none.</summary>
    Public Property SetupTmpFileName As String = ""
    Public Property AbortTest As Boolean
    Public Property ProductionMode As Boolean
    Public Property CaptureBothChannels As Boolean
    ''' <summary>The head under test (-1: none).</summary>
    Public Property CurrentHead As Short = 0
    ''' <summary>What the host logs with each result (operator, part, ...).</summary>
    Public Property CurInfo As String = ""
    ''' <summary>The security level of the user logged in (0: operator); the start's user is an engineer (1).</summary>
    Public Property SecurityLevel As Short = 1

    ''' <summary>Every test object, in the order made.</summary>
    Public ReadOnly Property Tests As IEnumerable(Of TestShell)
        Get
            Return testList.AsReadOnly()
        End Get
    End Property

    ''' <summary>The registered test classes.</summary>
    Public ReadOnly Property TestClasses As IEnumerable(Of RegisteredTestClass)
        Get
            Return classRegistry.Values.ToList()
        End Get
    End Property

    ''' <summary>The registered peripherals.</summary>
    Public ReadOnly Property Peripherals As IEnumerable(Of RegisteredPeripheral)
        Get
            Return peripheralList.AsReadOnly()
        End Get
    End Property

    Public Sub RegisterTestClassNET(ByVal TestID As String, ByVal Group As String, ByVal ClassName As String, ByVal icon As Icon, ByVal FormClassName As String)
        Dim r As New RegisteredTestClass With {.TestID = TestID, .Group = Group, .ClassName = ClassName, .FormClassName = FormClassName, .Icon = icon}
        classRegistry(TestID) = r
        formRegistry(TestID) = r
        testIcons(TestID) = icon
    End Sub

    ''' <summary>Removes a test class and its test objects.</summary>
    Public Sub UnregisterTestClass(ByVal TestID As String)
        classRegistry.Remove(TestID)
        formRegistry.Remove(TestID)
        testIcons.Remove(TestID)
        For Each s In testList.Where(Function(x) String.Equals(x.TestID, TestID, StringComparison.OrdinalIgnoreCase)).ToList()
            RemoveShell(s)
        Next
    End Sub

    ''' <summary>Registers a test object the add-in made itself (a parameter set).</summary>
    Public Sub RegisterTest(ByVal test As Object, ByVal TestID As String)
        Dim setupNum As Short = CShort(testList.Where(Function(x) String.Equals(x.TestID, TestID, StringComparison.OrdinalIgnoreCase)).Count() + 1)
        If TypeOf test Is clsParameterSet Then CType(test, clsParameterSet).Host = Me
        AddShell(New TestShell(TestID & "." & setupNum, TestID, setupNum, test))
    End Sub

    Public Sub UnRegisterTest(ByVal test As Object, ByVal TestID As String)
        For Each s In testList.Where(Function(x) x.TestPtr Is test).ToList()
            RemoveShell(s)
        Next
    End Sub

    ''' <summary>The control class the host shows for the tests of TestID.</summary>
    Public Sub RegisterTestControl(ByVal TestID As String, ByVal Group As String, ByVal ControlClassName As String, ByVal icon As Icon)
        formRegistry(TestID) = New RegisteredTestClass With {.TestID = TestID, .Group = Group, .FormClassName = ControlClassName, .Icon = icon}
        testIcons(TestID) = icon
    End Sub

    Public Sub RegisterIconForTest(ByVal TestID As String, ByVal icon As Icon)
        testIcons(TestID) = icon
    End Sub

    ''' <summary>The icon registered for the tests of TestID (Nothing if none).</summary>
    Public Function IconOfTest(ByVal TestID As String) As Icon
        Dim i As Icon = Nothing
        testIcons.TryGetValue(TestID, i)
        Return i
    End Function

    ''' <summary>A peripheral: the host opens it by calling owner.MethodName(argument).</summary>
    Public Sub RegisterPeripheralNew(ByVal owner As Object, ByVal MethodName As String, ByVal Name As String, ByVal argument As String)
        UnregisterPeripheral(Name)
        peripheralList.Add(New RegisteredPeripheral With {.Name = Name, .Owner = owner, .MethodName = MethodName, .Argument = argument})
    End Sub

    Public Sub UnregisterPeripheral(ByVal Name As String)
        peripheralList.RemoveAll(Function(p) String.Equals(p.Name, Name, StringComparison.OrdinalIgnoreCase))
    End Sub

    ''' <summary>Opens a registered peripheral.</summary>
    Public Sub ShowPeripheral(ByVal Name As String)
        Dim p As RegisteredPeripheral = peripheralList.First(Function(x) String.Equals(x.Name, Name, StringComparison.OrdinalIgnoreCase))
        CallByName(p.Owner, p.MethodName, CallType.Method, p.Argument)
    End Sub

    ''' <summary>The test object of TestID with setup number Setup (-1: the first); Nothing if there is none.</summary>
    Public Function TestObj(ByVal TestID As String, ByVal Setup As Short) As TestShell
        Return testList.FirstOrDefault(Function(s) String.Equals(s.TestID, TestID, StringComparison.OrdinalIgnoreCase) AndAlso (Setup = -1 OrElse s.Setup = Setup))
    End Function

    ''' <summary>The .NET test object of TestID with setup number Setup; Nothing if there is none.</summary>
    Public Function Test(ByVal TestID As String, ByVal Setup As Short) As clsQSTTestNET
        Dim s As TestShell = TestObj(TestID, Setup)
        Return If(s Is Nothing, Nothing, TryCast(s.TestPtr, clsQSTTestNET))
    End Function

    ''' <summary>
    ''' Makes a test object of a registered class (as opening a setup that holds it does): the
    ''' class registered for TestID, setup number Setup (0: the next free one), its database set
    ''' and its parameters restored. Its key is the name the add-ins show for it, TestID.UserName.
    ''' </summary>
    Public Function AddTest(ByVal TestID As String, Optional ByVal Setup As Short = 0) As TestShell
        Dim r As RegisteredTestClass = classRegistry(TestID)
        If Setup <= 0 Then Setup = CShort(testList.Where(Function(x) String.Equals(x.TestID, r.TestID, StringComparison.OrdinalIgnoreCase)).Select(Function(x) CInt(x.Setup)).DefaultIfEmpty(0).Max() + 1)
        Dim t As clsQSTTestNET = CType(Activator.CreateInstance(FindClass(r.ClassName, r.Group)), clsQSTTestNET)
        t.Setup = Setup
        t.UserName = "Setup " & Setup
        t.Key = r.TestID & "." & t.UserName
        Dim shell As New TestShell(t.Key, r.TestID, Setup, t)
        AddShell(shell)
        t.SetDBase(SetupTmpFileName)
        t.RestoreParameters()
        Return shell
    End Function

    ''' <summary>Makes one test object of every registered test class that has none yet (a new setup).</summary>
    Public Sub AddTestOfEachClass()
        For Each r In classRegistry.Values.ToList()
            If TestObj(r.TestID, -1) Is Nothing Then AddTest(r.TestID)
        Next
    End Sub

    ''' <summary>Creates the form registered for the test's TestID and hands it the test (RunTimeInit).</summary>
    Public Function CreateTestForm(ByVal shell As TestShell) As Control
        Dim r As RegisteredTestClass = formRegistry(shell.TestID)
        Dim f As Control = CType(Activator.CreateInstance(FindClass(r.FormClassName, r.Group)), Control)
        If TypeOf f Is ucGenericTestForm Then
            CType(f, ucGenericTestForm).RunTimeInit(CType(shell.TestPtr, clsQSTTestNET))
        ElseIf TypeOf f Is ucGenericNoGraph Then
            CType(f, ucGenericNoGraph).RunTimeInit(CType(shell.TestPtr, clsQSTTestNET))
        Else
            f.GetType().InvokeMember("RunTimeInit", BindingFlags.InvokeMethod, Nothing, f, {shell.TestPtr})
        End If
        TestControls(shell.Key) = f
        AddHandler f.Disposed, Sub() TestControls.Remove(shell.Key)
        Return f
    End Function

    ''' <summary>
    ''' The type of a registered class name: searched without regard to case, first in the
    ''' assembly named group, then in every assembly loaded.
    ''' </summary>
    Private Shared Function FindClass(ByVal className As String, ByVal group As String) As Type
        Dim asms = AppDomain.CurrentDomain.GetAssemblies()
        Dim ordered = asms.Where(Function(a) String.Equals(a.GetName().Name, group, StringComparison.OrdinalIgnoreCase)).Concat(asms)
        For Each a In ordered
            Dim t As Type = Nothing
            Try
                t = a.GetType(className, False, True)
            Catch ex As Exception
            End Try
            If t IsNot Nothing Then Return t
        Next
        Throw New TypeLoadException("class " & className & " is not loaded")
    End Function

    Private Sub AddShell(ByVal s As TestShell)
        testList.Add(s)
        TestListLegacy(s.Key) = s
    End Sub

    Private Sub RemoveShell(ByVal s As TestShell)
        Dim f As Control = Nothing
        If TestControls.TryGetValue(s.Key, f) Then f.Dispose()
        testList.Remove(s)
        TestListLegacy.Remove(s.Key)
    End Sub
End Class

''' <summary>The host's global names.</summary>
Public Module Quasi97Global
    Public Enum Head As Short
        CH_NONE = -1
    End Enum
End Module

''' <summary>Channel names of the tester hardware.</summary>
Public Class QSTHardware
    ''' <summary>The MR channels: reader (0) and MR (1).</summary>
    Public Enum Chan As Short
        RD = 0
        MR = 1
    End Enum
End Class

''' <summary>The points of a test run at which the host runs the test's stress items.</summary>
Public Enum StressTest As Short
    PreTest = 1
    PostTest = 2
    PostSetup = 3
End Enum
