''' <summary>
''' Checks the main window's startup state and its controls outside the file list: the chip and port
''' lists, the serial port rescan, the chip details shown on selection, how the display target
''' affects the image buttons, and the full-path toggle. Each test opens the single default window
''' through Ui.Start and closes it at the end, and Ui turns off parallel runs, so tests never share
''' a live window. The rescan test sets the FLASHUPLOADER_PORTS environment variable and clears it
''' in Finally, so the setting does not carry over into later tests.
''' </summary>
Public Class MainWindowTests

    <Fact>
    Sub StartShowsChipsPortsAndMakesTempFolder_QuitRemovesIt()
        Dim main = Ui.Start()
        Assert.Equal("FlashUploader v1.0 - Untitled Project", main.Text)
        Assert.Equal({"MX25L3206E", "W25Q16", "W25Q32", "W25Q64", "W25Q80"}, main.cbDevices.Items.Cast(Of String)())
        Assert.Equal("Found serial ports: COM3", main.tbOutput.Items(0))
        Assert.Equal("COM3", main.cbSerialPorts.SelectedItem)
        Dim folder = Ui.TempFolder(main)
        Assert.True(Directory.Exists(folder))
        ' Quit deletes the working folder, and DoEvents lets the close finish before the check.
        main.btQuit.PerformClick()
        Application.DoEvents()
        Assert.False(Directory.Exists(folder))
    End Sub

    <Fact>
    Sub RescanListsPortsOrSaysNoneAndDisablesConnect()
        Dim main = Ui.Start()
        Try
            ' The comma-separated names are trimmed and listed in order, and the found line goes
            ' first in the output.
            Environment.SetEnvironmentVariable("FLASHUPLOADER_PORTS", "COM3, COM7")
            main.btSerialPortRescan.PerformClick()
            Assert.Equal({"COM3", "COM7"}, main.cbSerialPorts.Items.Cast(Of String)())
            Assert.Equal("Found serial ports: COM3, COM7", main.tbOutput.Items(0))
            Assert.True(main.btConnect.Enabled)

            ' A lone comma yields no names, so the list is empty, the hint is shown and Connect is
            ' disabled.
            Environment.SetEnvironmentVariable("FLASHUPLOADER_PORTS", ",")
            main.btSerialPortRescan.PerformClick()
            Assert.Empty(main.cbSerialPorts.Items)
            Assert.Equal("No COM-ports found. Connect your development board and click 'Rescan'", main.tbOutput.Items(0))
            Assert.False(main.btConnect.Enabled)
        Finally
            Environment.SetEnvironmentVariable("FLASHUPLOADER_PORTS", Nothing)
            main.Close()
        End Try
    End Sub

    <Fact>
    Sub ChoosingTargetDeviceShowsItsDataAndEnablesAdding()
        Dim main = Ui.Start()
        ' Adding stays disabled until a chip is chosen.
        Assert.False(main.btAddBinary.Enabled)
        main.cbDevices.SelectedItem = "W25Q16"
        Assert.Equal("W25Q16", main.lbDevice.Text)
        Assert.Equal("Winbond", main.lbManufacturer.Text)
        Assert.Equal("Serial NOR Flash", main.lbType.Text)
        ' 16 Mbit is 2097152 bytes, or 2097152 / 256 = 8192 pages. With 32 taken up front, 8160
        ' remain, which is 99.61%.
        Assert.Equal("16 Mbit (8192 Pages)", main.lbSize.Text)
        Assert.Equal("8160 Pages (99.61%)", main.lbFreeSpace.Text)
        Assert.True(main.btAddBinary.Enabled And main.btAddText.Enabled And main.btAddTextResource.Enabled And main.btAddCustom.Enabled)
        main.Close()
    End Sub

    <Fact>
    Sub DisplayTargetOtherAllowsOnlyMonochromeImages()
        Dim main = Ui.StartWith("W25Q16")
        ' Other disables the colour image button but keeps the mono one.
        main.cbTarget.SelectedItem = "Other"
        Assert.False(main.btAddImageRGB.Enabled)
        Assert.True(main.btAddImageMono.Enabled)
        main.cbTarget.SelectedItem = "Color Display"
        Assert.True(main.btAddImageRGB.Enabled)
        Assert.True(main.btAddImageMono.Enabled)
        main.Close()
    End Sub

    <Fact>
    Sub ShowFullPathSwapsFilenameColumns()
        Dim main = Ui.StartWith("W25Q16")
        Dim file = Ui.NewFile("data.bin", {1, 2, 3})
        Ui.Click(main.btAddBinary, Ui.Choose(file))
        ' Full path hides Filename and shows Fullname, which holds the path exactly as chosen, and
        ' unchecking swaps the columns back.
        main.cbFullpath.Checked = True
        Assert.False(main.gvFileList.Columns("Filename").Visible)
        Assert.True(main.gvFileList.Columns("Fullname").Visible)
        Assert.Equal(file, Ui.Cell(main, 0, "Fullname"))
        main.cbFullpath.Checked = False
        Assert.True(main.gvFileList.Columns("Filename").Visible)
        Assert.False(main.gvFileList.Columns("Fullname").Visible)
        main.Close()
    End Sub

End Class
