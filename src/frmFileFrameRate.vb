''' <summary>
''' Asks for the frame rate of the subtitle file about to be imported. The caller maps the
''' cboFrameRate indices 0 to 7 to the rates listed. OK and Cancel close the dialog through their
''' DialogResult settings.
''' </summary>
Public Class frmFileFrameRate

    Private Sub frmFileFrameRate_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' 25 fps
        cboFrameRate.SelectedIndex = 2
    End Sub
End Class
