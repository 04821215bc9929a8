' Builds a PDF report of the current data set using MigraDoc, driven by the button handler below.
' The handler first asks for options in GenerateDialog, makes sure projectName is set, and asks
' dialogSave for a target path. It then writes a summary table of every row in gvFileList, using
' file sizes taken from the stored files under tempPath. Depending on the dialog's checkboxes, it
' adds sections that show the text files, decode the string resource files, or rebuild three kinds
' of image file into temporary PNGs that the document links by path. Finally it renders and saves
' the PDF, can open it, and deletes every PNG in tempPath.
Imports System.IO
Imports IO = System.IO
Imports Ionic.Zip
Imports MigraDoc.DocumentObjectModel
Imports MigraDoc.DocumentObjectModel.Tables
Imports MigraDoc.Rendering
Partial Public Class Form1
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Runs the whole report in one pass. Each section re-reads gvFileList and opens the matching
    ''' file named from the row's ID. Any early Exit Sub happens before anything is written to disk.
    ''' </summary>
    Private Sub btContent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btContent.Click
        ' The options chosen here are read later through GenerateDialog's checkboxes, so the
        ' dialog's state must stay as the user left it until rendering.
        If GenerateDialog.ShowDialog() <> Windows.Forms.DialogResult.OK Then Exit Sub
        If projectName = "Untitled Project" Then
            Dim Str As String = "Untitled Project"
            ' The prompt repeats as long as the user leaves the default name. Cancel or an empty
            ' entry returns "", which ends the handler without producing a report.
            Do While Str = "Untitled Project"
                Str = InputBox("Please enter a project name", "Project Name", "Untitled Project")
            Loop
            If Str = "" Then Exit Sub
            projectName = Str
            ' The new name also becomes part of the window title, after the ProgTitle prefix.
            Me.Text = ProgTitle & projectName
        End If
        dialogSave.Filter = "PDF Files|*.pdf|All Files|*.*"
        dialogSave.FileName = projectName & ".pdf"
        ' The path chosen here is kept in dialogSave.FileName and used only at the end, when the
        ' rendered PDF is saved.
        If dialogSave.ShowDialog() <> Windows.Forms.DialogResult.OK Then Exit Sub

        Dim document As Document = New Document()
        Dim section As Section = document.AddSection()

        ' Every later style derives from Normal, so this sets Verdana 8pt as the base font for the
        ' whole document.
        Dim style As Style = document.Styles("Normal")
        style.Font.Name = "Verdana"
        style.Font.Size = 8

        style = document.Styles("Footer")
        ' The right-aligned tab stop at 16cm pushes the text after the tab ("Page n") to the right
        ' edge. The project name stays on the left.
        style.ParagraphFormat.AddTabStop("16cm", MigraDoc.DocumentObjectModel.TabAlignment.Right)
        style.ParagraphFormat.Borders.Top.Width = 0.5
        style.Font.Size = 8

        ' myHeader is based on Normal, so it keeps Verdana and only changes the size and weight.
        style = document.Styles.AddStyle("myHeader", "Normal")
        style.Font.Size = 18
        style.Font.Bold = True

        ' The footer is attached to the first section only. It holds the project name, then a tab,
        ' then the running page number.
        Dim para As Paragraph = section.Footers.Primary.AddParagraph()
        para.AddText(projectName)
        para.AddText(ControlChars.Tab & "Page ")
        para.AddPageField()

        ' This is the boxed, shaded, centred title banner at the top of the first page.
        para = section.AddParagraph()
        para.Style = "myHeader"
        para.Format.Borders.Width = 0.5
        para.Format.Borders.Color = Colors.Black
        para.Format.Borders.Distance = 5
        para.Format.Shading.Color = Colors.LightGray
        para.Format.Alignment = ParagraphAlignment.Center
        para.AddText("FlashUploader - " & projectName)

        ' The first of these two paragraphs stays empty and serves as a blank line between the
        ' banner and the caption.
        para = document.LastSection.AddParagraph()
        para = document.LastSection.AddParagraph()
        para.Format.Font.Color = Colors.Black
        para.AddText("Files in this DataSet:")

        Dim table As table
        Dim column As Column
        Dim row As row

        ' Summary table with five columns: ID, Type, Size, Note, Filename. The Courier New font
        ' makes the digits line up.
        table = document.LastSection.AddTable()
        table.Format.Font.Name = "Courier New"
        table.Borders.Width = 0.25
        table.Borders.Left.Width = 0.5
        table.Borders.Right.Width = 0.5

        column = table.AddColumn("0.8cm")
        column.Format.Alignment = ParagraphAlignment.Right

        column = table.AddColumn("2.5cm")
        column.Format.Alignment = ParagraphAlignment.Left

        column = table.AddColumn("2cm")
        column.Format.Alignment = ParagraphAlignment.Right

        column = table.AddColumn("3.2cm")
        column.Format.Alignment = ParagraphAlignment.Left

        column = table.AddColumn("7.8cm")
        column.Format.Alignment = ParagraphAlignment.Left

        ' HeadingFormat marks this black row as the table header, so MigraDoc repeats it at the
        ' top of each page the table spans.
        row = table.AddRow()
        row.Format.Alignment = ParagraphAlignment.Center
        row.Format.Font.Bold = True
        row.HeadingFormat = True
        row.Shading.Color = Colors.Black
        row.Format.Font.Color = Colors.White
        row.Cells(0).AddParagraph("ID")
        row.Cells(1).AddParagraph("Type")
        row.Cells(2).AddParagraph("Size")
        row.Cells(3).AddParagraph("Note")
        row.Cells(4).AddParagraph("Filename")
        row.Cells(4).Format.Alignment = ParagraphAlignment.Left


        Dim fullListRow As DataGridViewRow
        ' One table row per grid row, in grid order.
        For Each fullListRow In gvFileList.Rows
            row = table.AddRow()
            row.Format.Font.Bold = False
            row.HeadingFormat = False
            ' Rows are striped by ID value, not by position: odd IDs get Gainsboro and even IDs
            ' get white.
            If CInt(fullListRow.Cells(0).Value) Mod 2 = 1 Then row.Shading.Color = Colors.Gainsboro Else row.Shading.Color = Colors.White
            row.Format.Font.Color = Colors.Black
            row.Cells(0).AddParagraph(CStr(fullListRow.Cells("ID").Value))
            row.Cells(1).AddParagraph(CStr(fullListRow.Cells("Type").Value))
            ' Stored files are named by the ID left-padded with zeros to 16 characters, followed
            ' by a type-dependent extension. For example, ID "5" becomes "0000000000000005".
            Dim tempName As String = CStr(fullListRow.Cells("ID").Value)
            Do While tempName.Length < 16
                tempName = "0" & tempName
            Loop

            ' Picks the extension from the numeric type. The two mono image types share ".mono".
            ' For types 32 to 47 the extension is ".c" plus a two-digit index: 32 gives ".c01" and
            ' 47 gives ".c16". Any other type adds no extension.
            Select Case CInt(fullListRow.Cells("TypeNum").Value)
                Case FILETYPE_Binary : tempName &= ".bin"
                Case FILETYPE_Text : tempName &= ".txt"
                Case FILETYPE_TextResource : tempName &= ".res"
                Case FILETYPE_Image_RGB : tempName &= ".rgb"
                Case FILETYPE_Image_Mono_for_TFT To FILETYPE_Image_Mono : tempName &= ".mono"
                Case 32 To 47 : tempName &= ".c" & (CInt(fullListRow.Cells("TypeNum").Value) - 31).ToString("00")
            End Select


            ' The size column shows the stored file's length on disk, not a value from the grid,
            ' so the file must exist under tempPath.
            Dim fileInfo As New IO.FileInfo(tempPath & "/" & tempName)
            ' The custom format groups digits with spaces, so 1234567 is printed as "1 234 567".
            row.Cells(2).AddParagraph(fileInfo.Length.ToString("# ### ##0"))
            row.Cells(3).AddParagraph(CStr(fullListRow.Cells("Usernote").Value))
            row.Cells(4).AddParagraph(CStr(fullListRow.Cells("Filename").Value))
        Next

        para = document.LastSection.AddParagraph()
        para.Format.Font.Color = Colors.Black
        para.Format.Alignment = ParagraphAlignment.Right
        para.Format.Font.Size = 6
        para.AddText("All sizes are in bytes")


        ' The text section is added only when its option is ticked and at least one row has the
        ' text type. Otherwise no empty table is produced.
        If GenerateDialog.cbIncludeText.Checked = True Then
            Dim hasFiles As Boolean = False
            For Each fullListRow In gvFileList.Rows
                If CInt(fullListRow.Cells("TypeNum").Value) = FILETYPE_Text Then
                    hasFiles = True
                End If
            Next

            If hasFiles Then
                ' A new section starts a new page, so each content block begins on its own page.
                section = document.AddSection()
                para = document.LastSection.AddParagraph()
                para.Format.Font.Color = Colors.Black
                para.AddText("Contents of text file(s) in this DataSet:")

                ' Two-column table: the file ID and that file's lines.
                table = document.LastSection.AddTable()
                table.Format.Font.Name = "Courier New"
                table.Borders.Width = 0.25
                table.Borders.Left.Width = 0.5
                table.Borders.Right.Width = 0.5

                column = table.AddColumn("0.8cm")
                column.Format.Alignment = ParagraphAlignment.Right

                column = table.AddColumn("15.5cm")
                column.Format.Alignment = ParagraphAlignment.Left

                row = table.AddRow()
                row.Format.Alignment = ParagraphAlignment.Center
                row.Format.Font.Bold = True
                row.HeadingFormat = True
                row.Shading.Color = Colors.Black
                row.Format.Font.Color = Colors.White
                row.Cells(0).AddParagraph("ID")
                row.Cells(1).AddParagraph("Text")

                ' rowcount is shared across all text files in this table and is not reset when a
                ' new file starts.
                Dim rowcount As Integer = 0

                For Each fullListRow In gvFileList.Rows
                    If CInt(fullListRow.Cells("TypeNum").Value) = FILETYPE_Text Then
                        ' Each text file starts its own table row. The ID goes in the first cell,
                        ' and every line of the file becomes a separate paragraph in the second
                        ' cell.
                        row = table.AddRow()
                        row.Format.Font.Bold = False
                        row.HeadingFormat = False
                        row.Format.Font.Color = Colors.Black
                        row.Cells(0).AddParagraph(CStr(fullListRow.Cells("ID").Value))
                        Dim tempName As String = CStr(fullListRow.Cells("ID").Value)
                        Do While tempName.Length < 16
                            tempName = "0" & tempName
                        Loop

                        tempName &= ".txt"


                        ' The file is read line by line until the end of the stream. The reader is
                        ' closed after the last line.
                        Dim pText As StreamReader = New IO.StreamReader(tempPath & "/" & tempName)
                        Do Until pText.EndOfStream = True
                            row.Cells(1).AddParagraph(pText.ReadLine())
                            rowcount += 1

                            ' After 75 lines a new, empty-ID row is started, and later lines go
                            ' into that row. Because rowcount carries over between files, the
                            ' first split in a file can come earlier than its 75th line.
                            If rowcount = 75 Then
                                row = table.AddRow()
                                rowcount = 0
                            End If

                        Loop
                        pText.Close()
                    End If
                Next
            End If
        End If

        ' The resource section follows the same pattern as the text section. It appears only if
        ' the option is ticked and at least one resource-type row exists.
        If GenerateDialog.cbIncludeTextResource.Checked = True Then
            Dim hasFiles As Boolean = False
            For Each fullListRow In gvFileList.Rows
                If CInt(fullListRow.Cells("TypeNum").Value) = FILETYPE_TextResource Then
                    hasFiles = True
                End If
            Next

            If hasFiles Then
                section = document.AddSection()
                para = document.LastSection.AddParagraph()
                para.Format.Font.Color = Colors.Black
                ' The table has three columns: file ID, string index within the file, and the
                ' string itself.
                para.AddText("Contents of text resource file(s) in this DataSet: (FID = File ID, RID = Resource ID)")

                table = document.LastSection.AddTable()
                table.Format.Font.Name = "Courier New"
                table.Borders.Width = 0.25
                table.Borders.Left.Width = 0.5
                table.Borders.Right.Width = 0.5

                column = table.AddColumn("0.8cm")
                column.Format.Alignment = ParagraphAlignment.Right

                column = table.AddColumn("0.8cm")
                column.Format.Alignment = ParagraphAlignment.Right

                column = table.AddColumn("15.5cm")
                column.Format.Alignment = ParagraphAlignment.Left

                row = table.AddRow()
                row.Format.Alignment = ParagraphAlignment.Center
                row.Format.Font.Bold = True
                row.HeadingFormat = True
                row.Shading.Color = Colors.Black
                row.Format.Font.Color = Colors.White
                row.Cells(0).AddParagraph("FID")
                row.Cells(1).AddParagraph("RID")
                row.Cells(2).AddParagraph("String")

                ' As with text files, rowcount runs across all resource files in this table. Every
                ' 75 strings it opens a continuation row with the file ID cell left empty.
                Dim rowcount As Integer = 0

                For Each fullListRow In gvFileList.Rows
                    If CInt(fullListRow.Cells("TypeNum").Value) = FILETYPE_TextResource Then
                        row = table.AddRow()
                        row.Format.Font.Bold = False
                        row.HeadingFormat = False
                        row.Format.Font.Color = Colors.Black
                        row.Cells(0).AddParagraph(CStr(fullListRow.Cells("ID").Value))
                        Dim tempName As String = CStr(fullListRow.Cells("ID").Value)
                        Do While tempName.Length < 16
                            tempName = "0" & tempName
                        Loop

                        tempName &= ".res"

                        ' The resource file is read as raw bytes: a header, then a table of
                        ' entries, then the string bodies back to back.
                        Dim pText As FileStream = New IO.FileStream(tempPath & "/" & tempName, IO.FileMode.Open)
                        Dim temp1 As Byte = pText.ReadByte()
                        Dim temp2 As Byte = pText.ReadByte()
                        ' The first two bytes give the string count, high byte first. For example,
                        ' bytes 0x01 0x02 give (1 << 8) + 2 = 258 strings.
                        Dim strCount As Integer = (CInt(temp1) << 8) + temp2
                        Dim idStart(strCount), idLen(strCount) As Integer
                        Dim iii As Integer
                        Dim strTmp As String
                        Dim strRes(strCount) As String
                        Dim jjj As Integer

                        ' Each entry is four bytes: a 16-bit start value and a 16-bit length, both
                        ' high byte first. Only the lengths decide how many bytes are read below.
                        For iii = 0 To strCount - 1
                            temp1 = pText.ReadByte()
                            temp2 = pText.ReadByte()
                            idStart(iii) = (CInt(temp1) << 8) + temp2
                            temp1 = pText.ReadByte()
                            temp2 = pText.ReadByte()
                            idLen(iii) = (CInt(temp1) << 8) + temp2
                        Next

                        ' String bodies are read in entry order, consuming idLen(i) bytes for
                        ' string i. Each byte is mapped to one character with Chr.
                        For iii = 0 To strCount - 1
                            strTmp = ""
                            For jjj = 0 To idLen(iii) - 1
                                temp1 = pText.ReadByte()
                                strTmp &= Chr(temp1)
                            Next
                            strRes(iii) = strTmp
                        Next

                        ' The string's index is written as the RID, counting from 0, next to the
                        ' text. Both cells take one paragraph per string so the two columns stay
                        ' aligned.
                        For iii = 0 To strCount - 1
                            row.Cells(1).AddParagraph(iii.ToString())
                            row.Cells(2).AddParagraph(strRes(iii))
                            rowcount += 1

                            If rowcount = 75 Then
                                row = table.AddRow()
                                rowcount = 0
                            End If
                        Next
                        pText.Close()
                    End If
                Next
            End If
        End If

        ' The images option covers three separate sections: colour, mono for colour displays, and
        ' mono for monochrome displays. Each section appears only if its type occurs in the list.
        If GenerateDialog.cbIncludeImages.Checked Then
            Dim hasFiles As Boolean = False
            ' fCol counts images placed in the current section and picks the cell: even counts go
            ' left, odd counts go right. iPos is the current bit position used by the TFT mono
            ' decoder.
            Dim fCol As Integer = 0
            Dim iPos As Integer = 0
            For Each fullListRow In gvFileList.Rows
                If CInt(fullListRow.Cells("TypeNum").Value) = FILETYPE_Image_RGB Then
                    hasFiles = True
                End If
            Next

            If hasFiles Then

                section = document.AddSection()
                para = document.LastSection.AddParagraph()
                para.Format.Font.Color = Colors.Black
                para.AddText("Color images in this DataSet:")

                table = document.LastSection.AddTable()
                table.Format.Font.Name = "Courier New"
                table.Borders.Width = 0.25
                table.Borders.Left.Width = 0.5
                table.Borders.Right.Width = 0.5

                ' Two equal columns, so images are laid out two per row.
                column = table.AddColumn("8.55cm")
                column.Format.Alignment = ParagraphAlignment.Left

                column = table.AddColumn("8.55cm")
                column.Format.Alignment = ParagraphAlignment.Left

                For Each fullListRow In gvFileList.Rows
                    If CInt(fullListRow.Cells("TypeNum").Value) = FILETYPE_Image_RGB Then
                        Dim fWidth As Integer = 0
                        Dim fHeight As Integer = 0

                        ' Before every even-numbered image except the first, a full-width black
                        ' spacer row is added, followed by a fresh row for the next pair. For
                        ' example, images 0 and 1 share row 1, then a spacer, then images 2 and 3.
                        If fCol Mod 2 = 0 Then
                            If fCol <> 0 Then
                                row = table.AddRow()
                                row.Cells(0).MergeRight = 1
                                row.Cells(0).Format.Shading.Color = Colors.Black
                                row.Cells(0).AddParagraph()
                            End If
                            row = table.AddRow()
                            row.Format.Font.Bold = False
                            row.HeadingFormat = False
                            row.Format.Font.Color = Colors.Black
                        End If

                        Dim tempName As String = CStr(fullListRow.Cells("ID").Value)
                        Do While tempName.Length < 16
                            tempName = "0" & tempName
                        Loop

                        tempName &= ".rgb"

                        ' The Extra cell holds "width,height" in pixels. For example, "320,240" is
                        ' split at the comma into 320 and 240.
                        Dim tempExtra As String = fullListRow.Cells("Extra").Value

                        fWidth = CInt(tempExtra.Substring(0, tempExtra.IndexOf(",")))
                        fHeight = CInt(tempExtra.Substring(tempExtra.IndexOf(",") + 1))

                        ' The decoded image is drawn pixel by pixel into this bitmap, then written
                        ' out as a PNG for MigraDoc to embed.
                        Dim tBMP As Bitmap = New Bitmap(fWidth, fHeight)

                        Dim pRGB As FileStream = New System.IO.FileStream(tempPath & "/" & tempName, System.IO.FileMode.Open)
                        Dim tempC1, tempC2 As Byte
                        Dim tempC As Integer
                        Dim tempR, tempG, tempB As Integer
                        ' Pixels are stored row by row, two bytes each, high byte first. The code
                        ' reads exactly width × height × 2 bytes.
                        For y As Integer = 0 To fHeight - 1
                            For x As Integer = 0 To fWidth - 1
                                tempC1 = pRGB.ReadByte()
                                tempC2 = pRGB.ReadByte()
                                ' The 16-bit value is split into 5 bits of red, 6 of green and 5
                                ' of blue, each shifted up to the top of an 8-bit channel. For
                                ' example, 0xFFFF gives R = 0xF8 (248), G = 0xFC (252), B = 0xF8
                                ' (248).
                                tempC = (CInt(tempC1) << 8) + tempC2
                                tempR = (tempC And &HF800) >> 8
                                tempG = (tempC And &H7E0) >> 3
                                tempB = (tempC And &H1F) << 3
                                tBMP.SetPixel(x, y, System.Drawing.Color.FromArgb(tempR, tempG, tempB))
                            Next
                        Next
                        ' Images wider than 313 pixels are scaled down so their width becomes 313.
                        ' For example, a 626×400 image has ratio 2 and becomes 313×200. Narrower
                        ' images are saved unscaled.
                        Dim ratio As Double = fWidth / 313
                        If ratio > 1 Then
                            Dim bBMP As Bitmap = New Bitmap(CInt(fWidth / ratio), CInt(fHeight / ratio))
                            Dim g As Graphics = Graphics.FromImage(bBMP)
                            ' The image is drawn one pixel wider and taller than the target
                            ' bitmap, which goes past its right and bottom edges.
                            g.DrawImage(tBMP, 0, 0, bBMP.Width + 1, bBMP.Height + 1)
                            ' The temporary PNG is named from the ID, for example "temprgb5.png".
                            ' Other sections use different prefixes, so their files do not
                            ' collide.
                            bBMP.Save(tempPath + "/temprgb" + fullListRow.Cells("ID").Value + ".png", Imaging.ImageFormat.Png)
                            g.Dispose()
                            bBMP.Dispose()
                        Else
                            tBMP.Save(tempPath + "/temprgb" + fullListRow.Cells("ID").Value + ".png", Imaging.ImageFormat.Png)
                        End If

                        tBMP.Dispose()
                        pRGB.Close()

                        ' Each image cell holds the file ID, the original (unscaled) size, the
                        ' image itself, and a trailing empty paragraph for spacing.
                        row.Cells(fCol Mod 2).AddParagraph("File ID: " + fullListRow.Cells("ID").Value)
                        row.Cells(fCol Mod 2).AddParagraph("Size   : " & fWidth.ToString() & "x" & fHeight.ToString())
                        ' AddImage only records the path. The PNG must still exist when the
                        ' document is rendered at the end.
                        Dim imgRGB As Shapes.Image = row.Cells(fCol Mod 2).AddImage(tempPath + "/temprgb" + fullListRow.Cells("ID").Value + ".png")
                        ' LockAspectRatio keeps width and height in proportion when the image's
                        ' size is adjusted.
                        imgRGB.LockAspectRatio = True
                        row.Cells(fCol Mod 2).AddParagraph()

                        fCol += 1
                    End If
                Next
            End If

            ' The flag and the column counter are reset so the next image section starts its own
            ' pairing from the left cell.
            hasFiles = False
            fCol = 0

            For Each fullListRow In gvFileList.Rows
                If CInt(fullListRow.Cells("TypeNum").Value) = FILETYPE_Image_Mono_for_TFT Then
                    hasFiles = True
                End If
            Next

            If hasFiles Then

                section = document.AddSection()
                para = document.LastSection.AddParagraph()
                para.Format.Font.Color = Colors.Black
                para.AddText("Monochrome images (for use on color displays) in this DataSet:")

                table = document.LastSection.AddTable()
                table.Format.Font.Name = "Courier New"
                table.Borders.Width = 0.25
                table.Borders.Left.Width = 0.5
                table.Borders.Right.Width = 0.5

                column = table.AddColumn("8.55cm")
                column.Format.Alignment = ParagraphAlignment.Left

                column = table.AddColumn("8.55cm")
                column.Format.Alignment = ParagraphAlignment.Left

                For Each fullListRow In gvFileList.Rows
                    If CInt(fullListRow.Cells("TypeNum").Value) = FILETYPE_Image_Mono_for_TFT Then
                        Dim fWidth As Integer = 0
                        Dim fHeight As Integer = 0


                        If fCol Mod 2 = 0 Then
                            If fCol <> 0 Then
                                row = table.AddRow()
                                row.Cells(0).MergeRight = 1
                                row.Cells(0).Format.Shading.Color = Colors.Black
                                row.Cells(0).AddParagraph()
                            End If
                            row = table.AddRow()
                            row.Format.Font.Bold = False
                            row.HeadingFormat = False
                            row.Format.Font.Color = Colors.Black
                        End If

                        Dim tempName As String = CStr(fullListRow.Cells("ID").Value)
                        Do While tempName.Length < 16
                            tempName = "0" & tempName
                        Loop

                        tempName &= ".mono"

                        Dim tempExtra As String = fullListRow.Cells("Extra").Value

                        fWidth = CInt(tempExtra.Substring(0, tempExtra.IndexOf(",")))
                        fHeight = CInt(tempExtra.Substring(tempExtra.IndexOf(",") + 1))

                        Dim tempMonoByte As Byte
                        ' Bits are consumed from the most significant bit (7) down to the least
                        ' significant bit (0). A set bit draws black and a clear bit draws white.
                        iPos = 7

                        Dim tBMP As Bitmap = New Bitmap(fWidth, fHeight)
                        Dim pMono As FileStream = New IO.FileStream(tempPath & "/" & tempName, IO.FileMode.Open)

                        ' The first byte is loaded before the loop. Each new byte is read only
                        ' after all eight bits of the current one are used.
                        tempMonoByte = pMono.ReadByte()

                        ' Pixels run row by row, and bits are not realigned at the start of a row.
                        ' For example, with width 10, the second byte's top two bits finish row 0
                        ' and its remaining six bits start row 1.
                        For y As Integer = 0 To fHeight - 1
                            For x As Integer = 0 To fWidth - 1
                                If (tempMonoByte And (1 << iPos)) = 0 Then
                                    tBMP.SetPixel(x, y, System.Drawing.Color.White)
                                Else
                                    tBMP.SetPixel(x, y, System.Drawing.Color.Black)
                                End If
                                iPos -= 1
                                If iPos < 0 Then
                                    iPos = 7
                                    ' At the end of the stream no further byte is read, so any
                                    ' remaining pixels reuse the bits of the last byte loaded.
                                    If pMono.Position <> pMono.Length Then tempMonoByte = pMono.ReadByte()
                                End If
                            Next
                        Next

                        ' Same scaling rule as for colour images: widths over 313 pixels are
                        ' reduced to 313, keeping the proportions.
                        Dim ratio As Double = fWidth / 313
                        If ratio > 1 Then
                            Dim bBMP As Bitmap = New Bitmap(CInt(fWidth / ratio), CInt(fHeight / ratio))
                            Dim g As Graphics = Graphics.FromImage(bBMP)
                            g.DrawImage(tBMP, 0, 0, bBMP.Width + 1, bBMP.Height + 1)
                            ' The temporary PNG uses the "tempmonotft" prefix plus the ID.
                            bBMP.Save(tempPath + "/tempmonotft" + fullListRow.Cells("ID").Value + ".png", Imaging.ImageFormat.Png)
                            g.Dispose()
                            bBMP.Dispose()
                        Else
                            tBMP.Save(tempPath + "/tempmonotft" + fullListRow.Cells("ID").Value + ".png", Imaging.ImageFormat.Png)
                        End If


                        tBMP.Dispose()
                        pMono.Close()

                        row.Cells(fCol Mod 2).AddParagraph("File ID: " + fullListRow.Cells("ID").Value)
                        row.Cells(fCol Mod 2).AddParagraph("Size   : " & fWidth.ToString() & "x" & fHeight.ToString())
                        Dim imgMono As Shapes.Image = row.Cells(fCol Mod 2).AddImage(tempPath + "/tempmonotft" + fullListRow.Cells("ID").Value + ".png")
                        imgMono.LockAspectRatio = True
                        row.Cells(fCol Mod 2).AddParagraph()

                        fCol += 1
                    End If
                Next
            End If

            ' Reset again before the last image section, which uses a different bit layout.
            hasFiles = False
            fCol = 0

            For Each fullListRow In gvFileList.Rows
                If CInt(fullListRow.Cells("TypeNum").Value) = FILETYPE_Image_Mono Then
                    hasFiles = True
                End If
            Next

            If hasFiles Then

                section = document.AddSection()
                para = document.LastSection.AddParagraph()
                para.Format.Font.Color = Colors.Black
                para.AddText("Monochrome images (for use on monochrome displays) in this DataSet:")

                table = document.LastSection.AddTable()
                table.Format.Font.Name = "Courier New"
                table.Borders.Width = 0.25
                table.Borders.Left.Width = 0.5
                table.Borders.Right.Width = 0.5

                column = table.AddColumn("8.55cm")
                column.Format.Alignment = ParagraphAlignment.Left

                column = table.AddColumn("8.55cm")
                column.Format.Alignment = ParagraphAlignment.Left

                For Each fullListRow In gvFileList.Rows
                    If CInt(fullListRow.Cells("TypeNum").Value) = FILETYPE_Image_Mono Then
                        Dim fWidth As Integer = 0
                        Dim fHeight As Integer = 0


                        If fCol Mod 2 = 0 Then
                            If fCol <> 0 Then
                                row = table.AddRow()
                                row.Cells(0).MergeRight = 1
                                row.Cells(0).Format.Shading.Color = Colors.Black
                                row.Cells(0).AddParagraph()
                            End If
                            row = table.AddRow()
                            row.Format.Font.Bold = False
                            row.HeadingFormat = False
                            row.Format.Font.Color = Colors.Black
                        End If

                        Dim tempName As String = CStr(fullListRow.Cells("ID").Value)
                        Do While tempName.Length < 16
                            tempName = "0" & tempName
                        Loop

                        tempName &= ".mono"

                        Dim tempExtra As String = fullListRow.Cells("Extra").Value

                        fWidth = CInt(tempExtra.Substring(0, tempExtra.IndexOf(",")))
                        fHeight = CInt(tempExtra.Substring(tempExtra.IndexOf(",") + 1))

                        Dim tempMonoByte As Byte
                        iPos = 7

                        Dim tBMP As Bitmap = New Bitmap(fWidth, fHeight)
                        Dim pMono As FileStream = New IO.FileStream(tempPath & "/" & tempName, IO.FileMode.Open)
                        ' This layout stores vertical strips. Each byte covers 8 rows of one
                        ' column, with bit 0 as the top pixel. Bands of 8 rows are processed top
                        ' to bottom, and within each band columns go left to right, one byte per
                        ' column.
                        For y As Integer = 0 To CInt(Math.Floor((fHeight / 8)) * 8) - 1 Step 8
                            For x As Integer = 0 To fWidth - 1
                                tempMonoByte = pMono.ReadByte()
                                ' iPos is reused here as the row offset within the band. It is
                                ' unrelated to its use in the TFT mono decoder above.
                                For iPos = 0 To 7
                                    If (tempMonoByte And (1 << iPos)) = 0 Then
                                        tBMP.SetPixel(x, y + iPos, System.Drawing.Color.White)
                                    Else
                                        tBMP.SetPixel(x, y + iPos, System.Drawing.Color.Black)
                                    End If
                                Next
                            Next
                        Next

                        ' Rows left over below the last full band use one more byte per column,
                        ' but only the low (height Mod 8) bits. For example, a height of 20 gives
                        ' two full bands (rows 0–15) and a partial band for rows 16–19 from bits
                        ' 0–3. That makes width × 3 bytes in total.
                        If fHeight Mod 8 <> 0 Then
                            For x As Integer = 0 To fWidth - 1
                                tempMonoByte = pMono.ReadByte()
                                For iPos = 0 To (fHeight Mod 8) - 1
                                    If (tempMonoByte And (1 << iPos)) = 0 Then
                                        tBMP.SetPixel(x, CInt(Math.Floor((fHeight / 8)) * 8) + iPos, System.Drawing.Color.White)
                                    Else
                                        tBMP.SetPixel(x, CInt(Math.Floor((fHeight / 8)) * 8) + iPos, System.Drawing.Color.Black)
                                    End If
                                Next
                            Next
                        End If

                        ' Same scaling rule as the other image types: widths over 313 pixels are
                        ' reduced to 313.
                        Dim ratio As Double = fWidth / 313
                        If ratio > 1 Then
                            Dim bBMP As Bitmap = New Bitmap(CInt(fWidth / ratio), CInt(fHeight / ratio))
                            Dim g As Graphics = Graphics.FromImage(bBMP)
                            g.DrawImage(tBMP, 0, 0, bBMP.Width + 1, bBMP.Height + 1)
                            ' The temporary PNG uses the "tempmono" prefix plus the ID.
                            bBMP.Save(tempPath + "/tempmono" + fullListRow.Cells("ID").Value + ".png", Imaging.ImageFormat.Png)
                            g.Dispose()
                            bBMP.Dispose()
                        Else
                            tBMP.Save(tempPath + "/tempmono" + fullListRow.Cells("ID").Value + ".png", Imaging.ImageFormat.Png)
                        End If

                        tBMP.Dispose()
                        pMono.Close()

                        row.Cells(fCol Mod 2).AddParagraph("File ID: " + fullListRow.Cells("ID").Value)
                        row.Cells(fCol Mod 2).AddParagraph("Size   : " & fWidth.ToString() & "x" & fHeight.ToString())
                        Dim imgMono As Shapes.Image = row.Cells(fCol Mod 2).AddImage(tempPath + "/tempmono" + fullListRow.Cells("ID").Value + ".png")
                        imgMono.LockAspectRatio = True
                        row.Cells(fCol Mod 2).AddParagraph()

                        fCol += 1
                    End If
                Next
            End If
        End If

        ' Rendering reads all linked PNGs. That is why the temporary images are only deleted after
        ' the PDF has been saved.
        Dim renderer As PdfDocumentRenderer = New PdfDocumentRenderer()
        ' Colours are written to the PDF as CMYK rather than RGB.
        document.UseCmykColor = True
        renderer.Document = document
        renderer.RenderDocument()
        Dim pName As String = dialogSave.FileName
        renderer.PdfDocument.Save(pName)
        ' Opens the saved PDF with whatever program the system associates with that file type.
        If GenerateDialog.cbAutoOpen.Checked = True Then System.Diagnostics.Process.Start(pName)

        ' Deletes every .png found directly in tempPath, not only the ones created by this report.
        Dim resPng() As String = Directory.GetFiles(tempPath, "*.png")
        Dim locTmp As String
        For Each locTmp In resPng
            My.Computer.FileSystem.DeleteFile(locTmp)
        Next
    End Sub

End Class
