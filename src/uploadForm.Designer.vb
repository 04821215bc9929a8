<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class uploadForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(uploadForm))
        Me.lbErase = New System.Windows.Forms.Label()
        Me.pbErase = New System.Windows.Forms.PictureBox()
        Me.pbUpload = New System.Windows.Forms.PictureBox()
        Me.pbVerify = New System.Windows.Forms.PictureBox()
        Me.pbDone = New System.Windows.Forms.PictureBox()
        Me.lbUpload = New System.Windows.Forms.Label()
        Me.lbVerify = New System.Windows.Forms.Label()
        Me.lbDone = New System.Windows.Forms.Label()
        Me.btOK = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        CType(Me.pbErase, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbUpload, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbVerify, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbDone, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'lbErase
        '
        Me.lbErase.AutoSize = True
        Me.lbErase.Location = New System.Drawing.Point(38, 66)
        Me.lbErase.Name = "lbErase"
        Me.lbErase.Size = New System.Drawing.Size(57, 13)
        Me.lbErase.TabIndex = 0
        Me.lbErase.Text = "Erase chip"
        '
        'pbErase
        '
        Me.pbErase.BackColor = System.Drawing.Color.White
        Me.pbErase.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pbErase.Image = CType(resources.GetObject("pbErase.Image"), System.Drawing.Image)
        Me.pbErase.InitialImage = CType(resources.GetObject("pbErase.InitialImage"), System.Drawing.Image)
        Me.pbErase.Location = New System.Drawing.Point(12, 62)
        Me.pbErase.Name = "pbErase"
        Me.pbErase.Size = New System.Drawing.Size(20, 20)
        Me.pbErase.TabIndex = 1
        Me.pbErase.TabStop = False
        '
        'pbUpload
        '
        Me.pbUpload.BackColor = System.Drawing.Color.White
        Me.pbUpload.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pbUpload.Image = CType(resources.GetObject("pbUpload.Image"), System.Drawing.Image)
        Me.pbUpload.InitialImage = CType(resources.GetObject("pbUpload.InitialImage"), System.Drawing.Image)
        Me.pbUpload.Location = New System.Drawing.Point(12, 84)
        Me.pbUpload.Name = "pbUpload"
        Me.pbUpload.Size = New System.Drawing.Size(20, 20)
        Me.pbUpload.TabIndex = 2
        Me.pbUpload.TabStop = False
        '
        'pbVerify
        '
        Me.pbVerify.BackColor = System.Drawing.Color.White
        Me.pbVerify.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pbVerify.Image = CType(resources.GetObject("pbVerify.Image"), System.Drawing.Image)
        Me.pbVerify.InitialImage = CType(resources.GetObject("pbVerify.InitialImage"), System.Drawing.Image)
        Me.pbVerify.Location = New System.Drawing.Point(12, 106)
        Me.pbVerify.Name = "pbVerify"
        Me.pbVerify.Size = New System.Drawing.Size(20, 20)
        Me.pbVerify.TabIndex = 3
        Me.pbVerify.TabStop = False
        '
        'pbDone
        '
        Me.pbDone.BackColor = System.Drawing.Color.White
        Me.pbDone.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pbDone.Image = CType(resources.GetObject("pbDone.Image"), System.Drawing.Image)
        Me.pbDone.InitialImage = CType(resources.GetObject("pbDone.InitialImage"), System.Drawing.Image)
        Me.pbDone.Location = New System.Drawing.Point(12, 128)
        Me.pbDone.Name = "pbDone"
        Me.pbDone.Size = New System.Drawing.Size(20, 20)
        Me.pbDone.TabIndex = 4
        Me.pbDone.TabStop = False
        '
        'lbUpload
        '
        Me.lbUpload.AutoSize = True
        Me.lbUpload.Location = New System.Drawing.Point(38, 88)
        Me.lbUpload.Name = "lbUpload"
        Me.lbUpload.Size = New System.Drawing.Size(74, 13)
        Me.lbUpload.TabIndex = 5
        Me.lbUpload.Text = "Upload Pages"
        '
        'lbVerify
        '
        Me.lbVerify.AutoSize = True
        Me.lbVerify.Location = New System.Drawing.Point(38, 110)
        Me.lbVerify.Name = "lbVerify"
        Me.lbVerify.Size = New System.Drawing.Size(66, 13)
        Me.lbVerify.TabIndex = 6
        Me.lbVerify.Text = "Verify Pages"
        '
        'lbDone
        '
        Me.lbDone.AutoSize = True
        Me.lbDone.Location = New System.Drawing.Point(38, 132)
        Me.lbDone.Name = "lbDone"
        Me.lbDone.Size = New System.Drawing.Size(50, 13)
        Me.lbDone.TabIndex = 7
        Me.lbDone.Text = "All Done!"
        '
        'btOK
        '
        Me.btOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.btOK.Enabled = False
        Me.btOK.Location = New System.Drawing.Point(12, 154)
        Me.btOK.Name = "btOK"
        Me.btOK.Size = New System.Drawing.Size(199, 23)
        Me.btOK.TabIndex = 8
        Me.btOK.Text = "OK"
        Me.btOK.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Stencil", 32.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(14, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(199, 46)
        Me.Label1.TabIndex = 9
        Me.Label1.Text = "UPLOAD"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Panel1
        '
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Location = New System.Drawing.Point(-2, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(226, 54)
        Me.Panel1.TabIndex = 10
        '
        'uploadForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(223, 186)
        Me.ControlBox = False
        Me.Controls.Add(Me.btOK)
        Me.Controls.Add(Me.lbDone)
        Me.Controls.Add(Me.lbVerify)
        Me.Controls.Add(Me.lbUpload)
        Me.Controls.Add(Me.pbDone)
        Me.Controls.Add(Me.pbVerify)
        Me.Controls.Add(Me.pbUpload)
        Me.Controls.Add(Me.pbErase)
        Me.Controls.Add(Me.lbErase)
        Me.Controls.Add(Me.Panel1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "uploadForm"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        CType(Me.pbErase, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbUpload, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbVerify, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbDone, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lbErase As System.Windows.Forms.Label
    Friend WithEvents pbErase As System.Windows.Forms.PictureBox
    Friend WithEvents pbUpload As System.Windows.Forms.PictureBox
    Friend WithEvents pbVerify As System.Windows.Forms.PictureBox
    Friend WithEvents pbDone As System.Windows.Forms.PictureBox
    Friend WithEvents lbUpload As System.Windows.Forms.Label
    Friend WithEvents lbVerify As System.Windows.Forms.Label
    Friend WithEvents lbDone As System.Windows.Forms.Label
    Friend WithEvents btOK As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
End Class
