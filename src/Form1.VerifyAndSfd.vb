' Checks flash pages against the device over the serial port and saves the project as a text flash
' image. verifyPage sends a read command for one page, waits for an acknowledgement and a Base64
' reply in the shared buffer, then compares the decoded bytes with pageBuffer, so the caller must
' load pageBuffer with the expected data first. btSaveSFD_Click builds a table of 32-byte entries,
' one per file-list row, in the reserved pages. It then writes those pages and each file's
' contents as Base64 lines, one line per flash page. Both methods use pageBuffer, and saving
' overwrites it.
Imports System.IO
Imports System.IO.Ports
Imports Ionic.Zip

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Groups the properties of one flash chip. Size and Pages are 64-bit.
    ''' </summary>
    Public Structure sChip
        Public Model As String
        Public Manufacturer As String
        Public Type As String
        Public Identifier As String
        Public Size As Int64
        Public Pages As Int64
    End Structure

    ''' <summary>
    ''' Returns True only when the acknowledgement arrives within about 500 polls of 10 ms, 344
    ''' reply characters arrive within another 500 polls, and the first FlashPageSize decoded bytes
    ''' equal pageBuffer. Every failure path marks the upload form with crosses and enables its OK
    ''' button.
    ''' </summary>
    Private Function verifyPage(ByVal page As Integer)
        Dim dataArray(256) As Byte
        Dim temp As Integer
        Dim temp2 As Integer

        Application.DoEvents()
        uploadForm.lbVerify.Text = "Verify Pages (" + page.ToString + "/" + progTotalPages.ToString + ")"
        uploadForm.lbVerify.Refresh()

        ' Stale input is dropped so that old bytes are not taken as the reply to this command.
        COMport.DiscardInBuffer()
        COMport.Write("D")
        ' The page number goes out as four bytes, most significant first. For example, page 300 is
        ' sent as 0, 0, 1, 44.
        COMport.Write(Chr((page And &HFF000000) >> 24))
        COMport.Write(Chr((page And &HFF0000) >> 16))
        COMport.Write(Chr((page And &HFF00) >> 8))
        COMport.Write(Chr(page And &HFF))

        ' buffer is emptied so the loop below only ends when new data has been put into it.
        ' Nothing in this method fills it.
        buffer = "".ToCharArray
        temp = 0
        While (((New String(buffer)) = "") And (temp < 500))
            System.Threading.Thread.Sleep(10)
            temp += 1
            Me.Update()
        End While
        ' A reply other than RESPONSE_ACK, or running out of polls, ends verification of this
        ' page.
        If ((New String(buffer) <> RESPONSE_ACK) Or (temp = 500)) Then
            uploadForm.pbVerify.Image = My.Resources.cross
            uploadForm.pbDone.Image = My.Resources.cross
            uploadForm.lbVerify.Font = New Font(uploadForm.lbVerify.Font, uploadForm.lbVerify.Font.Strikeout And Not FontStyle.Bold)
            uploadForm.lbVerify.Refresh()
            uploadForm.btOK.Enabled = True
            Return False
        End If

        buffer = "".ToCharArray

        ' Setting this to 1 makes the port raise its data-received event after each byte instead
        ' of waiting for three.
        COMport.ReceivedBytesThreshold = 1

        temp = 0
        ' 344 Base64 characters are 86 groups of four, which decode to 258 bytes minus two padding
        ' bytes, giving 256 bytes.
        While ((buffer.Length < 344) And (temp < 500))
            System.Threading.Thread.Sleep(10)
            temp += 1
            Me.Update()
        End While

        If ((buffer.Length <> 344) Or (temp = 500)) Then
            uploadForm.pbVerify.Image = My.Resources.cross
            uploadForm.pbDone.Image = My.Resources.cross
            uploadForm.lbVerify.Font = New Font(uploadForm.lbVerify.Font, uploadForm.lbVerify.Font.Strikeout And Not FontStyle.Bold)
            uploadForm.lbVerify.Refresh()
            uploadForm.btOK.Enabled = True
            Return False
        End If

        ' The decoded array replaces the 257-element one declared above.
        dataArray = Convert.FromBase64CharArray(buffer, 0, 344)
        For temp2 = 0 To FlashPageSize - 1
            If (pageBuffer(temp2) <> dataArray(temp2)) Then
                uploadForm.pbVerify.Image = My.Resources.cross
                uploadForm.pbDone.Image = My.Resources.cross
                uploadForm.lbVerify.Font = New Font(uploadForm.lbVerify.Font, uploadForm.lbVerify.Font.Strikeout And Not FontStyle.Bold)
                uploadForm.lbVerify.Refresh()
                uploadForm.btOK.Enabled = True
                Return False
            End If
        Next

        ' The threshold goes back to 3 only when the page matches.
        COMport.ReceivedBytesThreshold = 3
        Return True
    End Function

    Private Sub btSaveSFD_Click(sender As System.Object, e As System.EventArgs) Handles btSaveSFD.Click
        Dim File As StreamWriter
        Dim i As Integer
        Dim TotalPages As Integer
        Dim FileSize As Integer
        Dim pageData(8192) As Byte
        Dim page As Integer
        Dim FileName As String
        Dim OutFilePath As String
        Dim row As DataGridViewRow
        Dim cursor As Integer

        Dim Temp As Integer
        Dim FS As FileStream

        ' The first file starts on the page right after the reserved table pages.
        TotalPages = ReservedPages

        dialogSave.FileName = projectName + ".sfd"
        dialogSave.Filter = "SPI Flash Data Files|*.sfd|All Files|*.*"
        If dialogSave.ShowDialog = DialogResult.OK Then
            saveForm.Visible = True
            progTotalPages = ReservedPages - 1
            ' Table bytes that no entry sets stay 0xFF, including byte 3 and bytes 12 to 15 of
            ' each entry.
            For i = 0 To 8192 - 1
                pageData(i) = &HFF
            Next
            ' Each entry holds the start page in bytes 0 and 1 and the type in byte 2. For
            ' example, with 2 reserved pages and a first file of 3 pages, entry 0 starts at page 2
            ' and entry 1 at page 5.
            For Each row In gvFileList.Rows
                pageData(cursor) = (TotalPages And &HFF00) >> 8
                pageData(cursor + 1) = (TotalPages And &HFF)
                TotalPages = TotalPages + CInt(row.Cells.Item("Pages").Value)
                progTotalPages = progTotalPages + CInt(row.Cells.Item("Pages").Value)
                pageData(cursor + 2) = CInt(row.Cells.Item("TypeNum").Value)
                FileName = row.Cells.Item("ID").Value
                ' The ID is padded with leading zeros to 16 characters, so "1A" becomes fourteen
                ' zeros followed by "1A".
                While FileName.Length < 16
                    FileName = "0" + FileName
                End While
                Select Case CInt(row.Cells.Item("TypeNum").Value)
                    Case FILETYPE_Binary
                        FileName += ".bin"
                    Case FILETYPE_Text
                        FileName += ".txt"
                    Case FILETYPE_TextResource
                        FileName += ".res"
                    Case FILETYPE_Image_RGB
                        FileName += ".rgb"
                    Case FILETYPE_Image_Mono_for_TFT, FILETYPE_Image_Mono
                        FileName += ".mono"
                    ' Type numbers 32 to 47 map to the extensions .c01 to .c16. For example, 32
                    ' gives ".c01".
                    Case 32 To 47
                        FileName += ".c" + (CInt(row.Cells.Item("TypeNum").Value) - 31).ToString("00")
                End Select

                FileSize = New FileInfo(tempPath + "/" + FileName).Length
                ' The file size is stored big-endian in bytes 4 to 7.
                pageData(cursor + 4) = (FileSize And &HFF000000) >> 24
                pageData(cursor + 5) = (FileSize And &HFF0000) >> 16
                pageData(cursor + 6) = (FileSize And &HFF00) >> 8
                pageData(cursor + 7) = (FileSize And &HFF)
                ' Usernote starts at byte 16, and only its first 16 characters fit inside its
                ' entry.
                For i = 0 To Math.Min(row.Cells.Item("Usernote").Value.ToString.Length, 16) - 1
                    pageData(cursor + i + 16) = Asc(row.Cells.Item("Usernote").Value.ToString.Substring(i, 1))
                Next i
                Select Case CInt(row.Cells.Item("TypeNum").Value)
                    Case FILETYPE_TextResource
                        ' A text resource keeps its Extra value as a 16-bit number in bytes 8 and
                        ' 9.
                        Temp = Val(row.Cells.Item("Extra").Value)
                        pageData(cursor + 8) = (Temp And &HFF00) >> 8
                        pageData(cursor + 9) = (Temp And &HFF)
                    Case FILETYPE_Image_RGB, FILETYPE_Image_Mono_for_TFT, FILETYPE_Image_Mono
                        Dim imageWidth As Integer
                        Dim imageHeight As Integer
                        Dim info As String = row.Cells.Item("Extra").Value

                        ' Extra holds "width,height". For example, "320,240" stores 01 40 in bytes
                        ' 8 and 9 and 00 F0 in bytes 10 and 11.
                        imageWidth = info.Substring(0, info.IndexOf(","))
                        imageHeight = info.Substring(info.IndexOf(",") + 1)

                        pageData(cursor + 8) = (imageWidth And &HFF00) >> 8
                        pageData(cursor + 9) = imageWidth And &HFF
                        pageData(cursor + 10) = (imageHeight And &HFF00) >> 8
                        pageData(cursor + 11) = imageHeight And &HFF
                End Select

                ' The 8192-byte table holds at most 256 entries of 32 bytes.
                cursor += 32
            Next
            File = New StreamWriter(dialogSave.FileName)
            File.WriteLine("// SPIflash filesystem image dump")
            File.WriteLine("//")
            File.Write("// Target chip: ")
            File.WriteLine(cbDevices.SelectedItem)
            File.WriteLine()
            ' The number written is the index of the last page used by the image.
            File.WriteLine(TotalPages - 1)
            ' Only ReservedPages pages of the table are written. Each one is copied through
            ' pageBuffer.
            For page = 0 To ReservedPages - 1
                For i = 0 To FlashPageSize - 1
                    pageBuffer(i) = pageData((i + (page * FlashPageSize)))
                Next
                File.WriteLine(Convert.ToBase64String(pageBuffer, 0, FlashPageSize))
            Next

            For Each row In gvFileList.Rows
                FileName = row.Cells.Item("ID").Value
                While FileName.Length < 16
                    FileName = "0" + FileName
                End While
                Select Case CInt(row.Cells.Item("TypeNum").Value)
                    Case FILETYPE_Binary
                        FileName += ".bin"
                    Case FILETYPE_Text
                        FileName += ".txt"
                    Case FILETYPE_TextResource
                        FileName += ".res"
                    Case FILETYPE_Image_RGB
                        FileName += ".rgb"
                    Case FILETYPE_Image_Mono_for_TFT, FILETYPE_Image_Mono
                        FileName += ".mono"
                    Case 32 To 47
                        FileName += ".c" + (CInt(row.Cells.Item("TypeNum").Value) - 31).ToString("00")
                End Select

                OutFilePath = tempPath + "\" + FileName

                ' The file is read one page at a time. A short final chunk is padded with 0xFF,
                ' and the loop stops after any read shorter than a page. A file whose size is an
                ' exact multiple of the page size ends on a read of 0 bytes, which writes no line.
                FS = New FileStream(OutFilePath, FileMode.Open, FileAccess.Read)
                FileSize = 0
                Temp = FlashPageSize
                While Temp = FlashPageSize
                    Temp = FS.Read(pageBuffer, 0, FlashPageSize)

                    If Not (Temp = 0) Then
                        FileSize += Temp
                        If Temp < FlashPageSize Then
                            For X As Integer = Temp To FlashPageSize - 1
                                pageBuffer(X) = &HFF
                            Next
                        End If
                        File.WriteLine(Convert.ToBase64String(pageBuffer, 0, FlashPageSize))
                    End If
                End While
                FS.Close()
            Next

            File.Close()
            saveForm.Visible = False
        End If
    End Sub

    Private Sub COMport_ErrorReceived(sender As System.Object, e As System.IO.Ports.SerialErrorReceivedEventArgs) Handles COMport.ErrorReceived
        ' Shows the kind of serial error that was reported.
        MsgBox("COM ERROR!" + e.EventType.ToString)
    End Sub
End Class
