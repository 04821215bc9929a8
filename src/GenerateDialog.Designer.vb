<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class GenerateDialog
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
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.OK_Button = New System.Windows.Forms.Button
        Me.Cancel_Button = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.cbIncludeText = New System.Windows.Forms.CheckBox
        Me.cbIncludeTextResource = New System.Windows.Forms.CheckBox
        Me.cbIncludeImages = New System.Windows.Forms.CheckBox
        Me.cbAutoOpen = New System.Windows.Forms.CheckBox
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(78, 139)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(146, 29)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Location = New System.Drawing.Point(3, 3)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 23)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Text = "Generate"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(76, 3)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 23)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Text = "Cancel"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(77, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Select options:"
        '
        'cbIncludeText
        '
        Me.cbIncludeText.AutoSize = True
        Me.cbIncludeText.Checked = True
        Me.cbIncludeText.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbIncludeText.Location = New System.Drawing.Point(12, 36)
        Me.cbIncludeText.Name = "cbIncludeText"
        Me.cbIncludeText.Size = New System.Drawing.Size(158, 17)
        Me.cbIncludeText.TabIndex = 2
        Me.cbIncludeText.Text = "Include contents of text files"
        Me.cbIncludeText.UseVisualStyleBackColor = True
        '
        'cbIncludeTextResource
        '
        Me.cbIncludeTextResource.AutoSize = True
        Me.cbIncludeTextResource.Checked = True
        Me.cbIncludeTextResource.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbIncludeTextResource.Location = New System.Drawing.Point(12, 59)
        Me.cbIncludeTextResource.Name = "cbIncludeTextResource"
        Me.cbIncludeTextResource.Size = New System.Drawing.Size(202, 17)
        Me.cbIncludeTextResource.TabIndex = 3
        Me.cbIncludeTextResource.Text = "Include contents of text resource files"
        Me.cbIncludeTextResource.UseVisualStyleBackColor = True
        '
        'cbIncludeImages
        '
        Me.cbIncludeImages.AutoSize = True
        Me.cbIncludeImages.Checked = True
        Me.cbIncludeImages.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbIncludeImages.Location = New System.Drawing.Point(12, 82)
        Me.cbIncludeImages.Name = "cbIncludeImages"
        Me.cbIncludeImages.Size = New System.Drawing.Size(97, 17)
        Me.cbIncludeImages.TabIndex = 4
        Me.cbIncludeImages.Text = "Include images"
        Me.cbIncludeImages.UseVisualStyleBackColor = True
        '
        'cbAutoOpen
        '
        Me.cbAutoOpen.AutoSize = True
        Me.cbAutoOpen.Checked = True
        Me.cbAutoOpen.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbAutoOpen.Location = New System.Drawing.Point(12, 105)
        Me.cbAutoOpen.Name = "cbAutoOpen"
        Me.cbAutoOpen.Size = New System.Drawing.Size(182, 17)
        Me.cbAutoOpen.TabIndex = 5
        Me.cbAutoOpen.Text = "Auto-open report after generation"
        Me.cbAutoOpen.UseVisualStyleBackColor = True
        '
        'GenerateDialog
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(236, 180)
        Me.ControlBox = False
        Me.Controls.Add(Me.cbAutoOpen)
        Me.Controls.Add(Me.cbIncludeImages)
        Me.Controls.Add(Me.cbIncludeTextResource)
        Me.Controls.Add(Me.cbIncludeText)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "GenerateDialog"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cbIncludeText As System.Windows.Forms.CheckBox
    Friend WithEvents cbIncludeTextResource As System.Windows.Forms.CheckBox
    Friend WithEvents cbIncludeImages As System.Windows.Forms.CheckBox
    Friend WithEvents cbAutoOpen As System.Windows.Forms.CheckBox

End Class
