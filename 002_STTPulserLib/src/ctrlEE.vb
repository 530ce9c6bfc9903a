''' <summary>
''' A user control that lets the user pick one EEPROM from ColEEPROMS and show its image table in
''' grdEEPROM. From there the user can read, write, erase or back up that EEPROM, or copy its read
''' values into the write values. The caller fills ColEEPROMS and may set lstStatus, then calls
''' initControl, which lists each ID in cmbEEPROM and selects the first entry so the grid binds to
''' it. Every handler indexes ColEEPROMS by cmbEEPROM.SelectedIndex, so the combo order must match
''' the list order. Read and write force EEReadFromFile on while chkEEFile is checked and restore it
''' afterwards, and they post results to lstStatus newest first.
''' </summary>
Public Class ctrlEE
    ''' <summary>
    ''' initControl fills cmbEEPROM from this list in the same order, so a combo index is also an
    ''' index into this list.
    ''' </summary>
    Public ColEEPROMS As New List(Of EEPROM)
    ''' <summary>
    ''' This is optional; the read and write handlers check it for Nothing before inserting a status
    ''' line.
    ''' </summary>
    Public lstStatus As System.Windows.Forms.ListBox
    Private Const errModID As String = "frmEEPROM: "
    Public MaxWidth As Integer
    Public MaxHeight As Integer
    Public RelativeTop As Integer
    Public RelativeLeft As Integer

	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
        ' Only the designer-defined columns are shown, so binding EEImg adds no extra columns.
        grdEEPROM.AutoGenerateColumns = False
        DoubleBufferedDGV(Me.grdEEPROM, True)
    End Sub

    Private Sub cmdBackupAll_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdBackupAll.Click
        Dim i As Short
        Dim j As Short
        Dim sFile As String
        Dim strQ As String

        Try
            strQ = Chr(34)
            cmdBackupAll.Enabled = False
            ' An assembly named "App" gives "App EEPROMS.xml" inside the EEPROMS folder under
            ' AppDataPath.
            sFile = My.Application.Info.AssemblyName & " EEPROMS.xml"
            ' The stylesheet is copied only when the folder is first created, so later backups
            ' reuse whatever eeproms.xsl is already there.
            If System.IO.Directory.Exists(AppDataPath & "\EEPROMS") = False Then
                System.IO.Directory.CreateDirectory(AppDataPath & "\EEPROMS")

                System.IO.File.Copy(My.Application.Info.DirectoryPath & "\eeproms.xsl", AppDataPath & "\EEPROMS\eeproms.xsl")
            End If

            sFile = AppDataPath & "\EEPROMS\" & sFile

            ' Passing False overwrites any earlier backup rather than appending to it.
            Using xmlX As New System.IO.StreamWriter(sFile, False)
                ' strQ holds a double quote, so these lines write the XML declaration and the
                ' processing instruction that links eeproms.xsl.
                xmlX.WriteLine("<" & "?" & "xml" & " version=" & strQ & "1.0" & strQ & " encoding=" & strQ & "UTF-8" & strQ & " standalone=" & strQ & "yes" & strQ & " ?" & ">")
                xmlX.WriteLine("<" & "?" & "xml-stylesheet type=" & strQ & _
                                   "text/xsl" & strQ & " href=" & strQ & "eeproms.xsl" & strQ & "?>")
                xmlX.WriteLine("<EEPROMS>")
                xmlX.WriteLine("<AppName>" & My.Application.Info.AssemblyName & "</AppName>")
                For i = 0 To ColEEPROMS.Count - 1
                    With ColEEPROMS.Item(i)
                        xmlX.WriteLine("<EEPROM>")
                        xmlX.WriteLine("<ID>" & .ID & "</ID>")
                        ' Each EEImg row becomes one Field, taking columns 0, 1 and 2 as Name,
                        ' Write and Read; Escape keeps characters such as < and & from breaking
                        ' the XML.
                        For j = 0 To .EEImg.Rows.Count - 1
                            xmlX.WriteLine("<Field>")
                            xmlX.WriteLine("<Name>" & System.Security.SecurityElement.Escape(.EEImg.Rows.Item(j).Item(0).ToString) & "</Name>")
                            xmlX.WriteLine("<Write>" & System.Security.SecurityElement.Escape(.EEImg.Rows.Item(j).Item(1).ToString) & "</Write>")
                            xmlX.WriteLine("<Read>" & System.Security.SecurityElement.Escape(.EEImg.Rows.Item(j).Item(2).ToString) & "</Read>")
                            xmlX.WriteLine("</Field>")
                        Next

                        xmlX.WriteLine("</EEPROM>")
                    End With
                Next i
                xmlX.WriteLine("</EEPROMS>")
            End Using

        Catch ex As Exception

            ExceptionHandler(ex, errModID, "BackupAll")
        End Try

        ' This runs after the Try block, so the button is re-enabled even when the backup fails.
        cmdBackupAll.Enabled = True
    End Sub

    Private Sub cmdEEBackup_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdEEBackup.Click

        Try
            cmdEEBackup.Enabled = False

            ColEEPROMS.Item(cmbEEPROM.SelectedIndex).BackUPEEPROM()

        Catch ex As Exception

            ExceptionHandler(ex, errModID, "cmdEEBackup")
        End Try
        cmdEEBackup.Enabled = True
    End Sub

    Private Sub cmdEraseEE_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdEraseEE.Click

        Try
            cmdEraseEE.Enabled = False

            If gUserMsgBox("Are you sure you want to Erase contents of " & _
                        ColEEPROMS.Item(cmbEEPROM.SelectedIndex).ID & "?", _
                        MsgBoxStyle.YesNo, "STTPulser") = MsgBoxResult.Yes Then

                ' Erasing happens only after a Yes answer.
                ColEEPROMS.Item(cmbEEPROM.SelectedIndex).EEErase(32)
                ' The EEPROM is re-read so the grid shows its erased contents; this also posts a
                ' read status line and toggles the read and write buttons.
                btnEERead_Click(btnEERead, New System.EventArgs)
            End If

        Catch ex As Exception


            ExceptionHandler(ex, errModID, "cmeEraseEE")
        End Try
        cmdEraseEE.Enabled = True
    End Sub

    Private Sub cmbEEPROM_ClickEvent(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbEEPROM.SelectedIndexChanged

        Try
            ' SelectedIndex is -1 when nothing is selected, which would be out of range for
            ' ColEEPROMS.
            If cmbEEPROM.SelectedIndex < 0 Then Exit Sub

            ' Clearing the source first makes the grid drop the old table before the selected
            ' EEPROM's EEImg is bound.
            grdEEPROM.DataSource = Nothing
            grdEEPROM.DataSource = ColEEPROMS.Item(cmbEEPROM.SelectedIndex).EEImg
        Catch ex As Exception

            ExceptionHandler(ex, errModID, "cmbEEPROM_Click")
        End Try
    End Sub


    Private Sub btnEEWrite_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnEEWrite.Click
        Dim bOldReadFromFile As Boolean
        Dim bGotOldReadFromFile As Boolean

        Try
            btnEEWrite.Enabled = False
            btnEERead.Enabled = False
            Cursor.Current = Cursors.WaitCursor

            bOldReadFromFile = ColEEPROMS.Item(cmbEEPROM.SelectedIndex).EEReadFromFile
            ' This marks that the original flag was captured, so the catch block restores only a
            ' value it actually read.
            bGotOldReadFromFile = True

            ' With the file box checked, the send reads from file; otherwise the EEPROM's own
            ' setting is left as it is.
            If chkEEFile.CheckState <> CheckState.Unchecked Then ColEEPROMS.Item(cmbEEPROM.SelectedIndex).EEReadFromFile = True

            ' A nonzero result from EESend counts as success.
            If ColEEPROMS.Item(cmbEEPROM.SelectedIndex).EESend <> 0 Then
                If lstStatus Is Nothing = False Then lstStatus.Items.Insert(0, "Write EEPROM - OK")
            Else
                If lstStatus Is Nothing = False Then lstStatus.Items.Insert(0, "Write EEPROM - FAIL")
            End If

            If chkEEFile.CheckState <> CheckState.Unchecked Then ColEEPROMS.Item(cmbEEPROM.SelectedIndex).EEReadFromFile = bOldReadFromFile

            'grid is bound to a dataset so any updates were already put in EEImg
            DGVRebind(Me.grdEEPROM)
        Catch ex As Exception
            ' This restores the flag if EESend threw after it was forced on.
            If bGotOldReadFromFile AndAlso chkEEFile.CheckState <> CheckState.Unchecked Then ColEEPROMS.Item(cmbEEPROM.SelectedIndex).EEReadFromFile = bOldReadFromFile


            ExceptionHandler(ex, errModID, "btnEEWrite:Click")
        End Try

        Cursor.Current = Cursors.Default
        btnEEWrite.Enabled = True
        btnEERead.Enabled = True
    End Sub


    Private Sub btnCopy_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnCopy.Click
        ' This copies each read value into the write column of the same image, then rebinds so the
        ' grid shows the change.
        ColEEPROMS.Item(cmbEEPROM.SelectedIndex).EEImageCopyReadToWrite()
        DGVRebind(Me.grdEEPROM)
    End Sub

    Private Sub btnEERead_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnEERead.Click
        Dim bOldReadFromFile As Boolean
        Dim bGotOldReadFromFile As Boolean

        Try
            Cursor.Current = Cursors.WaitCursor
            btnEERead.Enabled = False
            btnEEWrite.Enabled = False
            bOldReadFromFile = ColEEPROMS.Item(cmbEEPROM.SelectedIndex).EEReadFromFile
            bGotOldReadFromFile = True
            If chkEEFile.CheckState <> CheckState.Unchecked Then ColEEPROMS.Item(cmbEEPROM.SelectedIndex).EEReadFromFile = True

            ' A nonzero result from EEReceive counts as success.
            If ColEEPROMS.Item(cmbEEPROM.SelectedIndex).EEReceive <> 0 Then
                If lstStatus Is Nothing = False Then lstStatus.Items.Insert(0, "Read EEPROM - OK")
            Else
                If lstStatus Is Nothing = False Then lstStatus.Items.Insert(0, "Read EEPROM - FAIL")
            End If

            ' The flag is restored even when the box is unchecked, which leaves it at its original
            ' value.
            ColEEPROMS.Item(cmbEEPROM.SelectedIndex).EEReadFromFile = bOldReadFromFile

            ' The grid is rebound so it shows the values just received.
            DGVRebind(Me.grdEEPROM)
        Catch ex As Exception
            If bGotOldReadFromFile Then ColEEPROMS.Item(cmbEEPROM.SelectedIndex).EEReadFromFile = bOldReadFromFile
            ExceptionHandler(ex, errModID, "Click")
        End Try
        Cursor.Current = Cursors.Default
        btnEERead.Enabled = True
        btnEEWrite.Enabled = True
    End Sub
    Private Sub ctrlEE_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        ' The list and the status box are released when the control is disposed.
        lstStatus = Nothing
        ColEEPROMS = Nothing
    End Sub
    Public Sub initControl()
        Dim i As Short

        Try
            ' With no list there is nothing to show, so the combo box stays empty.
            If ColEEPROMS Is Nothing Then Return

            For i = 0 To ColEEPROMS.Count - 1
                cmbEEPROM.Items.Add(ColEEPROMS.Item(i).ID)
            Next

            ' Selecting index 0 fires SelectedIndexChanged, which binds the grid; with an empty
            ' list this throws and is passed to ExceptionHandler.
            cmbEEPROM.SelectedIndex = 0

        Catch ex As Exception
            ExceptionHandler(ex, errModID, "form_load")
        End Try

    End Sub

End Class
