'ctrlReg.vb - Display and allow operator control over the contents of the FE Board
'             Control Register.

Option Strict On                     'See documentation of MS Visual Basic 
Option Explicit On                   ' for a full description of these statements.

Imports System.Data.OleDb

Partial Public Class ctrlReg
    Inherits System.Windows.Forms.UserControl

#Region " I_N_T_E_R_F_A_C_E"

    ''' <summary>
    ''' Backing table for the bit grid, with one row per register bit. Column 0 holds the bit name,
    ''' column 1 (WR) holds the value the operator wants to write, and column 2 (RD) holds the value
    ''' last read back. The rows are rebuilt as D0..D15 each time a register is selected.
    ''' </summary>
    Dim FECtlReg As DataTable = New DataTable

    Private Const errModID As String = "frmRegSet: "    'Identifies module in error message.

    Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        '
        'Set up grid for FECTLREG - Register Set Menu - Control
        '
        FECtlReg.Columns.Add("BitName", GetType(System.String))
        FECtlReg.Columns.Add("WR", GetType(System.Boolean))
        FECtlReg.Columns.Add("RD", GetType(System.Boolean))
        grdFECtlReg.AutoGenerateColumns = False
        DoubleBufferedDGV(grdFECtlReg, True)
        ' Runs in the constructor, so DBPtr has a connection string before InitControl checks it.
        ' The connection itself is only opened later, around each query.
        Call SetDBase()                                          'Set up local AppDB Ptr. object
        Return
    End Sub

    Dim DBPtr As OleDbConnection
    ''' <summary>
    ''' Only builds the Jet connection string for the STTPulser.mda file under AppDataPath. No
    ''' connection is opened here. If an exception other than NotImplementedException occurs, DBPtr
    ''' may already be assigned but left without a connection string.
    ''' </summary>
    Public Sub SetDBase()                                    'Call to set up local DB Ptr. object
        Try
        Dim _sb As OleDbConnectionStringBuilder = New OleDbConnectionStringBuilder
        Dim _Cmd As OleDbCommand = New OleDbCommand
            DBPtr = New OleDbConnection
            _sb.Provider = "Microsoft.Jet.OLEDB.4.0"
            _sb.DataSource = AppDataPath & "\STTPulser.mda"
            DBPtr.ConnectionString = _sb.ConnectionString
        Catch ex As NotImplementedException 'no OleDb on this platform: no database, as when it is missing
        Catch ex As Exception
            gUserMsgBox(errModID + "SetDBase" + ex.Message, MsgBoxStyle.OkOnly, "STTPulser")
        End Try
        Return
    End Sub
    
    Private Sub chkSetMultiple_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkSetMultiple.CheckStateChanged
        ' The Set button is enabled whenever the box is checked or indeterminate. When it is
        ' unchecked, each grid edit is written at once through grdFECtlReg_CellValueChanged.
        cmdRegisterSet.Enabled = Not (chkSetMultiple.CheckState = System.Windows.Forms.CheckState.Unchecked)
    End Sub

    ''' <summary>
    ''' These two arrays run parallel to the cmbRegisterSelect items and are indexed by
    ''' SelectedIndex. ADDRCROSSREF holds each register's AddrEnum, which is used as the AddrNum key
    ''' into RegBits. Addresses holds the register offset parsed from hex.
    ''' </summary>
    Dim ADDRCROSSREF() As Short                                  'database record numbers.
    Dim Addresses() As UShort                                    'addresses as specified.
    Private Sub cmbRegisterSelect_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbRegisterSelect.SelectedIndexChanged
        Call FECtlReg.Rows.Clear()
        For i As Short = 0 To 15
            FECtlReg.Rows.Add("D" + i.ToString)
        Next
        '
        Dim Adr As Short
        Dim TmpNeedToClose As Boolean = False
        Dim Reader As OleDbDataReader
        Dim Cmd As OleDbCommand
        Try
            ' An index with no matching entry throws here, and the Catch below reports it.
            Adr = ADDRCROSSREF(cmbRegisterSelect.SelectedIndex)  'Find Address From Register Name
            If DBPtr.State <> ConnectionState.Open Then
                DBPtr.Open()
                TmpNeedToClose = True
            End If
            'PROCESS THE fECtlReg.DB database to get names for the various bits in FECtlReg
            RelativeLeft = 1
            Cmd = New OleDbCommand("SELECT * FROM RegBits WHERE AddrNum=" + CStr(Adr) + " ORDER BY BitNum", DBPtr)
            Reader = Cmd.ExecuteReader()
            While Reader.Read
                ' BitNum is used directly as the row index, so it must be between 0 and 15. A
                ' larger value throws and is reported by the Catch.
                FECtlReg.Rows(CInt(Reader("BitNum")))(0) = Reader("BitShortName")
            End While
            grdFECtlReg.DataSource = FECtlReg
            ' This reads the hardware into the RD column. The loop below then copies RD into WR
            ' even in set-multiple mode, so a newly selected register starts with WR matching the
            ' current value.
            Call cmdRegisterRefresh_Click(cmdRegisterRefresh, New System.EventArgs())
            For i As Short = 0 To CShort(FECtlReg.Rows.Count - 1)
                FECtlReg.Rows(i)(1) = FECtlReg.Rows(i)(2)
            Next
            DGVRebind(grdFECtlReg)
        Catch ex As Exception
            gUserMsgBox(errModID & "cmbRegisterSelect", MsgBoxStyle.OkOnly, "STTPulser")
        Finally
            ' The connection is closed only if this method opened it, so a connection that was
            ' already open stays open.
            If TmpNeedToClose And (DBPtr.State <> ConnectionState.Closed) Then DBPtr.Close()
        End Try
        ' This is reset outside the Try, so row-enter descriptions resume even after a failure.
        RelativeLeft = 0
    End Sub

    Private Sub cmdRegisterRefresh_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdRegisterRefresh.Click
        Try
            Dim Adr As UShort                                    'address of register as specified
            Dim I As Short
            cmdRegisterRefresh.Enabled = False
            If DoNotAddBaseAddr Then
                Adr = Addresses(cmbRegisterSelect.SelectedIndex)  'Find ADR From register name.
            Else
                ' The register offset is added to the device base address. If the sum does not fit
                ' in 16 bits, CUShort throws and ExceptionHandler reports it.
                Adr = CUShort(OwnerDevice.BaseAddress + Addresses(cmbRegisterSelect.SelectedIndex))  'Find ADR From register name.
            End If
            Dim Msk As Integer = 0
            Dim Dat As Integer = 0
            ' When chkRegImage is unchecked, the value comes from GetRegB. Otherwise it comes from
            ' Intrf's default member with the same address and mask.
            If chkRegImage.CheckState = CheckState.Unchecked Then
                Dat = Intrf.GetRegB(Adr, 65535)
            Else
                Dat = Intrf(Adr, 65535)
            End If
            lblValRead.Text = Hex(Dat)
            For I = 0 To CShort(FECtlReg.Rows.Count - 1)
                If (Dat And (1 << I)) <> 0 Then
                    FECtlReg.Rows(I)(2) = True
                Else
                    FECtlReg.Rows(I)(2) = False
                End If
                ' In set-multiple mode the pending WR choices are kept. Otherwise WR follows what
                ' was just read.
                If chkSetMultiple.CheckState = CheckState.Unchecked Then
                    FECtlReg.Rows(I)(1) = (FECtlReg.Rows(I)(2))
                End If
            Next
            DGVRebind(grdFECtlReg)
        Catch ex As Exception
            ExceptionHandler(ex, errModID, "cmdRegisterRefresh")
        Finally
            ' Runs on success or failure, so the button is never left disabled.
            cmdRegisterRefresh.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' The host must set Intrf and OwnerDevice before calling InitControl, and DoNotAddBaseAddr
    ''' before any read or write. DoNotAddBaseAddr makes the stored register offsets be used as
    ''' absolute addresses.
    ''' </summary>
    Public Intrf As clsRootCOM     'holds the interface user object.
    Public OwnerDevice As clsPulser
    Public RelativeTop As Integer
    Public RelativeLeft As Integer
    Public DoNotAddBaseAddr As Boolean
    Private Sub cmdRegisterSet_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdRegisterSet.Click
        If OwnerDevice Is Nothing Then Exit Sub
        Try
            Dim Adr As UShort
            Dim I As Short
            If DoNotAddBaseAddr Then
                Adr = Addresses(cmbRegisterSelect.SelectedIndex)  'Find ADR From register name.
            Else
                Adr = CUShort(OwnerDevice.BaseAddress + Addresses(cmbRegisterSelect.SelectedIndex))  'Find ADR From register name.
            End If
            Dim Msk As Integer = 0
            Dim Dat As UShort = 0
            For I = 0 To CShort(FECtlReg.Rows.Count - 1)
                If (CBool(FECtlReg.Rows(I)(1))) Then Dat = CUShort(Dat Or (1 << I))
            Next
            Intrf.SetRegB(Adr, 65535, Dat)
        Catch ex As Exception
            gUserMsgBox(errModID & "cmdRegisterSet", MsgBoxStyle.OkOnly, "STTPulser")
        End Try
    End Sub

    Private Sub cmdWriteReg_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdWriteReg.Click
        Dim Adr As UShort
        Dim Dat As UShort
        Try
            If DoNotAddBaseAddr Then
                Adr = Addresses(cmbRegisterSelect.SelectedIndex)  'Find ADR From register name.
            Else
                Adr = CUShort(OwnerDevice.BaseAddress + Addresses(cmbRegisterSelect.SelectedIndex))  'Find ADR From register name.
            End If
            ' The text is read as hex, so "1F" writes 31. Empty or non-hex text throws before
            ' anything is written.
            Dat = UShort.Parse(txtWriteReg.Text, Globalization.NumberStyles.HexNumber)
            Intrf.SetRegB(Adr, 65535, Dat)
            ' Reads the register back so the grid and lblValRead show the value now in the device.
            cmdRegisterRefresh_Click(cmdRegisterRefresh, New System.EventArgs())
        Catch ex As Exception
            ExceptionHandler(ex, errModID, "cmdWriteReg")
        End Try
    End Sub

    Public Sub InitControl()
        ' Does nothing until the owning device and the database connection object both exist.
        If OwnerDevice Is Nothing Or DBPtr Is Nothing Then Exit Sub
        Dim I, B As Short
        Dim Reader As OleDbDataReader
        Dim Cmd As OleDbCommand
        Try

            DBPtr.Open()                                          'Get set for DB
            ' B is the character code of the board revision letter. The loop walks down from it to
            ' find a revision that has register rows.
            B = CShort(Asc(OwnerDevice.FABRev))
            'if B is < "A" then we have a problem. Always read the next revision down.
            Do : Dim S1 As String = "SELECT * FROM Registers WHERE FabNum=?"
                S1 += " AND Rev=?" 'Get select for FAB/REV
                Cmd = New OleDbCommand(S1, DBPtr)
                Cmd.Parameters.AddWithValue("@FabNum", If(OwnerDevice.FABNum, ""))
                Cmd.Parameters.AddWithValue("@Rev", CStr(Chr(B)))
                Reader = Cmd.ExecuteReader()
                B -= 1S
                ' B has already been decremented at this point. An empty result is closed, which
                ' repeats the loop, only while an earlier letter down to "A" remains. For example,
                ' with FABRev "C" and no rows anywhere, the loop queries C, then B, then A. After
                ' querying A, B is 64, so the empty reader stays open and the loop stops.
                If (Not Reader.HasRows) And B >= Asc("A") Then Reader.Close()
            Loop While Reader.IsClosed
            cmbRegisterSelect.Items.Clear()                'INIT for proper addresses
            ' Room is reserved for up to 1001 registers. More rows than that throw and are
            ' reported by the Catch.
            ReDim ADDRCROSSREF(1000)
            ReDim Addresses(1000)
            I = 0
            While Reader.Read                           'Populate Select
                If CBool(Reader("ReadOnly")) Then
                    cmbRegisterSelect.Items.Add("B+" & Reader("Addr").ToString() & ":[R] " & Reader("AddrDescription").ToString())
                Else
                    cmbRegisterSelect.Items.Add("B+" & Reader("Addr").ToString() & ":[W] " & Reader("AddrDescription").ToString())
                End If
                ADDRCROSSREF(I) = CShort(Reader("AddrEnum"))
                Addresses(I) = UShort.Parse(Reader("Addr").ToString(), Globalization.NumberStyles.HexNumber)
                I += 1S
            End While
            If (I > 0) Then
                ' The array is trimmed to the number of rows read. If there were no rows, one
                ' element is left.
                ReDim Preserve ADDRCROSSREF(I - 1S)
            Else
                ReDim ADDRCROSSREF(0)
            End If
            ' Addresses is trimmed to the same bound so both arrays stay aligned with the combo
            ' items.
            ReDim Preserve Addresses(UBound(ADDRCROSSREF))
            Reader.Close()
            ' This raises SelectedIndexChanged, which loads the first register's bits and reads
            ' the register. With an empty list the assignment throws, and the Catch reports it.
            cmbRegisterSelect.SelectedIndex = 0
            Return
        Catch ex As Exception
            gUserMsgBox(errModID + "InitControl " & ex.Message, MsgBoxStyle.OkOnly, "STTPulser")
            Exit Sub
        Finally
            If (DBPtr.State <> ConnectionState.Closed) Then DBPtr.Close()
        End Try
    End Sub

    Private Sub grdFECtlReg_CellValueChanged(ByVal sender As System.Object,
                  ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdFECtlReg.CellValueChanged
        ' In single-bit mode, any cell change writes the whole WR column to the register
        ' immediately.
        If Not chkSetMultiple.Checked Then cmdRegisterSet_Click(cmdRegisterSet, New System.EventArgs())
    End Sub

    Private Sub grdFECtlReg_RowEnter(sender As Object,
                                      e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdFECtlReg.RowEnter
        Dim I, J As Short
        Dim Reader As OleDbDataReader
        Dim Cmd As OleDbCommand
        If DBPtr Is Nothing Or RelativeLeft <> 0 Then Exit Sub
        Try
            DBPtr.Open()
            ' The grid row number is the bit number, because rows are added as D0..D15 in order.
            I = CShort(e.RowIndex)
            J = ADDRCROSSREF(cmbRegisterSelect.SelectedIndex) 'Fetch REG Address from control
            Cmd = New OleDbCommand("SELECT * FROM RegBits WHERE AddrNum=" + CStr(J) + " AND BitNum=" + CStr(I), DBPtr)
            Reader = Cmd.ExecuteReader()
            ' Shows "-" when the bit has no RegBits row or its description is null.
            lblBitDescription.Text = "-"
            If Reader.Read Then
                If Not IsDBNull(Reader("BitDescription")) Then lblBitDescription.Text = Reader("BitDescription").ToString()
            End If
        Catch ex As Exception
            gUserMsgBox(errModID + "grdFECTLReg_RowColChange", MsgBoxStyle.OkOnly, "STTPulser")
        Finally
            If (DBPtr.State <> ConnectionState.Closed) Then DBPtr.Close()
        End Try
    End Sub

    Private Sub grdFECtlReg_DoubleClick(sender As Object, e As EventArgs) Handles grdFECtlReg.DoubleClick
        ' A double click re-runs the register selection. This rebuilds the names, rereads the
        ' register and resets WR to match it.
        Call cmbRegisterSelect_SelectedIndexChanged(cmbRegisterSelect, New System.EventArgs())
    End Sub


#End Region

End Class
