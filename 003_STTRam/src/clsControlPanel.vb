Imports System.Data.OleDb

''' <summary>
''' Reads the old single-row table, copies three values into DefaultParamSet, then empties and drops
''' the table.
''' </summary>
Public Class clsControlPanel
    Friend myTable As String = "STT_ControlPanel"
    Private Const ErrModId As String = "clsControlPanel:"

    Public dbPTR As OleDbConnection

    Public Sub RestoreCTRLParameters()

        If dbPTR Is Nothing Then Exit Sub

        Dim cmd As OleDbCommand
        Dim Reader As OleDbDataReader

        Try
            dbPTR.Open()

            cmd = New OleDbCommand("SELECT * FROM " & myTable, dbPTR)

            Reader = cmd.ExecuteReader

            'only one entry per table exists

            If Reader.Read Then
                ' If a column is missing or cannot be converted, the remaining copies are skipped
                ' and the table is still dropped.
                Try
                    DefaultParamSet.setCustomParamInteger(myParams.VBiasMode, CInt(Reader.Item("DefaultBiasMode")))
                    DefaultParamSet.setCustomParamInteger(myParams.ResistanceRange, CShort(Reader.Item("ResistanceRange")))
                    DefaultParamSet.setCustomParamInteger(myParams.FourptMode, CShort(Reader.Item("FourPtMode")))
                Catch ex As Exception
                End Try
            End If
            ' The reader must be closed before the same connection can run the DELETE and DROP.
            Reader.Close()

            '****************************************************************************************
            'Note that with the NEW STORAGE in UI the following is no longer needed
            'We have gone to a WIN INI type storage 
            'Get Rid of old Never used table
            cmd.CommandText = "DELETE * FROM " & myTable

            cmd.ExecuteNonQuery()

            cmd.CommandText = "DROP TABLE " & myTable

            cmd.ExecuteNonQuery()

        Catch ox As OleDbException
            'just ignore ox for now

        Catch ex As Exception
            ExceptionHandler("RestoreParameters", ex, ErrModId)
        Finally
            If dbPTR.State <> ConnectionState.Closed Then dbPTR.Close()

        End Try

    End Sub

End Class
