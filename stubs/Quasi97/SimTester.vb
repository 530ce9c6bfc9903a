' Stand-in for the tester's hardware, which cannot be had here: the simulated tester. One MTJ cell
' shared by every stand-in (the host's measurements and fields, the pulser boards' pulses and
' comparators), and two pulser boards answering the board's USB library stand-in
' (stubs/ISIUCom). Its values come from tester.ini beside this assembly.
Imports System.Globalization
Imports System.IO

''' <summary>
''' The simulated tester of one host Application. Wiring: pulser board k is USB device Ezusb-k and
''' drives host channel k (k = 0, 1); the one cell sits on every channel. A board drives its channel
''' while powered with its bias-source bit clear (the pulser's voltage mode): the cell is biased by
''' its output through ROut; otherwise the host's bias of that channel is the current (mA).
''' </summary>
Public Class SimTester
    ''' <summary>tester.ini: Rlow, Rhigh (Ohm), Vc (mV), Hc, Hoff (Oe), Delta, Tau0 (ns), Seed, Pulser0Serial, Pulser1Serial.</summary>
    Public ReadOnly Settings As Dictionary(Of String, String)
    Public ReadOnly Cell As MTJCell
    Public ReadOnly Boards As New List(Of PulserBoard)
    ''' <summary>False while the cell is taken off the outputs (what "disconnect the load" asks).</summary>
    Public Property LoadConnected As Boolean = True
    Friend ReadOnly FrontEnd As cls2xBarG3
    Private ReadOnly host As QST2001Plus

    ''' <summary>flags: 1 = chip select released after the word, 2 = a clock of a burst transfer.</summary>
    Friend Delegate Function ReadWord(ByVal dev As Integer, ByVal addr As Integer, ByVal flags As Integer) As Integer
    Friend Delegate Function WriteWord(ByVal dev As Integer, ByVal addr As Integer, ByVal data As Integer, ByVal flags As Integer) As Integer
    Private Declare Sub StandInSetDevice Lib "ISIUCom" (ByVal read As ReadWord, ByVal write As WriteWord)
    ' The shim keeps bare function pointers: the registered delegates must stay referenced here.
    Private Shared reader As ReadWord, writer As WriteWord

    ''' <summary>Builds the tester from tester.ini and makes its boards the ones the USB library answers with.</summary>
    Friend Sub New(ByVal host As QST2001Plus, ByVal frontEnd As cls2xBarG3)
        Settings = ReadSettings(Path.Combine(Path.GetDirectoryName(GetType(SimTester).Assembly.Location), "tester.ini"))
        Cell = New MTJCell(Value("Rlow"), Value("Rhigh"), Value("Vc"), Value("Hc"), Value("Hoff"), Value("Delta"), Value("Tau0"), CInt(Value("Seed")))
        For k As Integer = 0 To 1
            Boards.Add(New PulserBoard(Me, k, Settings("Pulser" & k & "Serial")))
        Next
        Me.host = host : Me.FrontEnd = frontEnd
        host.Tester = Me
        reader = AddressOf Read : writer = AddressOf Write
        StandInSetDevice(reader, writer)
    End Sub

    ''' <summary>key = value lines; lines starting with ; are comments.</summary>
    Private Shared Function ReadSettings(ByVal file As String) As Dictionary(Of String, String)
        Dim settings As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        For Each line In IO.File.ReadAllLines(file).Where(Function(l) Not l.TrimStart().StartsWith(";"))
            Dim kv() As String = line.Split({"="c}, 2)
            If kv.Length = 2 Then settings(kv(0).Trim()) = kv(1).Trim()
        Next
        Return settings
    End Function

    Private Function Value(ByVal key As String) As Double
        Return Double.Parse(Settings(key), CultureInfo.InvariantCulture)
    End Function

    ''' <summary>The board on host channel ch, or Nothing.</summary>
    Friend Function Board(ByVal ch As Integer) As PulserBoard
        Return If(ch >= 0 AndAlso ch < Boards.Count, Boards(ch), Nothing)
    End Function

    ''' <summary>The bias of the cell on channel ch (mV): the driving board's output, else the host's current times R.</summary>
    Private Function Bias(ByVal ch As Integer) As Double
        If Not LoadConnected Then Return 0
        Dim b As PulserBoard = Board(ch)
        Return If(b IsNot Nothing AndAlso b.Drives, b.OutputMV, host.GetReadBias(CShort(ch)) * Cell.Resistance)
    End Function

    ''' <summary>The current through the cell on channel ch (mA).</summary>
    Friend Function Current(ByVal ch As Integer) As Double
        Dim b As PulserBoard = Board(ch)
        Return Bias(ch) / (Cell.Resistance + If(b IsNot Nothing AndAlso b.Drives, b.ROut, 0))
    End Function

    ''' <summary>The voltage across the one cell (mV), which every channel's voltage reading sees: that of the channel biasing it most.</summary>
    Friend Function CellVoltage() As Double
        Return Enumerable.Range(0, Boards.Count).Select(Function(ch) Current(ch) * Cell.Resistance).OrderBy(Function(v) Math.Abs(v)).Last()
    End Function

    ''' <summary>
    ''' Lets the cell feel the bias (the strongest channel's) and the field it held since the last
    ''' call; every access to the tester calls it first.
    ''' </summary>
    Friend Sub Settle()
        Cell.Hold(Enumerable.Range(0, Boards.Count).Select(AddressOf Bias).OrderBy(Function(v) Math.Abs(v)).Last(), host.GetField())
    End Sub

    Private Function Read(ByVal dev As Integer, ByVal addr As Integer, ByVal flags As Integer) As Integer
        If dev >= Boards.Count Then Return -1
        Settle()
        Return Boards(dev).Read(addr, flags)
    End Function

    Private Function Write(ByVal dev As Integer, ByVal addr As Integer, ByVal data As Integer, ByVal flags As Integer) As Integer
        If dev >= Boards.Count Then Return -1
        Settle()
        Boards(dev).Write(addr, data, flags)
        Return 0
    End Function
End Class

''' <summary>
''' The MTJ cell: low (Rlow) or high (Rhigh). A field beyond +Hc+Hoff sets it high, below -Hc+Hoff
''' low. A voltage V (mV) across it for t ns switches it toward high when V is positive and toward
''' low when negative, with probability 1 - exp(-(t/Tau0)·exp(-Delta·(1 - |V|/Vc))); a read bias
''' held over time acts by the same law, and a field held over time by HoldField's. The law is
''' drawn as one exponential budget of (t/Tau0)·exp(...) that pulses and holds spend, so the seeded
''' Random is used once per switch and runs repeat.
''' </summary>
Public Class MTJCell
    Public ReadOnly Rlow, Rhigh, Vc, Hc, Hoff, Delta, Tau0 As Double
    ''' <summary>The state: True = high resistance. It starts low.</summary>
    Public Property High As Boolean
    Private ReadOnly rnd As Random
    Private budget As Double
    Private ReadOnly clock As Stopwatch = Stopwatch.StartNew()
    Private lastNs As Double
    ''' <summary>True during the fast sweep's capture, whose points hold their field for the capture time, not the real time.</summary>
    Friend Sweeping As Boolean

    Friend Sub New(ByVal rlow As Double, ByVal rhigh As Double, ByVal vc As Double, ByVal hc As Double, ByVal hoff As Double, ByVal delta As Double, ByVal tau0 As Double, ByVal seed As Integer)
        Me.Rlow = rlow : Me.Rhigh = rhigh : Me.Vc = vc : Me.Hc = hc : Me.Hoff = hoff : Me.Delta = delta : Me.Tau0 = tau0
        rnd = New Random(seed)
        budget = -Math.Log(1 - rnd.NextDouble())
    End Sub

    Public ReadOnly Property Resistance As Double
        Get
            Return If(High, Rhigh, Rlow)
        End Get
    End Property

    ''' <summary>A field (Oe) on the cell. A field sweep is a loop of this with readings between.</summary>
    Public Sub ApplyField(ByVal oe As Double)
        If oe > Hc + Hoff Then High = True
        If oe < -Hc + Hoff Then High = False
    End Sub

    ''' <summary>
    ''' A field (Oe) held on the cell for t ns: beyond ±Hc+Hoff as ApplyField; short of it the field
    ''' switches the cell toward its sign with probability 1 - exp(-(t/Tau0)·exp(-Delta·(1 - |oe - Hoff|/Hc)²))
    ''' (the thermally activated switching of the same barrier, lowered by the field), drawn from the
    ''' same budget as the pulses.
    ''' </summary>
    Public Sub HoldField(ByVal oe As Double, ByVal ns As Double)
        ApplyField(oe)
        Dim h As Double = (oe - Hoff) / Hc
        If ns <= 0 OrElse h = 0 OrElse (h > 0) = High OrElse Math.Abs(h) >= 1 Then Exit Sub
        budget -= ns / Tau0 * Math.Exp(-Delta * (1 - Math.Abs(h)) ^ 2)
        If budget > 0 Then Exit Sub
        High = h > 0
        budget = -Math.Log(1 - rnd.NextDouble())
    End Sub

    ''' <summary>V mV across the cell for t ns; True when it switched.</summary>
    Public Function Pulse(ByVal mV As Double, ByVal ns As Double) As Boolean
        If mV = 0 OrElse (mV > 0) = High Then Return False
        budget -= ns / Tau0 * Math.Exp(-Delta * (1 - Math.Abs(mV) / Vc))
        If budget > 0 Then Return False
        High = mV > 0
        budget = -Math.Log(1 - rnd.NextDouble())
        Return True
    End Function

    ''' <summary>The bias mV and the field oe (Oe) held since the last call.</summary>
    Friend Sub Hold(ByVal mV As Double, ByVal oe As Double)
        Dim now As Double = clock.Elapsed.TotalMilliseconds * 1000000.0
        Pulse(mV, now - lastNs)
        If Not Sweeping Then HoldField(oe, now - lastNs)
        lastNs = now
    End Sub
End Class
