''' <summary>
''' Builds a dashed decimal serial number from a string's CRC-32 and decodes letter-encoded serials
''' back into a number. MakeSerialNumber calls CalcCRC, which uses ShiftRight for unsigned right
''' shifts because VB's &gt;&gt; on Integer keeps the sign bit.
''' </summary>
Module SYSSER

    Private Const HKEY_LOCAL_MACHINE As Integer = &H80000002
    Public Const gComputerIDReg As String = "SYSTEM\CurrentControlSet\Control\Computer\ComputerName"
    Public Const gComputerMACReg As String = "SOFTWARE\Microsoft\Windows Genuine Advantage\MAC"


    Private Declare Function RegOpenKeyEx Lib "advapi32" _
         Alias "RegOpenKeyExA" ( _
         ByVal hKey As Integer, _
         ByVal lpSubKey As String, _
         ByVal ulOptions As Integer, _
         ByVal samDesired As Integer, _
         ByRef phkResult As Integer) As Integer

    Private Declare Function RegQueryValueEx Lib "advapi32" _
         Alias "RegQueryValueExA" ( _
         ByVal hKey As Integer, _
         ByVal lpValueName As String, _
         ByVal lpReserved As Integer, _
         ByRef lpType As Integer, _
         ByVal lpData As String, _
         ByRef lpcbData As Integer) As Integer

    Private Declare Function RegCloseKey Lib "advapi32" ( _
         ByVal hKey As Integer) As Integer


    Private Function CalcCRC(ByRef buf As String, ByRef cnt As Short, ByRef r As Integer) As Integer
        Dim c As Short
        Dim i As Short
        Dim j As Short
        For j = 1 To cnt
            c = Asc(Mid(buf, j, 1))
            For i = 0 To 7
                ' Reflected CRC-32 step: when the low bits of the character and the register
                ' differ, the register is shifted and XORed with polynomial &HEDB88320; otherwise
                ' it is only shifted. Eight passes consume one character.
                If ((c And 1) Xor (r And 1)) Then r = ShiftRight(r) Xor &HEDB88320 Else r = ShiftRight(r)
                c = c >> 1
            Next
        Next
        CalcCRC = r
    End Function

    Public Function DecryptSerialNumber(ByRef encrypted As String) As Short
        Dim acc As Integer
        Dim p As Short
        Dim i As Short
        Dim v As Short
        acc = 0
        For p = 7 To 0 Step -1
            For i = 1 To 4
                acc = ShiftLeft(acc)
            Next i

            ' After four left shifts, each character's offset from "A" is added as the next
            ' four-bit digit, taking characters from position 7 downward.
            acc = acc + (Asc(Mid(encrypted, p, 1)) - 65)
        Next
        v = acc And &HFF
        For i = 0 To 8
            acc = ShiftRight(acc)
        Next i
        ' The low byte taken before the nine right shifts is the divisor for what remains.
        DecryptSerialNumber = acc \ v
    End Function

    Public Function MakeSerialNumber(ByRef sBuf As String, ByRef nLen As Short) As String
        Dim lCRC As Integer
        Dim uCRC As Double
        Dim sCRC As String
        lCRC = CalcCRC(sBuf, nLen, -1)
        If lCRC >= 0 Then
            uCRC = lCRC
        Else
            ' Reads the signed CRC as unsigned 32-bit, so -1 becomes 2147483647 + 2147483648 =
            ' 4294967295.
            uCRC = (lCRC And &H7FFFFFFF) + 2147483648.0#
        End If
        sCRC = Format(uCRC, "000000000")
        ' Reorders the padded digits, so 123456789 becomes "45-6789-123".
        sCRC = Mid(sCRC, 4, 2) & "-" & Mid(sCRC, 6, 4) & "-" & Mid(sCRC, 1, 3)
        MakeSerialNumber = sCRC
    End Function

    Public Function ShiftRight(v As Integer) As Integer
        Dim acc As Integer
        If (v And &H80000000) = 0 Then
            acc = 0
        Else
            acc = &H40000000
        End If
        ' Clears the sign bit before halving and moves it to bit 30, which gives a logical shift
        ' right by one; &H80000000 becomes &H40000000.
        ShiftRight = ((v And &H7FFFFFFF) \ 2) Or acc
    End Function
    Private Function ShiftLeft(v As Integer) As Integer
        Dim acc As Integer
        If (v And &H80000000) = 0 Then
            acc = 0
        Else
            acc = &H40000000
        End If
        ShiftLeft = (CShort(v And &H7FFFFFFF) << 1) Or acc
    End Function

End Module
