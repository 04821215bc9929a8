' Stand-in for System.IO.Ports.SerialPort and for the board with the upload sketch behind it.
' Mono's SerialPort cannot be made by Form1 (its ReceivedBytesThreshold setter throws) and no
' board is attached here. Settings, read from the environment:
'   FLASHUPLOADER_PORTS  port names, comma-separated (default COM3; empty: no ports)
'   FLASHUPLOADER_CHIP   the identifier the board's chip answers to "I" (default EF4015)
'   FLASHUPLOADER_FLASH  optional file that receives the whole flash content after each page write
Imports System.Collections.Concurrent
Imports System.ComponentModel
Imports System.Text
Imports System.Threading

Namespace Global.System.IO.Ports

    Public Class SerialDataReceivedEventArgs
        Inherits EventArgs
    End Class

    Public Enum SerialError
        RXOver = 1
    End Enum

    Public Class SerialErrorReceivedEventArgs
        Inherits EventArgs
        Public Property EventType As SerialError
    End Class

    Public Class SerialPort
        Inherits Component

        Public Event DataReceived(ByVal sender As Object, ByVal e As SerialDataReceivedEventArgs)
        Public Event ErrorReceived(ByVal sender As Object, ByVal e As SerialErrorReceivedEventArgs)

        Public Property BaudRate As Integer = 9600
        Public Property DtrEnable As Boolean
        Public Property ReceivedBytesThreshold As Integer = 1
        Public Property PortName As String = "COM1"
        Public Property Encoding As Encoding = Encoding.ASCII

        Private ReadOnly received As New List(Of Byte)
        Private replies As BlockingCollection(Of Tuple(Of Integer, Byte()))
        Private board As UploadBoard

        Public Sub New(ByVal container As IContainer)
            container.Add(Me)
        End Sub

        Public Shared Function GetPortNames() As String()
            Dim ports As String = If(Environment.GetEnvironmentVariable("FLASHUPLOADER_PORTS"), "COM3")
            Return ports.Split(","c).Select(Function(p) p.Trim()).Where(Function(p) p <> "").ToArray()
        End Function

        Public ReadOnly Property IsOpen As Boolean
            Get
                Return replies IsNot Nothing
            End Get
        End Property

        Public ReadOnly Property BytesToRead As Integer
            Get
                SyncLock received
                    Return received.Count
                End SyncLock
            End Get
        End Property

        Public Sub Open()
            If IsOpen Then Throw New InvalidOperationException("The port is already open.")
            If Not GetPortNames().Contains(PortName) Then Throw New IOException("The port '" & PortName & "' does not exist.")
            replies = New BlockingCollection(Of Tuple(Of Integer, Byte()))
            board = New UploadBoard(AddressOf Reply)
            Dim worker As New Thread(AddressOf Deliver) With {.IsBackground = True}
            worker.Start(replies)
            ' Opening the port resets the board, which greets once it has started.
            Reply(500, "FlUl0001")
        End Sub

        Public Sub Close()
            If replies IsNot Nothing Then replies.CompleteAdding()
            replies = Nothing
            DiscardInBuffer()
        End Sub

        Public Sub DiscardInBuffer()
            SyncLock received
                received.Clear()
            End SyncLock
        End Sub

        Public Sub Write(ByVal text As String)
            If Not IsOpen Then Throw New InvalidOperationException("The port is closed.")
            For Each b As Byte In Encoding.GetBytes(text)
                board.Take(b)
            Next
        End Sub

        Public Function ReadExisting() As String
            SyncLock received
                Dim text As String = Encoding.GetString(received.ToArray())
                received.Clear()
                Return text
            End SyncLock
        End Function

        Private Sub Reply(ByVal delay As Integer, ByVal text As String)
            replies.Add(Tuple.Create(delay, Encoding.ASCII.GetBytes(text)))
        End Sub

        ' Hands the board's replies to the receive buffer in order, each after its delay, and
        ' raises the events from this thread as a real port does.
        Private Sub Deliver(ByVal queue As Object)
            For Each item In CType(queue, BlockingCollection(Of Tuple(Of Integer, Byte()))).GetConsumingEnumerable()
                Thread.Sleep(item.Item1)
                Dim waiting As Integer
                SyncLock received
                    received.AddRange(item.Item2)
                    waiting = received.Count
                End SyncLock
                If waiting > 4096 Then
                    RaiseEvent ErrorReceived(Me, New SerialErrorReceivedEventArgs() With {.EventType = SerialError.RXOver})
                ElseIf waiting >= ReceivedBytesThreshold Then
                    RaiseEvent DataReceived(Me, New SerialDataReceivedEventArgs())
                End If
            Next
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            Close()
            MyBase.Dispose(disposing)
        End Sub
    End Class

    ''' <summary>
    ''' The upload sketch on the board: "I" names the chip, "C" erases it, "U" with a 4-byte page
    ''' number, 256 bytes in 32-byte chunks and a checksum writes a page, "D" with a page number
    ''' dumps one as Base64. Its flash outlives a port's closing, as a chip's does.
    ''' </summary>
    Friend Class UploadBoard
        Private Const PageSize As Integer = 256
        Private Shared ReadOnly flash As New Dictionary(Of Integer, Byte())
        Private ReadOnly reply As Action(Of Integer, String)
        Private command As Char = Nothing
        Private ReadOnly pending As New List(Of Byte)

        Public Sub New(ByVal reply As Action(Of Integer, String))
            Me.reply = reply
        End Sub

        Public Sub Take(ByVal b As Byte)
            If command = Nothing Then
                Select Case ChrW(b)
                    Case "I"c
                        reply(2, If(Environment.GetEnvironmentVariable("FLASHUPLOADER_CHIP"), "EF4015"))
                    Case "C"c
                        SyncLock flash
                            flash.Clear()
                        End SyncLock
                        reply(2, "ACK")
                    Case "U"c, "D"c
                        command = ChrW(b)
                        pending.Clear()
                End Select
                Return
            End If
            pending.Add(b)
            If pending.Count = 4 Then
                reply(2, "ACK")
                If command = "D"c Then
                    reply(100, Convert.ToBase64String(ReadPage(PageNumber())))
                    command = Nothing
                End If
            ElseIf pending.Count < 4 + PageSize + 1 Then
                If pending.Count Mod 32 = 4 Then reply(2, "ACK")
            Else
                Dim data() As Byte = pending.GetRange(4, PageSize).ToArray()
                If CByte(data.Sum(Function(x) CInt(x)) And &HFF) = b Then
                    WritePage(PageNumber(), data)
                    reply(2, "ACK")
                Else
                    reply(2, "NAK")
                End If
                command = Nothing
            End If
        End Sub

        Private Function PageNumber() As Integer
            Return (CInt(pending(0)) << 24) Or (CInt(pending(1)) << 16) Or (CInt(pending(2)) << 8) Or pending(3)
        End Function

        Private Shared Function ReadPage(ByVal page As Integer) As Byte()
            SyncLock flash
                If flash.ContainsKey(page) Then Return flash(page)
            End SyncLock
            Return Enumerable.Repeat(CByte(&HFF), PageSize).ToArray()
        End Function

        Private Shared Sub WritePage(ByVal page As Integer, ByVal data() As Byte)
            Dim dump As String = Environment.GetEnvironmentVariable("FLASHUPLOADER_FLASH")
            SyncLock flash
                flash(page) = data
                If String.IsNullOrEmpty(dump) Then Return
                Using output As New FileStream(dump, FileMode.Create)
                    For p As Integer = 0 To flash.Keys.Max()
                        output.Write(ReadPage(p), 0, PageSize)
                    Next
                End Using
            End SyncLock
        End Sub
    End Class

End Namespace
