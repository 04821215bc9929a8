Public Class MainWindowTests

    <Fact>
    Sub StartShowsChipsPortsAndMakesTempFolder_QuitRemovesIt()
        Dim main = Ui.Start()
        Assert.Equal("FlashUploader v1.0 - Untitled Project", main.Text)
        Assert.Equal({"MX25L3206E", "W25Q16", "W25Q32", "W25Q64", "W25Q80"}, main.cbDevices.Items.Cast(Of String)())
        Assert.Equal("Found serial ports: COM3", main.tbOutput.Items(0))
        Dim folder = Ui.TempFolder(main)
        Assert.True(Directory.Exists(folder))
        main.btQuit.PerformClick()
        Application.DoEvents()
        Assert.False(Directory.Exists(folder))
    End Sub

    <Fact>
    Sub Probe()
        Dim main = Ui.Start()
        main.cbDevices.SelectedIndex = 1
        Dim file = Path.GetTempFileName()
        IO.File.WriteAllBytes(file, New Byte(999) {})
        Ui.Click(main.btAddBinary, Ui.Choose(file))
        Assert.Equal(1, main.gvFileList.RowCount)
        main.Close()
    End Sub
End Class
