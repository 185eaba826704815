''' <summary>
''' Edits one subtitle's text (lines end in CR LF) and its cues as stored, e.g. 00012012. OK and
''' Cancel close the dialog through their DialogResult settings.
''' </summary>
Public Class frmEditQuickView

    ''' <summary>
    ''' Under Mono, Enter puts a bare LF into the text box; the subtitle's lines end in CR LF.
    ''' </summary>
    Private Sub frmEditQuickView_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        txtSubtitle.Text = Replace(Replace(txtSubtitle.Text, vbCrLf, vbLf), vbLf, vbCrLf)
    End Sub
End Class
