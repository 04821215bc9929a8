' Manages the list of files that make up a flash project: pictures converted to packed black and
' white bitmaps, custom files copied unchanged, deletion with renumbering, clearing, and saving to
' or loading from a zip archive with an XML index. The handlers keep three pieces of state in
' step: the rows of gvFileList, the usedPages counter, and the working folder tempPath. In that
' folder each row's file is named by its 16-digit zero-padded ID plus a type extension. New rows
' take the current row count as their ID, so IDs equal row indexes, and a deletion renumbers the
' later rows and files to keep that true. Each change to usedPages is followed by updateFreeSpace,
' and cbDevices is disabled while the list holds files.
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    '====================
    ' CONST
    '====================
    Private Const ReservedPages As Integer = 32
    ''' <summary>
    ''' Prefix of the window title; the project name is appended after it.
    ''' </summary>
    Private Const ProgTitle As String = "FlashUploader v1.0 - "


    ''' <summary>
    ''' Converts the chosen picture to black and white, packs it into bytes in one of two layouts
    ''' chosen by cbTarget, writes it to the working folder and appends a row. ImageForm shows the
    ''' picture and progress throughout and is hidden again at the end, whether or not the file fit.
    ''' </summary>
    Private Sub btAddImageMono_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btAddImageMono.Click

        Dim R As Integer, G As Integer, B As Integer                    ' Values for color data
        Dim c As New Color                                              ' Color for pixel
        Dim Tc As Integer                                               ' Temp color
        Dim ID As String = ""                                           ' New ID
        Dim PageCount As Integer                                        ' Number of pages the image uses
        Dim FileSize As Long = 0                                        ' byte size of file
        Dim bW As Byte                                                  ' byte to write

        PageCount = 0
        Dim outFile As Integer = FreeFile()

        dialogOpen.Filter = "Image Files|*.png;*.jpg;*.gif;*.bmp|All Files (*.*)|*.*"
        If dialogOpen.ShowDialog = Windows.Forms.DialogResult.OK Then

            ' Prepare
            ImageForm.pbConverter.Load(dialogOpen.FileName)
            ' Pictures larger than 320x240 are zoomed to fit the preview box; smaller ones are
            ' shown centred at their own size.
            If ImageForm.pbConverter.Image.Height > 240 Or ImageForm.pbConverter.Image.Width > 320 Then
                ImageForm.pbConverter.SizeMode = PictureBoxSizeMode.Zoom
            Else
                ImageForm.pbConverter.SizeMode = PictureBoxSizeMode.CenterImage
            End If
            ImageForm.Visible = True
            ImageForm.Refresh()

            ' Get filesize
            Dim imgHeight As Integer = ImageForm.pbConverter.Image.Height
            ' The height is rounded up to a multiple of 8 before the size estimate, so a 100x30
            ' image counts as 100x32: 32*100/8 = 400 bytes. With a FlashPageSize of 256 that would
            ' need Math.Ceiling(1.5625) = 2 pages.
            Do While imgHeight Mod 8 <> 0
                imgHeight += 1
            Loop
            ' The file is only accepted if its pages fit into the device's pages minus those
            ' already used and the 32 ReservedPages.
            FileSize = (imgHeight * ImageForm.pbConverter.Image.Width) / 8

            ' Calculate page need
            PageCount = Math.Ceiling(FileSize / FlashPageSize)

            ' Check free pages
            If PageCount <= (TargetDevice.Pages - (usedPages + ReservedPages)) Then
                ' Prepare new ID
                ID = gvFileList.RowCount.ToString()
                ' The ID is the current row count padded with zeros to 16 digits, so 5 existing
                ' rows give 0000000000000005.mono. btDeleteSelected relies on this ID matching
                ' both the row index and the file name.
                Do While ID.Length < 16
                    ID = "0" + ID
                Loop
                ID += ".mono"

                ' The file stays open until FileClose below, and every Print call writes to it
                ' through the outFile handle taken from FreeFile.
                FileOpen(outFile, tempPath & "/" & ID, OpenMode.Output, OpenAccess.Default)

                ' Convert to monochrome
                ImageForm.pgbConverter.Value = 0
                ' Conversion works on a copy M of the loaded picture and replaces every pixel in
                ' place with pure white or pure black.
                Dim M As New Bitmap(ImageForm.pbConverter.Image)
                ImageForm.pgbConverter.Visible = False
                ImageForm.Refresh()

                Dim myX As Integer
                Dim myY As Integer

                For myX = 0 To M.Width - 1
                    For myY = 0 To M.Height - 1

                        ' Get pixel color
                        c = M.GetPixel(myX, myY)

                        ' Read out values
                        R = c.R
                        G = c.G
                        B = c.B

                        ' Get average
                        Tc = ((R + G + B) / 3)

                        ' Compare and write to new color
                        If Tc > 128 Then
                            ' Brightness is the plain average of R, G and B, and the Double result
                            ' of / is rounded into Tc. So 390/3 = 130 gives white, while 385/3 =
                            ' 128.33 becomes 128 and gives black, because only values above 128
                            ' turn white.
                            M.SetPixel(myX, myY, Color.White)
                        Else
                            M.SetPixel(myX, myY, Color.Black)
                        End If

                    Next
                Next

                ' Calculate height for byte alignment if required
                Dim realHeight = M.Height

                ' Index 1 selects a column layout: each byte holds 8 vertically adjacent pixels of
                ' one column, taken in bands of 8 rows. Any other index packs the pixels row by
                ' row.
                If cbTarget.SelectedIndex = 1 Then

                    Do While realHeight Mod 8 <> 0
                        realHeight += 1
                    Loop

                    ' The progress maximum equals the number of bytes written in this branch: one
                    ' per column in each 8-row band.
                    ImageForm.pgbConverter.Maximum = M.Width * (realHeight / 8)
                    ImageForm.pgbConverter.Visible = True
                    ImageForm.pbConverter.Image = M
                    ImageForm.Refresh()

                    ' Write image to file
                    For myY = 0 To M.Height - 1 Step 8
                        For myX = 0 To M.Width - 1

                            bW = 0
                            For k As Integer = 0 To 7
                                ' Bit k stands for row myY+k, lowest bit on top, and is set when
                                ' the pixel is black (R = 0 after the conversion above). Rows past
                                ' the bottom stay 0, so a 30-row image always has bits 6 and 7
                                ' clear in its last band.
                                If myY + k < M.Height Then
                                    c = M.GetPixel(myX, myY + k)
                                    If c.R = 0 Then
                                        bW = bW + (1 << k)
                                    End If
                                End If
                            Next
                            Print(outFile, Chr(bW))
                            ImageForm.pgbConverter.Value += 1
                            ' DoEvents lets ImageForm repaint the progress bar between bytes while
                            ' this loop runs on the UI thread.
                            Application.DoEvents()

                        Next
                    Next

                Else

                    ImageForm.pgbConverter.Maximum = M.Width * M.Height
                    ImageForm.pgbConverter.Visible = True
                    ImageForm.pbConverter.Image = M
                    ImageForm.Refresh()
                    ' This layout packs pixels most significant bit first and runs on across row
                    ' ends with no padding per row; bitCounter starts at 7, and a byte is written
                    ' each time it passes 0.
                    Dim bitCounter = 7
                    bW = 0

                    ' Write image to file
                    For myY = 0 To M.Height - 1
                        For myX = 0 To M.Width - 1

                            c = M.GetPixel(myX, myY)
                            If c.R = 0 Then
                                ' A black first pixel of a byte adds 1<<7 = 128, and a black
                                ' eighth pixel adds 1<<0 = 1.
                                bW = bW + (1 << bitCounter)
                            End If

                            bitCounter -= 1

                            ' A 10x3 image has 30 pixels: three full bytes are written inside the
                            ' loop, and the remaining six bits go out afterwards as a partial byte
                            ' with its two low bits clear.
                            If bitCounter < 0 Then
                                Print(outFile, Chr(bW))
                                bitCounter = 7
                                bW = 0
                            End If

                            ImageForm.pgbConverter.Value += 1
                            Application.DoEvents()
                        Next
                    Next

                    ' last one?
                    If bitCounter <> 7 Then Print(outFile, Chr(bW))

                End If

                ' Close image file
                FileClose(outFile)

                ' Add new item to end of list
                Dim fileType As String
                ' Index 0 is stored as FILETYPE_Image_Mono_for_TFT and any other index as
                ' FILETYPE_Image_Mono; btDeleteSelected maps both back to the .mono ending.
                If cbTarget.SelectedIndex = 0 Then
                    fileType = FILETYPE_Image_Mono_for_TFT.ToString
                Else
                    fileType = FILETYPE_Image_Mono.ToString
                End If

                ' The cells are, in order: ID, type label, pages, an empty user note, file name,
                ' full source path, type number, and width and height written as "w,h".
                Dim str(7) As String
                str(0) = gvFileList.RowCount.ToString()
                str(1) = "Image (Mono)"
                str(2) = PageCount.ToString()
                str(3) = ""
                str(4) = IO.Path.GetFileName(dialogOpen.FileName)
                str(5) = dialogOpen.FileName
                str(6) = fileType
                str(7) = M.Width.ToString() & "," & M.Height.ToString()


                ' Finalize
                gvFileList.Rows.Add(str)

                ' Set page reservation
                usedPages += PageCount

                ' Update GUI
                cbDevices.Enabled = False
                ' Free space is redrawn right after usedPages grows, and the device choice stays
                ' locked while files are reserved.
                updateFreeSpace()


                ' Conversion form back in front
                ImageForm.pgbConverter.Visible = False
                Application.DoEvents()
                ' The finished black and white picture stays visible on ImageForm for about a
                ' second before the form is hidden.
                Threading.Thread.Sleep(1000)

                ' Free resources, once the converter no longer paints the picture
                M.Dispose()

            Else
                ' Nothing has been written at this point, because the space check comes before the
                ' output file is opened.
                MsgBox("Not enough space left for this file!", MsgBoxStyle.Exclamation, "Error")
            End If
            ImageForm.Visible = False

        End If
    End Sub


    ''' <summary>
    ''' Adds any file unchanged: it is copied into the working folder under the next ID, with a .cNN
    ''' extension built from the chosen custom list entry, and a row is appended.
    ''' </summary>
    Private Sub btAddCustom_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btAddCustom.Click
        Dim ID As String = ""                                           ' New ID
        Dim PageCount As Integer                                        ' Number of pages the image uses
        Dim FileSize As Long = 0                                        ' byte size of file
        Dim customType As Integer

        PageCount = 0
        ' customType is one more than the selected index, so the third entry (index 2) gives 3,
        ' the extension .c03 and type number 34 in the last cell.
        customType = cbCustomList.SelectedIndex + 1

        ' Check for available pages
        dialogOpen.Filter = "All Files (*.*)|*.*"
        If dialogOpen.ShowDialog = Windows.Forms.DialogResult.OK Then

            ' Get filesize in byte
            FileSize = New IO.FileInfo(dialogOpen.FileName).Length

            ' Calculate page need
            PageCount = Math.Ceiling(FileSize / FlashPageSize)

            ' Check free pages
            If PageCount <= (TargetDevice.Pages - (usedPages + ReservedPages)) Then
                ' Prepare new ID
                ID = gvFileList.RowCount.ToString()
                Do While ID.Length < 16
                    ID = "0" + ID
                Loop
                ID = ID + ".c" + customType.ToString("00")

                ' Copy file to TEMP and rename
                IO.File.Copy(dialogOpen.FileName, tempPath & "/" & ID)

                ' Add new item to end of list
                Dim str(6) As String
                str(0) = gvFileList.RowCount.ToString()
                str(1) = "Custom " + customType.ToString()
                str(2) = PageCount.ToString()
                str(3) = ""
                str(4) = IO.Path.GetFileName(dialogOpen.FileName)
                str(5) = dialogOpen.FileName
                ' Custom type numbers start at 32, so entries 1 to 16 fill the range 32 to 47,
                ' which btDeleteSelected turns back into .c01 to .c16.
                str(6) = (customType + 31).ToString()

                ' Finalize
                gvFileList.Rows.Add(str)

                ' Set page reservation
                usedPages += PageCount

                ' Update GUI
                cbDevices.Enabled = False
                updateFreeSpace()

            Else
                MsgBox("Not enough space left for this file!", MsgBoxStyle.Exclamation, "Error")
            End If
        End If

    End Sub

    ''' <summary>
    ''' Deletes the selected row and its file, then moves every later row down by one so that IDs
    ''' stay equal to row indexes and file names. A row must be selected when this runs.
    ''' </summary>
    Private Sub btDeleteSelected_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btDeleteSelected.Click
        Dim currentID As Integer = gvFileList.Rows(gvFileList.SelectedRows(0).Index).Cells("ID").Value
        Dim currType As Integer = gvFileList.Rows(gvFileList.SelectedRows(0).Index).Cells("TypeNum").Value
        Dim currRows As Integer = gvFileList.RowCount - 1
        ' The ID is formatted into the same 16-digit form used when the file was created, so
        ' together with the type's extension it names the file to delete.
        Dim newID As String = currentID.ToString("0000000000000000")
        Dim fileending As String = ""

        ' Delete entry in GUI
        usedPages -= gvFileList.SelectedRows(0).Cells("Pages").Value
        gvFileList.Rows.Remove(gvFileList.SelectedRows(0))
        updateFreeSpace()

        ' Remove file in TEMP and renumber file
        Select Case currType
            ' Each type number maps back to the extension given at creation; numbers 32 to 47 are
            ' custom files, so 34 becomes .c03.
            Case FILETYPE_Binary
                fileending = ".bin"
            Case FILETYPE_Text
                fileending = ".txt"
            Case FILETYPE_TextResource
                fileending = ".res"
            Case FILETYPE_Image_RGB
                fileending = ".rgb"
            Case FILETYPE_Image_Mono_for_TFT, FILETYPE_Image_Mono
                fileending = ".mono"
            Case 32 To 47
                fileending = ".c" + (currType - 31).ToString("00")
        End Select

        My.Computer.FileSystem.DeleteFile(tempPath + "/" + newID + fileending)

        ' Renumber GUI
        For i As Integer = currentID To currRows - 1
            gvFileList.Rows(i).Cells("ID").Value = (gvFileList.Rows(i).Cells("ID").Value - 1).ToString()

            ' Get type
            currType = gvFileList.Rows(i).Cells("TypeNum").Value

            ' Prepare new extension
            Select Case currType
                Case FILETYPE_Binary
                    fileending = ".bin"
                Case FILETYPE_Text
                    fileending = ".txt"
                Case FILETYPE_TextResource
                    fileending = ".res"
                Case FILETYPE_Image_RGB
                    fileending = ".rgb"
                Case FILETYPE_Image_Mono_for_TFT, FILETYPE_Image_Mono
                    fileending = ".mono"
                Case 32 To 47
                    fileending = ".c" + (currType - 31).ToString("00")
            End Select

            ' Rename file in temp dir
            My.Computer.FileSystem.RenameFile(tempPath + "/" + (i + 1).ToString("0000000000000000") + fileending, i.ToString("0000000000000000") + fileending)

        Next

    End Sub

    ''' <summary>
    ''' Discards the whole project: the working folder is deleted with its contents and replaced by
    ''' a new empty one under a fresh GUID, and the list, page count, previews and title are reset.
    ''' </summary>
    Private Sub btDeleteAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btDeleteAll.Click
        If MsgBox("Are you sure?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Delete All?") = MsgBoxResult.Yes Then

            ' Get new GUID
            Dim guid As System.Guid = System.Guid.NewGuid()

            ' Delete all files in TEMP
            IO.Directory.Delete(tempPath, True)

            ' Get main temp directory and choose unique name
            tempPath = IO.Path.GetTempPath()
            ' New GUIDs are drawn until no folder of that name exists in the system temp
            ' directory, so the new working folder starts empty.
            Do While IO.Directory.Exists(tempPath + guid.ToString)
                guid = System.Guid.NewGuid()
            Loop
            tempPath += guid.ToString
            IO.Directory.CreateDirectory(tempPath)

            ' Clear GUI
            gvFileList.ClearSelection()
            gvFileList.Rows.Clear()
            ' The device choice is unlocked again because no pages are reserved any more.
            cbDevices.Enabled = True
            tbPreview.Visible = False
            pbPreview.Visible = False
            usedPages = 0

            ' Update free space
            updateFreeSpace()

            ' Reset project name
            projectName = "Untitled Project"
            Me.Text = ProgTitle & projectName

        End If

    End Sub

    ''' <summary>
    ''' Saves the project as a zip archive: an index.xml describing every row is written into the
    ''' working folder, every file there is zipped together with it, and the index is deleted again.
    ''' </summary>
    Private Sub btSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btSave.Click
        ' Ask for filename

        ' Prepare save dialog
        dialogSave.FileName = projectName & ".fup"
        dialogSave.Filter = "FlashUploader Files|*.fup|All Files|*.*"
        If dialogSave.ShowDialog = Windows.Forms.DialogResult.OK Then

            ' Generate index file in TEMP
            Dim IndexFile As New Xml.XmlTextWriter(tempPath + "/index.xml", System.Text.Encoding.UTF8)
            ' WriteStartDocument(True) marks the XML declaration as standalone.
            IndexFile.WriteStartDocument(True)
            IndexFile.Formatting = Xml.Formatting.Indented
            IndexFile.Indentation = 2
            IndexFile.WriteStartElement("Filelist")
            ' Chip and Size are written as the first and second attributes, and btLoad reads them
            ' back by position, not by name.
            IndexFile.WriteAttributeString("Chip", TargetDevice.Model)
            IndexFile.WriteAttributeString("Size", TargetDevice.Size.ToString())
            ' Each row becomes one File element with seven child elements in a fixed order; the
            ' full source path cell is not stored.
            For Each r As DataGridViewRow In gvFileList.Rows
                IndexFile.WriteStartElement("File")

                IndexFile.WriteStartElement("ID")
                IndexFile.WriteString(r.Cells("ID").Value)
                IndexFile.WriteEndElement()
                IndexFile.WriteStartElement("Type")
                IndexFile.WriteString(r.Cells("Type").Value)
                IndexFile.WriteEndElement()
                IndexFile.WriteStartElement("Pages")
                IndexFile.WriteString(r.Cells("Pages").Value)
                IndexFile.WriteEndElement()
                IndexFile.WriteStartElement("Usernote")
                IndexFile.WriteString(r.Cells("Usernote").Value)
                IndexFile.WriteEndElement()
                IndexFile.WriteStartElement("Filename")
                IndexFile.WriteString(r.Cells("Filename").Value)
                IndexFile.WriteEndElement()
                IndexFile.WriteStartElement("TypeNum")
                IndexFile.WriteString(r.Cells("TypeNum").Value)
                IndexFile.WriteEndElement()
                IndexFile.WriteStartElement("Extra")
                IndexFile.WriteString(r.Cells("Extra").Value)
                IndexFile.WriteEndElement()

                IndexFile.WriteEndElement()

            Next
            IndexFile.WriteEndElement()
            IndexFile.WriteEndDocument()
            IndexFile.Close()

            ' Zip files
            Using zip As New Ionic.Zip.ZipFile
                ' GetFiles lists only the top level of the working folder, which holds the data
                ' files and the index just written; the empty directory path puts them all at the
                ' root of the archive.
                Dim filenames() As String = System.IO.Directory.GetFiles(tempPath)
                ' btLoad sets the same password again so the entries can be extracted.
                zip.Password = "HighlySeCrEtPassW0rd!"
                zip.AddFiles(filenames, "")
                zip.Save(dialogSave.FileName)
            End Using

            ' Delete index
            My.Computer.FileSystem.DeleteFile(tempPath + "/index.xml")

            ' Set Projectname
            projectName = IO.Path.GetFileNameWithoutExtension(dialogSave.FileName)
            Me.Text = ProgTitle & projectName
        End If

    End Sub

    ''' <summary>
    ''' Replaces the current project with one read from a .fup archive: the working folder is
    ''' rebuilt, the archive entries are extracted into it, and the rows are recreated from
    ''' index.xml.
    ''' </summary>
    Private Sub btLoad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btLoad.Click
        ' Load project

        ' Really remove current set?
        If gvFileList.RowCount > 0 Then
            ' The prompt appears whenever the list holds rows, selected or not.
            If MsgBox("This will delete the current dataset." & vbNewLine & vbNewLine & "Are you sure?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Delete current dataset?") = MsgBoxResult.No Then Exit Sub
        End If

        ' First, choose file
        dialogOpen.Filter = "FlashUploader Files (*.fup)|*.fup|All Files (*.*)|*.*"
        ' Nothing is cleared if the dialog is cancelled, so the current set stays as it was.
        If dialogOpen.ShowDialog = Windows.Forms.DialogResult.OK Then

            ' Get new GUID
            Dim guid As System.Guid = System.Guid.NewGuid()

            ' Delete all files in TEMP
            IO.Directory.Delete(tempPath, True)

            ' Get main temp directory and choose unique name
            tempPath = IO.Path.GetTempPath()
            Do While IO.Directory.Exists(tempPath + guid.ToString)
                guid = System.Guid.NewGuid()
            Loop
            tempPath += guid.ToString
            IO.Directory.CreateDirectory(tempPath)

            ' Clear GUI
            gvFileList.ClearSelection()
            gvFileList.Rows.Clear()
            cbDevices.Enabled = True
            tbPreview.Visible = False
            pbPreview.Visible = False
            usedPages = 0

            ' Then, extract to TEMP
            Using zip As Ionic.Zip.ZipFile = Ionic.Zip.ZipFile.Read(dialogOpen.FileName)
                zip.Password = "HighlySeCrEtPassW0rd!"
                ' extractBase is the working folder's full path with exactly one trailing
                ' separator, so the prefix test below cannot match a sibling folder whose name
                ' merely starts with the same text.
                Dim extractBase As String = IO.Path.GetFullPath(tempPath).TrimEnd(IO.Path.DirectorySeparatorChar, IO.Path.AltDirectorySeparatorChar) & IO.Path.DirectorySeparatorChar
                For Each entry As Ionic.Zip.ZipEntry In zip.Entries
                    ' Each entry's target is resolved to a full path first; a name such as ..\x
                    ' resolves outside extractBase and is skipped instead of extracted.
                    Dim entryTarget As String = IO.Path.GetFullPath(IO.Path.Combine(extractBase, entry.FileName))
                    If entryTarget.StartsWith(extractBase, StringComparison.OrdinalIgnoreCase) Then
                        entry.Extract(tempPath)
                    End If
                Next
            End Using

            ' Finally, read index and open files
            Dim ProjectIndex As New Xml.XmlDocument
            ' With no resolver set, the index is parsed without fetching any external DTD or
            ' entity.
            ProjectIndex.XmlResolver = Nothing
            ProjectIndex.Load(tempPath + "/index.xml")
            ' The attributes are taken by position, matching the Chip-then-Size order that btSave
            ' writes; the Size text is converted to Integer when it is assigned.
            Dim projChip As String = ProjectIndex.DocumentElement.Attributes.Item(0).InnerText
            Dim projSize As Integer = ProjectIndex.DocumentElement.Attributes.Item(1).InnerText


            ' If connected, only load if size is sufficient, else select chip in list
            If connected Then
                ' With a chip connected, a project larger than that chip is refused and the list
                ' stays empty.
                If connectedChip.Size < projSize Then
                    MsgBox("The connected chip is not large enough for the selected DataSet!", MsgBoxStyle.Information, "Ooops!")
                    ' The extracted files and index go again, so the working folder matches the
                    ' empty list.
                    IO.Directory.Delete(tempPath, True)
                    IO.Directory.CreateDirectory(tempPath)
                    Exit Sub
                End If
            Else
                ' Without a connection, the project's chip model is selected in the device list
                ' instead.
                cbDevices.SelectedItem = projChip
            End If

            ' If ok, read data
            Dim idList As Xml.XmlNodeList = ProjectIndex.GetElementsByTagName("ID")
            Dim typeList As Xml.XmlNodeList = ProjectIndex.GetElementsByTagName("Type")
            Dim pagesList As Xml.XmlNodeList = ProjectIndex.GetElementsByTagName("Pages")
            Dim noteList As Xml.XmlNodeList = ProjectIndex.GetElementsByTagName("Usernote")
            Dim fileList As Xml.XmlNodeList = ProjectIndex.GetElementsByTagName("Filename")
            Dim typeNumList As Xml.XmlNodeList = ProjectIndex.GetElementsByTagName("TypeNum")
            Dim extraList As Xml.XmlNodeList = ProjectIndex.GetElementsByTagName("Extra")

            ' Add entries in FileList and reserve the pages
            For i As Integer = 0 To idList.Count - 1
                Dim str(7) As String
                str(0) = idList(i).InnerText
                str(1) = typeList(i).InnerText
                str(2) = pagesList(i).InnerText
                str(3) = noteList(i).InnerText
                str(4) = fileList(i).InnerText
                ' The source path is not saved, so the path cell shows a <Loaded> marker in front
                ' of the file name.
                str(5) = "<Loaded>" + "\" + fileList(i).InnerText
                str(6) = typeNumList(i).InnerText
                str(7) = extraList(i).InnerText

                gvFileList.Rows.Add(str)

                ' Pages are summed as the rows are added, so usedPages ends equal to the total of
                ' the loaded entries.
                usedPages += CInt(pagesList(i).InnerText)
            Next

            ' Update freespace indicator
            cbDevices.Enabled = False
            updateFreeSpace()

            ' Delete index
            My.Computer.FileSystem.DeleteFile(tempPath + "/index.xml")

            ' Set Projectname
            projectName = IO.Path.GetFileNameWithoutExtension(dialogOpen.FileName)
            ' The title takes the loaded archive's name without its extension, the same way btSave
            ' sets it.
            Me.Text = ProgTitle & projectName
        End If
    End Sub

    ''' <summary>
    ''' Application.Exit closes all forms of the application, and the Click handler ends the program
    ''' through it.
    ''' </summary>
    Private Sub btQuit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btQuit.Click
        ' Exit Application
        Application.Exit()
    End Sub


End Class
