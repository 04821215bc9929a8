Imports System.IO

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    '----------------------list view events---------------------------

    Private Sub gvFileList_RowsAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowsAddedEventArgs) Handles gvFileList.RowsAdded
        If gvFileList.RowCount > 0 Then
            btDeleteAll.Enabled = True
            btSave.Enabled = True
            btContent.Enabled = True
            btSaveSFD.Enabled = True
            ' Upload also needs a connection. This handler only enables it and never turns it off.
            If connected Then
                btUpload.Enabled = True
            End If
        End If
    End Sub

    Private Sub gvFileList_RowsRemoved(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowsRemovedEventArgs) Handles gvFileList.RowsRemoved

        ' Buttons are turned off only once the list is empty. Delete-selected is otherwise left to
        ' the selection handler.
        If gvFileList.RowCount() = 0 Then
            btDeleteAll.Enabled = False
            btDeleteSelected.Enabled = False
            btSave.Enabled = False
            btSaveSFD.Enabled = False
            btContent.Enabled = False
            tbPreview.Visible = False
            pbPreview.Visible = False
            btUpload.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' This also runs when the preview box is ticked or cleared, so the preview appears, refreshes
    ''' or hides at once.
    ''' </summary>
    Private Sub gvFileList_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles gvFileList.SelectionChanged, cbPreview.CheckedChanged
        'only one can be selected at time, so call 0.
        If gvFileList.SelectedRows.Count = 0 Then

            btDeleteSelected.Enabled = False

        Else

            btDeleteSelected.Enabled = True

            ' The selection is expected to hold a single row, so only row 0 is used.
            ' Mono selects a first row before Rows.Add has filled its cells: nothing to preview yet.
            If cbPreview.Checked AndAlso gvFileList.SelectedRows(0).Cells("ID").Value IsNot Nothing Then
                Dim pID As String
                pID = gvFileList.Rows(gvFileList.SelectedRows(0).Index).Cells.Item("ID").Value

                'If the ID is less than 16 characters long we buffer it at the front with zeros
                Do While pID.Length < 16
                    pID = "0" & pID
                Loop

                Select Case CInt(gvFileList.Rows(gvFileList.SelectedRows(0).Index).Cells.Item("TypeNum").Value)

                    Case FILETYPE_Text 'TXT
                        tbPreview.Visible = True
                        pbPreview.Visible = False
                        tbPreview.Text = My.Computer.FileSystem.ReadAllText(tempPath & "/" & pID & ".txt")
                    Case FILETYPE_TextResource 'RES
                        Dim input As IO.FileStream

                        tbPreview.Visible = True
                        pbPreview.Visible = False

                        input = New FileStream(tempPath & "/" & pID & ".res", FileMode.Open)

                        Dim b1, b2 As Byte
                        Dim size, i, j As Integer

                        ' The header is a big-endian 16-bit line count. Bytes 01 02 give 258.
                        b1 = input.ReadByte()
                        b2 = input.ReadByte()
                        size = (CInt(b1) << 8) + b2
                        tbPreview.Text = "Number of lines: " & size.ToString() & vbNewLine

                        ' VB arrays declared with (size) hold size+1 entries; only 0 to size-1 are
                        ' filled.
                        Dim ipos(size), ilen(size) As Integer
                        Dim tstrs(size) As String

                        ' After the count come one position and one length per line, each a
                        ' big-endian 16-bit value.
                        For i = 0 To size - 1
                            b1 = input.ReadByte()
                            b2 = input.ReadByte()
                            ipos(i) = (CInt(b1) << 8) + b2

                            b1 = input.ReadByte()
                            b2 = input.ReadByte()
                            ilen(i) = (CInt(b1) << 8) + b2

                        Next

                        ' The string bytes follow the table back to back in line order. Each line
                        ' is read for exactly its length, one character per byte.
                        For i = 0 To size - 1
                            Dim tstr As String = ""
                            For j = 0 To ilen(i) - 1
                                b1 = input.ReadByte()
                                tstr = tstr & Chr(b1)
                            Next
                            tstrs(i) = tstr
                        Next

                        For i = 0 To size - 1
                            tbPreview.Text = tbPreview.Text & i.ToString("00000") & " : " & tstrs(i) & vbNewLine
                        Next
                        input.Close()

                    Case FILETYPE_Image_RGB ' RGB
                        Dim read16_1, read16_2 As Byte
                        Dim red, green, blue As Integer
                        Dim input As IO.FileStream
                        Dim imgwidth, imgheight As Integer
                        Dim i, j As Integer
                        Dim bitmapColor16 As Int32
                        Dim fileParams As String
                        Dim newImage As Bitmap

                        tbPreview.Visible = False
                        pbPreview.Visible = True

                        'extract width and height
                        fileParams = CStr(gvFileList.Rows(gvFileList.SelectedRows(0).Index).Cells.Item("Extra").Value)
                        imgwidth = CInt(fileParams.Substring(0, fileParams.IndexOf(",")))
                        imgheight = CInt(fileParams.Substring(fileParams.IndexOf(",") + 1))

                        'create new bitmap
                        newImage = New Bitmap(imgwidth, imgheight)

                        'open the rgb file.
                        input = New FileStream(tempPath & "/" & pID & ".rgb", FileMode.Open)

                        'read the rest of the file colums into pixels
                        For j = 0 To imgheight - 1
                            For i = 0 To imgwidth - 1

                                read16_1 = input.ReadByte
                                read16_2 = input.ReadByte
                                ' Pixels are 16-bit big-endian, high byte first. Bytes F8 00 give
                                ' 63488, which is pure red.
                                bitmapColor16 = (CInt(read16_1) << 8) + read16_2
                                ' The masks split 5-6-5 bits and shift each field to the top of a
                                ' byte, so 0xFFFF gives 248, 252, 248, not 255, 255, 255.
                                red = (bitmapColor16 And 63488) >> 8
                                green = (bitmapColor16 And 2016) >> 3
                                blue = (bitmapColor16 And 31) << 3

                                newImage.SetPixel(i, j, Color.FromArgb(red, green, blue))

                            Next
                        Next

                        ' Only an image smaller in both directions is shown at its own size;
                        ' anything else is scaled to fit the box.
                        If imgwidth < pbPreview.Width And imgheight < pbPreview.Height Then
                            pbPreview.SizeMode = PictureBoxSizeMode.CenterImage
                        Else
                            pbPreview.SizeMode = PictureBoxSizeMode.Zoom
                        End If

                        ' The picture of the previous preview is released before it is replaced.
                        If pbPreview.Image IsNot Nothing Then pbPreview.Image.Dispose()
                        pbPreview.Image = newImage

                        input.Close()

                    Case FILETYPE_Image_Mono_for_TFT ' MRAW

                        Dim read8 As Byte
                        Dim t As Integer
                        Dim input As IO.FileStream
                        Dim imgwidth, imgheight As Integer
                        Dim j, i As Integer
                        Dim fileParams As String
                        Dim newImage As Bitmap

                        'select the next byte to read
                        read8 = 0
                        'position counter
                        t = 7
                        'show pbpreview
                        tbPreview.Visible = False
                        pbPreview.Visible = True

                        'extract width and height
                        fileParams = CStr(gvFileList.Rows(gvFileList.SelectedRows(0).Index).Cells.Item("Extra").Value)
                        imgwidth = CInt(fileParams.Substring(0, fileParams.IndexOf(",")))
                        imgheight = CInt(fileParams.Substring(fileParams.IndexOf(",") + 1))

                        'create new bitmap
                        newImage = New Bitmap(imgwidth, imgheight)

                        'open the mono file.
                        input = New FileStream(tempPath & "/" & pID & ".mono", FileMode.Open)

                        'read the first byte
                        read8 = input.ReadByte

                        'cycle through the lines of y
                        For j = 0 To imgheight - 1
                            'cycle through the rows of x
                            For i = 0 To imgwidth - 1
                                'check to see if the selected bit is 0?
                                If (read8 And (1 << t)) = 0 Then
                                    'if it is, set the pixel background colour
                                    newImage.SetPixel(i, j, pbPreview.BackColor)
                                Else
                                    'else it is set so put a black pixel
                                    newImage.SetPixel(i, j, Color.Black)
                                End If

                                'decrement our pointer position
                                t = t - 1

                                'if less than 0 then reset pointer and get the next byte
                                If t < 0 Then
                                    t = 7
                                    ' When the bits outrun the file, the last byte is kept and
                                    ' reused rather than reading past the end.
                                    If input.Position <> input.Length Then
                                        read8 = input.ReadByte()
                                    End If
                                End If

                            Next
                        Next

                        If imgwidth < pbPreview.Width And imgheight < pbPreview.Height Then
                            pbPreview.SizeMode = PictureBoxSizeMode.CenterImage
                        Else
                            pbPreview.SizeMode = PictureBoxSizeMode.Zoom
                        End If

                        If pbPreview.Image IsNot Nothing Then pbPreview.Image.Dispose()
                        pbPreview.Image = newImage

                        input.Close()
                    Case FILETYPE_Image_Mono ' MRAWV

                        Dim read8 As Byte
                        Dim input As IO.FileStream
                        Dim imgwidth, imgheight As Integer
                        Dim j, i, p As Integer
                        Dim fileParams As String
                        Dim newImage As Bitmap

                        'select the next byte to read
                        read8 = 0

                        'show pbpreview
                        tbPreview.Visible = False
                        pbPreview.Visible = True

                        'extract width and height
                        fileParams = CStr(gvFileList.Rows(gvFileList.SelectedRows(0).Index).Cells.Item("Extra").Value)
                        imgwidth = CInt(fileParams.Substring(0, fileParams.IndexOf(",")))
                        imgheight = CInt(fileParams.Substring(fileParams.IndexOf(",") + 1))

                        'create new bitmap
                        newImage = New Bitmap(imgwidth, imgheight)

                        'open the mono file.
                        input = New FileStream(tempPath & "/" & pID & ".mono", FileMode.Open)

                        'cycle through the lines of y, eight at a time
                        For j = 0 To CInt(Math.Floor(imgheight / 8) * 8) - 1 Step 8
                            'cycle through the rows of x
                            For i = 0 To imgwidth - 1
                                'read a byte from file
                                read8 = input.ReadByte

                                For p = 0 To 7
                                    'check to see if the selected bit is 0?
                                    If (read8 And (1 << p)) = 0 Then
                                        'if it is, set the pixel background colour
                                        newImage.SetPixel(i, j + p, pbPreview.BackColor)
                                    Else
                                        'else it is set so put a black pixel
                                        newImage.SetPixel(i, j + p, Color.Black)
                                    End If
                                Next
                            Next
                        Next

                        'if imgheight isn't exactly divisible by 8 then rest of the lines may have been cut off
                        If imgheight Mod 8 <> 0 Then
                            For i = 0 To imgwidth - 1
                                read8 = input.ReadByte

                                For p = 0 To imgheight Mod 8 - 1
                                    'check to see if the selected bit is 0?
                                    If (read8 And (1 << p)) = 0 Then
                                        'if it is, set the pixel background colour
                                        newImage.SetPixel(i, CInt(Math.Floor(imgheight / 8) * 8) + p, pbPreview.BackColor)
                                    Else
                                        'else it is set so put a black pixel
                                        newImage.SetPixel(i, CInt(Math.Floor(imgheight / 8) * 8) + p, Color.Black)
                                    End If
                                Next
                            Next
                        End If

                        If imgwidth < pbPreview.Width And imgheight < pbPreview.Height Then
                            pbPreview.SizeMode = PictureBoxSizeMode.CenterImage
                        Else
                            pbPreview.SizeMode = PictureBoxSizeMode.Zoom
                        End If

                        If pbPreview.Image IsNot Nothing Then pbPreview.Image.Dispose()
                        pbPreview.Image = newImage

                        input.Close()


                    ' Unknown types hide both preview controls so an earlier preview does not stay
                    ' on screen.
                    Case Else
                        tbPreview.Visible = False
                        pbPreview.Visible = False

                End Select

            Else
                ' With preview off, both preview controls are hidden, but the delete button still
                ' follows the selection.
                tbPreview.Visible = False
                pbPreview.Visible = False
            End If
        End If

    End Sub


End Class
