''' <summary>
''' Declares a form class whose Load event handler takes no action.
''' </summary>
Public Class frmEncoderSettings

    Private Sub frmEncoderSettings_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub
End Class
