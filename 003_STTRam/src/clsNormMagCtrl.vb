' Reads a comma-separated calibration file into two clsNormMagFld objects that share the same
' field column: forward uses the second column and backward the third. Call OpenAndCalc first;
' until a load succeeds, FwdAdjX and BwdAdjX return NaN while ApplyNormalization is True, and with
' it False they return X unchanged.
Imports System.IO

''' <summary>
''' Loads a field calibration file and normalizes the forward and backward magnetic field values.
''' </summary>
Public Class clsNormMagCtrl

    Public Property ApplyNormalization As Boolean = True

    Private m_FwdNormMagFld As clsNormMagFld = Nothing
    Private m_BwdNormMagFld As clsNormMagFld = Nothing
    Private m_CalibFilename As String = ""

    Public ReadOnly Property CalibFilename As String
        Get
            Return m_CalibFilename
        End Get
    End Property

    Public ReadOnly Property FwdNormMagFld As clsNormMagFld
        Get
            Return m_FwdNormMagFld
        End Get
    End Property

    Public ReadOnly Property BwdNormMagFld As clsNormMagFld
        Get
            Return m_BwdNormMagFld
        End Get
    End Property

    ''' <summary>Reads the calibration file and builds the forward and backward normalization.</summary>
    Public Function OpenAndCalc(ByVal FName As String) As Boolean
        ' Clearing these first means a failed load leaves both normalizations Nothing and the
        ' filename empty, never a mix of old and new data.
        m_CalibFilename = ""
        m_FwdNormMagFld = Nothing
        m_BwdNormMagFld = Nothing

        ' The reader is opened outside the Try, so a file that cannot be opened throws out of
        ' OpenAndCalc instead of returning False.
        Using reader As New StreamReader(FName)
            Try
                'Skip the two header lines
                reader.ReadLine()
                reader.ReadLine()

                Dim parts() As String
                Dim separators() As Char = {","c}
                Dim fieldValues As New List(Of Double)
                Dim fwdValues As New List(Of Double)
                Dim bwdValues As New List(Of Double)

                While Not reader.EndOfStream
                    parts = reader.ReadLine().Split(separators)
                    ' Each data line needs at least three numeric fields; a blank, short or
                    ' non-numeric line throws, and the Catch then returns False.
                    fieldValues.Add(CDbl(parts(0)))
                    fwdValues.Add(CDbl(parts(1)))
                    bwdValues.Add(CDbl(parts(2)))
                End While

                m_CalibFilename = FName
                m_FwdNormMagFld = New clsNormMagFld(fieldValues, fwdValues, False)
                m_BwdNormMagFld = New clsNormMagFld(fieldValues, bwdValues, False)

            Catch ex As Exception
                ExceptionHandler("OpenAndCalc", ex, "clsNormMagCtrl")
                Return False

            Finally
                reader.Close()
            End Try
        End Using

        Return True
    End Function

    Public Function FwdAdjX(ByVal X As Double, Optional ByRef Y As Double? = Nothing) As Double
        If ApplyNormalization Then
            ' Y is passed on by reference to AdjX, so the caller receives whatever AdjX writes
            ' into it.
            Return If(FwdNormMagFld Is Nothing, Double.NaN, FwdNormMagFld.AdjX(X, Y))
        Else
            Return X
        End If
    End Function

    Public Function BwdAdjX(ByVal X As Double, Optional ByRef Y As Double? = Nothing) As Double
        If ApplyNormalization Then
            Return If(BwdNormMagFld Is Nothing, Double.NaN, BwdNormMagFld.AdjX(X, Y))
        Else
            Return X
        End If
    End Function

End Class
