''' <summary>
''' Each time the form is shown, it restores the upload and verify captions and clears strikeout
''' from the erase, upload, verify and done labels, keeping their other font styles. Clicking OK
''' shows Form1, disables OK and hides this form without closing it.
''' </summary>
Public Class uploadForm
    Private Sub btOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btOK.Click
        Form1.Visible = True
        btOK.Enabled = False
        Me.Visible = False
    End Sub

    Private Sub uploadForm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        lbUpload.Text = "Upload Pages"
        lbVerify.Text = "Verify Pages"
        lbErase.Font = New Font(lbErase.Font, lbErase.Font.Style And Not FontStyle.Strikeout)
        lbUpload.Font = New Font(lbUpload.Font, lbUpload.Font.Style And Not FontStyle.Strikeout)
        lbVerify.Font = New Font(lbVerify.Font, lbVerify.Font.Style And Not FontStyle.Strikeout)
        lbDone.Font = New Font(lbDone.Font, lbDone.Font.Style And Not FontStyle.Strikeout)
    End Sub
End Class
