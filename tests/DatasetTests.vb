Imports System.Xml

Public Class DatasetTests

    Private Shared ReadOnly Fields As String() = {"ID", "Type", "Pages", "Usernote", "Filename", "TypeNum", "Extra"}

    <Fact>
    Sub SaveWritesProtectedZipWithIndexAndItemFiles()
        Dim main = Ui.StartWith("W25Q16")
        Ui.Click(main.btAddBinary, Ui.Choose(Ui.NewFile("a.bin", {1, 2, 3})))
        Ui.Click(main.btAddImageRGB, Ui.Choose(Ui.NewPicture(2, 1, Function(x, y) Color.Red)))
        main.gvFileList.Rows(1).Cells("Usernote").Value = "logo"
        Dim target = Path.Combine(Ui.NewFolder(), "Demo.fup")
        Ui.Click(main.btSave, Ui.Choose(target))

        Assert.Equal("FlashUploader v1.0 - Demo", main.Text)
        ' The index is written only into the archive and doesn't stay in the working folder.
        Assert.False(File.Exists(Path.Combine(Ui.TempFolder(main), "index.xml")))
        Using zip = Ionic.Zip.ZipFile.Read(target)
            ' Items are stored under their 16-digit zero-padded number, with an extension that
            ' follows their type.
            Assert.Equal({"0000000000000000.bin", "0000000000000001.rgb", "index.xml"}, zip.EntryFileNames.OrderBy(Function(n) n))
            Assert.True(zip.Entries.All(Function(entry) entry.UsesEncryption))
            Dim content As New MemoryStream()
            zip("index.xml").ExtractWithPassword(content, "HighlySeCrEtPassW0rd!")
            Dim index As New XmlDocument()
            ' GetString keeps a UTF-8 byte-order mark as the character U+FEFF, so it is trimmed
            ' before the text is parsed.
            index.LoadXml(Text.Encoding.UTF8.GetString(content.ToArray()).TrimStart(ChrW(&HFEFF)))
            Assert.Equal("W25Q16", index.DocumentElement.GetAttribute("Chip"))
            Assert.Equal("16", index.DocumentElement.GetAttribute("Size"))
            Dim second = index.GetElementsByTagName("File")(1)
            ' The second item is the 2×1 picture. Its Extra field holds the width and height as
            ' "2,1", and its single page comes from its small size.
            Assert.Equal({"1", "Image (Color)", "1", "logo", "picture.png", "4", "2,1"}, Fields.Select(Function(f) second(f).InnerText))
        End Using
        main.Close()
    End Sub

    <Fact>
    Sub LoadBringsBackRowsChipAndItemFiles()
        Dim main = Ui.StartWith("W25Q32")
        Ui.Click(main.btAddBinary, Ui.Choose(Ui.NewFile("a.bin", New Byte(299) {})))
        Ui.Click(main.btAddImageMono, Ui.Choose(Ui.NewPicture(3, 9, AddressOf Ui.Pattern)))
        main.gvFileList.Rows(0).Cells("Usernote").Value = "data"
        Dim target = Path.Combine(Ui.NewFolder(), "Saved.fup")
        Ui.Click(main.btSave, Ui.Choose(target))
        ' Row values are taken as strings before the form closes, so they can be compared with the
        ' rows the reload produces.
        Dim rows = main.gvFileList.Rows.Cast(Of DataGridViewRow)().Select(Function(r) Fields.Select(Function(f) Convert.ToString(r.Cells(f).Value)).ToArray()).ToArray()
        Dim mono = File.ReadAllBytes(Ui.Item(main, 1, ".mono"))
        main.Close()

        main = Ui.Start()
        Ui.Click(main.btLoad, Ui.Choose(target))
        Assert.Equal(rows, main.gvFileList.Rows.Cast(Of DataGridViewRow)().Select(Function(r) Fields.Select(Function(f) Convert.ToString(r.Cells(f).Value)).ToArray()))
        Assert.Equal("W25Q32", main.cbDevices.SelectedItem)
        ' 32 reserved pages, 2 pages for the 300 bytes and 1 page for the image make 35. That
        ' leaves 16349 of 16384 pages, 99.79%.
        Assert.Equal("16349 Pages (99.79%)", main.lbFreeSpace.Text)
        Assert.Equal(mono, File.ReadAllBytes(Ui.Item(main, 1, ".mono")))
        Assert.Equal("FlashUploader v1.0 - Saved", main.Text)
        ' Selecting the row rebuilds the preview from the .mono file restored by the load.
        main.gvFileList.CurrentCell = main.gvFileList.Rows(1).Cells(0)
        Assert.Equal(Color.Black.ToArgb(), CType(main.pbPreview.Image, Bitmap).GetPixel(0, 0).ToArgb())
        main.Close()
    End Sub

    <Fact>
    Sub SaveAsSfdWritesCommentsLastPageHeaderAndPaddedPages()
        Dim main = Ui.StartWith("W25Q16")
        Dim data = Enumerable.Range(0, 300).Select(Function(i) CByte(i Mod 256)).ToArray()
        Ui.Click(main.btAddBinary, Ui.Choose(Ui.NewFile("a.bin", data)))
        Ui.Click(main.btAddTextResource, Ui.Choose(Ui.NewText("s.txt", "alpha", "be")), Ui.Press("OK"))
        Dim target = Path.Combine(Ui.NewFolder(), "dump.sfd")
        Ui.Click(main.btSaveSFD, Ui.Choose(target))

        ' The fifth line holds the last page number, 34, so the image has 35 pages counting page
        ' 0.
        Assert.Equal({"// SPIflash filesystem image dump", "//", "// Target chip: W25Q16", "", "34"}, File.ReadAllLines(target).Take(5))
        Dim pages = Ui.SfdPages(target)
        Assert.Equal(35, pages.Length)
        ' Header entries are 32 bytes long. Here 0,32 is page 32, where the binary starts, 1 is
        ' the binary's type, and 0,0,1,44 is 1×256+44 = 300 bytes.
        Assert.Equal(New Byte() {0, 32, 1, &HFF, 0, 0, 1, 44}, pages(0).Take(8))
        ' The second entry starts at byte 32. It points at page 34 and gives the resource's length
        ' as 0,0,0,17 = 17 bytes.
        Assert.Equal(New Byte() {0, 34, 3, &HFF, 0, 0, 0, 17, 0, 2}, pages(0).Skip(32).Take(10))
        Assert.All(pages(0).Skip(42), Sub(b) Assert.Equal(&HFF, b))
        Assert.All(pages.Skip(1).Take(31).SelectMany(Function(p) p), Sub(b) Assert.Equal(&HFF, b))
        ' The 300 bytes fill page 32 and the first 44 bytes of page 33. The rest of page 33 stays
        ' erased, and the next item starts on a fresh page.
        Assert.Equal(data, pages(32).Concat(pages(33).Take(44)))
        Assert.All(pages(33).Skip(44), Sub(b) Assert.Equal(&HFF, b))
        Assert.Equal(File.ReadAllBytes(Ui.Item(main, 1, ".res")), pages(34).Take(17))
        main.Close()
    End Sub

    <Fact>
    Sub NoteTypedInListGoesIntoSfdHeader()
        Dim main = Ui.StartWith("W25Q16")
        Ui.Click(main.btAddBinary, Ui.Choose(Ui.NewFile("a.bin", {1})))
        main.gvFileList.CurrentCell = main.gvFileList.Rows(0).Cells("Usernote")
        ' The note is typed through the grid's editing control, so the value passes through the
        ' grid's own edit commit rather than being set on the cell directly.
        main.gvFileList.BeginEdit(True)
        main.gvFileList.EditingControl.Text = "Boot logo, version 2"
        main.gvFileList.EndEdit()
        Dim target = Path.Combine(Ui.NewFolder(), "note.sfd")
        Ui.Click(main.btSaveSFD, Ui.Choose(target))
        ' Only the first 16 characters fit; the next entry stays erased.
        Dim header = Ui.SfdPages(target)(0)
        ' The note occupies bytes 16 to 31 of its entry, so the 20-character text is cut after 16
        ' characters.
        Assert.Equal(Text.Encoding.ASCII.GetBytes("Boot logo, versi"), header.Skip(16).Take(16))
        Assert.All(header.Skip(32), Sub(b) Assert.Equal(&HFF, b))
        main.Close()
    End Sub

    <Fact>
    Sub ListOfContentsAsksProjectNameAndWritesPdfWithChosenSections()
        Dim main = Ui.StartWith("W25Q16")
        Ui.AddOneOfEachKind(main)
        Dim target = Path.Combine(Ui.NewFolder(), "report.pdf")
        ' The handlers answer, in order, the section choice, the project-name prompt (its first
        ' TextBox) and the save dialog.
        Ui.Click(main.btContent, Ui.Press("Generate"),
                 Sub(dialog)
                     Ui.Controls(dialog).OfType(Of TextBox)().First().Text = "Flash Demo"
                     Ui.Press("OK")(dialog)
                 End Sub,
                 Ui.Choose(target))

        Assert.Equal("FlashUploader v1.0 - Flash Demo", main.Text)
        ' With "-" as the output file, pdftotext writes the extracted text to standard output,
        ' which Run captures.
        Dim text = Run("pdftotext", "-layout """ & target & """ -")
        For Each expected In {"FlashUploader - Flash Demo", "notes.txt", "strings.txt", "Image (Color)", "Page 1",
                              "Contents of text file(s)", "Hello", "Contents of text resource file(s)", "two",
                              "Color images", "Monochrome images (for use on color displays)", "Monochrome images (for use on monochrome displays)"}
            Assert.Contains(expected, text)
        Next
        ' pdfimages -list prints two header lines before one line per image, so 3 images are
        ' expected.
        Assert.Equal(3, Run("pdfimages", "-list """ & target & """").Split({vbLf}, StringSplitOptions.RemoveEmptyEntries).Length - 2)
        ' The PNG files rendered for the report are removed from the working folder afterwards.
        Assert.Empty(Directory.GetFiles(Ui.TempFolder(main), "*.png"))
        main.Close()
    End Sub

    Private Shared Function Run(ByVal program As String, ByVal arguments As String) As String
        ' The program's stand-in for Process (stubs/) hides the framework's from this assembly too.
        Dim start = GetType(ProcessStartInfo).Assembly.GetType("System.Diagnostics.Process").GetMethod("Start", {GetType(ProcessStartInfo)})
        ' Standard output can be redirected only when UseShellExecute is False.
        Dim tool As Object = start.Invoke(Nothing, {New ProcessStartInfo(program, arguments) With {.UseShellExecute = False, .RedirectStandardOutput = True}})
        ' The output is read to its end before waiting, so a full pipe cannot block the tool from
        ' exiting.
        Dim output As String = tool.StandardOutput.ReadToEnd()
        tool.WaitForExit()
        tool.Dispose()
        Return output
    End Function

End Class
