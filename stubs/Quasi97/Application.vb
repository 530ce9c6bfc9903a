' Stand-in for the host program (Quasi97), written from its callers (the parts' own sources and
' the start, examples/HostRun). Plain: it holds what the code sets and gives it back; no database,
' no licence or version gate of its own.

''' <summary>The host object handed to hardware options (Initialize3) and add-ins (Initialize2).</summary>
Public Class Application
    ''' <summary>
    ''' True in a scripted or non-interactive run (tests, the start's set-up): UserMsgBox then
    ''' prints the prompt and answers the default button instead of showing a message box.
    ''' </summary>
    Public Shared Scripted As Boolean

    Public ReadOnly Property AppVersion As String = "7.8.0"
    Public ReadOnly Property QSTHardware As New QST2001Plus
    Public ReadOnly Property Barx2G3Parameters As New cls2xBarG3
    Public ReadOnly Property QuasiParameters As New QuasiParameters
    Public ReadOnly Property HOptionManager As HOptionManager
    ''' <summary>The simulated tester behind QSTHardware and the pulser boards (SimTester.vb).</summary>
    Public ReadOnly Property Tester As SimTester

    Public Sub New()
        Tester = New SimTester(QSTHardware, Barx2G3Parameters)
        HOptionManager = New HOptionManager(Me)
    End Sub

    Public Function UserMsgBox(ByVal Prompt As String, ByVal style As MsgBoxStyle, ByVal title As String, ByVal flags As Integer) As MsgBoxResult
        If Not Scripted Then Return MsgBox(Prompt, style, title)
        Dim answer As MsgBoxResult = DefaultButton(style)
        Console.WriteLine("[" & title & "] " & Prompt & " -> " & answer.ToString())
        Return answer
    End Function

    ''' <summary>The button a message box of this style has as its default.</summary>
    Private Shared Function DefaultButton(ByVal style As MsgBoxStyle) As MsgBoxResult
        Dim buttons()() As MsgBoxResult = {
            New MsgBoxResult() {MsgBoxResult.Ok},
            New MsgBoxResult() {MsgBoxResult.Ok, MsgBoxResult.Cancel},
            New MsgBoxResult() {MsgBoxResult.Abort, MsgBoxResult.Retry, MsgBoxResult.Ignore},
            New MsgBoxResult() {MsgBoxResult.Yes, MsgBoxResult.No, MsgBoxResult.Cancel},
            New MsgBoxResult() {MsgBoxResult.Yes, MsgBoxResult.No},
            New MsgBoxResult() {MsgBoxResult.Retry, MsgBoxResult.Cancel}}
        Dim set1 = buttons(Math.Min(style And 7, 5))
        Return set1(Math.Min((style And &H300) \ &H100, set1.Length - 1))
    End Function
End Class

''' <summary>The host's run-time state the code reads and sets.</summary>
Public Class QuasiParameters
    ''' <summary>True while the tester's bias is started (the host's Start button).</summary>
    Public Property Start As Boolean
End Class
