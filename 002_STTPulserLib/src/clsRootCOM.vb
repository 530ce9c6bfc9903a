' Keeps a host-side image of 16-bit board registers and sends single-word and block register
' access to a clsUSBUCom instance created with the class. Single writes go to the device and then
' into the image, while reads always come from the device. Item and SetRegB work only from the
' image. Each access raises RegWordEvent or RegBlockEvent for logging, and errors are shown
' through gUserMsgBox instead of being thrown.
Option Explicit On
Public Class clsRootCOM
    Const errModID As String = "clsRootCOM: "
    ''' <summary>
    ''' Covers addresses &amp;H8000 to &amp;HFFFF, indexed by address minus 32768; for example
    ''' &amp;HF002 lands at index 28674.
    ''' </summary>
    Private RegImg(32767) As UInt16
    Private USB As New clsUSBUCom
    Public TAG As String

    Public Event RegWordEvent(ByRef strVal As String)
    Public Event RegBlockEvent(ByRef strVal As String, ByRef buf() As UInt16)
    Public Sub UpdateUserFeedback(ByRef newstatus As String, ByRef prg As Single)
        RaiseEvent PopHDWMessage(newstatus, prg)
    End Sub
    Public Event PopHDWMessage(ByRef strVal As String, ByRef prg As Single)

    Public Sub DetectAllBoards(ByRef HdriverList() As String)
        USB.DetectAll(HdriverList)
    End Sub

    Public Sub Initialize(ByRef sDriverName As String)
        USB.Initialize(sDriverName)
    End Sub

    Public ReadOnly Property Present() As Boolean
        Get
            If USB Is Nothing Then
                Return False
            End If
            Return USB.Present
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal Addr As UInt16, Optional ByVal Mask As UInt16 = &HFFFF) As UInt16
        Get
            ' Returns the cached word, not a device read, so it reflects only what SetRegWord last
            ' stored there; words never written read as 0.
            Return (RegImg(Addr - 32768) And Mask)
        End Get
    End Property


    Public Sub SetRegB(ByRef RegAddr As UInt16, ByVal Mask As UInt16, ByVal data As UInt16)
        ' Read-modify-write against the image. Bits under Mask are cleared from the cached word
        ' and data is ORed in as given. With cached &H00F0, Mask &H000F and data &H0005, the word
        ' written is &H00F5.
        SetRegWord(RegAddr, (RegImg(RegAddr - 32768) And (Not Mask)) Or data)
    End Sub

    Public Function GetRegB(ByRef RegAddr As UInt16, ByVal Mask As UInt16) As UInt16
        ' Unlike Item, this queries the device and leaves the image untouched.
        Return (GetRegWord(RegAddr) And Mask)
    End Function


    Public Sub SetRegWord(ByVal Addr As UInt16, ByVal data As UInt16)
        Try
            If USB IsNot Nothing Then USB.SingleWrite(Addr, data)
            ' The image is updated even when no board is present and SingleWrite returned False
            ' without writing.
            RegImg((Addr - 32768)) = data
            RaiseEvent RegWordEvent("SetRegWord " + Hex(Addr) + "=" + Hex(data))
        Catch ex As Exception
            gUserMsgBox(errModID + "SetRegWord " + ex.Message, MsgBoxStyle.OkOnly, "STTPulser")
        End Try
    End Sub
    Public Function GetRegWord(ByVal Addr As UInt16) As UInt16
        ' Stays 0 when no board is present, because SingleRead then leaves it unchanged.
        Dim readback As UInt16 = 0
        Try
            If USB IsNot Nothing Then USB.SingleRead(Addr, readback)
            RaiseEvent RegWordEvent("GetRegWord " + Hex(Addr) + "=" + Hex(readback))
        Catch ex As Exception
            gUserMsgBox(errModID + "GetRegWord " + ex.Message, MsgBoxStyle.OkOnly, "STTPulser")
        End Try
        Return readback
    End Function


    ''' <summary>
    ''' Block writes do not update RegImg, so Item and SetRegB do not see these words.
    ''' </summary>
    Public Sub SetRegBlock(ByVal Addr As UInt16, ByRef buffer() As UInt16, Optional ByRef ResetCS As Int16 = 1)
        Try
            If USB IsNot Nothing Then USB.BurstFifoWrite(Addr, buffer, ResetCS)
            RaiseEvent RegBlockEvent("SetRegBlock " + Hex(Addr), buffer)
        Catch ex As Exception
            gUserMsgBox(errModID + "SetRegBlock " + ex.Message, MsgBoxStyle.OkOnly, "STTPulser")
        End Try
    End Sub

    Public Function GetRegBlock(ByVal Addr As UInt16, ByRef buffer() As UInt16, Optional ByRef ResetCS As Int16 = 1) As Int16
        Try
            ' The buffer is filled in place and its length sets the word count; the transfer
            ' result is discarded, so callers always get 0.
            If USB IsNot Nothing Then USB.BurstFifoRead(Addr, buffer, ResetCS)
            RaiseEvent RegBlockEvent("GetRegBlock " + Hex(Addr), buffer)
        Catch ex As Exception
            gUserMsgBox(errModID + "GetRegBlock " + ex.Message, MsgBoxStyle.OkOnly, "STTPulser")
        End Try

        Return 0
    End Function

    Public Function VerifyBus(Optional ByRef ReadBackAddr1 As UInt16 = &HF002, Optional ByRef ReadBackAddr2 As UInt16 = &HF003) As Boolean
        Dim readback As UInt16
        ' Both patterns are written before the first readback, so a bus that only echoes the most
        ' recent write returns &HAAAA for the first address and fails. Without a board, GetRegWord
        ' yields 0 and the check returns False.
        SetRegB(ReadBackAddr1, &HFFFF, &H5555)
        SetRegB(ReadBackAddr2, &HFFFF, &HAAAA)
        readback = GetRegB(ReadBackAddr1, &HFFFF)

        RaiseEvent PopHDWMessage("VerifyBus 0x5555 = h" + Hex(readback), 0)
        If (readback <> &H5555) Then
            Return False
        End If
        readback = GetRegB(ReadBackAddr2, &HFFFF)

        RaiseEvent PopHDWMessage("VerifyBus 0xAAAA = h" + Hex(readback), 0)
        If (readback <> &HAAAA) Then
            Return False
        End If
        Return True
    End Function
End Class
