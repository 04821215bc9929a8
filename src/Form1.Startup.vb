' Loading the form fills the chip catalogue from chips.xml into arrChips and the device list, sets
' the serial port's text encoding, and creates a uniquely named scratch folder under the system
' temp path. Closing the form shuts the port and removes that folder. The folder path in tempPath
' is shared by both handlers, so cleanup depends on load having set it.
Imports System.IO
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim chip As New sChip, chipsModel, chipsManufacturer, chipsType, chipsIdentifier, chipsSize, chipsPages As System.Xml.XmlNodeList
        Dim folderGuid As System.Guid = Guid.NewGuid()
        Me.Text = ProgTitle & projectName
        ' The report renders with fonts that some systems lack; the package's fail-safe resolver
        ' stands in for them.
        PdfSharp.Fonts.GlobalFontSettings.FallbackFontResolver = New PdfSharp.Snippets.Font.FailsafeFontResolver()

        ' Runs the rescan button's handler once at startup, passing on the load event's own
        ' arguments.
        Call btSerialPortRescan_Click(sender, e)

        ' Code page 1252 is a single-byte encoding, so each character written or read on the port
        ' is one byte.
        COMport.Encoding = System.Text.Encoding.GetEncoding(1252)

        Dim xmlChipList As New Xml.XmlDocument

        arrChips.Clear()

        xmlChipList.Load("chips.xml")
        chipsModel = xmlChipList.GetElementsByTagName("Chip_Model")
        chipsManufacturer = xmlChipList.GetElementsByTagName("Chip_Manufacturer")
        chipsType = xmlChipList.GetElementsByTagName("Chip_Type")
        chipsIdentifier = xmlChipList.GetElementsByTagName("Chip_Identifier")
        chipsSize = xmlChipList.GetElementsByTagName("Chip_Size")
        chipsPages = xmlChipList.GetElementsByTagName("Chip_Pages")
        ' The six tag lists are paired by position, with the model count as the bound; a chip
        ' lacking a tag shifts later fields or fails, and non-numeric size or page text makes CLng
        ' throw.
        For a As Integer = 0 To chipsModel.Count - 1
            chip.Model = chipsModel.Item(a).InnerText
            chip.Manufacturer = chipsManufacturer.Item(a).InnerText
            chip.Type = chipsType.Item(a).InnerText
            chip.Identifier = chipsIdentifier.Item(a).InnerText
            chip.Size = CLng(chipsSize.Item(a).InnerText)
            chip.Pages = CLng(chipsPages.Item(a).InnerText)
            arrChips.Add(chip)
        Next
        cbDevices.Items.Clear()
        For a As Integer = 0 To arrChips.Count - 1
            chip = arrChips(a)
            cbDevices.Items.Add(chip.Model)
        Next

        tempPath = System.IO.Path.GetTempPath()

        ' Draws new GUIDs until the name is unused, so an existing folder is never reused.
        Do While System.IO.Directory.Exists(tempPath & folderGuid.ToString())
            folderGuid = Guid.NewGuid()
        Loop

        tempPath &= folderGuid.ToString()
        System.IO.Directory.CreateDirectory(tempPath)
        ' Both lists must already hold at least one item, or setting index 0 throws.
        cbCustomList.SelectedIndex = 0
        cbTarget.SelectedIndex = 0
        btAddImageRGB.Enabled = False
        btAddImageMono.Enabled = False
    End Sub

    Private Sub Form1_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If COMport.IsOpen Then COMport.Close()
        ' The True argument deletes the folder's files and subfolders too.
        If My.Computer.FileSystem.DirectoryExists(tempPath) Then IO.Directory.Delete(tempPath, True)
    End Sub

End Class
