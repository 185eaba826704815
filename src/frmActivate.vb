''' <summary>
''' Asks for a registration key and shows this machine's ID. Activate closes the dialog with OK
''' only when frmMain.TryKey accepts the key; Cancel closes it through its DialogResult.
''' </summary>
Public Class frmActivate

    Private Sub frmActivate_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        txtMachineID.Text = frmMain.GetHardwareKey()
    End Sub

    Private Sub btnActivate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnActivate.Click
        If frmMain.TryKey(txtKey.Text) Then
            Me.DialogResult = Windows.Forms.DialogResult.OK
        Else
            MsgBox("The registration key was not accepted.", MsgBoxStyle.Exclamation)
        End If
    End Sub
End Class
