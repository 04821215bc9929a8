' Stand-in for the file output members of Visual Basic's run-time (FreeFile, FileOpen, Print,
' FileClose). Mono's run-time writes Print's text as UTF-8; the program, written for Windows,
' needs each character as its one code page 1252 byte, as in the .res, .rgb and .mono files.
Imports System.IO
Imports System.Text

Namespace Global.Microsoft.VisualBasic

    Public Module FileSystem
        Private ReadOnly files As New Dictionary(Of Integer, FileStream)

        Public Function FreeFile() As Integer
            Dim number As Integer = 1
            Do While files.ContainsKey(number)
                number += 1
            Loop
            Return number
        End Function

        Public Sub FileOpen(ByVal FileNumber As Integer, ByVal FileName As String, ByVal Mode As OpenMode, Optional ByVal Access As OpenAccess = OpenAccess.Default)
            files.Add(FileNumber, New FileStream(FileName, FileMode.Create, FileAccess.Write))
        End Sub

        Public Sub Print(ByVal FileNumber As Integer, ByVal ParamArray Output() As Object)
            For Each item As Object In Output
                Dim bytes() As Byte = Encoding.GetEncoding(1252).GetBytes(CStr(item))
                files(FileNumber).Write(bytes, 0, bytes.Length)
            Next
        End Sub

        Public Sub FileClose(ByVal ParamArray FileNumbers() As Integer)
            For Each number As Integer In FileNumbers
                files(number).Close()
                files.Remove(number)
            Next
        End Sub
    End Module

End Namespace
