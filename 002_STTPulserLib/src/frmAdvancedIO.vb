' Edits, stores and runs a list of register I/O instructions against the Intrf interface object,
' which must be set before a run. The instructions live in IOInstrList, which is bound to
' grdInstructions, so the add, insert and remove buttons change the list and the grid follows.
' Files hold one comma-separated instruction per line and are read with ReadIOInstr and written
' with WriteIOInstructions. The grid's Text holds the current file path, which Save and Save
' Results rely on. ExecuteIOInstructions calls the register read and write methods and inserts
' each result at the top of lstResult, so the newest entry is shown first.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.ComponentModel
Imports System.IO
Imports Quasi97

#Region "Advanced I/0 form"
Partial Friend Class frmAdvancedIO
    Inherits System.Windows.Forms.Form

    Public AdvancedIOPath As String
    ''' <summary>
    ''' One instruction row. RnW True means read. Value is the word to write, the extra read count
    ''' for a read, or the element count for a burst read. A new row defaults to Value 1.
    ''' </summary>
    Private Class IOinstruction
        Implements ICloneable
        Private _Addr As UShort = 0
        Private _RnW As Boolean = False
        Private _Burst As Boolean = False
        Private _Value As Short = 1
        Private _Comment As String = ""

        Public Property Addr() As UShort
            Get
                Addr = _Addr
            End Get
            Set(ByVal Value As UShort)
                _Addr = Value
            End Set
        End Property

        Public Property RnW() As Boolean
            Get
                RnW = _RnW
            End Get
            Set(ByVal Value As Boolean)
                _RnW = Value
            End Set
        End Property

        Public Property Burst() As Boolean
            Get
                Burst = _Burst
            End Get
            Set(ByVal Value As Boolean)
                _Burst = Value
            End Set
        End Property

        Public Property Value() As Short
            Get
                Value = _Value
            End Get
            Set(ByVal _Value As Short)
                Me._Value = _Value
            End Set
        End Property

        Public Property Comment() As String
            Get
                Comment = _Comment
            End Get
            Set(ByVal Value As String)
                _Comment = Value
            End Set
        End Property

        ''' <summary>
        ''' Every field is a value type or an immutable string, so the shallow copy can be edited
        ''' without changing the row it came from.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Return Me.MemberwiseClone()
        End Function
    End Class
    ''' <summary>
    ''' BindingList raises change events, so the grid shows adds and removes once it is bound in the
    ''' Load handler.
    ''' </summary>
    Private IOInstrList As New BindingList(Of IOinstruction)
    Private Const errModID = "frmAdvancedIO: "
    Public Intrf As clsRootCOM


    ''' <summary>
    ''' Set when the grid loses focus and cleared by a successful read or write; it decides whether
    ''' to warn before loading another file.
    ''' </summary>
    Private InstructionsChanged As Boolean
    ''' <summary>
    ''' Folder of the last opened or saved file, used to fill flst and to build full paths from its
    ''' entries.
    ''' </summary>
    Private flstPath As String


    Private Sub cmdAdd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAdd.Click
        Dim rowID As Short
        Dim instr As IOinstruction
        Try
            ' When the grid has no current row, CurrentCell is Nothing and throws, so the fallback
            ' appends a default instruction instead of a copy.
            Try
                rowID = grdInstructions.CurrentCell.RowIndex
                instr = grdInstructions.CurrentRow.DataBoundItem
                IOInstrList.Add(instr.Clone)
            Catch ex As Exception
                rowID = 0
                IOInstrList.Add(New IOinstruction)
            End Try
            DGVRebind(grdInstructions)
        Catch ex As Exception
            Dim msg = ex.Message
            gUserMsgBox(msg, MsgBoxStyle.OkOnly, "STTPulser")
        End Try

    End Sub

    Private Sub cmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClose.Click
        Me.Hide()
    End Sub


    Private Sub cmdInsert_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdInsert.Click
        Dim rowID As Short
        Dim instr As IOinstruction
        Try
            Try
                rowID = grdInstructions.CurrentCell.RowIndex
                instr = grdInstructions.CurrentRow.DataBoundItem
                ' The copy goes in at the current index, which pushes the selected row down, so
                ' the copy sits above it.
                IOInstrList.Insert(rowID, instr.Clone)

            Catch ex As Exception
                rowID = 0
                IOInstrList.Add(New IOinstruction)
            End Try
        Catch ex As Exception
            Dim msg = ex.Message
            gUserMsgBox(msg, MsgBoxStyle.OkOnly, "STTPulser")
        End Try
        DGVRebind(grdInstructions)

    End Sub

    Private Sub cmdOpen_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOpen.Click
        Dim FileArray() As String
        Dim tmpFolder As String

        ' CHECKS IF NEW FILE HAS BEEN OPENED --------------------------------------------
        If InstructionsChanged Then
            ' Cancel leaves the loaded instructions as they are.
            If MsgBox("The changes you made to the instructions will be lost. Click OK to continue", MsgBoxStyle.OkCancel) = MsgBoxResult.Cancel Then Exit Sub
        End If

        ' OPENS A CSV FILE ---------------------------------------------------------------
        Dim dlg As OpenFileDialog = New OpenFileDialog()
        With dlg
            ' The dialog result is ignored; a cancelled dialog leaves FileName empty and the block
            ' below is skipped.
            .ShowDialog()

            If .FileName <> "" Then
                ' ReadIOInstr returns 0 on success, so any nonzero result counts as failure here.
                If ReadIOInstr(.FileName) Then MsgBox("Failed to read the file " & .FileName)

                Me.flstPath = ParseLast(.FileName, "\")

                ' POPULATES LIST BOX WITH AVAILABLE FILES IN THE FOLDER SELECTED ----------------

                FileArray = Directory.GetFiles(flstPath)
                flst.Items.Clear()
                For Each tmpFolder In FileArray
                    flst.Items.Add(Path.GetFileName(tmpFolder))
                Next tmpFolder
                flst.Refresh()
            End If
        End With
    End Sub

    Private Sub cmdRemove_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdRemove.Click
        Dim rowID As Short

        Try
            rowID = grdInstructions.CurrentCell.RowIndex
            ' With no current cell this throws, and the message is shown to the user.
            IOInstrList.RemoveAt(rowID)
        Catch ex As Exception
            Dim msg = ex.Message
            gUserMsgBox(msg, MsgBoxStyle.OkOnly, "STTPulser")
        End Try
        DGVRebind(grdInstructions)

    End Sub

    Private Sub cmdRun_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdRun.Click
        ' Runs at least once. DoEvents lets the user clear chkRepeat during a pass, and the loop
        ' ends after the pass in which it is cleared.
        Do
            ExecuteIOInstructions()
            System.Windows.Forms.Application.DoEvents()
        Loop Until chkRepeat.CheckState = System.Windows.Forms.CheckState.Unchecked
    End Sub

    Private Sub cmdSave_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSave.Click

        ' SAVES CURRENT OPENED FILE ----------------------------------------------------
        If Not grdInstructions.Text = "" Then
            ' The grid Text is the path set by ReadIOInstr or Save As, so Save writes back to the
            ' file last read or saved.
            WriteIOInstructions(grdInstructions.Text)
        End If

    End Sub

    Private Sub cmdSaveAs_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSaveAs.Click
        Dim dlg As New SaveFileDialog
        With dlg
            .ShowDialog()
            If .FileName = "" Then Exit Sub
            ' The path is kept only after a write that returned 0.
            If WriteIOInstructions(.FileName) = 0 Then
                grdInstructions.Text = .FileName
                Me.flstPath = ParseLast(.FileName, "\")
                flst.Refresh()
            End If
        End With

        cmdSave.Enabled = Not grdInstructions.Text = ""
    End Sub

    ''' <summary>
    ''' Writes one line per instruction as Addr,RnW,Burst,Value,Comment, with the Booleans as
    ''' True/False text that CBool reads back. Comment comes last so its commas survive the
    ''' five-field split in ReadIOInstr. Returns 0 on success and 1 on any exception.
    ''' </summary>
    Public Function WriteIOInstructions(ByRef filename As String) As Short

        Dim Fnum As Integer 'A file number
        Dim ln As String        'Fine line string to be written
        Dim counter As Short
        Dim errModN = "WriteIOInstructions"
        WriteIOInstructions = 0

        Dim instr As IOinstruction
        Try
            ' If FreeFile throws, Fnum stays 0 and the close below is skipped.
            Fnum = FreeFile()
            FileOpen(Fnum, filename, OpenMode.Output)

            For counter = 0 To IOInstrList.Count - 1
                instr = IOInstrList.Item(counter)
                ln = instr.Addr & "," & instr.RnW & "," & instr.Burst & "," & instr.Value & "," & instr.Comment

                PrintLine(Fnum, ln)
            Next counter
            InstructionsChanged = False
        Catch ex As Exception
            WriteIOInstructions = 1
            ExceptionHandler(ex, errModID, errModN)
        End Try

        ' CLOSES FILE
        If Fnum <> 0 Then FileClose(Fnum)
    End Function


    Private Sub cmdSaveResults_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSaveResults.Click

        Dim Fnum As Integer 'A file number
        Dim indx As Short = 0

        Dim errModN = "SaveResults"

        Try
            Fnum = FreeFile()
            If grdInstructions.Text = "" Then
                ' With no current file, results go to a fixed name in the application data folder;
                ' otherwise the name is built from the instruction file path.
                FileOpen(Fnum, AppDataPath & "\" & "AdvIOresult.txt", OpenMode.Output)
            Else
                FileOpen(Fnum, grdInstructions.Text & "_" & "AdvIOresult.txt", OpenMode.Output)
            End If

            ' Results were inserted at index 0, so walking from the last item to the first writes
            ' them oldest first.
            For indx = lstResult.Items.Count - 1 To 0 Step -1
                WriteLine(Fnum, lstResult.Items(indx))
            Next
        Catch ex As Exception
            ExceptionHandler(ex, errModID, errModN)
        End Try
        ' CLOSES FILE
        If Fnum <> 0 Then
            FileClose(Fnum)

        End If
    End Sub

    Private Sub flst_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles flst.SelectedIndexChanged
        If flst.SelectedItem Is Nothing Then Exit Sub
        ' CHECKS IF NEW FILE HAS BEEN OPENED --------------------------------------------
        If InstructionsChanged Then
            If MsgBox("The changes you made to the instructions will be lost. Click OK to continue", MsgBoxStyle.OkCancel) = MsgBoxResult.Cancel Then Exit Sub
        End If

        ' Save is enabled only after the file loads successfully.
        If ReadIOInstr(flstPath & "\" & flst.SelectedItem.ToString) = 0 Then
            cmdSave.Enabled = True
        End If

    End Sub

    Private Sub frmAdvancedIO_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        AdvancedIOPath = AppDataPath
        IOInstrList.Clear()
        grdInstructions.DataSource = IOInstrList
    End Sub

    Private Sub frmAdvancedIO_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' A user close only hides the form, which keeps the instructions and results for the next
        ' time it is shown; other close reasons go ahead.
        If eventArgs.CloseReason = CloseReason.UserClosing Then
            eventArgs.Cancel = True
            Me.Hide()
        End If
    End Sub
    ''' <summary>
    ''' Makes two passes: the first counts lines and creates one blank instruction per line, the
    ''' second parses each line into them. Parsing goes into tmpList, so IOInstrList is replaced
    ''' only when the whole file parses. Returns 0 on success and 1 otherwise, and Finally closes
    ''' the file even on Exit Function.
    ''' </summary>
    Public Function ReadIOInstr(ByRef filename As String) As Short
        ReadIOInstr = 1

        Dim Fnum As Integer 'A file number
        Dim ln As String        'Line string read from the file
        Dim counter As Short
        Dim NumLines As Short

        Dim errModN = "ReadIOInstructions"
        Dim purse() As String
        Dim tmpList As New List(Of IOinstruction)


        Try
            Fnum = FreeFile()
            FileOpen(Fnum, filename, OpenMode.Input)

            NumLines = -1 ' Begin as -1 due to post increment
            Do While Not EOF(Fnum)
                ln = LineInput(Fnum)
                tmpList.Add(New IOinstruction)
                NumLines = NumLines + 1
            Loop
            FileClose(Fnum)

            FileOpen(Fnum, filename, OpenMode.Input)

            For counter = 0 To tmpList.Count - 1
                ln = LineInput(Fnum)
                ' A limit of 5 keeps any further commas inside the comment:
                ' "16,False,False,255,a,b" gives purse(4) = "a,b". A line with fewer than five
                ' fields gives a UBound below 4.
                purse = ln.Split(New Char() {","c}, 5)

                ' File integrity check
                If UBound(purse, 1) < 4 Then
                    MsgBox("File is corrupted, number of columns is not correct")
                    ReadIOInstr = 1
                    Exit Function
                End If
                ' CUShort, CBool and CShort throw on malformed text; the Catch reports it and the
                ' function returns 1 with the list unchanged.
                tmpList(counter).Addr = CUShort(purse(0))
                tmpList(counter).RnW = CBool(purse(1))
                tmpList(counter).Burst = CBool(purse(2))
                tmpList(counter).Value = CShort(purse(3))
                tmpList(counter).Comment = purse(4)
            Next counter

            IOInstrList.Clear()
            For Each item As IOinstruction In tmpList
                IOInstrList.Add(item)
            Next

            ReadIOInstr = 0

            ' Records the current file path for Save, Save Results and the run log.
            grdInstructions.Text = filename
            DGVRebind(grdInstructions)
            InstructionsChanged = False
        Catch ex As Exception
            ExceptionHandler(ex, errModID, errModN)
        Finally
            ' CLOSES FILE
            If Fnum <> 0 Then FileClose(Fnum)
        End Try
    End Function

    ''' <summary>
    ''' Executes the instructions in order and times the whole pass with SW. Each read result is
    ''' shown in hexadecimal. Burst-write rows take the rows that follow them, so the loop counter
    ''' can skip ahead.
    ''' </summary>
    Public Sub ExecuteIOInstructions()
        Dim textline As String        'Fine line string to be written
        Dim Burst_array() As UShort
        Dim counter, counter1 As Short '2 byte integer counter
        Dim SW As CStopWatchMM
        Dim errModN = "ExecuteIOInstructions"

        Dim instr As IOinstruction

        SW = New CStopWatchMM
        Try
            ' Clears List
            lstResult.Items.Clear()
            lstResult.Items.Insert(0, "STARTED " & grdInstructions.Text)
            lblExeTime.Text = ""
            SW.Reset()
            counter = 0

            ' The loop body runs before any count check, so an empty list throws on Item(0); that
            ' is caught and reported with nothing executed.
            Do
                instr = IOInstrList.Item(counter)

                'Handles non-Burst mode
                If instr.Burst = False Then
                    ' A single write sends Value to Addr. It is logged only when the row has a
                    ' comment, and the written value is not shown.
                    If instr.RnW = False Then
                        Intrf.SetRegWord(instr.Addr, instr.Value)
                        If Not instr.Comment = "" Then
                            lstResult.Items.Insert(0, "SW " & CStr(instr.Addr) & " [" & instr.Comment & "] = ")
                        End If
                    Else
                        If Not instr.Comment = "" Then
                            textline = "SR " & CStr(instr.Addr) & " [" & instr.Comment & "] = "
                        Else
                            textline = "SR " & CStr(instr.Addr) & " = "
                        End If
                        ' Reads Value+1 times: the default Value 1 gives two reads, 0 gives one
                        ' read, and a negative Value gives none.
                        For counter1 = 0 To instr.Value
                            lstResult.Items.Insert(0, textline & Hex(Intrf.GetRegWord(instr.Addr)))
                        Next counter1
                    End If
                Else
                    ' Handles Burst Mode
                    Dim iBlock = counter
                    instr = IOInstrList.Item(iBlock)
                    If instr.RnW = False Then ' BURST WRITE
                        ' Count how many blocks should be written
                        Do While (counter + 1 > IOInstrList.Count - 1) = False AndAlso
                                IOInstrList.Item(counter + 1).Addr = 0
                            counter = counter + 1
                        Loop
                        ReDim Burst_array(0 To counter - iBlock)
                        For counter1 = 0 To UBound(Burst_array)
                            ' Formatting as hex and parsing back keeps the Short bit pattern as a
                            ' UShort, so -1 becomes "FFFF" and then 65535.
                            Burst_array(counter1) = UShort.Parse(IOInstrList.Item(iBlock + counter1).Value.ToString("X"), Globalization.NumberStyles.HexNumber)
                        Next
                        Intrf.SetRegBlock(instr.Addr, Burst_array, 1)
                        If Not instr.Comment = "" Then
                            lstResult.Items.Insert(0, "BW " & CStr(instr.Addr) & " [" & instr.Comment & "] ")
                        End If
                    Else       ' BURST READ
                        ' The array has Value+1 elements, and each one read back is logged with
                        ' its index.
                        ReDim Burst_array(0 To instr.Value)
                        Intrf.GetRegBlock(instr.Addr, Burst_array, 1)
                        If Not instr.Comment = "" Then
                            textline = "BR " & CStr(instr.Addr) & " [" & instr.Comment & "] = "
                        Else
                            textline = "BR " & CStr(instr.Addr) & " = "
                        End If

                        For counter1 = 0 To UBound(Burst_array)
                            lstResult.Items.Insert(0, counter1 & ") " & textline & Hex(Burst_array(counter1)))
                        Next
                    End If
                End If
                counter = counter + 1
            Loop Until counter > IOInstrList.Count - 1

            ' Elapsed milliseconds since the Reset before the loop.
            lstResult.Items.Insert(0, "DONE " & grdInstructions.Text & " - " & CStr(SW.ElapsedTimems))
            lblExeTime.Text = CStr(SW.ElapsedTimems)
        Catch ex As Exception
            ExceptionHandler(ex, errModID, errModN)
        End Try

    End Sub

    Private Sub lstResult_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstResult.DoubleClick
        If (MsgBox("Are you sure you want to clear results?", MsgBoxStyle.YesNo) <> MsgBoxResult.Yes) Then Exit Sub
        Me.lstResult.Items.Clear()
    End Sub

    Private Sub grdInstructions_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdInstructions.Leave
        ' Set on every exit from the grid, whether or not anything was edited.
        InstructionsChanged = True
    End Sub

End Class
#End Region
