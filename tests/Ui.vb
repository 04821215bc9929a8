Imports FlashUploader

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Drives the program's own windows as a user does: the main window is the program's default
''' instance, buttons are clicked, and each modal dialog that a click opens is answered in turn.
''' </summary>
Friend Module Ui

    Function Start() As Form1
        Environment.CurrentDirectory = AppDomain.CurrentDomain.BaseDirectory
        ' A window that a failed test left open is closed, so each test starts afresh.
        For Each window In Application.OpenForms.OfType(Of Form1)().ToArray()
            window.Close()
        Next
        Dim main As Form1 = FlashUploader.My.MyProject.Forms.Form1
        main.Show()
        Application.DoEvents()
        Return main
    End Function

    ''' <summary>Selects the chip as the user does in the Target Device list.</summary>
    Function StartWith(ByVal chip As String) As Form1
        Dim main = Start()
        main.cbDevices.SelectedItem = chip
        Return main
    End Function

    ''' <summary>Clicks the button; each answer is given the next modal dialog that opens.</summary>
    Sub Click(ByVal button As Button, ByVal ParamArray answers() As Action(Of Form))
        Dim pending As New Queue(Of Action(Of Form))(answers)
        Dim failure As Exception = Nothing
        Dim answered As Form = Nothing
        Dim seen As Form = Nothing
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick,
            Sub()
                If answered IsNot Nothing AndAlso answered.Visible Then Return
                Dim dialog As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Modal AndAlso f.Visible)
                ' A dialog is answered once it has stood a whole tick, when it has finished opening.
                If dialog IsNot seen Then seen = dialog : Return
                If dialog Is Nothing Then Return
                answered = dialog
                seen = Nothing
                Try
                    If pending.Count = 0 Then Throw New InvalidOperationException("no answer was planned")
                    pending.Dequeue()(dialog)
                Catch ex As Exception
                    failure = New Exception("Answering '" & dialog.Text & "': " & ex.Message, ex)
                    dialog.DialogResult = DialogResult.Cancel
                End Try
            End Sub
        timer.Start()
        button.PerformClick()
        timer.Dispose()
        Application.DoEvents()
        If failure IsNot Nothing Then Throw failure
        Assert.Empty(pending)
    End Sub

    ''' <summary>Presses the dialog's button that shows this text.</summary>
    Function Press(ByVal text As String) As Action(Of Form)
        Return Sub(dialog) Controls(dialog).OfType(Of Button)().First(Function(b) b.Text.Replace("&", "") = text).PerformClick()
    End Function

    ''' <summary>Checks that the message box says this, then presses the button.</summary>
    Function Message(ByVal text As String, ByVal button As String) As Action(Of Form)
        Return Sub(dialog)
                   Assert.Contains(text, CStr(dialog.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(dialog)))
                   Press(button)(dialog)
               End Sub
    End Function

    ''' <summary>Types the path into a file dialog and accepts it.</summary>
    Function Choose(ByVal path As String) As Action(Of Form)
        Return Sub(dialog)
                   Controls(dialog).OfType(Of ComboBox)().First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = path
                   dialog.AcceptButton.PerformClick()
               End Sub
    End Function

    Function Controls(ByVal parent As Control) As IEnumerable(Of Control)
        Return parent.Controls.Cast(Of Control)().SelectMany(Function(c) {c}.Concat(Controls(c)))
    End Function

    ''' <summary>The main window's private working folder.</summary>
    Function TempFolder(ByVal main As Form1) As String
        Return CStr(GetType(Form1).GetField("tempPath", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(main))
    End Function

    ''' <summary>The working file of item n, e.g. 0000000000000002.res.</summary>
    Function Item(ByVal main As Form1, ByVal n As Integer, ByVal ending As String) As String
        Return Path.Combine(TempFolder(main), n.ToString("0000000000000000") & ending)
    End Function

    ''' <summary>A fresh folder of the test's own.</summary>
    Function NewFolder() As String
        Return Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())).FullName
    End Function

    Function NewFile(ByVal name As String, ByVal data() As Byte) As String
        Dim file = Path.Combine(NewFolder(), name)
        IO.File.WriteAllBytes(file, data)
        Return file
    End Function

    Function NewText(ByVal name As String, ByVal ParamArray lines() As String) As String
        Return NewFile(name, Text.Encoding.ASCII.GetBytes(String.Join(vbCrLf, lines) & vbCrLf))
    End Function

    ''' <summary>A PNG of the given size whose pixels come from the function.</summary>
    Function NewPicture(ByVal width As Integer, ByVal height As Integer, ByVal pixel As Func(Of Integer, Integer, Color)) As String
        Dim file = NewFile("picture.png", {})
        Using bmp As New Bitmap(width, height)
            For y = 0 To height - 1
                For x = 0 To width - 1
                    bmp.SetPixel(x, y, pixel(x, y))
                Next
            Next
            bmp.Save(file, Imaging.ImageFormat.Png)
        End Using
        Return file
    End Function

    ''' <summary>Adds a text, a text resource, a colour image and a mono image for each display.</summary>
    Sub AddOneOfEachKind(ByVal main As Form1)
        Click(main.btAddText, Choose(NewText("notes.txt", "Hello")), Press("OK"))
        Click(main.btAddTextResource, Choose(NewText("strings.txt", "one", "two")), Press("OK"))
        Click(main.btAddImageRGB, Choose(NewPicture(2, 1, Function(x, y) If(x = 0, Color.Red, Color.Blue))))
        Dim picture = NewPicture(3, 9, AddressOf Pattern)
        Click(main.btAddImageMono, Choose(picture))
        main.cbTarget.SelectedItem = "Other"
        Click(main.btAddImageMono, Choose(picture))
    End Sub

    ''' <summary>Black where x + 2y is a multiple of 3: no row or band repeats another.</summary>
    Function Pattern(ByVal x As Integer, ByVal y As Integer) As Color
        Return If((x + 2 * y) Mod 3 = 0, Color.Black, Color.White)
    End Function

    ''' <summary>The pages of an SFD dump: the Base64 lines after the last page index.</summary>
    Function SfdPages(ByVal file As String) As Byte()()
        Return IO.File.ReadAllLines(file).Skip(5).Select(Function(line) Convert.FromBase64String(line)).ToArray()
    End Function

    Function Cell(ByVal main As Form1, ByVal row As Integer, ByVal column As String) As String
        Return CStr(main.gvFileList.Rows(row).Cells(column).Value)
    End Function

End Module
