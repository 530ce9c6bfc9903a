Imports Gigasoft.proessentials
Imports System.Math
Imports System.Data.OleDb


''' <summary>
''' Holds the axis on/off flags and min/max limits for one chart. They are saved in ChartControl
''' under the current TestID and SetupNum. Every database method does nothing until SetDBase has set
''' a connection.
''' </summary>
Public Class ChartOptions

    'these are for min and max values for each chart direction

    Public xon As Boolean
    Public yon As Boolean

    Public xmin As Double
    Public ymin As Double


    Public xmax As Double
    Public ymax As Double
    Public grfdata As Pesgo
    Public GoodXIncrement As Single = 10
    Public GoodYIncrement As Single = 10

    Public Const MyTable As String = "ChartControl"
    Private Const ERRModID As String = "ChartOptions:"
    Public TestID As String = "" 'parameters are stored for a given testid and a given setup number
    Public SetupNum As Short = 0
    Private DBptr As OleDb.OleDbConnection

    ''' <summary>
    ''' Deletes and then inserts, so each test and setup keeps at most one row. An empty ID or a
    ''' setup of zero leaves the stored TestID and SetupNum as they were, so the last values are
    ''' reused.
    ''' </summary>
    Public Sub StoreParameters(Optional ByRef lTestID As String = "", Optional ByRef SetupNumber As Short = 0)
        'Writes the chart control settings for the current test and setup
        If DBptr Is Nothing Then Exit Sub
        Dim cmd As OleDb.OleDbCommand
        Try
            If SetupNumber > 0 Then SetupNum = SetupNumber
            If lTestID <> "" Then TestID = lTestID
            cmd = New OleDb.OleDbCommand("DELETE * FROM " & MyTable & " WHERE TESTID=? AND " & _
                                            "TestSetup=" & SetupNum.ToString, DBptr)
            cmd.Parameters.AddWithValue("@TestID", TestID)
            DBptr.Open()
            cmd.ExecuteNonQuery()  'delete any existing control settings for this test and setup
            'now write the control settings to the table
            'the TestID parameter added above fills the single placeholder below

            cmd.CommandText = "INSERT INTO ChartControl (XOn,YOn,XMin,YMin,XMax,YMax,TestId,TestSetup)" & _
                                " VALUES (" & xon.ToString & "," & yon.ToString & "," & xmin.ToString(System.Globalization.CultureInfo.InvariantCulture) & "," & ymin.ToString(System.Globalization.CultureInfo.InvariantCulture) & _
                                "," & xmax.ToString(System.Globalization.CultureInfo.InvariantCulture) & "," & ymax.ToString(System.Globalization.CultureInfo.InvariantCulture) & ",?," & SetupNum.ToString & ")"

            cmd.ExecuteNonQuery()
        Catch ex As Exception
            ExceptionHandler("StoreParameters", ex, ERRModID)
        Finally
            ' The connection is opened on each call and closed here, so it is never left open
            ' between calls.
            If DBptr.State <> ConnectionState.Closed Then DBptr.Close()
        End Try
    End Sub

    ''' <summary>
    ''' If no row matches, the fields keep whatever values they already held.
    ''' </summary>
    Public Sub RestoreParameters(Optional ByRef lTestID As String = "", Optional ByRef SetupNumber As Short = 0)
        'This routine restores all of the chart control options 
        If DBptr Is Nothing Then Exit Sub
        If SetupNumber > 0 Then SetupNum = SetupNumber
        If lTestID <> "" Then TestID = lTestID
        Dim Reader As OleDb.OleDbDataReader
        Dim cmd As OleDb.OleDbCommand
        Try
            DBptr.Open()
            cmd = New OleDb.OleDbCommand("SELECT * FROM " & MyTable & " WHERE TestID=? AND " & _
                                              "TestSetup=" & SetupNum.ToString, DBptr)
            cmd.Parameters.AddWithValue("@TestID", TestID)
            Reader = cmd.ExecuteReader
            If Reader.Read Then
                xon = CBool(Reader.Item("Xon"))
                yon = CBool(Reader.Item("Yon"))


                xmin = CDbl(Reader.Item("XMin"))
                xmax = CDbl(Reader.Item("XMax"))
                ymin = CDbl(Reader.Item("YMin"))
                ymax = CDbl(Reader.Item("YMax"))

            End If

        Catch ex As Exception
            ExceptionHandler("RestoreParameters", ex, ERRModID)
        Finally
            If DBptr.State <> ConnectionState.Closed Then DBptr.Close()
        End Try

    End Sub

    ''' <summary>
    ''' An empty DbStr closes and drops the connection, which makes every other method exit early.
    ''' Any other value only builds the connection string. Nothing is opened here, so a bad path
    ''' only shows up at the first Open.
    ''' </summary>
    Public Sub SetDBase(ByVal DbStr As String)
        ' default routine and won't change unless the database type is changed in the future
        Dim CnstrBuild As OleDb.OleDbConnectionStringBuilder
        Try

            If DbStr = "" Then
                'In this case, we are sending a closure request
                If DBptr IsNot Nothing AndAlso DBptr.State <> ConnectionState.Closed Then DBptr.Close()
                DBptr = Nothing
                Exit Sub 'no action means we closed the DB in the calling routine
            End If
            CnstrBuild = New OleDb.OleDbConnectionStringBuilder With {.Provider = "Microsoft.ACE.OLEDB.12.0"}
            'create a connection to the DB
            DBptr = New OleDb.OleDbConnection
            CnstrBuild.DataSource = DbStr
            DBptr.ConnectionString = CnstrBuild.ConnectionString

        Catch ex As Exception
            ExceptionHandler(ex.Source & " ", ex, ERRModID)
        End Try

    End Sub

    ''' <summary>
    ''' An empty lTestID falls back to the TestID stored earlier, the same as in StoreParameters.
    ''' </summary>
    Public Sub RemoveRecord(ByRef lTestID As String, Optional ByRef SetupNumber As Short = 0)
        If DBptr Is Nothing Then Exit Sub
        Try

            If SetupNumber > 0 Then SetupNum = SetupNumber
            If lTestID <> "" Then TestID = lTestID

            Dim cmd As OleDb.OleDbCommand
            cmd = New OleDb.OleDbCommand("DELETE * FROM " & MyTable & " WHERE TESTID=? AND " & _
                                            "TestSetup=" & SetupNum.ToString, DBptr)
            cmd.Parameters.AddWithValue("@TestID", TestID)
            DBptr.Open()
            cmd.ExecuteNonQuery()  'delete any existing chartcontrol
        Catch ex As Exception
            ExceptionHandler("RemoveRecord", ex, ERRModID)
        Finally
            If DBptr.State <> ConnectionState.Closed Then DBptr.Close()
        End Try
    End Sub
End Class
