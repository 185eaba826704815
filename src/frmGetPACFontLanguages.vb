''' <summary>
''' Asks for the character set of each of the two PAC fonts. labelFontOne and labelFontTwo hold
''' the chosen clsPACReader UNIPAC_* names, which OpenPACFile passes to the reader. OK and Cancel
''' close the dialog through their DialogResult settings.
''' </summary>
Public Class frmGetPACFontLanguages

    Private Sub frmGetPACFontLanguages_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim charsets() As String = {UNIPAC_ROMAN, UNIPAC_GREEK, UNIPAC_CYRILLIC, UNIPAC_THAI, UNIPAC_ARABIC, UNIPAC_HEBREW, UNIPAC_BIG5, UNIPAC_SJIS, UNIPAC_KSC, UNIPAC_GBK}
        cboFontOne.Items.AddRange(charsets)
        cboFontTwo.Items.AddRange(charsets)
        cboFontOne.SelectedIndex = 0
        cboFontTwo.SelectedIndex = 0
    End Sub

    Private Sub cboFontOne_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboFontOne.SelectedIndexChanged
        labelFontOne.Text = cboFontOne.Text
    End Sub

    Private Sub cboFontTwo_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboFontTwo.SelectedIndexChanged
        labelFontTwo.Text = cboFontTwo.Text
    End Sub
End Class
