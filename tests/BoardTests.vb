Imports FlashUploader

''' <summary>
''' These tests drive the main form against the UploadBoard behind SerialPort. Its flash is shared
''' by every port and test, and its chip answer and flash dump come from environment variables.
''' </summary>
Public Class BoardTests

    <Fact>
    Sub ConnectChecksGreetingReadsChipAndTakesItAsTarget_DisconnectCloses()
        Dim main = Ui.Start()
        ' Opening the port queues the board's greeting. With FLASHUPLOADER_CHIP unset, the "I"
        ' query is answered with the default identifier, which the form shows as W25Q16 and takes
        ' as its target.
        Ui.Click(main.btConnect)
        Assert.Contains("Communication established with the upload sketch", main.tbOutput.Items.Cast(Of String)())
        Assert.Contains("Connected to Chip: W25Q16", main.tbOutput.Items.Cast(Of String)())
        Assert.Equal("W25Q16", main.cbDevices.SelectedItem)
        Assert.Equal("Disconnect", main.btConnect.Text)
        Assert.True(main.COMport.IsOpen)

        ' The second click on the same button disconnects. Close drops the reply queue, which is
        ' all that IsOpen checks.
        Ui.Click(main.btConnect)
        Assert.Equal("Disconnected", main.tbOutput.Items.Cast(Of String)().Last())
        Assert.Equal("Connect", main.btConnect.Text)
        Assert.False(main.COMport.IsOpen)
        main.Close()
    End Sub

    <Fact>
    Sub ConnectAdjustsSmallerTargetRefusesLargerAndMarksUnknownChip()
        Dim main = Ui.StartWith("W25Q80")
        ' A 1000-byte binary is added while the target is the smaller W25Q80.
        Ui.Click(main.btAddBinary, Ui.Choose(Ui.NewFile("a.bin", New Byte(999) {})))
        ' The connected chip is larger than the target, so the form switches the target to it and
        ' reports this in a message box.
        Ui.Click(main.btConnect, Ui.Message("Target device has been auto-adjusted to the connected device", "OK"))
        Assert.Equal("W25Q16", main.cbDevices.SelectedItem)
        ' 1000 bytes take 4 pages. With the 32 pages that the SFD test shows are reserved, 36
        ' pages are used, and 8156 of 8192 pages is 99.56%.
        Assert.Equal("8156 Pages (99.56%)", main.lbFreeSpace.Text)
        Assert.Equal("Disconnect", main.btConnect.Text)
        Ui.Click(main.btConnect)

        ' A target larger than the connected chip makes the connect fail and closes the port
        ' again, leaving the chosen target as it was.
        main.cbDevices.SelectedItem = "W25Q64"
        Ui.Click(main.btConnect)
        Assert.Equal("Target chip is larger than the connected chip... Disconnecting", main.tbOutput.Items.Cast(Of String)().Last())
        Assert.False(main.COMport.IsOpen)
        Assert.Equal("W25Q64", main.cbDevices.SelectedItem)

        main = Ui.Start()
        ' An identifier the form doesn't know. The Finally block clears the variable so that later
        ' tests get the default chip again.
        Environment.SetEnvironmentVariable("FLASHUPLOADER_CHIP", "123456")
        Try
            Ui.Click(main.btConnect)
        Finally
            Environment.SetEnvironmentVariable("FLASHUPLOADER_CHIP", Nothing)
        End Try
        Assert.Contains("Connected to Chip: <UNSUPPORTED>", main.tbOutput.Items.Cast(Of String)())
        main.Close()
    End Sub

    <Fact>
    Sub LoadRefusesDatasetLargerThanAutoAdjustedConnectedChip()
        Dim main = Ui.StartWith("W25Q32")
        Ui.Click(main.btAddBinary, Ui.Choose(Ui.NewFile("a.bin", {1})))
        Dim target = Path.Combine(Ui.NewFolder(), "Large.fup")
        Ui.Click(main.btSave, Ui.Choose(target))

        ' Accepting the auto-adjust message makes the connected W25Q16 the target before the
        ' W25Q32 dataset is loaded.
        main = Ui.StartWith("W25Q80")
        Ui.Click(main.btConnect, Ui.Press("OK"))
        Ui.Click(main.btLoad, Ui.Choose(target), Ui.Message("The connected chip is not large enough for the selected DataSet!", "OK"))
        ' A refused load adds no rows and leaves no extracted item files behind.
        Assert.Equal(0, main.gvFileList.RowCount)
        Assert.Empty(Directory.GetFiles(Ui.TempFolder(main)))
        Assert.Equal("W25Q16", main.cbDevices.SelectedItem)
        main.Close()
    End Sub

    <Fact>
    Sub UploadWritesAndVerifiesTheSamePagesAsTheSfd()
        Dim flash = Path.Combine(Ui.NewFolder(), "flash.bin")
        ' Each page write now rewrites this file with pages 0 up to the highest page written, and
        ' unwritten pages hold 0xFF.
        Environment.SetEnvironmentVariable("FLASHUPLOADER_FLASH", flash)
        Try
            Dim main = Ui.Start()
            Ui.Click(main.btConnect)
            ' Mod binds tighter than minus, so the bytes run 255 down to 0 and then 255 down to
            ' 212 (at i = 299). CByte never overflows.
            Ui.Click(main.btAddBinary, Ui.Choose(Ui.NewFile("a.bin", Enumerable.Range(0, 300).Select(Function(i) CByte(255 - i Mod 256)).ToArray())))
            Ui.Click(main.btAddTextResource, Ui.Choose(Ui.NewText("s.txt", "alpha", "be")), Ui.Press("OK"))
            main.gvFileList.Rows(1).Cells("Usernote").Value = "strings of the menu"
            Assert.True(main.btUpload.Enabled)
            ' Because the board's flash outlives earlier tests, this comparison depends on the
            ' upload erasing the chip first, which is the stage shown by pbErase.
            Ui.Click(main.btUpload, Ui.Press("Upload"))

            Dim progress = FlashUploader.My.MyProject.Forms.uploadForm
            Dim check = FlashUploader.My.Resources.check.GetPixel(0, 0)
            ' Each stage's picture counts as done when its first pixel matches the first pixel of
            ' the check resource.
            For Each state In {progress.pbErase, progress.pbUpload, progress.pbVerify, progress.pbDone}
                Assert.Equal(check, CType(state.Image, Bitmap).GetPixel(0, 0))
            Next
            Assert.True(progress.btOK.Enabled)
            progress.btOK.PerformClick()
            Assert.True(main.Visible)

            Dim sfd = Path.Combine(Ui.NewFolder(), "same.sfd")
            Ui.Click(main.btSaveSFD, Ui.Choose(sfd))
            ' The dump spans page 0 through the last page written, with erased pages in between,
            ' so it matches the SFD only if the upload writes the same pages at the same places.
            Assert.Equal(Ui.SfdPages(sfd).SelectMany(Function(p) p), File.ReadAllBytes(flash))
            main.Close()
        Finally
            Environment.SetEnvironmentVariable("FLASHUPLOADER_FLASH", Nothing)
        End Try
    End Sub

End Class
