Imports System.Reflection
Imports Xunit
Imports STTPulserLib

' The tester as examples/HostRun builds it (the host stand-in with its simulated tester and two
' pulser options made by ProgID), and what a user does in the option's windows.
Friend Module Bench

    ''' <summary>Two STTPulser options on channels 0 and 1 with the board serials of tester.ini.</summary>
    Function NewTester() As Quasi97.Application
        Quasi97.Application.Scripted = True
        Dim qst As New Quasi97.Application
        qst.HOptionManager.AddModule("STTPulserLib.clsHOption", "0", "STTPulser", qst.Tester.Settings("Pulser0Serial"))
        qst.HOptionManager.AddModule("sttpulserlib.CLSHOPTION", "1", "STTPulser", qst.Tester.Settings("Pulser1Serial"))
        AppDataPath = IO.Path.Combine(IO.Path.GetTempPath(), "sttpulser_" & Guid.NewGuid().ToString("N"))
        Return qst
    End Function

    Function OptionOf(ByVal qst As Quasi97.Application, ByVal ch As Integer) As clsHOption
        Return qst.HOptionManager.GetAddInsbyFunction("STTPulser")(ch).GetHandle
    End Function

    ''' <summary>A window the option opened (the newest of its type).</summary>
    Function Opened(Of T As Form)() As T
        Return System.Windows.Forms.Application.OpenForms.OfType(Of T)().Last()
    End Function

    Function OpenDiagnostics(ByVal qst As Quasi97.Application) As frmPulserDiag
        OptionOf(qst, 0).ShowDiagnostics()
        Return Opened(Of frmPulserDiag)()
    End Function

    ''' <summary>Presses a button, its tab brought to the front first.</summary>
    Sub Press(ByVal b As Button)
        Dim c As Control = b
        Do While c IsNot Nothing
            If TypeOf c Is TabPage Then CType(c.Parent, TabControl).SelectedTab = CType(c, TabPage)
            c = c.Parent
        Loop
        Assert.True(b.CanSelect, b.Name & " cannot be pressed")
        b.PerformClick()
    End Sub

    ''' <summary>Types text into a box and leaves it (the windows take a value when it is left).</summary>
    Sub Enter(ByVal box As Control, ByVal text As String)
        box.Text = text
        GetType(Control).GetMethod("OnLeave", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(box, {EventArgs.Empty})
    End Sub

    ''' <summary>Runs action while a user answers every input box titled title with text.</summary>
    Sub AnsweringInputBox(ByVal title As String, ByVal text As String, ByVal action As Action)
        WhileTicking(Sub()
                         For Each f In System.Windows.Forms.Application.OpenForms.OfType(Of Form)().Where(Function(x) x.Text = title).ToList()
                             f.Controls.OfType(Of TextBox)().First().Text = text
                             f.AcceptButton.PerformClick()
                         Next
                     End Sub, action)
    End Sub

    ''' <summary>Runs action while a user presses the button answer in every message box.</summary>
    Sub AnsweringMsgBox(ByVal answer As String, ByVal action As Action)
        WhileTicking(Sub()
                         For Each f In System.Windows.Forms.Application.OpenForms.OfType(Of Form)().Where(Function(x) x.GetType().Name = "MessageBoxForm").ToList()
                             f.Controls.OfType(Of Button)().First(Function(b) b.Text = answer).PerformClick()
                         Next
                     End Sub, action)
    End Sub

    ''' <summary>Runs action while the diagnostics' manual meter entry is answered with what a meter on board 0's output shows.</summary>
    Sub ReadingTheMeter(ByVal qst As Quasi97.Application, ByVal diag As frmPulserDiag, ByVal action As Action)
        WhileTicking(Sub()
                         If Not diag.txtUserVal.Enabled Then Return
                         diag.txtUserVal.Text = qst.Tester.Boards(0).OutputMV.ToString()
                         Press(diag.cmdSubmit)
                     End Sub, action)
    End Sub

    Private Sub WhileTicking(ByVal tick As Action, ByVal action As Action)
        Using t As New Timer With {.Interval = 20}
            AddHandler t.Tick, Sub() tick()
            t.Start()
            action()
        End Using
    End Sub

    ''' <summary>Lets the windows handle their events until cond holds (at most ms).</summary>
    Function WaitUntil(ByVal cond As Func(Of Boolean), Optional ByVal ms As Integer = 3000) As Boolean
        Dim sw As Stopwatch = Stopwatch.StartNew()
        Do Until cond() OrElse sw.ElapsedMilliseconds > ms
            System.Windows.Forms.Application.DoEvents()
        Loop
        Return cond()
    End Function
End Module
