' Wraps the native ISIUCom library to find, open and talk to USB boards that report vendor &H547
' and product &H1011. DetectAll probes device names Ezusb-0 through Ezusb-31. Initialize opens a
' given or first-found board and sets Present, and the transfer methods then use the stored
' handle. SingleWrite, SingleRead and BurstFifoRead skip the library when Present is False. Burst
' calls pin the managed array so native code can send or fill it directly.
Option Explicit On

Imports System.Runtime.InteropServices


Public Class clsUSBUCom
    Private Const INVALID_HANDLE As UInt32 = &HFFFFFFFFUI
    Private Const MAX_USB_DEV_NUMBER As Int16 = 32
    Private Const ErrModID As String = "clsUSBUCom: "

    ''' <summary>
    ''' Starts at the invalid value, so nothing counts as open until Initialize succeeds.
    ''' </summary>
    Private hDriver As UInt32 = INVALID_HANDLE
    ''' <summary>
    ''' Reused by every burst call; it holds a pinned array only for the duration of one native
    ''' transfer.
    ''' </summary>
    Private handle As System.Runtime.InteropServices.GCHandle
    Private mvarPresent As Boolean = False
    ''' <summary>
    ''' True only while a burst transfer is inside the native call; exposed through Busy.
    ''' </summary>
    Private imbusy As Boolean

    'ISIUCOM dll declarations
    Private Declare Function OpenUSBHandle Lib "ISIUCom" (ByVal lpFileName As String) As UInt32
    Private Declare Sub CloseUSBHandle Lib "ISIUCom" (ByVal uHandle As UInt32)
    Private Declare Function SingleUSBWrite Lib "ISIUCom" Alias "SingleWrite" (ByVal uHandle As UInt32, ByVal Addr As UInt16, ByVal data As UInt16) As Boolean
    Private Declare Function BurstUSBRead Lib "ISIUCom" Alias "BurstFifoRead" (ByVal uHandle As UInt32, ByVal Addr As UInt16, ByRef DataLen As UInt32, ByVal DataPtr As IntPtr) As Integer
    Private Declare Function BurstUSBReadSpecial Lib "ISIUCom" Alias "BurstFifoReadSpecial" (ByVal uHandle As UInt32, ByVal Addr As UInt16, ByRef DataLen As UInt32, ByVal DataPtr As Int32) As Integer
    Private Declare Function BurstUSBWrite Lib "ISIUCom" Alias "BurstFifoWrite" (ByVal uHandle As UInt32, ByVal Addr As UInt16, ByRef DataLen As UInt32, ByVal DataPtr As IntPtr) As Integer
    Private Declare Function SingleUSBRead Lib "ISIUCom" Alias "SingleRead" (ByVal uHandle As UInt32, ByVal Addr As UInt16, ByRef data As UInt16) As Boolean
    Private Declare Function GetDevDescr Lib "ISIUCom" (ByVal uHandle As UInt32, ByRef VendorID As UInt32, ByRef ProductID As UInt32) As Boolean
    Private Declare Sub SetSlowIO Lib "ISIUCom" (ByVal uHandle As UInt32, ByVal ValToSet As Boolean, ByVal bypassSW As Boolean)
    Private Declare Function GetQST2USB Lib "ISIUCom" (ByVal uHandle As UInt32) As Boolean
    Private Declare Sub SetQST2USB Lib "ISIUCom" (ByVal uHandle As UInt32, ByVal ValToSet As Boolean)
    Private Declare Function GetResetCS Lib "ISIUCom" (ByVal uHandle As UInt32) As Boolean
    Private Declare Sub SetResetCS Lib "ISIUCom" (ByVal uHandle As UInt32, ByVal ValToSet As Boolean)
    Private Declare Function GetUSBRegDirect Lib "ISIUCom" (ByVal uHandle As UInt32) As UInt16
    Private Declare Sub SetUSBRegDirect Lib "ISIUCom" (ByVal uHandle As UInt32, ByVal ValToSet As UInt16)
    Private Declare Function GetPtr Lib "ISIUCom" (ByVal uHandle As UInt32) As UInt32
    Private Declare Function GetPipeInfo Lib "ISIUCom" (ByVal uHandle As UInt32) As Int64
    Private Declare Sub SetA3Instr Lib "ISIUCom" (ByVal uHandle As UInt32, ByVal ValToSet As Boolean)

    Friend ReadOnly Property Busy() As Boolean
        Get
            Return imbusy
        End Get
    End Property
    Public ReadOnly Property Present() As Boolean
        Get
            Return mvarPresent
        End Get
    End Property


    Public Function OpenDriver(ByVal sDriverName As String) As UInt32
        ' Builds a Windows device path, so Ezusb-3 becomes \\.\Ezusb-3.
        Dim sDvrName As String = "\\.\" + sDriverName
        Return OpenUSBHandle(sDvrName)
    End Function

    Public Function SingleWrite(ByVal Addr As UInt16, ByVal data As UInt16) As Boolean
        If Not mvarPresent Then Return False
        Return SingleUSBWrite(hDriver, Addr, data)
    End Function
    Public Function BurstFifoWrite(ByVal Addr As UInt16, ByRef buffer() As UInt16, Optional ByVal ResetCS As Int16 = 1) As Int32
        Dim WriteBack As Integer
        ' A nonzero ResetCS turns A3 instruction mode on before the transfer, and zero turns it
        ' off; the same rule applies in BurstFifoRead.
        SetA3Instr(hDriver, Not (ResetCS = 0))
        imbusy = True
        ' Pinning stops the garbage collector from moving the array while the native side holds
        ' its address. The word count is UBound plus one, so buffer(255) sends 256 words.
        handle = System.Runtime.InteropServices.GCHandle.Alloc(buffer, GCHandleType.Pinned)
        WriteBack = BurstUSBWrite(hDriver, Addr, UBound(buffer) + 1, handle.AddrOfPinnedObject)
        handle.Free()
        imbusy = False
        Return WriteBack
    End Function

    Public Function BurstFifoRead(ByVal Addr As UInt16, ByRef buffer() As UInt16, Optional ByVal ResetCS As Int16 = 1) As Int32
        Dim Readback As Integer
        If Not mvarPresent Then Return 0
        SetA3Instr(hDriver, Not (ResetCS = 0))
        imbusy = True
        handle = System.Runtime.InteropServices.GCHandle.Alloc(buffer, GCHandleType.Pinned)
        Readback = BurstUSBRead(hDriver, Addr, UBound(buffer) + 1, handle.AddrOfPinnedObject)
        handle.Free()
        imbusy = False
        Return Readback
    End Function

    Public Function SingleRead(ByVal Addr As UInt16, ByRef data As UInt16) As Integer
        ' CInt of a Boolean True gives -1, so the result is -1 on success and 0 on failure or when
        ' no board is present.
        If mvarPresent Then Return CInt(SingleUSBRead(hDriver, Addr, data))
        Return 0
    End Function

    Public Sub DetectAll(ByRef strAr() As String)
        'Enumerates over max of 32 devices.
        Dim strName As String = ""
        Dim Index As Integer = 0
        Dim iDev As Short
        Dim VendorID As UInt32, ProductID As UInt32
        Dim bRet As Boolean
        Dim hDev As UInt32

        ' Leaves room beyond the 32 probed names; slot 0 stays unused and matches are stored from
        ' index 1.
        ReDim strAr(100)

        For iDev = 0 To MAX_USB_DEV_NUMBER - 1
            strName = "Ezusb-" & CStr(iDev)
            hDev = OpenDriver(strName)
            ' A name counts as opened when GetPtr does not return &HFFFFFFFF; other names are
            ' skipped.
            If GetPtr(hDev) <> INVALID_HANDLE Then
                bRet = GetDevDescr(hDev, VendorID, ProductID)
                ' A descriptor failure closes that handle, raises error 1000 and ends the whole
                ' scan.
                If Not bRet Then
                    CloseUSBHandle(hDev)
                    Err.Raise(1000, , "Could not get USB Device Descriptor")
                End If

                If (VendorID = &H547UI) And (ProductID = &H1011UI) Then
                    Index = Index + 1
                    strAr(Index) = strName
                End If
                CloseUSBHandle(hDev)
            End If

        Next
        ' Trims the array so UBound equals the number of matching boards. With none found, only
        ' the empty slot 0 remains, which Initialize treats as no board.
        ReDim Preserve strAr(Index)
    End Sub

    Public Sub Initialize(ByRef usbDriveRName As String)
        Dim VendorID As UInt32, ProductID As UInt32
        Dim bRet As Boolean
        Dim strAr() As String = Nothing

        Try
            ' Any name not starting with Ezusb, including an empty one, selects the first detected
            ' board. Because the parameter is ByRef, the caller receives the chosen name, or an
            ' empty string when none was found.
            If Left(usbDriveRName, 5) <> "Ezusb" Then
                ' Pick the first one we can find
                DetectAll(strAr)
                If UBound(strAr) > 0 Then
                    usbDriveRName = strAr(1)
                Else
                    usbDriveRName = ""
                End If
            End If
            ' Present is set before opening and cleared again if the open or the ID check fails.
            mvarPresent = True
            hDriver = OpenDriver(usbDriveRName)
            If GetPtr(hDriver) = INVALID_HANDLE Then
                mvarPresent = False
                Exit Sub 'no driver
            End If
            bRet = GetDevDescr(hDriver, VendorID, ProductID)
            ' The pipe information result is not used.
            GetPipeInfo(hDriver)
            ' A board with other IDs is closed at once, leaving Present False so later single
            ' transfers and burst reads are skipped.
            If (VendorID = &H547UI) And (ProductID = &H1011UI) Then
                mvarPresent = True
            Else
                CloseUSBHandle(hDriver)
                mvarPresent = False
            End If
        Catch ex As Exception
            ' Exceptions, including error 1000 from DetectAll, are shown to the user instead of
            ' propagating, so Present keeps whatever value it had when the error occurred.
            gUserMsgBox(ErrModID + "Initialize " + ex.Message, MsgBoxStyle.OkOnly, "STTPulser")
        End Try

    End Sub

    Public Sub New()
    End Sub
End Class
