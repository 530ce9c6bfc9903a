' Stand-in for the pulser board, which cannot be had here: the simulated tester's board as 002's
' driver (clsPulser, clsRootCOM, EEPROM) uses it over the USB library stand-in: registers, the two
' configuration EEPROMs and the pulse sequences, acting on the tester's one MTJ cell.
Imports System.Globalization

''' <summary>
''' One simulated pulser board (gen2 hardware, 5 ns clock). Registers echo what is written except:
''' the comparator output in bit 0x400 of the control register, the run bits of the start register,
''' the counters, error records and revisions, and the EEPROM data registers (SPI at 0x8002, I2C at
''' 0x8001 with its manual-mode lines at 0x8101). A sequence runs on the rising start bit: its
''' pulses act on the cell at once and the start bit clears after their duration (continuous mode:
''' at an abort).
''' </summary>
Public Class PulserBoard
    Private Const Base As Integer = &HF131, Cont0 As Integer = &HF005, SpiData As Integer = &H8002, I2cData As Integer = &H8001
    Private Const UsbFirmware As Integer = &H201, Firmware As Integer = &H102

    ' The board's own values (its hardware), per resistance range (normal, increased); its factory
    ' EEPROM holds them in the rows the driver reads.
    Public ReadOnly DacGain As Double = 1                            ' DAC counts per mV
    Public ReadOnly DacOffset() As Double = {2048, 2046}             ' DAC code of 0 mV
    Public ReadOnly ROut As Double = 50                              ' output resistance (Ohm)
    Public ReadOnly RRef() As Double = {1000, 10000}                 ' current-sense resistor (Ohm)
    Public ReadOnly SenseOffset() As Double = {1.5, 2.5}             ' offset of the sensed current on the host's low gain (mV)
    Public ReadOnly VDep() As Double = {0.002, 0.003}                ' sense error per mV of output
    Public ReadOnly CompGain(,) As Double = {{1, 2, 5, 10}, {10, 20, 50, 100}} ' comparator counts per uA, per gain select
    Public ReadOnly CompOffset As Double = 2048                      ' comparator code of 0 uA

    Private ReadOnly tester As SimTester, channel As Integer
    Private ReadOnly reg(&HFFFF) As Integer
    Private ReadOnly spi As New SpiEeprom, i2c As New I2cEeprom
    Private ReadOnly errors As New List(Of Integer)
    Private errPtr As Integer, running As Boolean, finishAt As Double, compState As Boolean
    Private ReadOnly clock As Stopwatch = Stopwatch.StartNew()

    Friend Sub New(ByVal tester As SimTester, ByVal channel As Integer, ByVal serial As String)
        Me.tester = tester : Me.channel = channel
        Dim n As Func(Of Double, String) = Function(v) v.ToString(CultureInfo.InvariantCulture)
        Program(i2c.Mem, {"11476", "", serial, "1-C", "1"})
        Program(spi.Mem, {"11476", "", n(DacOffset(0)), n(DacGain), n(CompOffset), n(CompOffset), n(CompOffset), n(CompOffset),
            n(RRef(0)), n(ROut), n(SenseOffset(0)), "5", n(CompGain(0, 0)), n(CompGain(0, 1)), n(CompGain(0, 2)), n(CompGain(0, 3)),
            n(RRef(1)), "-40,40", n(SenseOffset(1)), n(CompOffset), n(CompOffset), n(CompOffset), n(CompOffset),
            n(CompGain(1, 0)), n(CompGain(1, 1)), n(CompGain(1, 2)), n(CompGain(1, 3)), n(VDep(0) * 1000), n(VDep(1) * 1000), n(DacOffset(1))})
    End Sub

    ''' <summary>Writes 8-character rows from address 0, row 1 being the CRC of the others as the driver checks it.</summary>
    Private Shared Sub Program(ByVal mem() As Byte, ByVal rows() As String)
        rows(1) = Str(Crc12(String.Concat(rows)))
        For i As Integer = 0 To rows.Length * 8 - 1
            mem(i) = CByte(AscW(rows(i \ 8).PadRight(8)(i Mod 8)) And 255)
        Next
    End Sub

    ''' <summary>The 12-bit CRC (polynomial 0xEDB, start 0xFFF, low bit first) of the text without spaces.</summary>
    Private Shared Function Crc12(ByVal text As String) As Integer
        Dim r As Integer = &HFFF
        For Each ch As Char In text.Replace(" ", "")
            Dim c As Integer = AscW(ch) And 255
            For j As Integer = 0 To 7
                r = If(((c Xor r) And 1) <> 0, (r And &HFFF) >> 1 Xor &HEDB, (r And &HFFF) >> 1)
                c >>= 1
            Next
        Next
        Return r
    End Function

    Private ReadOnly Property Range As Integer
        Get
            Return If((reg(Base) And &H80) <> 0, 1, 0)
        End Get
    End Property

    ''' <summary>The output of a DAC code (mV).</summary>
    Private Function Level(ByVal code As Integer) As Double
        Return ((code And &HFFF) - DacOffset(Range)) / DacGain
    End Function

    ''' <summary>The static output (mV): what a meter on the output reads.</summary>
    Public ReadOnly Property OutputMV As Double
        Get
            Return Level(reg(Base + 2))
        End Get
    End Property

    ''' <summary>True while the board drives its channel: powered, bias source not the host.</summary>
    Friend ReadOnly Property Drives As Boolean
        Get
            Return (reg(Cont0) And &H8000) <> 0 AndAlso (reg(Base) And &H100) = 0
        End Get
    End Property

    ''' <summary>What the host's low gain reads of this board's current sense (mV) at i mA.</summary>
    Friend Function SenseReading(ByVal i As Double) As Double
        Return i * RRef(Range) + SenseOffset(Range) + OutputMV * VDep(Range)
    End Function

    ''' <summary>The comparator: the current (uA) through the comparator's gain against the threshold DAC (offset 35).</summary>
    Private Function Comparator(ByVal uA As Double) As Boolean
        Return CompGain(Range, reg(Base + 46) And 3) * uA + CompOffset > (reg(Base + 35) And &HFFF)
    End Function

    ''' <summary>The comparator at output level mV (inside a sequence).</summary>
    Private Function ComparatorAt(ByVal mV As Double) As Boolean
        Return Comparator(If(tester.LoadConnected, 1000 * mV / (tester.Cell.Resistance + ROut), 0))
    End Function

    Friend Function Read(ByVal addr As Integer, ByVal flags As Integer) As Integer
        Select Case addr
            Case &HF001 : Return UsbFirmware
            Case Base + 47 : Return Firmware
            Case SpiData : Return spi.Clock(0, (flags And 1) <> 0) << 1
            Case I2cData : Return If((flags And 2) <> 0, i2c.Clock(1), i2c.Sda) << 1
            Case Base : Return (reg(Base) And Not &H400) Or If(Comparator(1000 * tester.Current(channel)), &H400, 0)
            Case Base + 1
                If running AndAlso (reg(addr) And 2) = 0 AndAlso clock.Elapsed.TotalMilliseconds >= finishAt Then running = False : reg(addr) = reg(addr) And Not 1
                Return reg(addr) Or If(running, 4, 0)
            Case Base + 42
                errPtr += 1
                Return If(errPtr <= errors.Count, errors(errPtr - 1), 0)
        End Select
        Return reg(addr)
    End Function

    Friend Sub Write(ByVal addr As Integer, ByVal data As Integer, ByVal flags As Integer)
        Select Case addr
            Case SpiData : spi.Clock(data, (flags And 1) <> 0) : Return
            Case I2cData
                If (flags And 2) <> 0 Then i2c.Clock(data)
                Return
            Case I2cData Or &H100 : i2c.Manual(data)
            Case Base + 37 To Base + 40, Base + 42, Base + 43, Base + 47, Base + 52 To Base + 55, &HF001 : Return ' read-only
            Case Base + 41 : errPtr = 3 * data
            Case Base + 1
                Dim started As Boolean = (data And 1) <> 0 AndAlso (reg(addr) And 1) = 0
                reg(addr) = data And Not 4
                If (data And 1) = 0 Then running = False
                If started Then Run()
                Return
        End Select
        reg(addr) = data
    End Sub

    ''' <summary>
    ''' Runs the sequence of the test mode (offset 0, bits 0-3) for offsets 3/4 repetitions (+ 1 in
    ''' mode 3, for which the driver writes one less), each
    ''' phase the width of offsets 19/20: 2 saw ramp (offsets 5-7); 3 phases 0, 1; 4 phases 0-3;
    ''' 7 phases 0, 1, measure at phase 2's level, 3, measure; 8 a ramp per repetition from phase 3
    ''' (stepping away from 0) and from phase 1, alternating, the first negative when the step's bit
    ''' 0x800 is set, each stopping at the saw limits or where the measured comparator changes, which
    ''' is recorded as the step index (error records of offset 42). Every comparator change at a
    ''' measure counts, rising in offsets 37/38, falling in 39/40; mode 7 starts from the init-thresh
    ''' bit (start register 8), mode 8 ramps from the comparator before each ramp. 9 (6/8-phase test):
    ''' the write phase 1, a pause T2, the read at phase 2's level for T3 (offset 48) and a measure,
    ''' a pause T4 (offset 49: T2 high byte, T4 low byte), the reset phase 3 for T5 (offset 50), in
    ''' 8-phase mode (control bit 0x800) a second read and measure; T in 5 ns steps. A write that
    ''' leaves the cell out of the initial state (control bit 0x40: high, else low) counts in offsets
    ''' 52/53 when that state is low, in 54/55 when high.
    ''' </summary>
    Private Sub Run()
        Dim ns As Double = (16777216 - (((reg(Base + 19) And &HFF00) << 8) Or reg(Base + 20))) * 5
        Dim reps As Long = ((CLng(reg(Base + 4)) << 16) Or reg(Base + 3)) + If((reg(Base) And 15) = 3, 1, 0)
        Dim p() As Integer = {reg(Base + 8), reg(Base + 9), reg(Base + 10), reg(Base + 11)}
        Dim pulses As Long, rising As Integer, falling As Integer, extraNs As Double, sixPhase(1) As Integer
        Dim apply As Action(Of Integer) = Sub(code)
                                              tester.Cell.Pulse(Level(code), ns)
                                              pulses += 1
                                          End Sub
        Dim measure As Func(Of Boolean) = Function()
                                              Dim c As Boolean = ComparatorAt(Level(p(2)))
                                              If c <> compState Then
                                                  If c Then rising += 1 Else falling += 1
                                              End If
                                              compState = c
                                              Return c
                                          End Function
        errors.Clear()
        compState = (reg(Base + 1) And 8) <> 0
        Dim lo As Integer = reg(Base + 5) And &HFFF, hi As Integer = reg(Base + 6) And &HFFF, stp As Integer = reg(Base + 7) And &H7FF
        For r As Long = 1 To reps
            Select Case reg(Base) And 15
                Case 2
                    For code As Integer = lo To hi Step Math.Max(stp, 1)
                        apply(code)
                    Next
                Case 3 : apply(p(0)) : apply(p(1))
                Case 4 : apply(p(0)) : apply(p(1)) : apply(p(2)) : apply(p(3))
                Case 7 : apply(p(0)) : apply(p(1)) : apply(p(2)) : measure() : apply(p(3)) : measure()
                Case 8
                    Dim up As Boolean = (r Mod 2 = 1) <> ((reg(Base + 7) And &H800) <> 0)
                    Dim code As Integer = If(up, p(1), p(3)) And &HFFF, n As Integer = 0, before As Boolean = ComparatorAt(Level(p(2)))
                    compState = before
                    Do
                        apply(code)
                        If measure() <> before Then Exit Do
                        n += 1 : code += If(up, stp, -stp)
                    Loop While stp > 0 AndAlso code >= lo AndAlso code <= hi
                    errors.AddRange({n And &HFFFF, (n >> 16) And &H7FFF, If(compState = before, 0, If(compState, 1, 2))})
                Case 9
                    Dim initLow As Boolean = (reg(Base) And &H40) = 0, t3 As Double = 5 * reg(Base + 48), t5 As Double = 5 * reg(Base + 50)
                    apply(p(1)) : tester.Cell.Pulse(Level(p(2)), t3)
                    If measure() <> initLow Then sixPhase(If(initLow, 0, 1)) += 1
                    tester.Cell.Pulse(Level(p(3)), t5)
                    If (reg(Base) And &H800) <> 0 Then tester.Cell.Pulse(Level(p(2)), t3) : measure() : extraNs += t3
                    extraNs += t3 + t5 + 5 * ((reg(Base + 49) >> 8) + (reg(Base + 49) And &HFF))
                Case Else : Exit For
            End Select
        Next
        reg(Base + 37) = rising And &HFFFF : reg(Base + 38) = rising >> 16
        reg(Base + 39) = falling And &HFFFF : reg(Base + 40) = falling >> 16
        reg(Base + 43) = errors.Count \ 3
        reg(Base + 52) = sixPhase(0) And &HFFFF : reg(Base + 53) = sixPhase(0) >> 16
        reg(Base + 54) = sixPhase(1) And &HFFFF : reg(Base + 55) = sixPhase(1) >> 16
        running = True
        finishAt = clock.Elapsed.TotalMilliseconds + (pulses * ns + extraNs) / 1000000.0
    End Sub
End Class

''' <summary>
''' The SPI EEPROM (256 bytes), one bit per 16-bit word: MOSI bit 0x1, MISO bit 0x2, MSB first.
''' A transfer is opcode, address byte, data; it ends when chip select is released: WREN (6) sets
''' the write latch, WRITE (2) then stores its data, READ (3) clocks out from the address.
''' </summary>
Friend Class SpiEeprom
    Friend ReadOnly Mem(255) As Byte
    Private bits, shift, op, addr As Integer, latch As Boolean
    Private ReadOnly data As New List(Of Byte)

    Friend Sub New()
        For i As Integer = 0 To 255 : Mem(i) = 255 : Next
    End Sub

    ''' <summary>One clock with MOSI bit 0x1 of word; returns MISO.</summary>
    Friend Function Clock(ByVal word As Integer, ByVal release As Boolean) As Integer
        Dim miso As Integer = 1
        If op = 3 AndAlso bits >= 16 Then miso = (Mem((addr + (bits - 16) \ 8) And 255) >> (7 - (bits - 16) Mod 8)) And 1
        shift = ((shift << 1) Or (word And 1)) And 255
        bits += 1
        If bits = 8 Then op = shift
        If bits = 16 Then addr = shift
        If bits > 16 AndAlso bits Mod 8 = 0 Then data.Add(CByte(shift))
        If release Then
            If op = 6 AndAlso bits = 8 Then latch = True
            If op = 2 AndAlso latch Then
                For i As Integer = 0 To data.Count - 1 : Mem((addr + i) And 255) = data(i) : Next
                latch = False
            End If
            bits = 0 : op = 0 : data.Clear()
        End If
        Return miso
    End Function
End Class

''' <summary>
''' The I2C EEPROM (256 bytes, device byte 0xA0). Start and stop come from the manual-mode lines
''' (dat 1, clk 2, dir 4, manual 0x10); each burst word is one clock (data bit 0x1 in, SDA out as
''' bit 0x2); after 8 bits the ninth clock acknowledges: the device's ACK comes on a manual clock with
''' dir set or on the ninth word, the master's after a byte read (0 = more, 1 = end).
''' </summary>
Friend Class I2cEeprom
    Friend ReadOnly Mem(255) As Byte
    ''' <summary>The data line as the device drives it (1 = released).</summary>
    Friend Sda As Integer = 1
    Private state As Integer ' 0 idle, 1 device byte, 2 word address, 3 data written, 4 data read
    Private bits, shift, ptr, lines As Integer, sending, acked As Boolean

    Friend Sub New()
        For i As Integer = 0 To 255 : Mem(i) = 255 : Next
    End Sub

    Friend Sub Manual(ByVal v As Integer)
        If (v And &H10) <> 0 Then
            If (v And lines And 2) <> 0 AndAlso (lines And 1) <> (v And 1) Then state = If((v And 1) = 0, 1, 0) : bits = 0 ' start / stop
            If (v And 6) = 6 AndAlso bits = 8 Then Clock(1)
        End If
        lines = v
    End Sub

    ''' <summary>One clock; returns the bit the device puts on SDA.</summary>
    Friend Function Clock(ByVal word As Integer) As Integer
        If bits = 8 Then
            bits = 0
            If Not sending Then Sda = If(acked, 0, 1) : Return Sda
            If (word And 1) = 0 Then ptr = (ptr + 1) And 255 Else state = 0
            Return 1
        End If
        If bits = 0 Then sending = state = 4
        bits += 1
        If sending Then Return (Mem(ptr) >> (8 - bits)) And 1
        shift = ((shift << 1) Or (word And 1)) And 255
        If bits = 8 Then
            acked = state > 0
            Select Case state
                Case 1
                    acked = (shift And &HFE) = &HA0
                    state = If(Not acked, 0, If((shift And 1) <> 0, 4, 2))
                Case 2 : ptr = shift : state = 3
                Case 3 : Mem(ptr) = CByte(shift) : ptr = (ptr + 1) And 255
            End Select
        End If
        Return 1
    End Function
End Class
