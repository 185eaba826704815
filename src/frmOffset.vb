''' <summary>
''' Asks for a range of subtitles (the caller fills cboStart and cboEnd) and the new in cue of the
''' first of them, as CalculateFrames reads it. OK and Cancel close the dialog through their
''' DialogResult settings.
''' </summary>
Public Class frmOffset
End Class
