Imports System.Data.OleDb
Imports System.Reflection
Imports Microsoft.VisualBasic.ErrObject
Imports System.Text
Imports System.Windows.Forms

Module modMain
    Private Const errModID As String = "modMain: "
    Public Const gDBName As String = "STTPulser.mda"
    Public GTimer As New Quasi97.CStopWatchMM
    Public AppDataPath As String
    Public Const Manufacturer As String = "Contoso Instruments"
    Friend QSt As Object

    'Windows' profile API (kernel32) is not there under Mono: the same key update of an INI file in code
    Public Function WritePrivateProfileString(ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFileName As String) As Integer
        Dim lines As New List(Of String)(If(IO.File.Exists(lpFileName), IO.File.ReadAllLines(lpFileName), New String() {}))
        If Not lines.Contains("[" & lpApplicationName & "]") Then lines.Add("[" & lpApplicationName & "]")
        Dim sec As Integer = lines.IndexOf("[" & lpApplicationName & "]") + 1
        Dim last As Integer = lines.FindIndex(sec, Function(l) l.StartsWith("["))
        If last < 0 Then last = lines.Count
        Dim k As Integer = lines.FindIndex(sec, last - sec, Function(l) l.StartsWith(lpKeyName & "="))
        If k < 0 Then lines.Insert(last, lpKeyName & "=" & lpString) Else lines(k) = lpKeyName & "=" & lpString
        IO.File.WriteAllLines(lpFileName, lines)
        Return 1
    End Function
    Public Declare Function GetPrivateProfileString Lib "Kernel32" Alias "GetPrivateProfileStringA" (ByVal lpAppName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As StringBuilder, ByVal nSize As Integer, ByVal lpFileName As String) As Integer

    Sub Main()

    End Sub

    Public Function gUserMsgBox(ByRef Prompt As String, Optional ByRef style As MsgBoxStyle = MsgBoxStyle.OkOnly, Optional ByRef title As String = "STTPulser") As MsgBoxResult
        ' Without a host object the prompt falls back to a local message box. Otherwise it goes
        ' through a late-bound call to the host.
        If QSt Is Nothing Then
            Return MsgBox(Prompt, style, title)
        Else
            Return QSt.UserMsgBox(Prompt, style, title, 0)
        End If
    End Function

    ' ********************************************************************** 
    ' take from MSDN, article about improving performance of DGV's
    Public Sub DoubleBufferedDGV(ByRef dgv As DataGridView, ByVal setting As Boolean)
        Dim dgvType As Type = dgv.[GetType]()
        ' DoubleBuffered is protected, so it can only be set through reflection.
        Dim pi As PropertyInfo = dgvType.GetProperty("DoubleBuffered", BindingFlags.Instance Or BindingFlags.NonPublic)
        pi.SetValue(dgv, setting, Nothing)
    End Sub

    ' ********************************************************************** 
    Public Sub DGVRebind(ByRef dgv As DataGridView)
        Dim tds As Object = dgv.DataSource
        ' Clearing first makes the second assignment a real change, so the grid rebuilds its
        ' binding from the same source.
        dgv.DataSource = Nothing
        dgv.DataSource = tds
        dgv.Refresh()
    End Sub

    ' ********************************************************************** 
    Public Sub GetAppDataPath()
        Dim t As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\"

        ' The result has no trailing backslash. AppDataPath stays empty until this runs.
        AppDataPath = t & Manufacturer & "\Quasi97"

    End Sub

    ' ********************************************************************** 
    Public Sub AddCustomProperty(ByVal UsrName As String, ByVal PropName As String, ByVal RestrChoice As Boolean, ByVal availlist As String, ByVal seqstress As Boolean, ByRef colobjects As ArrayList, ByRef propDetails(,) As String, ByRef objptr As Object)
        'save the new object
        colobjects.Add(objptr)
        ' Count is read after the Add, so IDs start at 1. Column 0 of propDetails is never written
        ' here.
        Dim ThisObjID As Int16 = colobjects.Count
        'this object is as colobjects (index-1)
        'NB: array propDetails is 0-based!
        'READ propDetails_
        ReDim Preserve propDetails(4, colobjects.Count)
        propDetails(0, ThisObjID) = UsrName 'user visible name
        propDetails(1, ThisObjID) = PropName 'PropertyName
        propDetails(2, ThisObjID) = RestrChoice '=true if choice from a enumeration
        propDetails(3, ThisObjID) = availlist '=string containing values from enum
        propDetails(4, ThisObjID) = seqstress 'True = supports sequence stress
    End Sub

    ' ********************************************************************** 
    Public Sub StripCharFromString(ByRef str1 As String, ByRef stripchar As String)  'strip ch from s
        Dim i As Int16
        Dim t As String = ""
        ' Only the first character is used, and the caller's stripchar is cut to it. An empty
        ' stripchar strips nothing.
        If Len(stripchar) > 1 Then stripchar = Left(stripchar, 1)
        ' The Int16 counter limits str1 to 32767 characters.
        For i = 1 To Len(str1)
            If Mid(str1, i, 1) <> stripchar Then t = t & Mid(str1, i, 1)
        Next
        str1 = t
    End Sub

    ''' <summary>
    ''' buf and r are both ByRef. The caller's buf loses its spaces, and r is the start value,
    ''' updated in place and also returned. Each character's low 8 bits are fed in least significant
    ''' bit first.
    ''' </summary>
    Public Function CalcCRC(ByRef buf As String, ByRef cnt As Short, ByRef r As Int32) As Int32 'r = startr, 12 bit "crc implicit divisor" 3803, srt = 12 bit crc in hex
        StripCharFromString(buf, " ") '1100 0110 0111 1000 1111
        Dim i As Int16, j As Int16, c As Int16
        For i = 1 To Len(buf)
            c = Asc(Mid(buf, i, 1))
            For j = 0 To 7
                ' Compares the low bit of the character with the low bit of the register. A
                ' nonzero result counts as True.
                If (c And 1) Xor (r And 1) Then
                    r = ShiftRight(r) Xor &HEDB '3803 'shift r ... 
                Else
                    r = ShiftRight(r)
                End If
                c = c >> 1
            Next
        Next
        CalcCRC = r
    End Function

    ''' <summary>
    ''' Same as (v And &amp;HFFF) &gt;&gt; 1: bit 11 moves to bit 10 and higher bits are dropped.
    ''' For example, &amp;HC01 gives &amp;H600. Results stay below &amp;H800, so after the Xor in
    ''' CalcCRC r stays within 12 bits.
    ''' </summary>
    Public Function ShiftRight(ByVal v As Int32) As Int32
        Dim i As Int32
        If v And &H800 Then i = &H400 Else i = &H0
        ShiftRight = ((v And &H7FF) \ 2 Or i)
    End Function

    ' ********************************************************************** 
    ' ritorna una stringa di lunghezza massima un numero non troppo grande per la anteprima EE
    Public Function FormatEENum(ByVal number As Double, Optional ByRef FieldSize As Int16 = 8) As String
        Try
            Dim temp As String = ""
            If IsNumeric(number) Then
                ' Goes through Single, then five decimals. For example, 1234.5 becomes
                ' "1234.50000", which is then cut to "1234.500".
                temp = Single.Parse(number.ToString).ToString("F5")
            Else
                temp = number
            End If
            ' Cuts the text rather than rounding it.
            If Len(temp) > FieldSize Then
                Return temp.Substring(0, FieldSize)
            Else
                Return temp
            End If
        Catch ex As Exception
            MsgBox(errModID & "FormatEENum " & ex.Message)
        End Try
        Return ""
    End Function

    ' ********************************************************************** 
    ' rileva error e lo espone all utente, versione uniformata a Quasi97
    Public Sub ExceptionHandler(ByVal ex As Exception, ByVal ErrSource As String, ByVal FuncName As String)

        gUserMsgBox("[" & FuncName & "] " & ex.Message & Chr(13) & ex.StackTrace & Chr(13),, ex.Source)

    End Sub


    'ParseNext takes a input String and searches for
    'a Delimeter type. It returns the string up until
    'the first occurance of the delimeter.  The string
    'is encorporated onto the sLine (by Ref) reference
    'that is passed to it!! This subroutine destroys
    'that variable upon calling it and returning...
    ' ********************************************************************** 
    Public Function ParseNext(ByRef sLine As String, ByRef sDelim As String) As String
        Dim i As Int16, temp As String, sRet As String, tStr As String, tt As String

        If sDelim = "" Then
            tt = " "
        Else
            tt = Left(sDelim, 1) 'salva solo il primo car del delimitatore
        End If

        ' InStr is 1-based and returns 0 when nothing is found. For example, "a,b,c" with ","
        ' returns "a" and leaves "b,c".
        i = InStr(sLine, tt)
        If i Then
            sRet = Left(sLine, i - 1)            'get everthing before searchstring
            tStr = Right(sLine, Len(sLine) - i)  ''get everything after search string
        Else
            'searchstring wasn't found, return everthing before it and zero string, tStr)
            sRet = sLine
            ' With no delimiter the whole line is returned and sLine becomes empty, so repeated
            ' calls end on "".
            tStr = ""
        End If

        sLine = tStr
        ParseNext = sRet
    End Function

    'ParseLast takes a input String and searches for
    'a Delimeter type. It returns the string up until
    'the last occurance of the delimeter.  The string
    'is encorporated onto the sLine (by Ref) reference
    'that is passed to it!! This subroutine destroys
    'that variable upon calling it and returning...
    ' ********************************************************************** 
    Public Function ParseLast(ByRef sLine As String, ByRef sDelim As String) As String
        Dim i As Int16, temp As String, sRet As String, tStr As String, tt As String, pos As Int16
        If sDelim = "" Then
            tt = " "
        Else
            tt = Left(sDelim, 1) 'salva solo il primo car del delimitatore
        End If

        ' This InStr only tests presence; the loop below finds the last match. For example,
        ' "a,b,c" returns "a,b" and leaves "c".
        pos = InStr(sLine, tt)
        If pos Then
            For i = Len(sLine) To 1 Step -1
                If Mid(sLine, i, 1) = tt Then
                    pos = i
                    Exit For
                End If
            Next

            sRet = Left(sLine, pos - 1)     'get everthing before searchstring
            tStr = Right(sLine, Len(sLine) - pos) 'get everything after search string
        Else
            'searchstring wasn't found, return everthing before it and zero string, tStr)
            sRet = sLine
            tStr = ""
        End If

        sLine = tStr
        ParseLast = sRet
    End Function



End Module
