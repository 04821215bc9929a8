Imports System.IO.Ports

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' When disposing is False the call comes from the finalizer, and other managed objects
            ' must not be touched, so the container is disposed only on an explicit Dispose.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Inside Finally so the base form is disposed even when disposing the components
            ' throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Declaring the controls WithEvents lets Handles clauses bind to their events; each handler is
    ''' attached when the field is assigned and moves to any new object stored in the field.
    ''' </summary>
    Friend WithEvents cbSerialPorts As System.Windows.Forms.ComboBox
    Friend WithEvents btSerialPortRescan As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btConnect As System.Windows.Forms.Button
    ''' <summary>
    ''' A SerialPort raises DataReceived, ErrorReceived and PinChanged on a secondary thread, so any
    ''' handler bound to them must marshal back to the UI thread, for example with Invoke, before
    ''' touching the form's controls.
    ''' </summary>
    Friend WithEvents COMport As System.IO.Ports.SerialPort
    Friend WithEvents tbOutput As System.Windows.Forms.ListBox
    Friend WithEvents cbDevices As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents lbDevice As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lbSize As System.Windows.Forms.Label
    Friend WithEvents lbType As System.Windows.Forms.Label
    Friend WithEvents lbManufacturer As System.Windows.Forms.Label
    Friend WithEvents gvFileList As System.Windows.Forms.DataGridView
    Friend WithEvents dialogOpen As System.Windows.Forms.OpenFileDialog
    Friend WithEvents btAddBinary As System.Windows.Forms.Button
    Friend WithEvents btAddImageRGB As System.Windows.Forms.Button
    Friend WithEvents btAddImageMono As System.Windows.Forms.Button
    Friend WithEvents cbFullpath As System.Windows.Forms.CheckBox
    Friend WithEvents btAddText As System.Windows.Forms.Button
    Friend WithEvents btDeleteAll As System.Windows.Forms.Button
    Friend WithEvents btAddCustom As System.Windows.Forms.Button
    Friend WithEvents cbCustomList As System.Windows.Forms.ComboBox
    Friend WithEvents btAddTextResource As System.Windows.Forms.Button
    Friend WithEvents btDeleteSelected As System.Windows.Forms.Button
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents lbFreeSpace As System.Windows.Forms.Label
    Friend WithEvents cbTarget As System.Windows.Forms.ComboBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents tbPreview As System.Windows.Forms.TextBox
    Friend WithEvents pbPreview As System.Windows.Forms.PictureBox
    Friend WithEvents lbPreview As System.Windows.Forms.Label
    Friend WithEvents btQuit As System.Windows.Forms.Button
    Friend WithEvents btLoad As System.Windows.Forms.Button
    Friend WithEvents btSave As System.Windows.Forms.Button
    Friend WithEvents cbPreview As System.Windows.Forms.CheckBox
    Friend WithEvents btContent As System.Windows.Forms.Button
    Friend WithEvents dialogSave As System.Windows.Forms.SaveFileDialog
    Friend WithEvents btUpload As System.Windows.Forms.Button
    Friend WithEvents Label9 As System.Windows.Forms.Label
    ''' <summary>
    ''' The grid columns are kept as named fields, so code can refer to a column by its field rather
    ''' than by its index or header text.
    ''' </summary>
    Friend WithEvents ID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Type As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Pages As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Usernote As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Filename As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Fullname As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TypeNum As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Extra As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents btSaveSFD As System.Windows.Forms.Button

    ''' <summary>
    ''' These constants have no As clause, so each takes the type of its literal, Integer; the six
    ''' values are distinct, so one number identifies exactly one kind of entry.
    ''' </summary>
    Const FILETYPE_Binary = 1
    Const FILETYPE_Text = 2
    Const FILETYPE_TextResource = 3

    ''' <summary>
    ''' Values 4 to 6 are the image kinds and 1 to 3 the non-image kinds, so any range test on these
    ''' numbers depends on that grouping staying in place.
    ''' </summary>
    Const FILETYPE_Image_RGB = 4
    Const FILETYPE_Image_Mono_for_TFT = 5
    Const FILETYPE_Image_Mono = 6

    ''' <summary>
    ''' The literal makes this a String constant; with the default Option Compare Binary, a plain =
    ''' comparison against it is case-sensitive.
    ''' </summary>
    Const RESPONSE_NAK = "NAK"

    ''' <summary>
    ''' This text stands as the name until another value is assigned.
    ''' </summary>
    Dim projectName As String = "Untitled Project"

    ''' <summary>
    ''' The array has no bounds, so it stays Nothing until it is assigned or ReDim'd; reading Length
    ''' or an element before then throws a NullReferenceException.
    ''' </summary>
    Public buffer() As Char

    ''' <summary>
    ''' An ArrayList stores Object, so each item must be cast back to its type when it is read, and
    ''' a wrong cast fails only at run time.
    ''' </summary>
    Private arrChips As New ArrayList
    ''' <summary>
    ''' Unlike connectedChip, this field gets no initializer.
    ''' </summary>
    Private TargetDevice As sChip
    ''' <summary>
    ''' Empty strings and zero Size and Pages let these fields be read before any chip is connected
    ''' without checking for Nothing.
    ''' </summary>
    Private connectedChip As sChip = New sChip With {.Model = "", .Manufacturer = "", .Type = "", .Identifier = "", .Size = 0, .Pages = 0}
    Private tempPath As String = ""
    ''' <summary>
    ''' Zero matches the zero Pages of the empty connectedChip before any chip is set.
    ''' </summary>
    Private usedPages As Integer = 0
    ''' <summary>
    ''' Starts False, so code that tests this flag treats the form as disconnected until something
    ''' sets it.
    ''' </summary>
    Private connected As Boolean = False
    Private progState As Integer = 0
    Private progTotalPages As Integer = 0
    ''' <summary>
    ''' VB array bounds are inclusive, so this holds FlashPageSize + 1 = 257 bytes, indices 0 to
    ''' 256.
    ''' </summary>
    Private pageBuffer(FlashPageSize) As Byte

    ''' <summary>
    ''' InitializeComponent must run first, because every control field is Nothing until it is
    ''' created there, and the WithEvents handlers attach only at that point.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub
End Class
