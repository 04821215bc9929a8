' Stand-in for System.Diagnostics.Process.Start(fileName), the one member of Process that the
' program calls, to open the report. Mono's tries to run the document itself and throws "Access
' denied"; Windows hands it to the program registered for its type. This hands it to the
' desktop's opener, xdg-open, and returns without waiting.
Namespace Global.System.Diagnostics

    Public Class Process
        Public Shared Sub Start(ByVal fileName As String)
            Shell("xdg-open """ & fileName & """")
        End Sub
    End Class

End Namespace
