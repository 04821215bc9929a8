Partial Class Form1
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.cbSerialPorts = New System.Windows.Forms.ComboBox()
        Me.btSerialPortRescan = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btConnect = New System.Windows.Forms.Button()
        Me.COMport = New System.IO.Ports.SerialPort(Me.components)
        Me.tbOutput = New System.Windows.Forms.ListBox()
        Me.cbDevices = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.lbFreeSpace = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.lbSize = New System.Windows.Forms.Label()
        Me.lbType = New System.Windows.Forms.Label()
        Me.lbManufacturer = New System.Windows.Forms.Label()
        Me.lbDevice = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.gvFileList = New System.Windows.Forms.DataGridView()
        Me.ID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Type = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Pages = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Usernote = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Filename = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Fullname = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TypeNum = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Extra = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dialogOpen = New System.Windows.Forms.OpenFileDialog()
        Me.btAddBinary = New System.Windows.Forms.Button()
        Me.btAddImageRGB = New System.Windows.Forms.Button()
        Me.btAddImageMono = New System.Windows.Forms.Button()
        Me.cbFullpath = New System.Windows.Forms.CheckBox()
        Me.btAddText = New System.Windows.Forms.Button()
        Me.btDeleteAll = New System.Windows.Forms.Button()
        Me.btAddCustom = New System.Windows.Forms.Button()
        Me.cbCustomList = New System.Windows.Forms.ComboBox()
        Me.btAddTextResource = New System.Windows.Forms.Button()
        Me.btDeleteSelected = New System.Windows.Forms.Button()
        Me.cbTarget = New System.Windows.Forms.ComboBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.tbPreview = New System.Windows.Forms.TextBox()
        Me.lbPreview = New System.Windows.Forms.Label()
        Me.btQuit = New System.Windows.Forms.Button()
        Me.btLoad = New System.Windows.Forms.Button()
        Me.btSave = New System.Windows.Forms.Button()
        Me.cbPreview = New System.Windows.Forms.CheckBox()
        Me.btContent = New System.Windows.Forms.Button()
        Me.dialogSave = New System.Windows.Forms.SaveFileDialog()
        Me.btUpload = New System.Windows.Forms.Button()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.pbPreview = New System.Windows.Forms.PictureBox()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.btSaveSFD = New System.Windows.Forms.Button()
        Me.Panel1.SuspendLayout()
        CType(Me.gvFileList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel2.SuspendLayout()
        CType(Me.pbPreview, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel3.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.SuspendLayout()
        '
        'cbSerialPorts
        '
        Me.cbSerialPorts.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbSerialPorts.FormattingEnabled = True
        Me.cbSerialPorts.Location = New System.Drawing.Point(124, 583)
        Me.cbSerialPorts.Name = "cbSerialPorts"
        Me.cbSerialPorts.Size = New System.Drawing.Size(140, 21)
        Me.cbSerialPorts.TabIndex = 0
        '
        'btSerialPortRescan
        '
        Me.btSerialPortRescan.Location = New System.Drawing.Point(271, 581)
        Me.btSerialPortRescan.Name = "btSerialPortRescan"
        Me.btSerialPortRescan.Size = New System.Drawing.Size(199, 23)
        Me.btSerialPortRescan.TabIndex = 1
        Me.btSerialPortRescan.Text = "Rescan"
        Me.btSerialPortRescan.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(13, 586)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(105, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Select COM port:"
        '
        'btConnect
        '
        Me.btConnect.Location = New System.Drawing.Point(13, 610)
        Me.btConnect.Name = "btConnect"
        Me.btConnect.Size = New System.Drawing.Size(457, 23)
        Me.btConnect.TabIndex = 4
        Me.btConnect.Text = "Connect"
        Me.btConnect.UseVisualStyleBackColor = True
        '
        'COMport
        '
        Me.COMport.BaudRate = 115200
        Me.COMport.DtrEnable = True
        Me.COMport.ReceivedBytesThreshold = 3
        '
        'tbOutput
        '
        Me.tbOutput.FormattingEnabled = True
        Me.tbOutput.Location = New System.Drawing.Point(13, 481)
        Me.tbOutput.Name = "tbOutput"
        Me.tbOutput.Size = New System.Drawing.Size(457, 95)
        Me.tbOutput.TabIndex = 5
        '
        'cbDevices
        '
        Me.cbDevices.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbDevices.FormattingEnabled = True
        Me.cbDevices.Location = New System.Drawing.Point(108, 8)
        Me.cbDevices.Name = "cbDevices"
        Me.cbDevices.Size = New System.Drawing.Size(362, 21)
        Me.cbDevices.Sorted = True
        Me.cbDevices.TabIndex = 6
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(10, 11)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(92, 13)
        Me.Label2.TabIndex = 7
        Me.Label2.Text = "Target Device:"
        '
        'Panel1
        '
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel1.Controls.Add(Me.lbFreeSpace)
        Me.Panel1.Controls.Add(Me.Label7)
        Me.Panel1.Controls.Add(Me.lbSize)
        Me.Panel1.Controls.Add(Me.lbType)
        Me.Panel1.Controls.Add(Me.lbManufacturer)
        Me.Panel1.Controls.Add(Me.lbDevice)
        Me.Panel1.Controls.Add(Me.Label6)
        Me.Panel1.Controls.Add(Me.Label5)
        Me.Panel1.Controls.Add(Me.Label4)
        Me.Panel1.Controls.Add(Me.Label3)
        Me.Panel1.Location = New System.Drawing.Point(13, 37)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(457, 90)
        Me.Panel1.TabIndex = 8
        '
        'lbFreeSpace
        '
        Me.lbFreeSpace.AutoSize = True
        Me.lbFreeSpace.Location = New System.Drawing.Point(104, 61)
        Me.lbFreeSpace.Name = "lbFreeSpace"
        Me.lbFreeSpace.Size = New System.Drawing.Size(0, 13)
        Me.lbFreeSpace.TabIndex = 9
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(3, 61)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(101, 13)
        Me.Label7.TabIndex = 8
        Me.Label7.Text = "Available space:"
        '
        'lbSize
        '
        Me.lbSize.AutoSize = True
        Me.lbSize.Location = New System.Drawing.Point(104, 48)
        Me.lbSize.Name = "lbSize"
        Me.lbSize.Size = New System.Drawing.Size(0, 13)
        Me.lbSize.TabIndex = 7
        '
        'lbType
        '
        Me.lbType.AutoSize = True
        Me.lbType.Location = New System.Drawing.Point(104, 35)
        Me.lbType.Name = "lbType"
        Me.lbType.Size = New System.Drawing.Size(0, 13)
        Me.lbType.TabIndex = 6
        '
        'lbManufacturer
        '
        Me.lbManufacturer.AutoSize = True
        Me.lbManufacturer.Location = New System.Drawing.Point(104, 22)
        Me.lbManufacturer.Name = "lbManufacturer"
        Me.lbManufacturer.Size = New System.Drawing.Size(0, 13)
        Me.lbManufacturer.TabIndex = 5
        '
        'lbDevice
        '
        Me.lbDevice.AutoSize = True
        Me.lbDevice.Location = New System.Drawing.Point(104, 9)
        Me.lbDevice.Name = "lbDevice"
        Me.lbDevice.Size = New System.Drawing.Size(0, 13)
        Me.lbDevice.TabIndex = 4
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(3, 48)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(36, 13)
        Me.Label6.TabIndex = 3
        Me.Label6.Text = "Size:"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(3, 35)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(40, 13)
        Me.Label5.TabIndex = 2
        Me.Label5.Text = "Type:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(3, 22)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(87, 13)
        Me.Label4.TabIndex = 1
        Me.Label4.Text = "Manufacturer:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(3, 9)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(51, 13)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "Device:"
        '
        'gvFileList
        '
        Me.gvFileList.AllowUserToAddRows = False
        Me.gvFileList.AllowUserToDeleteRows = False
        Me.gvFileList.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.gvFileList.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ID, Me.Type, Me.Pages, Me.Usernote, Me.Filename, Me.Fullname, Me.TypeNum, Me.Extra})
        Me.gvFileList.Location = New System.Drawing.Point(8, 38)
        Me.gvFileList.Name = "gvFileList"
        Me.gvFileList.RowHeadersVisible = False
        Me.gvFileList.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.gvFileList.Size = New System.Drawing.Size(522, 351)
        Me.gvFileList.TabIndex = 9
        '
        'ID
        '
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle3.Format = "N0"
        DataGridViewCellStyle3.NullValue = Nothing
        Me.ID.DefaultCellStyle = DataGridViewCellStyle3
        Me.ID.HeaderText = "ID"
        Me.ID.Name = "ID"
        Me.ID.ReadOnly = True
        Me.ID.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.ID.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.[NotSortable]
        Me.ID.Width = 40
        '
        'Type
        '
        Me.Type.HeaderText = "Type"
        Me.Type.Name = "Type"
        Me.Type.ReadOnly = True
        Me.Type.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.[NotSortable]
        '
        'Pages
        '
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.Pages.DefaultCellStyle = DataGridViewCellStyle4
        Me.Pages.HeaderText = "Pages"
        Me.Pages.Name = "Pages"
        Me.Pages.ReadOnly = True
        Me.Pages.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.[NotSortable]
        Me.Pages.Width = 50
        '
        'Usernote
        '
        Me.Usernote.HeaderText = "Note"
        Me.Usernote.MaxInputLength = 16
        Me.Usernote.Name = "Usernote"
        Me.Usernote.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.[NotSortable]
        '
        'Filename
        '
        Me.Filename.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.Filename.HeaderText = "Filename"
        Me.Filename.MinimumWidth = 200
        Me.Filename.Name = "Filename"
        Me.Filename.ReadOnly = True
        Me.Filename.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.[NotSortable]
        Me.Filename.Width = 200
        '
        'Fullname
        '
        Me.Fullname.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        Me.Fullname.HeaderText = "Filename"
        Me.Fullname.MinimumWidth = 200
        Me.Fullname.Name = "Fullname"
        Me.Fullname.ReadOnly = True
        Me.Fullname.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.[NotSortable]
        Me.Fullname.Visible = False
        '
        'TypeNum
        '
        Me.TypeNum.HeaderText = "TypeNum"
        Me.TypeNum.Name = "TypeNum"
        Me.TypeNum.ReadOnly = True
        Me.TypeNum.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.[NotSortable]
        Me.TypeNum.Visible = False
        '
        'Extra
        '
        Me.Extra.HeaderText = "Extra"
        Me.Extra.Name = "Extra"
        Me.Extra.ReadOnly = True
        Me.Extra.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.[NotSortable]
        Me.Extra.Visible = False
        '
        'dialogOpen
        '
        Me.dialogOpen.Title = "Add file"
        '
        'btAddBinary
        '
        Me.btAddBinary.Enabled = False
        Me.btAddBinary.Location = New System.Drawing.Point(8, 395)
        Me.btAddBinary.Name = "btAddBinary"
        Me.btAddBinary.Size = New System.Drawing.Size(170, 23)
        Me.btAddBinary.TabIndex = 10
        Me.btAddBinary.Text = "Add Binary File"
        Me.btAddBinary.UseVisualStyleBackColor = True
        '
        'btAddImageRGB
        '
        Me.btAddImageRGB.Enabled = False
        Me.btAddImageRGB.Location = New System.Drawing.Point(8, 424)
        Me.btAddImageRGB.Name = "btAddImageRGB"
        Me.btAddImageRGB.Size = New System.Drawing.Size(170, 23)
        Me.btAddImageRGB.TabIndex = 11
        Me.btAddImageRGB.Text = "Add Image (RGB565)"
        Me.btAddImageRGB.UseVisualStyleBackColor = True
        '
        'btAddImageMono
        '
        Me.btAddImageMono.Enabled = False
        Me.btAddImageMono.Location = New System.Drawing.Point(184, 424)
        Me.btAddImageMono.Name = "btAddImageMono"
        Me.btAddImageMono.Size = New System.Drawing.Size(170, 23)
        Me.btAddImageMono.TabIndex = 12
        Me.btAddImageMono.Text = "Add Image (Monochrome)"
        Me.btAddImageMono.UseVisualStyleBackColor = True
        '
        'cbFullpath
        '
        Me.cbFullpath.AutoSize = True
        Me.cbFullpath.Location = New System.Drawing.Point(406, 15)
        Me.cbFullpath.Name = "cbFullpath"
        Me.cbFullpath.Size = New System.Drawing.Size(124, 17)
        Me.cbFullpath.TabIndex = 13
        Me.cbFullpath.Text = "Show full filepath"
        Me.cbFullpath.UseVisualStyleBackColor = True
        '
        'btAddText
        '
        Me.btAddText.Enabled = False
        Me.btAddText.Location = New System.Drawing.Point(184, 395)
        Me.btAddText.Name = "btAddText"
        Me.btAddText.Size = New System.Drawing.Size(170, 23)
        Me.btAddText.TabIndex = 14
        Me.btAddText.Text = "Add Text File"
        Me.btAddText.UseVisualStyleBackColor = True
        '
        'btDeleteAll
        '
        Me.btDeleteAll.Enabled = False
        Me.btDeleteAll.Location = New System.Drawing.Point(361, 41)
        Me.btDeleteAll.Name = "btDeleteAll"
        Me.btDeleteAll.Size = New System.Drawing.Size(170, 23)
        Me.btDeleteAll.TabIndex = 15
        Me.btDeleteAll.Text = "Delete All"
        Me.btDeleteAll.UseVisualStyleBackColor = True
        '
        'btAddCustom
        '
        Me.btAddCustom.Enabled = False
        Me.btAddCustom.Location = New System.Drawing.Point(8, 453)
        Me.btAddCustom.Name = "btAddCustom"
        Me.btAddCustom.Size = New System.Drawing.Size(170, 23)
        Me.btAddCustom.TabIndex = 16
        Me.btAddCustom.Text = "Add Custom File"
        Me.btAddCustom.UseVisualStyleBackColor = True
        '
        'cbCustomList
        '
        Me.cbCustomList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbCustomList.Enabled = False
        Me.cbCustomList.FormattingEnabled = True
        Me.cbCustomList.Items.AddRange(New Object() {"Custom 1", "Custom 2", "Custom 3", "Custom 4", "Custom 5", "Custom 6", "Custom 7", "Custom 8", "Custom 9", "Custom 10", "Custom 11", "Custom 12", "Custom 13", "Custom 14", "Custom 15", "Custom 16"})
        Me.cbCustomList.Location = New System.Drawing.Point(184, 453)
        Me.cbCustomList.Name = "cbCustomList"
        Me.cbCustomList.Size = New System.Drawing.Size(170, 21)
        Me.cbCustomList.TabIndex = 18
        '
        'btAddTextResource
        '
        Me.btAddTextResource.Enabled = False
        Me.btAddTextResource.Location = New System.Drawing.Point(360, 395)
        Me.btAddTextResource.Name = "btAddTextResource"
        Me.btAddTextResource.Size = New System.Drawing.Size(170, 23)
        Me.btAddTextResource.TabIndex = 19
        Me.btAddTextResource.Text = "Add Text Resource File"
        Me.btAddTextResource.UseVisualStyleBackColor = True
        '
        'btDeleteSelected
        '
        Me.btDeleteSelected.Enabled = False
        Me.btDeleteSelected.Location = New System.Drawing.Point(185, 41)
        Me.btDeleteSelected.Name = "btDeleteSelected"
        Me.btDeleteSelected.Size = New System.Drawing.Size(170, 23)
        Me.btDeleteSelected.TabIndex = 20
        Me.btDeleteSelected.Text = "Delete Selected"
        Me.btDeleteSelected.UseVisualStyleBackColor = True
        '
        'cbTarget
        '
        Me.cbTarget.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbTarget.Enabled = False
        Me.cbTarget.FormattingEnabled = True
        Me.cbTarget.Items.AddRange(New Object() {"Color Display", "Other"})
        Me.cbTarget.Location = New System.Drawing.Point(415, 426)
        Me.cbTarget.Name = "cbTarget"
        Me.cbTarget.Size = New System.Drawing.Size(115, 21)
        Me.cbTarget.TabIndex = 21
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(360, 429)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(49, 13)
        Me.Label8.TabIndex = 22
        Me.Label8.Text = "Target:"
        '
        'tbPreview
        '
        Me.tbPreview.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbPreview.Location = New System.Drawing.Point(12, 133)
        Me.tbPreview.Multiline = True
        Me.tbPreview.Name = "tbPreview"
        Me.tbPreview.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.tbPreview.Size = New System.Drawing.Size(458, 342)
        Me.tbPreview.TabIndex = 23
        Me.tbPreview.Visible = False
        Me.tbPreview.WordWrap = False
        '
        'lbPreview
        '
        Me.lbPreview.AutoSize = True
        Me.lbPreview.Font = New System.Drawing.Font("Verdana", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbPreview.Location = New System.Drawing.Point(118, 282)
        Me.lbPreview.Name = "lbPreview"
        Me.lbPreview.Size = New System.Drawing.Size(237, 23)
        Me.lbPreview.TabIndex = 25
        Me.lbPreview.Text = "No preview available"
        Me.lbPreview.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lbPreview.Visible = False
        '
        'btQuit
        '
        Me.btQuit.Location = New System.Drawing.Point(361, 70)
        Me.btQuit.Name = "btQuit"
        Me.btQuit.Size = New System.Drawing.Size(170, 23)
        Me.btQuit.TabIndex = 26
        Me.btQuit.Text = "Quit"
        Me.btQuit.UseVisualStyleBackColor = True
        '
        'btLoad
        '
        Me.btLoad.Location = New System.Drawing.Point(9, 70)
        Me.btLoad.Name = "btLoad"
        Me.btLoad.Size = New System.Drawing.Size(170, 23)
        Me.btLoad.TabIndex = 27
        Me.btLoad.Text = "Load Dataset"
        Me.btLoad.UseVisualStyleBackColor = True
        '
        'btSave
        '
        Me.btSave.Enabled = False
        Me.btSave.Location = New System.Drawing.Point(185, 70)
        Me.btSave.Name = "btSave"
        Me.btSave.Size = New System.Drawing.Size(170, 23)
        Me.btSave.TabIndex = 28
        Me.btSave.Text = "Save Dataset"
        Me.btSave.UseVisualStyleBackColor = True
        '
        'cbPreview
        '
        Me.cbPreview.AutoSize = True
        Me.cbPreview.Checked = True
        Me.cbPreview.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbPreview.Location = New System.Drawing.Point(8, 15)
        Me.cbPreview.Name = "cbPreview"
        Me.cbPreview.Size = New System.Drawing.Size(102, 17)
        Me.cbPreview.TabIndex = 29
        Me.cbPreview.Text = "Auto-Preview"
        Me.cbPreview.UseVisualStyleBackColor = True
        '
        'btContent
        '
        Me.btContent.Enabled = False
        Me.btContent.Location = New System.Drawing.Point(9, 41)
        Me.btContent.Name = "btContent"
        Me.btContent.Size = New System.Drawing.Size(170, 23)
        Me.btContent.TabIndex = 30
        Me.btContent.Text = "Generate List of Contents"
        Me.btContent.UseVisualStyleBackColor = True
        '
        'dialogSave
        '
        Me.dialogSave.DefaultExt = "fup"
        Me.dialogSave.Filter = "FlashUploader Files|*.fup|All Files|*.*"
        '
        'btUpload
        '
        Me.btUpload.Enabled = False
        Me.btUpload.Location = New System.Drawing.Point(9, 98)
        Me.btUpload.Name = "btUpload"
        Me.btUpload.Size = New System.Drawing.Size(255, 52)
        Me.btUpload.TabIndex = 31
        Me.btUpload.Text = "Upload"
        Me.btUpload.UseVisualStyleBackColor = True
        '
        'Label9
        '
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(23, 11)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(494, 27)
        Me.Label9.TabIndex = ReservedPages
        Me.Label9.Text = "(C)2013 by Alex Sample. This tool is licensed under a CC BY-NC-SA 3.0 (Creati" & _
    "ve Commons Attribution-NonCommercial-ShareAlike 3.0 Unported) license."
        '
        'Panel2
        '
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel2.Controls.Add(Me.Label2)
        Me.Panel2.Controls.Add(Me.cbSerialPorts)
        Me.Panel2.Controls.Add(Me.btSerialPortRescan)
        Me.Panel2.Controls.Add(Me.Label1)
        Me.Panel2.Controls.Add(Me.btConnect)
        Me.Panel2.Controls.Add(Me.tbOutput)
        Me.Panel2.Controls.Add(Me.cbDevices)
        Me.Panel2.Controls.Add(Me.pbPreview)
        Me.Panel2.Controls.Add(Me.Panel1)
        Me.Panel2.Controls.Add(Me.tbPreview)
        Me.Panel2.Controls.Add(Me.lbPreview)
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(481, 643)
        Me.Panel2.TabIndex = 34
        '
        'pbPreview
        '
        Me.pbPreview.Location = New System.Drawing.Point(13, 133)
        Me.pbPreview.Name = "pbPreview"
        Me.pbPreview.Size = New System.Drawing.Size(457, 342)
        Me.pbPreview.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.pbPreview.TabIndex = 24
        Me.pbPreview.TabStop = False
        Me.pbPreview.Visible = False
        '
        'Panel3
        '
        Me.Panel3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel3.Controls.Add(Me.cbPreview)
        Me.Panel3.Controls.Add(Me.gvFileList)
        Me.Panel3.Controls.Add(Me.btAddBinary)
        Me.Panel3.Controls.Add(Me.btAddImageRGB)
        Me.Panel3.Controls.Add(Me.btAddImageMono)
        Me.Panel3.Controls.Add(Me.cbFullpath)
        Me.Panel3.Controls.Add(Me.btAddText)
        Me.Panel3.Controls.Add(Me.btAddCustom)
        Me.Panel3.Controls.Add(Me.Label8)
        Me.Panel3.Controls.Add(Me.cbCustomList)
        Me.Panel3.Controls.Add(Me.cbTarget)
        Me.Panel3.Controls.Add(Me.btAddTextResource)
        Me.Panel3.Location = New System.Drawing.Point(481, 0)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(545, 484)
        Me.Panel3.TabIndex = 10
        '
        'Panel4
        '
        Me.Panel4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel4.Controls.Add(Me.btSaveSFD)
        Me.Panel4.Controls.Add(Me.btUpload)
        Me.Panel4.Controls.Add(Me.btDeleteAll)
        Me.Panel4.Controls.Add(Me.Label9)
        Me.Panel4.Controls.Add(Me.btDeleteSelected)
        Me.Panel4.Controls.Add(Me.btQuit)
        Me.Panel4.Controls.Add(Me.btContent)
        Me.Panel4.Controls.Add(Me.btLoad)
        Me.Panel4.Controls.Add(Me.btSave)
        Me.Panel4.Location = New System.Drawing.Point(481, 484)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(545, 159)
        Me.Panel4.TabIndex = 26
        '
        'btSaveSFD
        '
        Me.btSaveSFD.Enabled = False
        Me.btSaveSFD.Location = New System.Drawing.Point(275, 98)
        Me.btSaveSFD.Name = "btSaveSFD"
        Me.btSaveSFD.Size = New System.Drawing.Size(255, 52)
        Me.btSaveSFD.TabIndex = 33
        Me.btSaveSFD.Text = "Save as SFD file"
        Me.btSaveSFD.UseVisualStyleBackColor = True
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1026, 643)
        Me.Controls.Add(Me.Panel4)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.Panel2)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "Form1"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Form1"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.gvFileList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        CType(Me.pbPreview, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.Panel4.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
