Imports System.Reflection
Imports Xunit

' The plug-in loaded as the start loads it (examples/HostRun): the tester's options made by ProgID
' through the host stand-in (two pulsers on channels 0 and 1, the QPS Splitter), STTRam (and any
' other add-in a test class names) gets Initialize2 with the host, and the host makes one test
' object of each registered class. The tests run on the simulated cell of tester.ini; what is
' printed (the host's message boxes) is kept. Also compiled into tests/STTMRAM2.Tests.
Public MustInherit Class PlugInBench
    Implements IDisposable

    Protected ReadOnly qst As Quasi97.Application
    Protected ReadOnly cell As Quasi97.MTJCell
    Protected ReadOnly addIn As New STTRam.Application
    Private ReadOnly printed As New IO.StringWriter
    Private ReadOnly consoleOut As IO.TextWriter = Console.Out
    Private ReadOnly window As New Form

    Protected Sub New(ByVal ParamArray moreAddIns() As Object)
        Console.SetOut(printed)
        Quasi97.Application.Scripted = True
        qst = New Quasi97.Application
        Dim settings = qst.Tester.Settings
        qst.HOptionManager.AddModule("STTPulserLib.clsHOption", "0", "STTPulser", settings("Pulser0Serial"))
        qst.HOptionManager.AddModule("STTPulserLib.clsHOption", "1", "STTPulser", settings("Pulser1Serial"))
        qst.HOptionManager.AddModule("QPSSplitLib.clsHOption", "*", "QPS Splitter", "")
        addIn.Initialize2(qst)
        For Each other In moreAddIns
            other.Initialize2(qst)
        Next
        qst.QuasiParameters.AddTestOfEachClass()
        cell = qst.Tester.Cell
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        window.Dispose()
        addIn.Dispose()
        Console.SetOut(consoleOut)
    End Sub

    ''' <summary>The message boxes the host printed ("[title] prompt -> answer").</summary>
    Protected Function Messages() As String
        Return String.Join(vbLf, printed.ToString().Split({vbLf}, StringSplitOptions.None).Where(Function(l) l.StartsWith("[")))
    End Function

    Protected Function Test(ByVal testID As String) As Object
        Return qst.QuasiParameters.Test(testID, -1)
    End Function

    Protected Function Pulser(ByVal ch As Integer) As STTPulserLib.clsPulser
        Return qst.HOptionManager.GetAddInsbyFunction("STTPulser")(ch).GetHandle.Hardware
    End Function

    ''' <summary>Gives parameters ("Name=value") values as the host's parameter grid does.</summary>
    Protected Shared Sub SetParams(ByVal test As Quasi97.clsQSTTestNET, ByVal ParamArray nameValues() As String)
        For Each nv In nameValues
            Dim kv() As String = nv.Split("="c)
            test.colParameters.First(Function(p) p.Name = kv(0)).Value = kv(1)
        Next
    End Sub

    ''' <summary>The registered form of a test as the host creates it (RunTimeInit), shown.</summary>
    Protected Function OpenForm(ByVal testID As String) As Object
        Dim ctl As Control = qst.QuasiParameters.CreateTestForm(qst.QuasiParameters.TestObj(testID, -1))
        window.Controls.Add(ctl)
        window.Show()
        System.Windows.Forms.Application.DoEvents()
        Return ctl
    End Function

    Protected Shared Function Find(Of T As Control)(ByVal form As Control, ByVal name As String) As T
        Return CType(form.Controls.Find(name, True).Single(), T)
    End Function

    ''' <summary>Types text into a box of the form and leaves it (event "Leave" or "LostFocus"), so its handler takes it.</summary>
    Protected Shared Sub TypeInto(ByVal form As Control, ByVal box As String, ByVal text As String, Optional ByVal leaveEvent As String = "Leave")
        Dim c As Control = Find(Of Control)(form, box)
        c.Text = text
        GetType(Control).GetMethod("On" & leaveEvent, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, {EventArgs.Empty})
    End Sub

    ''' <summary>
    ''' The mean switching field (from Hoff) of a staircase sweep from far below by stepOe, each
    ''' point held ms, as the cell's law gives it.
    ''' </summary>
    Protected Function MeanSwitchingField(ByVal fromOe As Double, ByVal stepOe As Double, ByVal ms As Double) As Double
        Dim survive As Double = 1, mean As Double = 0, oe As Double = fromOe
        Do
            oe += stepOe
            Dim h As Double = (oe - cell.Hoff) / cell.Hc
            If h >= 1 Then Return mean + survive * (oe - cell.Hoff)
            If h > 0 Then
                Dim p As Double = 1 - Math.Exp(-ms * 1000000.0 / cell.Tau0 * Math.Exp(-cell.Delta * (1 - h) ^ 2))
                mean += survive * p * (oe - cell.Hoff)
                survive *= 1 - p
            End If
        Loop
    End Function

    ''' <summary>-ln(1 - P) of mV held for ns on the cell.</summary>
    Protected Function Hazard(ByVal mV As Double, ByVal ns As Double) As Double
        Return ns / cell.Tau0 * Math.Exp(-cell.Delta * (1 - Math.Abs(mV) / cell.Vc))
    End Function

    ''' <summary>Switching probability (%) of one pulse of mV for ns on the cell.</summary>
    Protected Function Percent(ByVal mV As Double, ByVal ns As Double) As Double
        Return 100 * (1 - Math.Exp(-Hazard(mV, ns)))
    End Function
End Class
