' The short start that does the host's part, with the host stand-in (stubs/Quasi97): it builds the
' tester's hardware options, loads the add-ins named on the command line and shows the options in
' a window.   HostRun.exe [AddIn ...] [--run "<TestID>" [--set "<Parameter>=<value>" ...]]
' e.g. HostRun.exe STTRam STTMRAM2
' With --run the test runs once without the window (as the host's scripted run does); its
' parameters and results are printed and the start ends. Each --set first gives a parameter (by
' the name its grid shows) a value, as typing it into the parameter grid does; "<TestID>:<Parameter>"
' names a parameter of another test (e.g. the test a linked test runs); a name no parameter has is
' the test's member of that name, a setting its form holds outside the grid (e.g. ResistanceThreshold).
Imports System.IO
Imports System.Reflection

Module Program
    Public Qst As Quasi97.Application
    Public ReadOnly AddIns As New List(Of Object)

    <STAThread>
    Sub Main(ByVal args() As String)
        System.Windows.Forms.Application.EnableVisualStyles()
        Dim dir As String = AppDomain.CurrentDomain.BaseDirectory
        ' No window exists yet: messages raised while the tester is set up are printed and
        ' answered with their default button.
        Quasi97.Application.Scripted = True
        Qst = New Quasi97.Application
        BuildTester(Qst.Tester.Settings)
        Dim runTestID As String = Nothing
        Dim paramValues As New List(Of String)
        For i As Integer = 0 To args.Length - 1
            If args(i) = "--run" AndAlso i < args.Length - 1 Then
                runTestID = args(i + 1)
                i += 1
            ElseIf args(i) = "--set" AndAlso i < args.Length - 1 Then
                paramValues.Add(args(i + 1))
                i += 1
            Else
                LoadAddIn(dir, args(i))
            End If
        Next
        ' The setup the host opens: one test object of each registered test class.
        Qst.QuasiParameters.AddTestOfEachClass()
        If runTestID IsNot Nothing Then
            RunScripted(runTestID, paramValues)
        Else
            Quasi97.Application.Scripted = False
            System.Windows.Forms.Application.Run(New MainForm)
        End If
        ' The add-ins unregister what they registered.
        For Each a In AddIns
            If TypeOf a Is IDisposable Then CType(a, IDisposable).Dispose()
        Next
    End Sub

    ''' <summary>Gives the first setup of a test the parameter values ("Name=value"), runs it once through TestShell.RunTestNET and prints its parameters and results.</summary>
    Sub RunScripted(ByVal testID As String, ByVal paramValues As List(Of String))
        Dim shell As Quasi97.TestShell = Qst.QuasiParameters.TestObj(testID, -1)
        If shell Is Nothing OrElse Not shell.NETOBJ Then
            Console.Error.WriteLine("No test """ & testID & """ is registered.")
            Environment.ExitCode = 1
            Exit Sub
        End If
        Dim test As Quasi97.clsQSTTestNET = CType(shell.TestPtr, Quasi97.clsQSTTestNET)
        For Each nameValue In paramValues
            Dim kv() As String = nameValue.Split({"="c}, 2), name() As String = kv(0).Split(":"c)
            Dim target As Quasi97.clsQSTTestNET = If(name.Length > 1, Qst.QuasiParameters.Test(name(0).Trim(), -1), test)
            Dim param = target.colParameters.FirstOrDefault(Function(p) String.Equals(p.Name, name.Last().Trim(), StringComparison.OrdinalIgnoreCase))
            ' A setting the test's form holds outside the grid is the test's member of that name.
            If param IsNot Nothing Then param.Value = kv(1) Else CallByName(target, name.Last().Trim(), CallType.Let, kv(1))
        Next
        Console.WriteLine("Test: " & shell.TestID & "." & shell.UserName)
        Console.WriteLine("Parameters:")
        For Each p In test.colParameters
            Dim v As String
            Try
                v = p.Value
            Catch ex As Exception
                v = "(" & ex.Message & ")"
            End Try
            Console.WriteLine("  " & p.Name & " = " & v)
        Next
        Quasi97.TestShell.RunTestNET(test)
        Console.WriteLine("Results:")
        If test.colResults.Count = 0 Then
            Console.WriteLine("  (none)")
            Exit Sub
        End If
        PrintTable(test.colResults(0).Results)
        Console.WriteLine("Data:")
        PrintTable(test.colResults(0).Data)
    End Sub

    Sub PrintTable(ByVal t As DataTable)
        Console.WriteLine("  " & String.Join(vbTab, t.Columns.Cast(Of DataColumn)().Select(Function(c) c.ColumnName)))
        For Each row As DataRow In t.Rows
            Console.WriteLine("  " & String.Join(vbTab, row.ItemArray.Select(Function(v) Convert.ToString(v, Globalization.CultureInfo.InvariantCulture))))
        Next
    End Sub

    ''' <summary>The tester's hardware options, as the host has them configured.</summary>
    Sub BuildTester(ByVal settings As Dictionary(Of String, String))
        Qst.HOptionManager.AddModule("STTPulserLib.clsHOption", "0", "STTPulser", settings("Pulser0Serial"))
        Qst.HOptionManager.AddModule("STTPulserLib.clsHOption", "1", "STTPulser", settings("Pulser1Serial"))
        Qst.HOptionManager.AddModule("QPSSplitLib.clsHOption", "*", "QPS Splitter", "")
        Qst.HOptionManager.AddModule("FitUtilityNET.clsHOption", "*", "Fit Utility", "")
    End Sub

    ''' <summary>Creates the add-in's Application (assembly Name, class Name.Application) and hands it the host.</summary>
    Sub LoadAddIn(ByVal dir As String, ByVal name As String)
        Try
            Dim file As String = Path.Combine(dir, name & ".dll")
            If Not IO.File.Exists(file) Then Throw New FileNotFoundException(file & " does not exist")
            Dim asm As Assembly = Assembly.LoadFrom(file)
            Dim addIn As Object = Activator.CreateInstance(asm.GetType(name & ".Application", True, True))
            addIn.Initialize2(Qst)
            AddIns.Add(addIn)
        Catch ex As Exception
            Console.Error.WriteLine("Add-in " & name & " was not loaded: " & ex.Message)
        End Try
    End Sub
End Module
