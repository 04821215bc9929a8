Imports FlashUploader

''' <summary>
''' Each test picks a chip, adds files through the real buttons and file dialogs, then checks the
''' grid row and the working copy in the main window's private folder, named by the row's
''' zero-padded ID plus an ending for the kind.
''' </summary>
Public Class FileListTests

    <Fact>
    Sub AddBinaryCopiesFileAndReservesPages_RefusesWhatDoesNotFit()
        Dim main = Ui.StartWith("W25Q80")
        ' Byte values run 0 to 250 and wrap, so the copy check below compares every byte against a
        ' source that does not repeat every 256 bytes.
        Dim data = Enumerable.Range(0, 1000).Select(Function(i) CByte(i Mod 251)).ToArray()
        Ui.Click(main.btAddBinary, Ui.Choose(Ui.NewFile("data.bin", data)))
        ' 1000 bytes take ceil(1000 / 256) = 4 pages of 256 bytes, and TypeNum 1 marks a binary.
        Assert.Equal({"0", "Binary", "4", "data.bin", "1"}, {"ID", "Type", "Pages", "Filename", "TypeNum"}.Select(Function(c) Ui.Cell(main, 0, c)))
        Assert.Equal(data, File.ReadAllBytes(Ui.Item(main, 0, ".bin")))
        ' The W25Q80 has 4096 pages and 32 are already taken with an empty list, so 4096 - 32 - 4
        ' = 4060 remain, and 4060 / 4096 rounds to 99.12%.
        Assert.Equal("4060 Pages (99.12%)", main.lbFreeSpace.Text)
        ' The chip list locks once the project holds a file.
        Assert.False(main.cbDevices.Enabled)

        ' New Byte(n) makes n + 1 bytes, so this file is 4060 * 256 + 1 bytes and needs 4061
        ' pages, one more than is free; the refusal leaves the list and the free count as they
        ' were.
        Ui.Click(main.btAddBinary, Ui.Choose(Ui.NewFile("big.bin", New Byte(4060 * 256) {})), Ui.Message("Not enough space left for this file!", "OK"))
        Assert.Equal(1, main.gvFileList.RowCount)
        Assert.Equal("4060 Pages (99.12%)", main.lbFreeSpace.Text)
        main.Close()
    End Sub

    <Fact>
    Sub AddTextShowsTextAndAddsRowOnlyOnOK()
        Dim main = Ui.StartWith("W25Q16")
        Dim source = Ui.NewText("notes.txt", "Hello", "flash")
        Dim shown As String = Nothing
        ' The text is read from the dialog before Cancel closes it, so the check below shows that
        ' the preview appears even when nothing is added.
        Ui.Click(main.btAddText, Ui.Choose(source), Sub(dialog)
                                                     shown = CType(dialog, TextDialog).TextBox.Text
                                                     Ui.Press("Cancel")(dialog)
                                                 End Sub)
        ' NewText ends every line with CRLF, so both lines arrive with their line breaks.
        Assert.Equal("Hello" & vbCrLf & "flash" & vbCrLf, shown)
        Assert.Equal(0, main.gvFileList.RowCount)

        Ui.Click(main.btAddText, Ui.Choose(source), Ui.Press("OK"))
        ' After OK, the 14 bytes of text fill one page and carry TypeNum 2, and the working copy
        ' matches the source byte for byte.
        Assert.Equal({"Text", "1", "notes.txt", "2"}, {"Type", "Pages", "Filename", "TypeNum"}.Select(Function(c) Ui.Cell(main, 0, c)))
        Assert.Equal(File.ReadAllBytes(source), File.ReadAllBytes(Ui.Item(main, 0, ".txt")))
        main.Close()
    End Sub

    <Fact>
    Sub AddTextResourceWritesTableOfNonBlankLines()
        Dim main = Ui.StartWith("W25Q16")
        Dim shown As String = Nothing
        ' The empty line is dropped and the spaces around 'be' are trimmed, leaving two strings.
        Ui.Click(main.btAddTextResource, Ui.Choose(Ui.NewText("strings.txt", "alpha", "", "  be ")), Sub(dialog)
                                                                                                      shown = CType(dialog, TextDialog).TextBox.Text
                                                                                                      Ui.Press("OK")(dialog)
                                                                                                  End Sub)
        Assert.StartsWith("Number of lines found: 2", shown)
        ' Strings are counted from 0, so 'be' is string 00001.
        Assert.Contains("00001 : (Offset: 00015, Length: 002) 'be'", shown)
        ' Extra holds the string count, and TypeNum 3 marks a text resource.
        Assert.Equal({"Text Resource", "1", "3", "2"}, {"Type", "Pages", "TypeNum", "Extra"}.Select(Function(c) Ui.Cell(main, 0, c)))
        ' All numbers are 16-bit big-endian: the count 2, then an offset and a length for each
        ' string, then the strings with no separator. The header is 2 + 2 * 4 = 10 bytes, so
        ' 'alpha' starts at 10 with length 5 and 'be' starts at 10 + 5 = 15 with length 2.
        Dim expected = New Byte() {0, 2, 0, 10, 0, 5, 0, 15, 0, 2}.Concat(Text.Encoding.ASCII.GetBytes("alphabe"))
        Assert.Equal(expected, File.ReadAllBytes(Ui.Item(main, 0, ".res")))
        main.Close()
    End Sub

    <Fact>
    Sub AddTextResourceRefusesMoreThan1024Strings()
        Dim main = Ui.StartWith("W25Q16")
        ' 1025 strings is one more than the 1024 a resource accepts, so nothing is added.
        Dim lines = Enumerable.Range(0, 1025).Select(Function(i) "s" & i).ToArray()
        Ui.Click(main.btAddTextResource, Ui.Choose(Ui.NewText("many.txt", lines)), Ui.Message("Too many strings!", "OK"))
        Assert.Equal(0, main.gvFileList.RowCount)
        main.Close()
    End Sub

    <Fact>
    Sub AddColourImageWritesRgb565HighByteFirst()
        Dim main = Ui.StartWith("W25Q16")
        ' Each pixel becomes an RGB565 value. Red 255,0,0 gives 31 << 11 = &HF800. For 255,128,0
        ' the green is 128 >> 2 = 32, and 32 << 5 = &H400 is added to give &HFC00.
        Dim picture = Ui.NewPicture(2, 1, Function(x, y) If(x = 0, Color.FromArgb(255, 0, 0), Color.FromArgb(255, 128, 0)))
        Ui.Click(main.btAddImageRGB, Ui.Choose(picture))
        ' Extra is width,height. The 4 bytes fit in one page, and TypeNum 4 marks a colour image.
        Assert.Equal({"Image (Color)", "1", "4", "2,1"}, {"Type", "Pages", "TypeNum", "Extra"}.Select(Function(c) Ui.Cell(main, 0, c)))
        Assert.Equal(New Byte() {&HF8, 0, &HFC, 0}, File.ReadAllBytes(Ui.Item(main, 0, ".rgb")))
        main.Close()
    End Sub

    <Fact>
    Sub AddMonochromeImageWritesRowsForColourDisplayAndColumnBandsForOther()
        Dim main = Ui.StartWith("W25Q16")
        ' Pattern makes every row and every column band distinct, so a swapped axis or a wrong bit
        ' order changes the bytes.
        Dim picture = Ui.NewPicture(3, 9, AddressOf Ui.Pattern)
        Ui.Click(main.btAddImageMono, Ui.Choose(picture))
        ' The layout follows the display target in force when the image is added. The same picture
        ' added after switching to Other therefore gives a second row with TypeNum 6 instead of 5.
        main.cbTarget.SelectedItem = "Other"
        Ui.Click(main.btAddImageMono, Ui.Choose(picture))
        Assert.Equal({"Image (Mono)", "5", "3,9"}, {"Type", "TypeNum", "Extra"}.Select(Function(c) Ui.Cell(main, 0, c)))
        Assert.Equal({"Image (Mono)", "6", "3,9"}, {"Type", "TypeNum", "Extra"}.Select(Function(c) Ui.Cell(main, 1, c)))
        ' Rows 100 010 001 repeated, packed highest bit first without row padding.
        Assert.Equal(New Byte() {&H88, &HC4, &H62, &H20}, File.ReadAllBytes(Ui.Item(main, 0, ".mono")))
        ' One byte per column for rows 0-7 (bit 0 at the top), then one per column for row 8.
        Assert.Equal(New Byte() {&H49, &H92, &H24, 0, 0, 1}, File.ReadAllBytes(Ui.Item(main, 1, ".mono")))
        main.Close()
    End Sub

    <Fact>
    Sub AddCustomFileTakesTypeFromList()
        Dim main = Ui.StartWith("W25Q16")
        ' The chosen custom slot sets this entry's type name, TypeNum 34 and the file ending .c03.
        main.cbCustomList.SelectedItem = "Custom 3"
        Dim source = Ui.NewFile("font.fnt", {9, 8, 7})
        Ui.Click(main.btAddCustom, Ui.Choose(source))
        Assert.Equal({"Custom 3", "1", "34"}, {"Type", "Pages", "TypeNum"}.Select(Function(c) Ui.Cell(main, 0, c)))
        Assert.Equal(New Byte() {9, 8, 7}, File.ReadAllBytes(Ui.Item(main, 0, ".c03")))
        main.Close()
    End Sub

    <Fact>
    Sub SelectingRowsPreviewsTextStringsAndEveryImageLayout()
        Dim main = Ui.StartWith("W25Q16")
        ' Rows 0 to 4 are a text, a text resource, a colour image, a mono image for the colour
        ' display and a mono image for Other.
        Ui.AddOneOfEachKind(main)

        ' Moving the current cell loads that row's preview: text kinds use the text box and images
        ' use the picture box.
        main.gvFileList.CurrentCell = main.gvFileList.Rows(0).Cells(0)
        Assert.True(main.tbPreview.Visible)
        Assert.Equal("Hello" & vbCrLf, main.tbPreview.Text)
        main.gvFileList.CurrentCell = main.gvFileList.Rows(1).Cells(0)
        ' The resource preview lists the strings read back from the table, numbered from 0.
        Assert.Equal("Number of lines: 2" & vbNewLine & "00000 : one" & vbNewLine & "00001 : two" & vbNewLine, main.tbPreview.Text)

        main.gvFileList.CurrentCell = main.gvFileList.Rows(2).Cells(0)
        Assert.True(main.pbPreview.Visible)
        Dim shown = CType(main.pbPreview.Image, Bitmap)
        ' The preview decodes RGB565, so 5-bit red 31 comes back as 31 << 3 = 248, not 255, and
        ' blue comes back the same way.
        Assert.Equal(Color.FromArgb(248, 0, 0).ToArgb(), shown.GetPixel(0, 0).ToArgb())
        Assert.Equal(Color.FromArgb(0, 0, 248).ToArgb(), shown.GetPixel(1, 0).ToArgb())
        ' Both mono layouts must decode back to the same 3 by 9 pattern.
        For Each row In {3, 4}
            main.gvFileList.CurrentCell = main.gvFileList.Rows(row).Cells(0)
            shown = CType(main.pbPreview.Image, Bitmap)
            Assert.Equal(New Size(3, 9), shown.Size)
            For y = 0 To 8
                For x = 0 To 2
                    Assert.Equal(Ui.Pattern(x, y) = Color.Black, shown.GetPixel(x, y).ToArgb() = Color.Black.ToArgb())
                Next
            Next
        Next
        main.Close()
    End Sub

    <Fact>
    Sub DeleteSelectedRemovesRowAndFileAndRenumbersTheRest()
        Dim main = Ui.StartWith("W25Q16")
        ' Each file is a single byte, so each takes one page.
        For Each b As Byte In {10, 20, 30}
            Ui.Click(main.btAddBinary, Ui.Choose(Ui.NewFile("f" & b & ".bin", {b})))
        Next
        main.gvFileList.CurrentCell = main.gvFileList.Rows(1).Cells(0)
        main.btDeleteSelected.PerformClick()
        ' Deleting row 1 renumbers the later rows and renames their working files to match, so
        ' item 1 now holds 30 and no item 2 is left.
        Assert.Equal({"0", "1"}, main.gvFileList.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells("ID").Value)))
        Assert.Equal({"f10.bin", "f30.bin"}, main.gvFileList.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells("Filename").Value)))
        Assert.Equal(New Byte() {10}, File.ReadAllBytes(Ui.Item(main, 0, ".bin")))
        Assert.Equal(New Byte() {30}, File.ReadAllBytes(Ui.Item(main, 1, ".bin")))
        Assert.False(File.Exists(Ui.Item(main, 2, ".bin")))
        ' Two one-page files remain: 8160 - 2 = 8158, and 8158 / 8192 rounds to 99.58%.
        Assert.Equal("8158 Pages (99.58%)", main.lbFreeSpace.Text)
        main.Close()
    End Sub

    <Fact>
    Sub DeleteAllAfterYesEmptiesListAndStartsAfresh()
        Dim main = Ui.StartWith("W25Q16")
        Ui.Click(main.btAddBinary, Ui.Choose(Ui.NewFile("a.bin", {1})))
        ' The project is saved first, so the title check below starts from a saved project.
        Ui.Click(main.btSave, Ui.Choose(Path.Combine(Ui.NewFolder(), "Demo.fup")))
        Dim folder = Ui.TempFolder(main)

        ' Answering No leaves the list unchanged.
        Ui.Click(main.btDeleteAll, Ui.Message("Are you sure?", "No"))
        Assert.Equal(1, main.gvFileList.RowCount)

        Ui.Click(main.btDeleteAll, Ui.Message("Are you sure?", "Yes"))
        Assert.Equal(0, main.gvFileList.RowCount)
        ' Yes deletes the old working folder and makes a fresh one, unlocks the chip list, and
        ' restores the free space and title of a new project.
        Assert.False(Directory.Exists(folder))
        Assert.True(Directory.Exists(Ui.TempFolder(main)))
        Assert.True(main.cbDevices.Enabled)
        Assert.Equal("8160 Pages (99.61%)", main.lbFreeSpace.Text)
        Assert.Equal("FlashUploader v1.0 - Untitled Project", main.Text)
        main.Close()
    End Sub

End Class
