Imports FlashUploader

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Drives the program's own windows as a user does: the main window is the program's default
''' instance, buttons are clicked, and each modal dialog that a click opens is answered in turn.
''' </summary>
Friend Module Ui

    Function Start() As Form1
        Environment.CurrentDirectory = AppDomain.CurrentDomain.BaseDirectory
        Dim main As Form1 = FlashUploader.My.MyProject.Forms.Form1
        main.Show()
        Application.DoEvents()
        Return main
    End Function

    ''' <summary>Clicks the button; each answer is given the next modal dialog that opens.</summary>
    Sub Click(ByVal button As Button, ByVal ParamArray answers() As Action(Of Form))
        Dim pending As New Queue(Of Action(Of Form))(answers)
        Dim failure As Exception = Nothing
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick,
            Sub()
                Dim dialog As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Modal AndAlso f.Visible AndAlso f.DialogResult = DialogResult.None)
                If dialog Is Nothing Or pending.Count = 0 Then Return
                Try
                    pending.Dequeue()(dialog)
                Catch ex As Exception
                    failure = ex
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

    Function TempFolder(ByVal main As Form1) As String
        Return CStr(GetType(Form1).GetField("tempPath", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(main))
    End Function

End Module
