' Connects to a development board over a serial port and builds a list of files to be written to
' its flash chip. The serial receive handler appends incoming text to the shared character array
' `buffer`, and `btConnect_Click` polls that array. The connect sequence waits for a greeting,
' checks that it equals `MagicString`, sends "I", and looks up the reply among `arrChips` by
' `Identifier`. A device must be chosen in `cbDevices` before any add button is enabled. Each add
' handler charges whole flash pages to `usedPages` against `TargetDevice.Pages` minus
' `ReservedPages`, stores its data in `tempPath` under a zero-padded row-number name, appends a
' grid row and locks `cbDevices`.
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports System.IO

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Upper limit on non-empty lines in a text resource; a file with more lines is rejected before
    ''' anything is written.
    ''' </summary>
    Const MaxStringsInResource As Integer = 1024
    ''' <summary>
    ''' The whole received text must equal this exact eight-character string for the board to be
    ''' accepted.
    ''' </summary>
    Const MagicString As String = "FlUl0001"

    ''' <summary>
    ''' Refills the port list from scratch and selects the first port, so `btConnect` always has a
    ''' `SelectedItem` when it is enabled; with no ports, connecting stays disabled.
    ''' </summary>
    Private Sub btSerialPortRescan_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btSerialPortRescan.Click

        Dim listSerialPorts As List(Of String) = GetSerialPorts()
        Dim buffer As String = "Found serial ports: "

        cbSerialPorts.Items.Clear()
        If listSerialPorts.Count <> 0 Then
            For Each port As String In listSerialPorts
                cbSerialPorts.Items.Add(port)
                buffer &= port
                ' Compares by value with the last name, so for ports COM1 and COM3 the output is
                ' "Found serial ports: COM1, COM3".
                If port <> listSerialPorts.Last Then buffer &= ", "
            Next
            cbSerialPorts.SelectedIndex = 0
            cbSerialPorts.Enabled = True
            tbOutput.Items.Clear()
            tbOutput.Items.Add(buffer)
            btConnect.Enabled = True
        Else
            cbSerialPorts.Enabled = False
            tbOutput.Items.Clear()
            tbOutput.Items.Add("No COM-ports found. Connect your development board and click 'Rescan'")
            btConnect.Enabled = False

        End If

    End Sub

    ''' <summary>
    ''' Copies the names from `SerialPort.GetPortNames` into a list in the order returned; no ports
    ''' gives an empty list.
    ''' </summary>
    Function GetSerialPorts() As List(Of String)

        Dim value As String
        Dim rawSerialPorts As String() = IO.Ports.SerialPort.GetPortNames()
        Dim returnedports As New List(Of String)
        For Each value In rawSerialPorts
            returnedports.Add(value)
        Next
        Return returnedports

    End Function

    ''' <summary>
    ''' `SerialPort` raises this event on a worker thread, not the UI thread; it keeps appending
    ''' pending text until the driver reports nothing left to read, and `btConnect_Click` polls the
    ''' result.
    ''' </summary>
    Private Sub COMport_DataReceived(ByVal sender As Object, ByVal e As System.IO.Ports.SerialDataReceivedEventArgs) Handles COMport.DataReceived

        Do
            buffer = New String(buffer) + COMport.ReadExisting()
        Loop While COMport.BytesToRead > 0

    End Sub

    ''' <summary>
    ''' Free pages are the total minus used and reserved pages, shown also as a share of the total:
    ''' 4096 pages with 100 used and 96 reserved gives "3900 Pages (95.21%)".
    ''' </summary>
    Private Sub updateFreeSpace()

        lbFreeSpace.Text = CStr(TargetDevice.Pages - (usedPages + ReservedPages)) + " Pages (" + ((TargetDevice.Pages - (usedPages + ReservedPages)) * 100 / TargetDevice.Pages).ToString("#0.00") + "%)"

    End Sub

    ''' <summary>
    ''' Copies every field of the chip whose `Model` equals the selection into `TargetDevice`; if
    ''' several match, the last wins, and if none match, `TargetDevice` keeps its old values.
    ''' </summary>
    Private Sub cbDevices_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbDevices.SelectedIndexChanged

        Dim arrItem As sChip
        Dim i As Integer

        For i = 0 To arrChips.Count - 1
            arrItem = arrChips(i)
            If arrItem.Model = cbDevices.SelectedItem Then
                TargetDevice.Model = arrItem.Model
                TargetDevice.Manufacturer = arrItem.Manufacturer
                TargetDevice.Type = arrItem.Type
                TargetDevice.Identifier = arrItem.Identifier
                TargetDevice.Size = arrItem.Size
                TargetDevice.Pages = arrItem.Pages
            End If
        Next
        ' Selecting a device with an empty list resets the used-page count to zero. Adding a file
        ' disables cbDevices, so only the program reselects while the list is in use (the connected
        ' chip replacing the target), and the listed files keep their pages.
        If gvFileList.RowCount = 0 Then usedPages = 0
        lbDevice.Text = TargetDevice.Model
        lbManufacturer.Text = TargetDevice.Manufacturer
        lbType.Text = TargetDevice.Type
        ' `Size` is shown as stored, in Mbit, next to its page count.
        lbSize.Text = TargetDevice.Size.ToString + " Mbit (" + (TargetDevice.Pages).ToString + " Pages)"
        lbFreeSpace.Text = (TargetDevice.Pages - ReservedPages).ToString + " Pages (0%)"
        updateFreeSpace()
        ' The add buttons unlock only here because their space checks depend on
        ' `TargetDevice.Pages`.
        btAddBinary.Enabled = True
        btAddImageRGB.Enabled = True
        btAddImageMono.Enabled = True
        btAddText.Enabled = True
        btAddTextResource.Enabled = True
        btAddCustom.Enabled = True
        cbCustomList.Enabled = True
        cbTarget.Enabled = True
        lbPreview.Visible = True

    End Sub

    ''' <summary>
    ''' Switches the grid between showing only the file name and showing the full path; both columns
    ''' are filled for every row.
    ''' </summary>
    Private Sub cbFullpath_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbFullpath.CheckedChanged

        If cbFullpath.Checked = True Then
            gvFileList.Columns("Filename").Visible = False
            gvFileList.Columns("Fullname").Visible = True
        Else
            gvFileList.Columns("Filename").Visible = True
            gvFileList.Columns("Fullname").Visible = False
        End If

    End Sub

    ''' <summary>
    ''' The first target entry allows both image kinds; any other target allows only monochrome
    ''' images.
    ''' </summary>
    Private Sub cbTarget_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbTarget.SelectedIndexChanged

        If cbTarget.SelectedIndex = 0 Then
            btAddImageRGB.Enabled = True
            btAddImageMono.Enabled = True
        Else
            btAddImageRGB.Enabled = False
            btAddImageMono.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' Toggles the connection. Connecting opens the port, waits up to about 10 s for the greeting,
    ''' then up to about 5 s for the chip identifier. Every failure path closes the port and
    ''' re-enables the port controls.
    ''' </summary>
    Private Sub btConnect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btConnect.Click

        Dim Counter As Integer
        Dim cChip As sChip


        If COMport.IsOpen = True Then
            ' Drops unread bytes in the driver before closing so they cannot appear on the next
            ' connection.
            COMport.DiscardInBuffer()
            COMport.Close()
            btConnect.Text = "Connect"
            btSerialPortRescan.Enabled = True
            cbSerialPorts.Enabled = True
            btUpload.Enabled = False
            connected = False
            tbOutput.Items.Add("Disconnected")

        Else
            btSerialPortRescan.Enabled = False
            cbSerialPorts.Enabled = False
            btConnect.Text = "Connecting..."
            btConnect.Enabled = False
            ' Relies on the rescan having selected a port.
            COMport.PortName = cbSerialPorts.SelectedItem.ToString
            tbOutput.Items.Clear()

            tbOutput.Items.Add("Trying to connect")
            ' The handler blocks the UI thread, so `Update` forces a repaint for each status line
            ' to show.
            Me.Update()
            ' On an open failure, the controls are restored here, and the `IsOpen` test below
            ' skips the handshake.
            Try
                COMport.Open()
            Catch ex As Exception
                tbOutput.Items.Add("Connect timed out...")
                Me.Update()
                btConnect.Text = "Connect"
                btConnect.Enabled = True
                btSerialPortRescan.Enabled = True
                cbSerialPorts.Enabled = True
            End Try

            If COMport.IsOpen = True Then

                ' Clears the shared buffer so that only text received after opening counts as the
                ' greeting.
                buffer = "".ToCharArray
                tbOutput.Items.Add("Connected to port " + (cbSerialPorts.SelectedItem.ToString + " at " + COMport.BaudRate.ToString + " baud"))
                Me.Update()

                Counter = 0
                ' Stops as soon as any character has arrived, or after 100 sleeps of 100 ms each;
                ' the buffer is filled by `COMport_DataReceived` meanwhile.
                Do Until New String(buffer) <> ("") Or Counter = 100
                    Threading.Thread.Sleep(100)
                    Counter = Counter + 1
                    Me.Update()
                Loop

                If Counter = 100 Then
                    tbOutput.Items.Add("Communication timed out...")
                    Me.Update()
                    COMport.Close()
                    btConnect.Text = "Connect"
                    btConnect.Enabled = True
                    btSerialPortRescan.Enabled = True
                    cbSerialPorts.Enabled = True
                ElseIf New String(buffer) = MagicString Then

                    ' Emptied before sending "I" so the identifier reply is not mixed with the
                    ' greeting.
                    buffer = "".ToCharArray
                    tbOutput.Items.Add("Communication established with the upload sketch")
                    Me.Update()
                    ' Whatever text comes back after this single character is compared with the
                    ' chips' `Identifier` values.
                    COMport.Write("I")

                    Counter = 0
                    ' Same polling as above, but limited to 50 rounds, about 5 s.
                    Do Until New String(buffer) <> ("") Or Counter = 50
                        Threading.Thread.Sleep(100)
                        Counter = Counter + 1
                        Me.Update()
                    Loop

                    ' The chip of an earlier connection does not stand for this one.
                    connectedChip = New sChip With {.Model = "", .Manufacturer = "", .Type = "", .Identifier = "", .Size = 0, .Pages = 0}
                    ' No reply at all marks the chip as unsupported, without any list lookup.
                    If Counter = 50 Then
                        connectedChip.Model = "<UNSUPPORTED>"

                    Else
                        ' Each chip whose `Identifier` equals the whole reply replaces
                        ' `connectedChip`, so the last match wins.
                        For Each cChip In arrChips
                            If cChip.Identifier = New String(buffer) Then
                                connectedChip = cChip
                            End If
                        Next
                        ' The model is still the empty string from the reset only when no
                        ' identifier matched.
                        If connectedChip.Model = "" Then
                            connectedChip.Model = "<UNSUPPORTED>"
                        End If
                        tbOutput.Items.Add("Connected to Chip: " + connectedChip.Model)
                        buffer = "".ToCharArray
                    End If

                    ' With no target chosen yet, selecting the connected model raises
                    ' `cbDevices_SelectedIndexChanged`, which fills `TargetDevice` and enables the
                    ' add buttons.
                    If cbDevices.SelectedIndex = -1 Then
                        cbDevices.SelectedItem = connectedChip.Model
                        btConnect.Text = "Disconnect"
                        btConnect.Enabled = True
                        ' Upload is only offered when at least one file is listed.
                        If gvFileList.RowCount <> 0 Then btUpload.Enabled = True
                        connected = True
                    Else
                        ' A different target is replaced only when it is strictly smaller: a 16
                        ' Mbit target with a 32 Mbit chip is switched. A 64 Mbit target, or an
                        ' equal size, disconnects instead.
                        If cbDevices.SelectedItem <> connectedChip.Model Then
                            If TargetDevice.Size < connectedChip.Size Then
                                cbDevices.SelectedItem = connectedChip.Model
                                MsgBox("Target device has been auto-adjusted to the connected device", MsgBoxStyle.Information)
                                btConnect.Text = "Disconnect"
                                btConnect.Enabled = True
                                If gvFileList.RowCount <> 0 Then btUpload.Enabled = True
                                connected = True
                            Else
                                tbOutput.Items.Add("Target chip is larger than the connected chip... Disconnecting")
                                Me.Update()
                                COMport.Close()
                                btConnect.Text = "Connect"
                                btConnect.Enabled = True
                                btSerialPortRescan.Enabled = True
                                cbSerialPorts.Enabled = True
                            End If
                        Else
                            btConnect.Text = "Disconnect"
                            btConnect.Enabled = True
                            If gvFileList.RowCount <> 0 Then btUpload.Enabled = True
                            connected = True
                        End If
                    End If
                Else
                    ' Reached when the first text received is anything other than exactly
                    ' `MagicString`.
                    buffer = "".ToCharArray
                    tbOutput.Items.Add("Unable to verify that the correct sketch is running... Disconnecting")
                    Me.Update()
                    COMport.Close()
                    btConnect.Text = "Connect"
                    btConnect.Enabled = True
                    btSerialPortRescan.Enabled = True
                    cbSerialPorts.Enabled = True
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Adds any file unchanged: it is copied into `tempPath` and charged by its byte length.
    ''' </summary>
    Private Sub btAddBinary_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btAddBinary.Click

        Dim tempName As String = ""
        Dim FileSize As Long = 0
        Dim newRow() As String
        Dim pages As Integer = 0

        dialogOpen.Filter = "All Files (*.*)|*.*"
        If dialogOpen.ShowDialog = Windows.Forms.DialogResult.OK Then
            FileSize = New IO.FileInfo(dialogOpen.FileName).Length
            ' The division gives a Double and `Ceiling` rounds up to whole pages: with a 256-byte
            ' page, a 1000-byte file needs 4 pages, and an empty file needs 0.
            pages = Math.Ceiling(FileSize / FlashPageSize)
            If pages <= (TargetDevice.Pages - (usedPages + ReservedPages)) Then
                ' The row index is left-padded to 16 digits, so row 3 becomes
                ' "0000000000000003.bin"; `File.Copy` without overwrite throws if that name
                ' already exists.
                tempName = gvFileList.RowCount.ToString
                Do While tempName.Length < 16
                    tempName = "0" & tempName
                Loop
                tempName = tempName + ".bin"
                File.Copy(dialogOpen.FileName, tempPath + "/" + tempName)
                ' The row's columns are: index, kind label, pages, an empty column, file name,
                ' full path and file-type code.
                newRow = New String() {gvFileList.RowCount.ToString, "Binary", pages.ToString, "", Path.GetFileName(dialogOpen.FileName), dialogOpen.FileName, FILETYPE_Binary.ToString}
                gvFileList.Rows.Add(newRow)
                usedPages += pages
                ' Once pages are charged against the target, the device selection is locked.
                cbDevices.Enabled = False
                updateFreeSpace()
            Else
                MsgBox("Not enough space left for this file!", MsgBoxStyle.Exclamation, "Error")
            End If
        End If

    End Sub

    ''' <summary>
    ''' Works like the binary add, but shows the text for confirmation first; pages are charged only
    ''' if the dialog returns OK.
    ''' </summary>
    Private Sub btAddText_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btAddText.Click

        Dim tempName As String = ""
        Dim FileSize As Long = 0
        Dim newRow() As String
        Dim pages As Integer = 0

        dialogOpen.Filter = "Text Files (*.txt)|*.txt|All Files (*.*)|*.*"
        If dialogOpen.ShowDialog = Windows.Forms.DialogResult.OK Then
            FileSize = New IO.FileInfo(dialogOpen.FileName).Length
            pages = Math.Ceiling(FileSize / FlashPageSize)
            If pages <= (TargetDevice.Pages - (usedPages + ReservedPages)) Then
                ' The whole file is read into the preview box at once.
                TextDialog.TextBox.Text = My.Computer.FileSystem.ReadAllText(dialogOpen.FileName)
                If TextDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
                    tempName = gvFileList.RowCount.ToString
                    Do While tempName.Length < 16
                        tempName = "0" & tempName
                    Loop
                    tempName = tempName + ".txt"
                    File.Copy(dialogOpen.FileName, tempPath + "/" + tempName)
                    'this is strange, but attempt to fix bug where the graphics card crashes
                    Application.DoEvents()

                    newRow = New String() {gvFileList.RowCount.ToString, "Text", pages.ToString, "", Path.GetFileName(dialogOpen.FileName), dialogOpen.FileName, FILETYPE_Text.ToString}
                    gvFileList.Rows.Add(newRow)
                    usedPages += pages
                    cbDevices.Enabled = False
                End If
                updateFreeSpace()
            Else
                MsgBox("Not enough space left for this file!", MsgBoxStyle.Exclamation, "Error")
            End If
        End If

    End Sub

    ''' <summary>
    ''' Builds a string table in two passes over the file. The first pass counts non-empty trimmed
    ''' lines and the second collects them. It writes a 2-byte line count, then a 2-byte offset and
    ''' a 2-byte length per line, all high byte first, followed by the strings back to back.
    ''' </summary>
    Private Sub btAddTextResource_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btAddTextResource.Click

        Dim tempName As String = ""
        Dim ResFile As Integer
        Dim FileSize As Long = 0
        Dim newRow() As String
        Dim pages As Integer = 0
        Dim linesfound As Integer = 0
        Dim i As Integer = 0
        Dim currentdatasize As Integer = 0
        Dim currentline As String = ""
        Dim lineoffset() As Integer
        Dim linelength() As Integer
        Dim textline() As String

        dialogOpen.Filter = "Text Files (*.txt)|*.txt|All Files (*.*)|*.*"
        If dialogOpen.ShowDialog = Windows.Forms.DialogResult.OK Then
            ' The first pass only counts lines, so the arrays below can be sized.
            Dim FileReader As StreamReader = File.OpenText(dialogOpen.FileName)
            Do Until FileReader.EndOfStream
                currentline = FileReader.ReadLine().Trim
                If currentline.Length <> 0 Then
                    linesfound += 1
                End If
            Loop
            FileReader.Close()
            If linesfound > MaxStringsInResource Then
                MsgBox("Too many strings!", MsgBoxStyle.Exclamation, "Error")
                Exit Sub
            End If
            ' `ReDim` gives indices 0 to `linesfound`; only 0 to `linesfound - 1` are filled.
            ReDim lineoffset(linesfound)
            ReDim linelength(linesfound)
            ReDim textline(linesfound)

            'Second Loop
            FileReader = File.OpenText(dialogOpen.FileName)
            ' Skips blank lines again; the count from the first pass guarantees a non-empty line
            ' is found for each index.
            For i = 0 To linesfound - 1
                Do
                    currentline = FileReader.ReadLine().Trim
                Loop Until currentline.Length <> 0
                ' An offset counts from the start of the file, past the header: for lines "ab" and
                ' "cde", the header is 2·2·2+2 = 10 bytes, the offsets are 10 and 12, and the
                ' total is 15 bytes.
                lineoffset(i) = (linesfound * 2) * 2 + 2 + currentdatasize
                linelength(i) = currentline.Length
                textline(i) = currentline
                currentdatasize += currentline.Length
            Next
            FileReader.Close()

            ' Whole pages for the count, the offset/length table and the strings, rounded up.
            pages = Math.Ceiling(((linesfound * 2) * 2 + 2 + currentdatasize) / FlashPageSize)
            If pages <= (TargetDevice.Pages - (usedPages + ReservedPages)) Then
                TextDialog.TextBox.Text = ""
                ' Lists each entry with its offset and length so the user can check the table
                ' before accepting.
                TextDialog.TextBox.AppendText("Number of lines found: " + linesfound.ToString + vbCrLf)
                For i = 0 To linesfound - 1
                    TextDialog.TextBox.AppendText(i.ToString("00000") + " : (Offset: " + lineoffset(i).ToString("00000") + ", Length: " + linelength(i).ToString("000") + ") '" + textline(i) + "'" + vbCrLf)
                Next
                If TextDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
                    tempName = gvFileList.RowCount.ToString
                    Do While tempName.Length < 16
                        tempName = "0" & tempName
                    Loop
                    tempName = tempName + ".res"
                    ' `FreeFile` gives an unused file number for the legacy `FileOpen`/`Print`
                    ' calls.
                    ResFile = FreeFile()
                    FileOpen(ResFile, tempPath + "/" + tempName, OpenMode.Output)
                    ' The count is split into its high byte and then its low byte.
                    Print(ResFile, Chr(linesfound >> 8))
                    Print(ResFile, Chr(linesfound And 255))
                    For i = 0 To linesfound - 1
                        Print(ResFile, Chr(lineoffset(i) >> 8))
                        Print(ResFile, Chr(lineoffset(i) And 255))
                        Print(ResFile, Chr(linelength(i) >> 8))
                        Print(ResFile, Chr(linelength(i) And 255))
                    Next
                    For i = 0 To linesfound - 1
                        Print(ResFile, textline(i))
                    Next
                    FileClose(ResFile)
                    ' Pages are recomputed from the size actually written, so the charge matches
                    ' the file on disk rather than the estimate.
                    FileSize = New IO.FileInfo(tempPath + "/" + tempName).Length
                    pages = Math.Ceiling(FileSize / FlashPageSize)
                    'this is strange, but attempt to fix bug where the graphics card crashes
                    Application.DoEvents()
                    ' This row adds an eighth column holding the line count.
                    newRow = New String() {gvFileList.RowCount.ToString, "Text Resource", pages.ToString, "", Path.GetFileName(dialogOpen.FileName), dialogOpen.FileName, FILETYPE_TextResource.ToString, linesfound.ToString}
                    gvFileList.Rows.Add(newRow)
                    usedPages += pages
                    cbDevices.Enabled = False
                End If
                updateFreeSpace()
            Else
                MsgBox("Not enough space left for this file!", MsgBoxStyle.Exclamation, "Error")
            End If
        End If

    End Sub

    ''' <summary>
    ''' Converts a picture to 16-bit RGB565 pixels, two bytes per pixel, high byte first, shown on
    ''' `ImageForm` with a progress bar.
    ''' </summary>
    Private Sub btAddImageRGB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btAddImageRGB.Click

        Dim tempName As String = ""
        Dim pixel As UInt16
        Dim B, G, R As Integer
        Dim bmp As Bitmap
        Dim BmpData As BitmapData
        Dim Size As Integer
        Dim BasePtr As IntPtr
        Dim R1 As Rectangle
        Dim data() As Byte
        Dim rawIterator As Integer
        Dim FileSize As Long = 0
        Dim ImageFile As Integer = FreeFile()
        Dim newRow() As String
        Dim pages As Integer = 0

        dialogOpen.Filter = "Image Files|*.png;*.jpg;*.gif;*.bmp|All Files (*.*)|*.*"
        If dialogOpen.ShowDialog = Windows.Forms.DialogResult.OK Then
            ImageForm.pbConverter.Load(dialogOpen.FileName)
            ' Pictures larger than 320×240 are zoomed to fit the preview; smaller ones are shown
            ' centred at their own size.
            If (ImageForm.pbConverter.Image.Height > 240) Or (ImageForm.pbConverter.Image.Width > 320) Then
                ImageForm.pbConverter.SizeMode = PictureBoxSizeMode.Zoom
            Else
                ImageForm.pbConverter.SizeMode = PictureBoxSizeMode.CenterImage
            End If
            ImageForm.Visible = True
            ' The estimate is 2 bytes per pixel: 320×240 gives 153600 bytes.
            FileSize = ImageForm.pbConverter.Image.Height * ImageForm.pbConverter.Image.Width * 2
            pages = Math.Ceiling(FileSize / FlashPageSize)
            If pages <= (TargetDevice.Pages - (usedPages + ReservedPages)) Then
                tempName = gvFileList.RowCount.ToString
                Do While tempName.Length < 16
                    tempName = "0" & tempName
                Loop
                tempName = tempName + ".rgb"
                FileOpen(ImageFile, tempPath + "/" + tempName, OpenMode.Output)
                ImageForm.pgbConverter.Value = 0

                bmp = New Bitmap(ImageForm.pbConverter.Image)
                R1 = New Rectangle(0, 0, bmp.Width, bmp.Height)
                ' The bitmap keeps its own pixel format; the loop below reads each 4-byte group as
                ' blue, green and red, and skips the fourth byte.
                BmpData = bmp.LockBits(R1, ImageLockMode.ReadWrite, bmp.PixelFormat)
                BasePtr = BmpData.Scan0
                Size = BmpData.Stride * bmp.Height
                ReDim data(Size - 1)
                ImageForm.pgbConverter.Visible = True
                ImageForm.pgbConverter.Maximum = data.Length
                ' The locked pixels are copied into a managed array so the loop can index them.
                Marshal.Copy(BasePtr, data, 0, Size)

                For rawIterator = 0 To data.Length - 1 Step 4

                    R = data(rawIterator + 2)
                    G = data(rawIterator + 1)
                    B = data(rawIterator)
                    ' Keeps the top 5 bits of red in bits 11–15, the top 6 bits of green in bits
                    ' 5–10, and the top 5 bits of blue in bits 0–4. R=255, G=128, B=64 gives
                    ' 63488+1024+8 = 64520.
                    pixel = ((R And 248) << 8) + ((G And 252) << 3) + ((B And 248) >> 3)
                    ' The pixel is written high byte first, then low byte.
                    Print(ImageFile, Chr(pixel >> 8))
                    Print(ImageFile, Chr(pixel And 255))
                    ' Advances by the 4 bytes just read, matching the maximum set to the array
                    ' length.
                    ImageForm.pgbConverter.Value += 4
                    Application.DoEvents()
                Next

                Marshal.Copy(data, 0, BasePtr, Size)
                bmp.UnlockBits(BmpData)
                FileClose(ImageFile)
                ' This row adds an eighth column holding "width,height".
                newRow = New String() {gvFileList.RowCount.ToString, "Image (Color)", pages.ToString, "", Path.GetFileName(dialogOpen.FileName), dialogOpen.FileName, FILETYPE_Image_RGB.ToString, bmp.Width.ToString + "," + bmp.Height.ToString}
                bmp.Dispose()
                gvFileList.Rows.Add(newRow)
                usedPages += pages
                cbDevices.Enabled = False
                updateFreeSpace()

                ImageForm.pgbConverter.Visible = False
                Application.DoEvents()
                ' Keeps the converter window visible for a second before it is hidden.
                Threading.Thread.Sleep(1000)

            Else
                MsgBox("Not enough space left for this file!", MsgBoxStyle.Exclamation, "Error")
            End If
            ' The converter form is hidden whether or not the picture fit.
            ImageForm.Visible = False
        End If

    End Sub

End Class
