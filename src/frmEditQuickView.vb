''' <summary>
''' Edits one subtitle's text (lines end in CR LF) and its cues as stored, e.g. 00012012. OK and
''' Cancel close the dialog through their DialogResult settings.
''' </summary>
Public Class frmEditQuickView
End Class
