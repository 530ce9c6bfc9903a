Imports muParserNET

Module modParser
    ' error module ID
    Private Const errmodid As String = "modParser"

    ' convert a formula string from formulaStr (old syntax, ==, >=, etc)
    ' to the current syntax
    ' If it is already in the current syntax no changes are made
    Public Function ConvertToNewSyntax(ByRef formulaStr As String) As String

        ' Relational operators keep their second character, so "<=", ">=", "<>" and "!=" pass
        ' through unchanged while a lone "=" becomes "==". The first and last characters are
        ' copied as is, so an "=" in either place is never doubled.
        Dim lfunc As String
        If formulaStr Is Nothing OrElse formulaStr = "" Then Return ""

        Try
            Dim fArray() As Char = formulaStr.ToCharArray()
            Dim j As Integer
            lfunc = ""
            Dim sb As New System.Text.StringBuilder

            For j = 0 To UBound(fArray)
                If j = 0 Or j = UBound(fArray) Then ' always append first and last character
                    sb.Append(fArray(j))
                ElseIf fArray(j) = "<" Or fArray(j) = ">" Or fArray(j) = "!" Then
                    sb.Append(fArray(j))
                    ' Consuming the next character here keeps the "=" of "<=" or ">=" from being
                    ' turned into "==" below.
                    j += 1
                    sb.Append(fArray(j))
                ElseIf fArray(j) = "=" Then
                    ' check for double "==" chars
                    If fArray(j + 1) = "=" Then
                        j += 1
                    End If
                    sb.Append("==")
                Else
                    sb.Append(fArray(j))
                End If
            Next
            lfunc = sb.ToString

            ' "//" is defined in InitParser as the integer divide operator.
            lfunc = lfunc.Replace("\", "//")  ' integer division

            ' Only the first match of each name is replaced; see StringExtensions.Replace.
            lfunc = lfunc.Replace("log(", "ln(", StringComparison.OrdinalIgnoreCase)
            lfunc = lfunc.Replace("sqr(", "sqrt(", StringComparison.OrdinalIgnoreCase)
            lfunc = lfunc.Replace("atn(", "atan(", StringComparison.OrdinalIgnoreCase)

            Return lfunc
        Catch ex As Exception
            ' On failure the input is returned unchanged.
            ExceptionHandler("ConvertToNewSyntax ", ex, errmodid)
            Return formulaStr
        End Try

    End Function

    ' setup parser extensions
    Public Function InitParser() As muParserNET.Parser
        Dim p As New muParserNET.Parser

        With p
            .SetThousandsSep(Chr(0)) ' use null as the thousands separator so there is no conflict with the argument separator ','
            .SetDecSep("."c)    ' decimal separator is a period
            .SetArgSep(","c)
            .DefineOprt("&", AddressOf logicand, 1)    ' use "&&" for logical and
            .DefineOprt("|", AddressOf logicor, 1)   ' use "||" for logical or
            .DefineOprt("%", AddressOf modulus, 4)     ' modulus operator
            .DefineOprt("//", AddressOf intdivide, 4)     ' integer divide operator
            .DefineOprt("<>", AddressOf opnotEqual, 2)   ' use "!=" for not equal
            .DefineFun("int", AddressOf fInt)
            .DefineFun("frac", AddressOf ffrac)
            .DefineFun("ceil", AddressOf fceil)
            .DefineFun("floor", AddressOf ffloor)

        End With
        Return p
    End Function

    ' fractional part of a number
    Public Function ffrac(ByVal v1 As Double) As Double
        ' The sign follows v1: -2.75 gives -0.75.
        Return v1 - Math.Truncate(v1)
    End Function

    ' integer part of a number
    Public Function fInt(ByVal v1 As Double) As Double
        ' Truncates toward zero: -2.7 gives -2, where ffloor gives -3.
        Return Math.Truncate(v1)
    End Function

    ' ceiling (rounding) 
    Public Function fceil(ByVal v1 As Double) As Double
        Return Math.Ceiling(v1)
    End Function

    ' floor ( round down )
    Public Function ffloor(ByVal v1 As Double) As Double
        Return Math.Floor(v1)
    End Function

    ' implement not equal
    Public Function opnotEqual(ByVal v1 As Double, ByVal v2 As Double) As Double
        If (v1 <> v2) Then Return 1
        Return 0
    End Function

    ' implementation of modulus (remainder after integer division)
    Public Function modulus(ByVal v1 As Double, ByVal v2 As Double) As Double
        ' CLng rounds both operands to the nearest whole number first, halves to even: 7.6 % 3 is
        ' 8 Mod 3 = 2. A divisor that rounds to zero throws.
        Return CLng(v1) Mod CLng(v2)
    End Function

    ' implementation of integer division
    Public Function intdivide(ByVal v1 As Double, ByVal v2 As Double) As Double
        ' Operands are rounded as in modulus: 7.6 // 2 is 8 \ 2 = 4. A divisor that rounds to zero
        ' throws.
        Return CLng(v1) \ CLng(v2)
    End Function

    ' logical and
    Public Function logicand(ByVal v1 As Double, ByVal v2 As Double) As Double
        ' Operands are rounded before the test, so 0.4 counts as false and 0.6 as true.
        If (CLng(v1) <> 0) And (CLng(v2) <> 0) Then Return 1
        Return 0
    End Function

    ' logical or
    Public Function logicor(ByVal v1 As Double, ByVal v2 As Double) As Double
        If (CLng(v1) <> 0) Or (CLng(v2) <> 0) Then Return 1
        Return 0
    End Function

End Module
