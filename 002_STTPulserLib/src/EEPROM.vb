Imports System.IO
Imports System.Runtime.InteropServices
''' <summary>
''' Holds the board's configuration fields as 8-character values and moves them between this table
''' and the device over SPI or I2C, or a file in place of the device.
''' </summary>
<Guid("757BAFAD-AFF1-4BEE-90AC-F228D7BA9689"), ComVisible(True), ClassInterface(ClassInterfaceType.AutoDual)> Public Class EEPROM

    Const errModID As String = "EEPROM: "
    ''' <summary>
    ''' Column 0 holds the field name, 1 the value to write and 2 the value read back; every field
    ''' takes 8 bytes on the device.
    ''' </summary>
    <ComVisible(False)> Public EEImg As DataTable = New DataTable     'Three columns (Field, Write value, Read value)
    Private Const EEFIELDWIDTH As Short = 8
    Const EEINITSUCCESS As Short = 1
    Const EEINITFAILED As Short = 2
    ''' <summary>
    ''' Base of the I2C device address byte.
    ''' </summary>
    Const I2CPreamble As Integer = &HA0S

    Const EEDEPTH As Short = 256
    Const FLDHFIELDGAIN As Short = 8

    Friend Intrf As clsRootCOM

    Private mvarInitialized As Short
    Private mvarCRCField As Short

    Public Property CRCField As Short

    ''' <summary>
    ''' ORed into Address to drive the I2C lines by hand.
    ''' </summary>
    Private ManualModeOverride As UShort = &H100S

    Public Property Initialized As Short

    Public Property AddressType As Short

    Public Property Address As UShort

    Public Property SubAddress As Short

    Public Property ID As String


    ''' <summary>
    ''' Puts CharVal in 8 consecutive entries, most significant bit first: EEPROMSI for a 1 bit, 0
    ''' for a 0 bit. idx moves on by 8, so &amp;H41 becomes 0,1,0,0,0,0,0,1. Only the low 8 bits are
    ''' sent.
    ''' </summary>
    Private Sub EESetByte(ByVal CharVal As Short, ByRef buffer() As UShort, ByRef idx As Short)
        Try
            For i As Short = 0 To 7
                buffer(idx) = (IIf((CharVal And &H80S) > 0, EEBITS.EEPROMSI, 0))
                CharVal = (CharVal And &H7F) << 1
                idx += 1
            Next i
        Catch ex As System.Exception
            gUserMsgBox(errModID & "EESetByte " & ex.Message, MsgBoxStyle.OkOnly, "STTPulser")
        End Try
    End Sub

    ''' <summary>
    ''' charnum starts at 1. Past the end of the Write value a space is returned, which pads fields
    ''' to 8 characters.
    ''' </summary>
    Public Function GetCharMy(ByRef fieldnum As Short, ByRef charnum As Short) As Byte
        If charnum <= Len(EEImg.Rows.Item(fieldnum).Item(1)) Then
            GetCharMy = Asc(Mid(EEImg.Rows.Item(fieldnum).Item(1), charnum, 1))
        Else
            GetCharMy = Asc(" ")
        End If
    End Function


    Public EEReadFromFile As Boolean = False

#Region "Provides methods that backup and read EEPROMS to/from file"
    Sub EERead_FromFile()
        Dim EEPROMFILEName As String
        Dim EERow As Short
        Dim EERowstr As String
        Dim EERowVal As String
        Try
            EERowstr = ID
            Call StripCharFromString(EERowstr, " ") 'Filename without space

            StripCharFromString(EERowstr, "/") 'Filename without slashes
            StripCharFromString(EERowstr, "\") 'Ifelname without backslashes
            EEPROMFILEName = AppDataPath & "\EEPROMS\" & EERowstr & ".dat"
            ' If the file is missing, the Read column keeps the 0xFF preset from EEReceive.
            If File.Exists(EEPROMFILEName) Then
                Using myfile As New IO.StreamReader(EEPROMFILEName)
                    Do Until myfile.EndOfStream
                        EERowVal = myfile.ReadLine
                        ' Lines go to rows in file order, matching the row order EEWrite_ToFile
                        ' used. A line past the last row throws, and the rows already loaded stay.
                        EEImg.Rows(EERow).Item(2) = EERowVal
                        EERow += 1
                    Loop
                End Using
            End If

        Catch ex As Exception
            ExceptionHandler(ex, errModID, "EERead_FromFile")
        End Try
    End Sub

    Sub EEWrite_ToFile()
        Dim EEPROMFILEName As String
        Dim EERow As Short
        Dim EERowstr As String
        Try
            EERowstr = ID
            Call StripCharFromString(EERowstr, " ") 'Filename without space
            StripCharFromString(EERowstr, "/") 'Filename without slashes
            StripCharFromString(EERowstr, "\") 'Ifelname without backslashes
            If Not Directory.Exists(AppDataPath & "\EEPROMS") Then
                Directory.CreateDirectory(AppDataPath & "\EEPROMS")
            End If
            EEPROMFILEName = AppDataPath & "\EEPROMS\" & EERowstr & ".dat"
            ' Replaces any existing file with one line per row, taken from the Write column in row
            ' order.
            Using myfile As New IO.StreamWriter(EEPROMFILEName, False)
                For EERow = 0 To EEImg.Rows.Count - 1
                    myfile.WriteLine(EEImg.Rows.Item(EERow).Item(1))
                Next
            End Using
        Catch ex As Exception
            ExceptionHandler(ex, errModID, "EEWrite_ToFile")
        End Try
    End Sub

    Sub BackUPEEPROM()
        Dim FileName As String
        Dim i As Short
        Dim Section As String
        Dim key As String
        Dim keyValue As String
        Try

            FileName = "AllISI2010.ini"

            Section = ID
            Call StripCharFromString(Section, " ") 'Filename without space
            StripCharFromString(Section, "/") 'Filename without slashes
            StripCharFromString(Section, "\") 'Ifelname without backslashes
            ' Brackets are removed as well, because an INI section name is enclosed in them.
            StripCharFromString(Section, "[") 'Filename for loops
            StripCharFromString(Section, "]") 'Ifelname for loops

            If Not Directory.Exists(AppDataPath & "\EEPROMS") Then
                Directory.CreateDirectory(AppDataPath & "\EEPROMS")
            End If
            FileName = AppDataPath & "\EEPROMS\" & FileName

            'save new config values
            For i = 0 To EEImg.Rows.Count - 1
                key = EEImg.Rows.Item(i).Item(0)
                keyValue = EEImg.Rows.Item(i).Item(1)

                ' Field names are the keys, so rows with the same name overwrite the same key in
                ' the section.
                Call WritePrivateProfileString(Section, key, keyValue, FileName)

            Next

        Catch ex As Exception
            ExceptionHandler(ex, errModID, "BackUPEEPROM")
        End Try
    End Sub
#End Region

#Region "Copies to EEPROM Image to Write to EEPROM format and Calculates CRC"
    Public Function EESend() As Int16
        EESend = 0
        Try
            RaiseEvent EESendInitiate()
            ' The file takes the place of the device here and no CRC is computed.
            If EEReadFromFile = True Then
                EEWrite_ToFile()
                Return 1
            End If
            ' The CRC row is filled before sending, so it goes out with the rest of the image.
            Call EESetCRC()
            Select Case AddressType
                Case EETYPE.SPI
                    EESend = EESPISend()
                Case EETYPE.EEI2C
                    EESend = EEI2CSend()
            End Select
        Catch ex As Exception
            ExceptionHandler(ex, errModID, "EESend")
        End Try

    End Function
#End Region

#Region "Sends Image under SPI"
    'Sends EEPROM Image under SPI
    Public Function EESPISend() As Int16
        EESPISend = 0
        ' One row needs 80 entries: 8 opcode bits, 8 address bits and 8 characters of 8 bits each.
        Dim outbuff(79) As UInt16
        Dim EERow As Short
        Dim EEColomn As Short
        Dim outbuffIDX As Short
        Dim empty(7) As UInt16
        Dim rawstring_len As Short
        Dim ctr As Byte

        If Not Intrf.Present Then
            EESPISend = 0
            Exit Function
        End If

        Try
            ctr = 0 '0 first time and incremented to 8 before we send an address 8-11
            rawstring_len = EEImg.Rows.Count - 1
            Intrf.SetRegWord(&HF000, 0) 'EE is a 16 bit reg so do two step send of all the data

            For EERow = 0 To rawstring_len
                outbuffIDX = 0
                'Send an Opcode, write command is &H80 at bit position 22, preample always &H83 bits 20-16
                EESetByte(EEOPCODES.EEWREN, empty, 0)
                Call Intrf.SetRegBlock(Address, empty, 1)  'Send an opcode before each 16 bit address 
                '(this SPI chip does intermediate input latch with new i2c boards TBD)
                outbuffIDX = 0
                If ctr > 255 Then
                    EESetByte(EEOPCODES.EEWRHIADDR, outbuff, outbuffIDX)
                Else
                    EESetByte(EEOPCODES.EEWRITE, outbuff, outbuffIDX)
                End If
                EESetByte(ctr And &HFFS, outbuff, outbuffIDX)

                ' Values shorter than 8 characters are padded with spaces; characters past the
                ' eighth are never sent.
                For EEColomn = 1 To EEFIELDWIDTH
                    If (EEColomn <= Len(EEImg.Rows.Item(EERow).Item(1))) Then
                        EESetByte(GetCharMy(EERow, EEColomn), outbuff, outbuffIDX)
                    Else
                        EESetByte(Asc(" "), outbuff, outbuffIDX)
                    End If
                Next
                Call Intrf.SetRegBlock(Address, outbuff, 1) 'Write the opcode &H82 (bpos 22 set) followed by the data to the out reg

                GTimer.Wait(10)
                ' Each row takes 8 bytes, so row n is written at byte address n * 8. The address
                ' wraps to 0 after 32 rows (32 * 8 = 256).
                ctr = (ctr + 8) Mod 256
            Next
            EESPISend = 1
        Catch ex As Exception
            ExceptionHandler(ex, errModID, "EESPISend")
        End Try
    End Function
#End Region
    'returns 0 if error or it is all empty (either inited to ff or 00
    Private Function EEGetCRC() As Integer
        Dim CRC As Integer
        Dim EERow As Short
        Dim rawstring As String = ""
        CRC = 0
        Try
            Dim CRCPoly As Integer = &HFFFS
            For EERow = 0 To EEImg.Rows.Count - 1
                If EERow <> Me.CRCField Then
                    rawstring &= EEGetReadField(EERow)
                End If
            Next
            CRC = CalcCRC(rawstring, Len(rawstring), CRCPoly)
            ' An exception leaves 0, so a computed 0 is changed to -1 and 0 keeps meaning failure.
            If CRC = 0 Then
                CRC = -1
            End If
        Catch ex As Exception
            ExceptionHandler(ex, errModID, "EEGetCRC")
        End Try
        Return CRC
    End Function

    ''' <summary>
    ''' The CRC covers the Write values of every row except CRCField, joined in row order. It is
    ''' stored as Str(CRC), which puts a leading space before non-negative values, so 1234 is stored
    ''' as " 1234".
    ''' </summary>
    Private Sub EESetCRC()
        Dim CRC As Integer
        Dim EERow As Short
        Dim rawstring As String = ""
        Try
            Dim CRCPoly As Integer = &HFFFS
            For EERow = 0 To EEImg.Rows.Count - 1
                ' Numeric values longer than 8 characters are cut to 8, so the CRC covers only
                ' what fits in a field.
                If IsNumeric(EEImg.Rows.Item(EERow).Item(1)) And Len(EEImg.Rows.Item(EERow).Item(1)) > 8 Then
                    EEImg.Rows.Item(EERow).Item(1) = Left(EEImg.Rows.Item(EERow).Item(1).ToString, 8)
                End If
                If EERow <> Me.CRCField Then
                    rawstring &= Left(EEImg.Rows.Item(EERow).Item(1).ToString, EEFIELDWIDTH)
                End If
            Next
            CRC = CalcCRC(rawstring, Len(rawstring), CRCPoly)
            ' EEErase sets noCRC, so the CRC row keeps the erase pattern instead of a CRC.
            If (noCRC = False) Then
                Me.EEImg.Rows.Item(Me.CRCField).Item(1) = Str(CRC)
            End If

        Catch ex As Exception
            ExceptionHandler(ex, errModID, "EESetCRC")
        End Try
    End Sub

