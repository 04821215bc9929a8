' Writes a set of files to a device over COMport. btUpload_Click builds a table of per-file
' entries (start page, type, length, size fields and note) in tagHeaders, and has the device erase
' with a "C" command. It then sends that table as pages 0 to ReservedPages - 1, followed by each
' file's contents in the pages after it. uploadPage sends whatever is in the shared pageBuffer to
' one page number, so the caller must fill pageBuffer before each call. Each exchange clears
' buffer, writes to the port and polls buffer until it is non-empty or a counter runs out, and
' treats any reply but RESPONSE_ACK as failure.
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Bytes per flash page: the unit read from each file, copied from tagHeaders for each header
    ''' page and sent by uploadPage.
    ''' </summary>
    Private Const FlashPageSize As Integer = 256
    ''' <summary>
    ''' Reply expected after the erase command, each upload command, each data chunk and each
    ''' checksum.
    ''' </summary>
    Private Const RESPONSE_ACK As String = "ACK"

    ''' <summary>
    ''' Runs the whole upload synchronously on the UI thread, so Update, Refresh and DoEvents calls
    ''' keep uploadForm drawn between steps. Steps run in a fixed order: build the header table,
    ''' erase, write header pages, then write file pages. A failure in any step returns at once and
    ''' leaves the later steps undone.
    ''' </summary>
    Private Sub btUpload_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btUpload.Click
        If UploadDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
            Me.Visible = False
            Dim verifyAfterUpload As Boolean = UploadDialog.cbVerify.Checked
            ' Ends as the index of the last page written and is used as the total in uploadPage's
            ' label. Example: with files of 3 and 2 pages it becomes ReservedPages + 4, which is
            ' the second file's last page.
            progTotalPages = ReservedPages - 1

            ' Unused header bytes stay 0xFF. Each file's entry starts at ptr, with start page in
            ' bytes 0-1, type in 2, length in 4-7, size fields in 8-11 and note in 16-31,
            ' multi-byte values high byte first. Because entries are ReservedPages bytes apart,
            ' ReservedPages must be at least 32 for the note to stay inside its entry.
            Dim tagHeaders(8192) As Byte
            For i As Integer = 0 To 8192 - 1 Step 1
                tagHeaders(i) = &HFF

            Next
            Dim ptr As Integer = 0
            ' File data starts right after the header pages, and each file starts where the
            ' previous one's Pages count ends.
            Dim currPage As Integer = ReservedPages
            For Each row As DataGridViewRow In gvFileList.Rows
                ' Only the low 16 bits of the start page are stored.
                tagHeaders(ptr) = CByte((currPage And &HFF00&) >> 8)
                tagHeaders(ptr + 1) = CByte(currPage And &HFF&)
                currPage += CInt(row.Cells("Pages").Value)
                progTotalPages += CInt(row.Cells("Pages").Value)
                tagHeaders(ptr + 2) = CInt(row.Cells("TypeNum").Value)

                'ID field

                Dim strID As String = row.Cells("ID").Value
                ' The name is the ID left-padded with zeros to 16 characters, plus an extension
                ' chosen by type. Types not listed get no extension. The upload loop below must
                ' build the same name, because it opens the file by it.
                While strID.Length < 16
                    strID = "0" & strID
                End While
                Select Case CInt(row.Cells("TypeNum").Value)
                    Case FILETYPE_Binary
                        strID += ".bin"
                        Exit Select
                    Case FILETYPE_Text
                        strID += ".txt"
                        Exit Select
                    Case FILETYPE_TextResource
                        strID += ".res"
                        Exit Select
                    Case FILETYPE_Image_RGB
                        strID += ".rgb"
                        Exit Select
                    Case FILETYPE_Image_Mono_for_TFT, FILETYPE_Image_Mono
                        strID += ".mono"
                        Exit Select
                    ' Types 32 to 47 map to .c01 to .c16; for example, type 35 gives .c04.
                    Case 32 To 47 'Codeform
                        strID = strID & ".c" & (CInt(row.Cells("TypeNum").Value) - 31).ToString("00")
                End Select
                'Page file size fields
                Dim fileLength As Integer = New IO.FileInfo(tempPath & "/" & strID).Length

                ' Example: a length of 70000 (0x00011170) is stored as 00 01 11 70.
                tagHeaders(ptr + 4) = (fileLength And &HFF000000) >> 24
                tagHeaders(ptr + 5) = (fileLength And &HFF0000) >> 16
                tagHeaders(ptr + 6) = (fileLength And &HFF00) >> 8
                tagHeaders(ptr + 7) = (fileLength And &HFF)

                'Page username notes field

                For i As Integer = 0 To Math.Min(row.Cells("Usernote").Value.ToString.Length, 16) - 1 Step 1
                    ' The note starts at entry offset 16, one byte per character from Asc.
                    ' Only its first 16 characters fit in the entry.
                    tagHeaders(ptr + 16 + i) = Asc(row.Cells("Usernote").Value.ToString.Substring(i, 1))
                Next

                ' Bytes 8-11 depend on type; other types leave them 0xFF.
                Select Case CInt(row.Cells("TypeNum").Value)
                    Case FILETYPE_TextResource
                        ' Val reads the leading number in Extra, and it is stored as 16 bits in
                        ' bytes 8-9.
                        Dim sizex As Integer = Val(row.Cells("Extra").Value)
                        tagHeaders(ptr + 8) = (sizex And &HFF00) >> 8
                        tagHeaders(ptr + 9) = (sizex And &HFF)
                    Case FILETYPE_Image_RGB, FILETYPE_Image_Mono_for_TFT, FILETYPE_Image_Mono
                        Dim bstring As String = row.Cells("Extra").Value

                        ' Extra holds "width,height"; for example, "128,64" gives bytes 8-11 = 00
                        ' 80 00 40. If there is no comma, IndexOf returns -1 and Substring throws.
                        Dim sizex As Integer = bstring.Substring(0, bstring.IndexOf(","))
                        Dim sizey As Integer = bstring.Substring(bstring.IndexOf(",") + 1)
                        tagHeaders(ptr + 8) = (sizex And &HFF00) >> 8
                        tagHeaders(ptr + 9) = (sizex And &HFF)
                        tagHeaders(ptr + 10) = (sizey And &HFF00) >> 8
                        tagHeaders(ptr + 11) = (sizey And &HFF)
                End Select
                ' The entry stride uses the same constant that counts header pages.
                ptr += ReservedPages
            Next
            ' The SerialPort raises DataReceived only once at least three bytes are waiting, which
            ' is the length of RESPONSE_ACK.
            COMport.ReceivedBytesThreshold = 3
            uploadForm.Visible = True
            uploadForm.lbUpload.Text = "Upload Pages"
            uploadForm.lbVerify.Text = "Verify Pages"
            uploadForm.lbErase.Font = New Font(uploadForm.lbErase.Font, uploadForm.lbErase.Font.Strikeout And (Not FontStyle.Bold))
            uploadForm.lbUpload.Font = New Font(uploadForm.lbUpload.Font, uploadForm.lbUpload.Font.Strikeout And (Not FontStyle.Bold))
            uploadForm.lbVerify.Font = New Font(uploadForm.lbVerify.Font, uploadForm.lbVerify.Font.Strikeout And (Not FontStyle.Bold))
            uploadForm.lbDone.Font = New Font(uploadForm.lbDone.Font, uploadForm.lbDone.Font.Strikeout And (Not FontStyle.Bold))
            ' Every step starts blank. The current, check and cross images later mark it as in
            ' progress, done or failed.
            uploadForm.pbErase.Image = My.Resources.blank
            uploadForm.pbUpload.Image = My.Resources.blank
            ' Without verification, the verify step is greyed out instead of being shown as
            ' pending.
            If verifyAfterUpload Then
                uploadForm.pbVerify.Image = My.Resources.blank
                uploadForm.pbVerify.BackColor = Color.White
                uploadForm.lbVerify.Enabled = True
            Else
                uploadForm.pbVerify.Image = Nothing
                uploadForm.pbVerify.BackColor = Color.FromKnownColor(KnownColor.Control)
                uploadForm.lbVerify.Enabled = False
            End If
            uploadForm.pbDone.Image = My.Resources.blank
            uploadForm.lbDone.Font = New Font(uploadForm.lbDone.Font, uploadForm.lbDone.Font.Strikeout And (Not FontStyle.Bold))
            uploadForm.Update()
            Application.DoEvents()

            'Erasing
            buffer = ""
            uploadForm.pbErase.Image = My.Resources.current
            uploadForm.lbErase.Font = New Font(uploadForm.lbErase.Font, uploadForm.lbErase.Font.Strikeout Or FontStyle.Bold)
            uploadForm.Update()
            ' Erase command. Clearing buffer just before it means only a reply to this command
            ' ends the wait below.
            COMport.Write("C")

            Dim erasetime As Integer = 0
            ' Polls every 100 ms for at most 10000 rounds (about 1000 s), and stops as soon as
            ' buffer holds anything.
            While ((buffer = "") And erasetime < 10000)
                Threading.Thread.Sleep(100)
                erasetime += 1
                Me.Update()
            End While
            ' A reply other than ACK, or running out of rounds, marks all four steps failed and
            ' enables btOK.
            If (Not (New String(buffer) = RESPONSE_ACK)) Or (erasetime = 10000) Then
                uploadForm.pbErase.Image = My.Resources.cross
                uploadForm.pbUpload.Image = My.Resources.cross
                uploadForm.pbVerify.Image = My.Resources.cross
                uploadForm.pbDone.Image = My.Resources.cross
                uploadForm.lbErase.Font = New Font(uploadForm.lbErase.Font, uploadForm.lbErase.Font.Strikeout And (Not FontStyle.Bold))
                uploadForm.lbErase.Refresh()
                uploadForm.btOK.Enabled = True
                Return
            End If
            uploadForm.pbErase.Image = My.Resources.check
            uploadForm.lbErase.Font = New Font(uploadForm.lbErase.Font, uploadForm.lbErase.Font.Strikeout And (Not FontStyle.Bold))
            uploadForm.lbErase.Refresh()

            uploadForm.pbUpload.Image = My.Resources.current
            uploadForm.lbUpload.Font = New Font(uploadForm.lbUpload.Font, uploadForm.lbUpload.Font.Strikeout Or FontStyle.Bold)
            ' Each page is verified right after it is written, so both steps show as in progress
            ' together.
            If verifyAfterUpload Then
                uploadForm.pbVerify.Image = My.Resources.current
                uploadForm.lbVerify.Font = New Font(uploadForm.lbVerify.Font, uploadForm.lbVerify.Font.Strikeout Or FontStyle.Bold)
            End If
            uploadForm.Update()

            'Upload 1st 32 pages
            For p As Integer = 0 To ReservedPages - 1 Step 1
                For i As Integer = 0 To FlashPageSize - 1 Step 1
                    ' Header page p is bytes p*256 to p*256+255 of tagHeaders.
                    pageBuffer(i) = tagHeaders(i + (p * FlashPageSize))
                Next


                ' uploadPage has already shown the failure on uploadForm, so the caller only
                ' stops.
                If uploadPage(p) = False Then
                    Return
                End If
                uploadForm.Refresh()

                If verifyAfterUpload = True Then
                    If verifyPage(p) = False Then
                        Return
                    End If
                End If
            Next

            ' Must start where currPage started so that file pages land where the header entries
            ' say.
            Dim currPageWrite As Integer = ReservedPages

            'Upload pages
            For Each row As DataGridViewRow In gvFileList.Rows
                Dim strID As String = row.Cells("ID").Value
                While strID.Length < 16
                    strID = "0" & strID
                End While
                Select Case CInt(row.Cells("TypeNum").Value)
                    Case FILETYPE_Binary
                        strID += ".bin"
                        Exit Select
                    Case FILETYPE_Text
                        strID += ".txt"
                        Exit Select
                    Case FILETYPE_TextResource
                        strID += ".res"
                        Exit Select
                    Case FILETYPE_Image_RGB
                        strID += ".rgb"
                        Exit Select
                    Case FILETYPE_Image_Mono_for_TFT, FILETYPE_Image_Mono
                        strID += ".mono"
                        Exit Select
                    Case 32 To 47 'Codeform
                        strID = strID & ".c" & (CInt(row.Cells("TypeNum").Value) - 31).ToString("00")
                End Select
                Dim fs As New IO.FileStream(tempPath & "\" & strID, IO.FileMode.Open, IO.FileAccess.Read)

                Dim totalBytes As Integer = 0


                Dim bytesRead As Integer = FlashPageSize
                ' Reads one page at a time; a full read keeps looping, while a short or empty read
                ' ends the loop. Example: 600 bytes reads 256, 256, 88 and writes three pages, 512
                ' bytes reads 256, 256, 0 and writes two, and an empty file writes none.
                While (bytesRead = FlashPageSize)
                    bytesRead = fs.Read(pageBuffer, 0, FlashPageSize)

                    If bytesRead <> 0 Then
                        totalBytes += bytesRead

                        ' Pads the tail of the last page with 0xFF, the same filler as unused
                        ' header bytes, before the checksum is taken.
                        If bytesRead < FlashPageSize Then
                            For i As Integer = bytesRead To FlashPageSize - 1 Step 1
                                pageBuffer(i) = &HFF

                            Next
                        End If
                        ' The stream is closed before each early return so the file is not left
                        ' open.
                        If uploadPage(currPageWrite) = False Then
                            fs.Close()
                            Return
                        End If
                        uploadForm.Refresh()

                        If verifyAfterUpload = True Then
                            If verifyPage(currPageWrite) = False Then
                                fs.Close()
                                Return
                            End If
                        End If
                        ' Advances only for pages actually sent, so a file takes ceiling(length /
                        ' 256) pages. Its header start page matches only if the Pages column gives
                        ' that same count.
                        currPageWrite += 1


                    End If

                End While

                fs.Close()
            Next

            'All data uploaded, now finishing

            uploadForm.lbUpload.Font = New Font(uploadForm.lbUpload.Font, uploadForm.lbUpload.Font.Strikeout And (Not FontStyle.Bold))
            uploadForm.lbUpload.Text = "Upload Pages"
            uploadForm.lbUpload.Refresh()
            ' Reached only after every page was written and, when chosen, verified.
            uploadForm.pbUpload.Image = My.Resources.check
            If verifyAfterUpload = True Then
                uploadForm.lbVerify.Font = New Font(uploadForm.lbVerify.Font, uploadForm.lbVerify.Font.Strikeout And (Not FontStyle.Bold))
                uploadForm.lbVerify.Text = "Verify Pages"
                uploadForm.lbVerify.Refresh()
                uploadForm.pbVerify.Image = My.Resources.check
            End If
            uploadForm.pbDone.Image = My.Resources.check
            uploadForm.lbDone.Font = New Font(uploadForm.lbDone.Font, uploadForm.lbDone.Font.Strikeout Or FontStyle.Bold)

            uploadForm.btOK.Enabled = True
        End If


    End Sub

    ''' <summary>
    ''' Sends pageBuffer as page number page in three acknowledged exchanges: "U" with the page
    ''' number, the data in chunks of ReservedPages bytes, then a one-byte checksum. Returns True
    ''' only when every reply is ACK within its time limit. Otherwise it marks upload, verify and
    ''' done as failed on uploadForm, enables btOK and returns False.
    ''' </summary>
    Private Function uploadPage(page As Integer)
        uploadForm.lbUpload.Text = "Upload Pages (" & page.ToString & "/" & progTotalPages.ToString & ")"
        uploadForm.lbUpload.Refresh()
        Application.DoEvents()

        'Build page checksum

        Dim checksum As Long = 0

        ' Sum of the 256 bytes, of which only the low byte is sent. Example: a page of all 0xFF
        ' sums to 65280 (0xFF00), so 0x00 is sent.
        For i As Integer = 0 To FlashPageSize - 1 Step 1
            checksum += pageBuffer(i)
        Next

        'Send Upload command
        buffer = ""
        COMport.Write("U")
        'Send page number
        COMport.Write(Chr((page And &HFF000000) >> 24))
        COMport.Write(Chr((page And &HFF0000) >> 16))
        COMport.Write(Chr((page And &HFF00) >> 8))
        COMport.Write(Chr(page And &HFF))
        'Wait for ack
        Dim cmdwaittime As Integer = 0

        ' Up to 500 polls of 10 ms, about 5 s.
        While ((buffer = "") And (cmdwaittime < 500))
            Threading.Thread.Sleep(10)
            cmdwaittime += 1
            Me.Update()
        End While
        ' Failure here means nothing of this page was sent, so the data loop is skipped.
        If (Not (New String(buffer) = RESPONSE_ACK)) Or (cmdwaittime = 500) Then
            uploadForm.pbUpload.Image = My.Resources.cross
            uploadForm.pbVerify.Image = My.Resources.cross
            uploadForm.pbDone.Image = My.Resources.cross
            uploadForm.lbUpload.Font = New Font(uploadForm.lbUpload.Font, uploadForm.lbUpload.Font.Strikeout And (Not FontStyle.Bold))
            uploadForm.lbUpload.Refresh()
            uploadForm.btOK.Enabled = True
            Return False
        End If

        ' Each chunk waits for its own ACK. ReservedPages must divide 256 so that i2 + i stays
        ' inside the page.
        For i2 As Integer = 0 To FlashPageSize - 1 Step ReservedPages
            buffer = ""
            For i As Integer = 0 To ReservedPages - 1 Step 1
                COMport.Write(Chr(pageBuffer(i2 + i)))

            Next

            Dim waittime As Integer = 0
            ' Up to 5000 polls of 1 ms; unlike the other waits, this one does not call Me.Update.
            While (buffer.Length = 0 And (waittime < 5000))
                Threading.Thread.Sleep(1)
                waittime += 1
            End While
            If (Not (New String(buffer) = RESPONSE_ACK)) Or (waittime = 5000) Then
                uploadForm.pbUpload.Image = My.Resources.cross
                uploadForm.pbVerify.Image = My.Resources.cross
                uploadForm.pbDone.Image = My.Resources.cross
                uploadForm.lbUpload.Font = New Font(uploadForm.lbUpload.Font, uploadForm.lbUpload.Font.Strikeout And (Not FontStyle.Bold))
                uploadForm.lbUpload.Refresh()
                uploadForm.btOK.Enabled = True
                Return False
            End If

        Next

        'Send checksum
        buffer = ""
        ' Clearing buffer first means the checksum's reply is not confused with the last chunk's
        ' ACK.
        COMport.Write(Chr(checksum And &HFF))
        Dim chkWaitTime As Integer = 0

        While ((buffer.Length = 0) And (chkWaitTime < 500))
            Threading.Thread.Sleep(10)
            chkWaitTime += 1
            Me.Update()
        End While

        ' A timeout and a wrong reply are checked separately but lead to the same failure display.
        If chkWaitTime = 500 Then
            uploadForm.pbUpload.Image = My.Resources.cross
            uploadForm.pbVerify.Image = My.Resources.cross
            uploadForm.pbDone.Image = My.Resources.cross
            uploadForm.lbUpload.Font = New Font(uploadForm.lbUpload.Font, uploadForm.lbUpload.Font.Strikeout And (Not FontStyle.Bold))
            uploadForm.lbUpload.Refresh()
            uploadForm.btOK.Enabled = True
            Return False
        End If
        If Not (New String(buffer) = RESPONSE_ACK) Then
            uploadForm.pbUpload.Image = My.Resources.cross
            uploadForm.pbVerify.Image = My.Resources.cross
            uploadForm.pbDone.Image = My.Resources.cross
            uploadForm.lbUpload.Font = New Font(uploadForm.lbUpload.Font, uploadForm.lbUpload.Font.Strikeout And (Not FontStyle.Bold))
            uploadForm.lbUpload.Refresh()
            uploadForm.btOK.Enabled = True
            Return False
        End If
        Return True
    End Function



End Class
