''' <summary>
''' Asks for the text encoding of fileToAdd. The cboEncoding order is GetEncodingFromIndex's, and
''' the preview shows the file read with the chosen encoding, so the user sees which reads right.
''' OK and Cancel close the dialog through their DialogResult settings.
''' </summary>
Public Class frmGetFileEncoding
    Public fileToAdd As String

    Private Sub frmGetFileEncoding_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        cboEncoding.SelectedIndex = ENCODING_DEFAULT
    End Sub

    Private Sub cboEncoding_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboEncoding.SelectedIndexChanged
        Try
            txtPreview.Text = IO.File.ReadAllText(fileToAdd, GetEncodingFromIndex(cboEncoding.SelectedIndex))
        Catch ex As Exception
            txtPreview.Text = ex.Message
        End Try
    End Sub
End Class