#Region "This routine erases the EEPROM image"
    'Erases EEPROM image
    ' for large SS eeprom
    Dim noCRC As Boolean
    Dim STRING0 As String = (Chr(0) + Chr(0) + Chr(0) + Chr(0) + Chr(0) + Chr(0) + Chr(0) + Chr(0))
    Dim STRING255 As String = (Chr(255) + Chr(255) + Chr(255) + Chr(255) + Chr(255) + Chr(255) + Chr(255) + Chr(255))
    ''' <summary>
    ''' Saves the names and Write values, pads the image to MaxFields rows (0 means 32), and sends
    ''' all-0xFF fields without a CRC. It then restores the saved rows. Read values are not saved,
    ''' so they are empty afterwards.
    ''' </summary>
    Public Sub EEErase(Optional ByVal MaxFields As Integer = 32)
        Dim TEMPEEImage As DataTable = New DataTable
        Dim row As Short
        Try
            For i As Short = 0 To Me.EEImg.Columns.Count - 1
                TEMPEEImage.Columns.Add()
            Next
            For row = 0 To Me.EEImg.Rows.Count - 1
                TEMPEEImage.Rows.Add()
                TEMPEEImage.Rows.Item(row).Item(0) = Me.EEImg.Rows.Item(row).Item(0)
                TEMPEEImage.Rows.Item(row).Item(1) = Me.EEImg.Rows.Item(row).Item(1)
            Next


            While Me.EEImg.Rows.Count - 1 < CInt(IIf(MaxFields = 0, 31, MaxFields - 1))
                EEImg.Rows.Add()
            End While
            For row = 0 To EEImg.Rows.Count - 1
                EEImg.Rows.Item(row).Item(1) = STRING255
            Next
            noCRC = True
            EESend()
            noCRC = False
            EEImg.Rows.Clear()
            For row = 0 To TEMPEEImage.Rows.Count - 1
                ' Restoring stops at the first row named "[n]", so rows appended by a receive are
                ' dropped, along with every row after them.
                If (Left(TEMPEEImage.Rows.Item(row).Item(0), 1) = "[") Then
                    Exit Sub
                Else
                    EEImg.Rows.Add()
                    EEImg.Rows.Item(row).Item(1) = TEMPEEImage.Rows.Item(row).Item(1)
                    EEImg.Rows.Item(row).Item(0) = TEMPEEImage.Rows.Item(row).Item(0)
                End If
            Next


        Catch ex As System.Exception
            gUserMsgBox(errModID & "EEErase " & ex.Message, MsgBoxStyle.OkOnly, "STTPulser")

        End Try

    End Sub


#End Region

#Region "Receives Image under SPI format and extracts into EEPROM image format"
    Public Function EEReceive() As Int16
        EEReceive = 0
        Dim row As Int16
        Try
            ' Read values start as the 0xFF blank pattern, so rows the device or file does not
            ' fill look blank.
            For row = 0 To EEImg.Rows.Count - 1
                EEImg.Rows.Item(row).Item(2) = STRING255
            Next
            If EEReadFromFile = True Then
                EERead_FromFile()
                Return 1
            End If

            Select Case AddressType
                Case EETYPE.SPI
                    Return EESPIReceive()
                Case EETYPE.EEI2C
                    Return EEI2CReceive()
            End Select
        Catch ex As Exception
            ExceptionHandler(ex, errModID, "EEReceive")
        End Try
    End Function

    Public Function EESPIReceive() As Int16
        Dim RetData As Short
        Dim Row As Short
        Dim Col As Short
        Dim XFRBuffIDX As Short
        Dim XFRBuff() As UInt16
        Dim outstring() As UInt16
        Dim inString As String
        Dim rowmachlength As Short
        Dim ctr As Byte

        If Not Intrf.Present Then
            EESPIReceive = 0
            Exit Function
        End If

        Try
            rowmachlength = EEImg.Rows.Count - 1
            ' 8 bits per character and 8 characters per row, plus 2: for 10 rows the upper bound
            ' is (10 * 8 * 8) + 2 = 642, which gives 643 entries.
            ReDim outstring(((rowmachlength + 1) * EEFIELDWIDTH * FLDHFIELDGAIN) + 2)

            Intrf.SetRegWord(&HF000, 0) 'EE is a 16 bit reg so do two step send of all the data

            ctr = 0
            XFRBuffIDX = 0
            ' 16 entries hold 8 opcode bits and 8 address bits.
            ReDim XFRBuff(15)

            EESetByte(EEOPCODES.EEREAD, XFRBuff, XFRBuffIDX)
            EESetByte(ctr, XFRBuff, XFRBuffIDX)
            XFRBuff(UBound(XFRBuff)) = XFRBuff(UBound(XFRBuff)) Or &H4 ' end command with LastDATA Bit (b20) set
            Call Intrf.SetRegBlock(Address, XFRBuff, 0) 'WriteOpcocde for EEproms

            ' A single block read starting at address 0 returns every row the image already has.
            Call Intrf.GetRegBlock(Address, outstring, 1) 'Read the data back out

            XFRBuffIDX = 0

            'First rows come from a single read, this is the format coming back from the EEPROM
            For Row = 0 To rowmachlength
                EEImg.Rows.Item(Row).Item(2) = ""
                For Col = 0 To 7
                    EEImg.Rows.Item(Row).Item(2) = EEImg.Rows.Item(Row).Item(2).ToString & Chr(EEGetByte(outstring, XFRBuffIDX))
                Next
            Next


            ' Reads rows past the known ones one at a time at address Row * 8. A row that is
            ' neither all 0xFF nor all 0x00 is added under the name "[n]". The loop stops at the
            ' first blank row or once Row reaches 32.
            Do Until inString = STRING255 Or inString = STRING0 Or Row >= 32
                ctr = Row * 8
                XFRBuffIDX = 0
                ReDim XFRBuff(15)
                ReDim outstring(130)
                EESetByte(EEOPCODES.EEREAD, XFRBuff, XFRBuffIDX)
                EESetByte(ctr, XFRBuff, XFRBuffIDX)
                XFRBuff(UBound(XFRBuff)) = XFRBuff(UBound(XFRBuff)) Or &H4 ' end command with LastDATA Bit (b20) set
                Call Intrf.SetRegBlock(Address, XFRBuff, 0) 'WriteOpcocde for EEproms

                Call Intrf.GetRegBlock(Address, outstring, 1) 'Read the data back out
                inString = ""
                XFRBuffIDX = 0
                For Col = 0 To 7
                    inString &= Chr(EEGetByte(outstring, XFRBuffIDX))
                Next
                If inString <> STRING255 And inString <> STRING0 Then
                    EEImg.Rows.Add()
                    EEImg.Rows.Item(Row).Item(0) = "[" & Row & "]"
                    EEImg.Rows.Item(Row).Item(2) = inString
                End If
                Row += 1

            Loop

            RetData = 1
        Catch ex As Exception
            ExceptionHandler(ex, errModID, "EESPIReceive")
        End Try
        ' Runs even after an exception; RetData then stays 0.
        Call EECRCValidate()
        EESPIReceive = RetData
    End Function

    'Needs to validate the CRC on the EEPROM read data even if just an admin board
    Private Function EECRCValidate() As Boolean
        Dim CalcVal As Integer
        Dim SA As Short 'Address for CRC value
        Dim Str1 As String
        Dim rawstring As String = ""
        EECRCValidate = False 'invalid until proven reletivly correct
        Try
            ' A blank CRC row (all 0xFF or all 0x00) is accepted only when the first character of
            ' row 0 is between 33 and 126, so a space or control character fails.
            If EEImg.Rows.Item(Me.CRCField).Item(2).ToString = STRING255 Or EEImg.Rows.Item(Me.CRCField).Item(2).ToString = STRING0 Then
                'The blank field will have either 0xff or 0x00 as when uninitialized
                If Asc(Left(EEImg.Rows.Item(0).Item(2).ToString, 1)) > 32 And Asc(Left(EEImg.Rows.Item(0).Item(2), 1)) < 127 Then
                    EECRCValidate = True
                End If
            Else
                Dim CRCPoly As Integer = &HFFFS
                For SA = 0 To EEImg.Rows.Count - 1
                    ' Rows that still hold the all-0xFF blank pattern are left out of the CRC.
                    If SA <> Me.CRCField And EEGetReadField(SA) <> STRING255 Then
                        rawstring &= EEGetReadField(SA)
                    End If
                Next

                CalcVal = CalcCRC(rawstring, Len(rawstring), CRCPoly)
                If CalcVal = 0 Then
                    CalcVal = -1
                End If

                'Turn the CRC into a string
                Str1 = Str(CalcVal)
                'Pad with " "

                Do While Len(Str1) < EEFIELDWIDTH
                    Str1 += " "
                Loop


                ' The device holds the CRC padded with spaces to 8 characters, so " 1234" becomes
                ' " 1234   " before the exact comparison with the untrimmed Read value.
                If EEImg.Rows.Item(Me.CRCField).Item(2).ToString = Str1 Then
                    EECRCValidate = True
                End If
            End If


            If EECRCValidate Then
                Me.Initialized = EEINITSUCCESS
            Else
                Me.Initialized = EEINITFAILED
            End If
        Catch ex As Exception
            ExceptionHandler(ex, errModID, "EECRCValidate")
        End Try

    End Function
#End Region

#Region "Accessor functions to read/write from the EEImg array"
    ''' <summary>
    ''' An index past the last row raises error 9. A negative index fails in the row lookup, shows a
    ''' message box and returns "". Values come back trimmed.
    ''' </summary>
    Public Function EEGetField(ByVal idx As Short) As String
        If idx > EEImg.Rows.Count - 1 Then
            Err.Raise(9, , "Invalid EE Field Idx: " & idx)
        End If

        Try
            Return Trim(EEImg.Rows.Item(idx).Item(1))
        Catch ex As Exception
            gUserMsgBox(errModID & "EEGetField " & ex.Message, MsgBoxStyle.OkOnly, "STTPulser")
        End Try
        Return ""
    End Function
    Public Function EEGetReadField(ByVal idx As Short) As String
        If idx > EEImg.Rows.Count - 1 Then
            Err.Raise(9, , "Invalid EE Field Idx: " & idx)
        End If

        Try
            Return Trim(EEImg.Rows.Item(idx).Item(2))
        Catch ex As Exception
            gUserMsgBox(errModID & "EEGetReadField " & ex.Message, MsgBoxStyle.OkOnly, "STTPulser")
        End Try
        Return ""
    End Function
    Public Sub EESetField(ByVal idx As Short, ByVal val_Renamed As String)
        If idx > EEImg.Rows.Count - 1 Then
            Err.Raise(9, , "Invalid EE Field Idx: " & idx)
        End If

        Try
            EEImg.Rows.Item(idx).Item(1) = val_Renamed
        Catch ex As Exception
            gUserMsgBox(errModID & "EESetField " & ex.Message, MsgBoxStyle.OkOnly, "STTPulser")
        End Try
    End Sub

    ''' <summary>
    ''' Reverses EESetByte: reads 8 consecutive entries most significant bit first, counting a 1
    ''' wherever EEPROMSO is set, and moves idx on by 8. Entries 0,2,0,0,0,0,0,2 give &amp;H41.
    ''' </summary>
    Private Function EEGetByte(ByRef Buff() As UInt16, ByRef idx As Short) As Byte
        Dim idx1 As Short
        Dim mask As Byte = &H80S
        EEGetByte = 0
        Try
            For idx1 = 0 To 7
                If (Buff(idx) And EEBITS.EEPROMSO) <> 0 Then
                    EEGetByte += mask
                End If
                idx += 1
                mask >>= 1
            Next idx1

        Catch ex As Exception
            gUserMsgBox(errModID & "EEGetByte " & ex.Message, MsgBoxStyle.OkOnly, "STTPulser")
        End Try
    End Function
#End Region


    Sub EEImageCopyReadToWrite()
        Dim EEField As Integer
        Try
            For EEField = 0 To Me.EEImg.Rows.Count - 1
                ' "[n]" rows are always copied. Other rows are copied only when the read value is
                ' not all 0xFF, so their Write value survives a blank read; an all-0x00 read is
                ' still copied.
                If Left(Me.EEImg.Rows.Item(EEField).Item(0), 1) = "[" Then 'For debug only
                    Me.EEImg.Rows.Item(EEField).Item(1) = Me.EEImg.Rows.Item(EEField).Item(2)
                ElseIf Me.EEImg.Rows.Item(EEField).Item(2).ToString <> STRING255 Then  'For real data ignore values that are blank
                    Me.EEImg.Rows.Item(EEField).Item(1) = Me.EEImg.Rows.Item(EEField).Item(2)
                End If
            Next
        Catch ex As System.Exception
            ExceptionHandler(ex, errModID, "EEIMAgeCopyReadToWrite")
        End Try
    End Sub


#Region "AddItem Adds Value to EEPROM Images and Lists"
    Public Sub AddItem(ByRef name As String, ByRef Default_Renamed As String)
        Dim insertedRow As DataRow
        Try
            insertedRow = Me.EEImg.Rows.Add()
            insertedRow.Item(0) = name
            insertedRow.Item(1) = Default_Renamed
            insertedRow.Item(2) = -1 'to force a re-write if message is received  if writing the same value twice
        Catch ex As Exception
            gUserMsgBox(errModID & "AddItem " & ex.Message, MsgBoxStyle.OkOnly, "STTPulser")
        End Try

    End Sub
#End Region
    Public Sub New()
        EEImg.Columns.Add("Field", GetType(String))
        EEImg.Columns.Add("Write", GetType(String))
        EEImg.Columns.Add("Read", GetType(String))
    End Sub
    Public Event EESendInitiate()
#Region "EE Enumeration Declarations"
    'SPI EEPROM fields the calibration panels address (clsPulser.EEspiFields): DAC gain, comparator
    'offset/gain (add CompGainSelecT; L = increased range), comparator gain sign = scan direction
    Public Const eVCalGain As Short = clsPulser.EEspiFields.DACGAIN
    Public Const eVCompOS As Short = clsPulser.EEspiFields.Compoffs0
    Public Const eVCompGain As Short = clsPulser.EEspiFields.compgain0
    Public Const eVCompOSL As Short = clsPulser.EEspiFields.CompOffs1Res2
    Public Const eVCompGainL As Short = clsPulser.EEspiFields.CompGain1Res2
    Public Const eVCompRef As Short = clsPulser.EEspiFields.compgain0

    Public Enum EETYPE As Byte
        SPI
        EEI2C
    End Enum

    Public Enum EEOPCODES As Byte
        EEWREN = &H6S  ' 00000110 Write Latch enable (UV)
        EEWRDI = &H4S  ' 00000100 Write Latch disable (LV)
        EERDSR = &H5S  ' 00000101 Read EEStatus Register
        EEWRSR = &H1S  ' 00000001 Write status register with next byte sent in first 8 bits
        EEREAD = &H3S  ' 00000011 Send 8 bit page address or two byte address depending on chip
        EEWRITE = &H2S ' 00000010 Send 8 bit page address or two byte address depending on chip
        EEWRHIADDR = &HAS 'Consists of 3 bytes, opcode, hi address byte, low address byte, exceeding the 1 byte opcode capacity
        EERDHIADDR = &HBS 'Consists of 3 bytes, opcode, hi address byte, low address byte, exceeding the 1 byte opcode capacity
    End Enum


    Public Enum EEBITS As Byte
        EEPROMSI = &H1S
        EEPROMSO = &H2S
        SKPNextClock = &H4S
    End Enum

    Private Enum MMBits As Byte
        i2c_dat = &H1S
        i2c_CLK = &H2S
        I2C_DIR = &H4S
        I2C_SEN = &H8S
        manmodesel = &H10S
    End Enum

    Private Enum eI2C As Byte
        estart
        eAcknowledge
        estop
        ereset
    End Enum

#End Region

    Private Sub ManualWrite(ByRef buf() As Short) 'Manual mode for EEPROMS, Support not implemented
        Dim IC As Short
        Dim Data(((UBound(buf) + 1) * 3)) As UInt16
        For IC = 0 To UBound(buf)
            Data(3 * IC) = &H10 Or CUShort(buf(IC))
            Data(3 * IC + 1) = Data(3 * IC) Or &H2
            Data(3 * IC + 2) = (Data(3 * IC) Or &H4) And &HFD
        Next
        Data(UBound(Data)) = Data(UBound(Data) - 1) And &HEF
        Call Intrf.SetRegBlock(Address Or ManualModeOverride, Data, 1)
    End Sub

    Private Sub ManualRead(ByRef buf() As Short) ''Manual mode for EEPROMS, Support not implemented
        Dim IC As Short
        For IC = 0 To UBound(buf)
            Intrf.SetRegB(Address Or ManualModeOverride, &H17, &H16)
            buf(IC) = Intrf.GetRegB(Address, EEBITS.EEPROMSO)
            Intrf.SetRegB(Address Or ManualModeOverride, &H17, &H14)
        Next
        Intrf.SetRegB(Address Or ManualModeOverride, &H10, 0)
    End Sub
#Region "I2C Methods"

    Private Function EEI2CReceive() As Int16
        Dim outbuf() As UInt16
        Dim EERow As Short ' Variables used to iterate through the EEPROM image
        Dim EEColumn As Short
        Dim XFRBuffIDX As Short 'Load the Data byte position in the TX buffer
        Dim maxRow As Short
        Dim inBuffer() As UInt16
        Dim strRow As DataRow
        Dim index As Short

        Dim breakout As Boolean
        Dim isZero As Boolean

        If Not Intrf.Present Then
            Return 0
        End If

        Try
            ReDim inBuffer(((EEFIELDWIDTH - 1)))
            XFRBuffIDX = 0
            maxRow = EEImg.Rows.Count - 1
            'Send a command (Just the EEAddress)
            'Every eight rows
            'EEOUT = Ecommand   reg one goes thru as a word operation to eeprom
            isZero = True
            ' Each pass sends a start, the device address for writing, a zero address byte, a
            ' repeated start and the device address for reading. It then reads up to 32 rows of 8
            ' bytes.
            For index = 0 To 7

                ReDim outbuf(7)
                XFRBuffIDX = 0
                ' SubAddress is shifted into the address byte above bit 0: SubAddress 3 gives &HA6
                ' for writing and &HA7 for reading.
                EESetByte(I2CPreamble Or (SubAddress << 1), outbuf, 0)
                EEI2CSpecial(eI2C.estart)
                Call Intrf.SetRegBlock(Address, outbuf, 0)
                ' A missing acknowledge returns 0 without the CRC check, so Initialized keeps its
                ' previous value.
                If EEI2CSpecial(eI2C.eAcknowledge) = False Then Return 0
                Call EESetByte(0, outbuf, 0)
                Call Intrf.SetRegBlock(Address, outbuf, 0)
                If EEI2CSpecial(eI2C.eAcknowledge) = False Then Return 0
                EEI2CSpecial(eI2C.estart)
                EESetByte(I2CPreamble Or (SubAddress * 2) Or 1, outbuf, 0)
                Call Intrf.SetRegBlock(Address, outbuf, 0)
                If EEI2CSpecial(eI2C.eAcknowledge) = False Then Return 0

                XFRBuffIDX = 0
                ReDim outbuf(0)
                'Receive all fields

                For EERow = 0 To 31
                    ' Rows past the known ones are appended and named with their absolute index,
                    ' "[n]".
                    If (32 * index + EERow > EEImg.Rows.Count - 1) Then
                        strRow = EEImg.Rows.Add()
                        strRow.Item(0) = "[" & 32 * index + EERow & "]"
                    Else
                        strRow = EEImg.Rows.Item(32 * index + EERow)
                    End If
                    strRow.Item(2) = ""
                    For EEColumn = 0 To 7 Step 1
                        Call Intrf.GetRegBlock(Address, inBuffer, 0)
                        Call Intrf.SetRegBlock(Address, outbuf, 0)
                        strRow.Item(2) = strRow.Item(2).ToString & Chr(EEGetByte(inBuffer, 0))
                    Next
                    If strRow.Item(2).ToString <> STRING0 Then
                        isZero = False
                    End If

                    'the row is considered blank if it is either FF or 00 so anything else indicates there was real data
                    If strRow.Item(2).ToString = STRING255 Then
                        ' A blank row past the known ones is removed again and ends the read; a
                        ' blank last known row also ends it.
                        If (32 * index + EERow) > maxRow Then
                            breakout = True

                            'Current configuration is empty, go back to last good
                            EEImg.Rows.RemoveAt(EEImg.Rows.Count - 1)
                        ElseIf (32 * index + EERow) = maxRow Then
                            breakout = True
                        End If
                    Else
                        ' The read also ends at the last known row if every row read so far was
                        ' all 0x00.
                        If (32 * index + EERow) = maxRow And isZero Then
                            breakout = True
                        End If

                    End If
                    XFRBuffIDX += 8
                    If breakout Then
                        Exit For
                    End If
                Next 'EERow

                Call Intrf.GetRegBlock(Address, inBuffer, 0) 'last read ACK generated
                outbuf(0) = 1 'EEERead; alway send ACK
                Call Intrf.SetRegBlock(Address, outbuf, 0) 'store the Read after releasing the i2c lines
                Call EEI2CSpecial(eI2C.estop)
                If breakout Then
                    GoTo ExitI2CReceive
                End If
            Next 'index



        Catch ex As Exception
            ExceptionHandler(ex, errModID, "EEI2CReceive")
            EECRCValidate()
            Return 0
        End Try


ExitI2CReceive:
        'CheckCRC
        EECRCValidate() 'return value set directly
        ' Reached after a complete or stopped read; an exception returns 0 from the handler.
        Return 1
    End Function

    Private Function EEI2CSend() As Int16
        Dim outbuf() As UInt16
        Dim EERow As Short
        Dim EEColumn As Short
        Dim outbufIDX As Short
        Dim maxrow As Short
        Dim empty() As UInt16
        Dim SendAddr As Short

        If Not Intrf.Present Then
            Return 0
        End If

        Try
            EEI2CSend = 0
            maxrow = EEImg.Rows.Count - 1
            ReDim empty(7)
            'EEOUT = Ecommand
            empty(7) = 1  ' OUTBIT_WRITEREG
            ' The low byte of SubAddress * 256 is always 0, so row n is written at word address n
            ' * 8; row 2 goes to 16.
            SendAddr = SubAddress * 256
            'Data is in the buffer so pack out to PC contiguously in small loop below
            For EERow = 0 To maxrow

                'Do the first coarse in this loop as it decides which cycle to do the fine increment in
                'Send an Opcode, write command is &H80 at bit position 22, preample always &H83 bits 20-16
                'Ecommand and data is all uint16 reg writes
                outbufIDX = 0
                EEI2CSpecial(eI2C.estart) 'SendStart
                EESetByte(I2CPreamble Or (SubAddress * 2), empty, outbufIDX)
                Call Intrf.SetRegBlock(Address, empty, 1)  'Send an opcode before each 16 bit address 
                If EEI2CSpecial(eI2C.eAcknowledge) = False Then
                    Return 0
                End If
                ' Each byte takes 9 entries, 8 bits and one zero after them. The address byte plus
                ' 8 characters need 9 * 9 = 81 entries.
                ReDim outbuf((EEFIELDWIDTH * 10))
                outbufIDX = 0
                EESetByte(SendAddr And &HFFS, outbuf, outbufIDX)
                outbufIDX += 1

                For EEColumn = 1 To EEFIELDWIDTH
                    If (EEColumn <= Len(EEImg.Rows.Item(EERow).Item(1))) Then
                        EESetByte(GetCharMy(EERow, EEColumn), outbuf, outbufIDX)
                    Else
                        EESetByte(GetCharMy(EERow, EEColumn), outbuf, outbufIDX)
                    End If
                    outbufIDX += 1
                Next

                Call Intrf.SetRegBlock(Address, outbuf, 1) 'Write the opcode &H82 (bpos 22 set) followed by the data to the out reg
                EEI2CSpecial(eI2C.estop)
                GTimer.Wait(5) 'wait to let all 8 bytes get into EEPROM (max rate is about 1 ms per byte plus process takes 5ms max so 20 is sufficient, making it 5 out of paranoia, but extra wait is not a big deal)
                If EERow < maxrow Then
                    SendAddr += 8
                End If
            Next
        Catch ex As Exception
            ExceptionHandler(ex, errModID, "EEI2CSend")
            Return 0
        End Try
        ' A missing interface, a missing acknowledge or an exception returns 0.
        Return 1
    End Function

    Public Function EEI2CSpecial(ByVal State As Short) As Boolean
        Dim maxcnt As Short
        Select Case State
            Case eI2C.estart 'start i2c condition
                ' Data drops while clock stays set, which is the I2C start condition. Clock then
                ' drops and manual mode is released.
                Call Intrf.SetRegB(Address Or ManualModeOverride, &H17, MMBits.manmodesel Or MMBits.i2c_dat)
                Call Intrf.SetRegB(Address Or ManualModeOverride, &H17, MMBits.manmodesel Or MMBits.i2c_CLK Or MMBits.i2c_dat)
                Call Intrf.SetRegB(Address Or ManualModeOverride, &H17, MMBits.manmodesel Or MMBits.i2c_CLK)
                Call Intrf.SetRegB(Address Or ManualModeOverride, &H17, MMBits.manmodesel)
                Call Intrf.SetRegB(Address Or ManualModeOverride, &H17, 0)
                EEI2CSpecial = True
            Case eI2C.eAcknowledge  'Verify acknowledge
                ' With the direction bit and clock set, an EEPROMSO of 0 means the device pulled
                ' data low.
                Call Intrf.SetRegB(Address Or ManualModeOverride, &H17, MMBits.manmodesel Or MMBits.I2C_DIR Or MMBits.i2c_CLK)
                EEI2CSpecial = Intrf.GetRegB(Address, EEBITS.EEPROMSO) = 0
                Call Intrf.SetRegB(Address Or ManualModeOverride, &H10, 0)
            Case eI2C.estop '
                ' Data rises while clock stays set, which is the I2C stop condition.
                Call Intrf.SetRegB(Address Or ManualModeOverride, &H17, MMBits.manmodesel Or MMBits.i2c_CLK)
                Call Intrf.SetRegB(Address Or ManualModeOverride, &H17, MMBits.manmodesel Or MMBits.i2c_CLK Or MMBits.i2c_dat)
                Call Intrf.SetRegB(Address Or ManualModeOverride, &H17, 0)
                EEI2CSpecial = True 'send stop
            Case eI2C.ereset  'SendReset
                ' Polls EEPROMSO up to 9 times without clocking and returns True if it was set
                ' within those reads.
                maxcnt = 0
                Do
                    If Intrf.GetRegB(Address, EEBITS.EEPROMSO) <> 0 Then Exit Do
                    maxcnt += 1
                Loop Until maxcnt > 8

                Return maxcnt <= 8
            Case Else
                Return False
        End Select

    End Function
#End Region


End Class
