Imports Xunit
Imports STTPulserLib

' The EEPROM panel (ctrlEE) of the Diagnostics window on board 0's SPI EEPROM (calibration rows;
' row 11 is the relay delay, 5 from the factory).
Public Class EepromPanelTests

    ''' <summary>
    ''' Selects the panel's EEPROM at index 1, hands the window back through diag and returns board
    ''' 0's SPI EEPROM, so a test can both press the panel and check the fields.
    ''' </summary>
    Private Shared Function SpiPanel(ByVal qst As Quasi97.Application, ByRef diag As frmPulserDiag) As EEPROM
        diag = OpenDiagnostics(qst)
        diag.ee.cmbEEPROM.SelectedIndex = 1
        Return OptionOf(qst, 0).Hardware.EESPI
    End Function

    <Fact>
    Public Sub WriteThenReadReturnsTheWrittenField()
        Dim diag As frmPulserDiag = Nothing
        Dim spi As EEPROM = SpiPanel(NewTester(), diag)
        Try
            ' EESetField changes the image to write and EEGetReadField gives what the last Read
            ' got, so the two are checked apart.
            spi.EESetField(11, "7")
            Press(diag.ee.btnEEWrite)
            Press(diag.ee.btnEERead)
            Assert.Equal("7", spi.EEGetReadField(11))
            Assert.Equal(1S, spi.Initialized) ' its CRC checks
            Assert.Equal("Read EEPROM - OK", diag.lstStatus.Items(0))
            ' A text longer than a field: the chip keeps its first 8 characters, which the CRC covers.
            spi.EESetField(11, "seven or so")
            Press(diag.ee.btnEEWrite)
            Press(diag.ee.btnEERead)
            ' "seven or" is the first 8 characters of "seven or so".
            Assert.Equal("seven or", spi.EEGetReadField(11))
            Assert.Equal(1S, spi.Initialized)
            ' The grid shows the field's name and the value read: text (dark pixels) in both cells.
            Dim grd As DataGridView = diag.ee.grdEEPROM
            ' Drawn to a bitmap so the test sees what the grid paints, not only the values it
            ' holds.
            Using shown As New Bitmap(grd.Width, grd.Height)
                grd.DrawToBitmap(shown, New Rectangle(Point.Empty, grd.Size))
                For Each col In {0, 2}
                    ' Row 11 of columns 0 and 2, inset by 2 pixels to skip the grid lines; R + G +
                    ' B under 200 counts as a dark pixel.
                    Dim cell As Rectangle = grd.GetCellDisplayRectangle(col, 11, False)
                    Assert.Contains(Enumerable.Range(cell.Left + 2, cell.Width - 4).SelectMany(Function(x) Enumerable.Range(cell.Top + 2, cell.Height - 4).Select(Function(y) shown.GetPixel(x, y))),
                                    Function(c) CInt(c.R) + c.G + c.B < 200)
                Next
            End Using
        Finally
            diag.Close()
        End Try
    End Sub

    <Fact>
    Public Sub ACrcRowThatDoesNotFitTheRowsIsReportedOnRead()
        Dim diag As frmPulserDiag = Nothing
        Dim spi As EEPROM = SpiPanel(NewTester(), diag)
        Try
            ' Sent straight to the chip, not through Write, so the CRC row sent no longer matches
            ' the changed row; the read flags it as Initialized 2 and gives the field without its
            ' leading space.
            spi.EESetField(1, " 123")
            spi.EESPISend() ' the image as it stands, CRC row included
            Press(diag.ee.btnEERead)
            Assert.Equal("123", spi.EEGetReadField(1))
            Assert.Equal(2S, spi.Initialized)
        Finally
            diag.Close()
        End Try
    End Sub

    <Fact>
    Public Sub CopyPutsTheReadValuesIntoTheWriteColumn()
        Dim diag As frmPulserDiag = Nothing
        Dim spi As EEPROM = SpiPanel(NewTester(), diag)
        Try
            spi.EESetField(11, "9")
            ' The 9 in the write column gives way to 5, row 11's factory value as read from the
            ' chip.
            Press(diag.ee.btnCopy)
            Assert.Equal("5", spi.EEGetField(11))
        Finally
            diag.Close()
        End Try
    End Sub

    <Fact>
    Public Sub FileModeWritesAndReadsAFileInsteadOfTheChip()
        Dim diag As frmPulserDiag = Nothing
        Dim spi As EEPROM = SpiPanel(NewTester(), diag)
        Try
            diag.ee.chkEEFile.Checked = True
            spi.EESetField(11, "8")
            Press(diag.ee.btnEEWrite)
            Assert.Equal("8", IO.File.ReadAllLines(IO.Path.Combine(AppDataPath, "EEPROMS", "STTPulserSPI.dat"))(11))
            spi.EESetField(11, "1")
            Press(diag.ee.btnEERead)
            ' The read comes from the file: 8, not the 1 just set or the chip's 5.
            Assert.Equal("8", spi.EEGetReadField(11))

            diag.ee.chkEEFile.Checked = False
            Press(diag.ee.btnEERead)
            ' The chip was never written in file mode, so it still reads the factory 5.
            Assert.Equal("5", spi.EEGetReadField(11))
        Finally
            diag.Close()
        End Try
    End Sub

    <Fact>
    Public Sub EraseBlanksTheChipAndTheReadBackFailsItsCheck()
        Dim diag As frmPulserDiag = Nothing
        Dim spi As EEPROM = SpiPanel(NewTester(), diag)
        Try
            Press(diag.ee.cmdEraseEE) ' the host answers Yes
            ' Erased bytes read as 255, so field 0 is eight Chr(255).
            Assert.Equal(New String(Chr(255), 8), spi.EEGetReadField(0))
            Assert.Equal(2S, spi.Initialized)
            Assert.Equal("11476", spi.EEGetField(0)) ' the image to write is kept
        Finally
            diag.Close()
        End Try
    End Sub

    <Fact>
    Public Sub BackupsWriteTheFieldsToAnIniAndAnXmlFile()
        Dim diag As frmPulserDiag = Nothing
        SpiPanel(NewTester(), diag)
        Try
            ' One backup writes AllISI2010.ini and the other an xml named "* EEPROMS.xml", both in
            ' the EEPROMS folder.
            Press(diag.ee.cmdEEBackup)
            Press(diag.ee.cmdBackupAll)
            Dim folder As String = IO.Path.Combine(AppDataPath, "EEPROMS")
            Dim ini = IO.File.ReadAllLines(IO.Path.Combine(folder, "AllISI2010.ini"))
            Assert.Equal("[STTPulserSPI]", ini(0))
            Assert.Contains("ROutRes=50      ", ini) ' the 8-character field as read
            ' Single fails unless exactly one such xml is in the folder.
            Dim xml = XDocument.Load(IO.Directory.GetFiles(folder, "* EEPROMS.xml").Single())
            Dim i2c = xml.Root.Elements("EEPROM").First()
            Assert.Equal("STTPulser I2C", i2c.Element("ID").Value)
            ' The third field of the first EEPROM element holds its name, then two values, each
            ' padded to 8 characters.
            Assert.Equal({"BRDSN", "1       ", "1       "}, i2c.Elements("Field")(2).Elements().Select(Function(e) e.Value))
        Finally
            diag.Close()
        End Try
    End Sub
End Class
