' The short start that does the host's part, with the host stand-in (stubs/Quasi97): it builds the
' tester's hardware options, loads the add-ins named on the command line and shows the options in
' a window.   HostRun.exe [AddIn ...]   e.g. HostRun.exe STTRam STTMRAM2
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
        BuildTester(ReadSettings(Path.Combine(dir, "tester.ini")))
        For Each name In args
            LoadAddIn(dir, name)
        Next
        Quasi97.Application.Scripted = False
        System.Windows.Forms.Application.Run(New MainForm)
    End Sub

    ''' <summary>The tester's hardware options, as the host has them configured.</summary>
    Sub BuildTester(ByVal settings As Dictionary(Of String, String))
        Qst.HOptionManager.AddModule("STTPulserLib.clsHOption", "0", "STTPulser", settings("Pulser0Serial"))
        Qst.HOptionManager.AddModule("STTPulserLib.clsHOption", "1", "STTPulser", settings("Pulser1Serial"))
        ' (the QPS Splitter option joins here once its stand-in exists)
        Qst.HOptionManager.AddModule("FitUtilityNET.clsHOption", "*", "Fit Utility", "")
    End Sub

    Function ReadSettings(ByVal file As String) As Dictionary(Of String, String)
        Dim settings As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        For Each line In IO.File.ReadAllLines(file).Where(Function(l) Not l.TrimStart().StartsWith(";"))
            Dim kv() As String = line.Split({"="c}, 2)
            If kv.Length = 2 Then settings(kv(0).Trim()) = kv(1).Trim()
        Next
        Return settings
    End Function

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
