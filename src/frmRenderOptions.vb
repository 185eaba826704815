''' <summary>
''' Subtitle Display, opened without blocking the main window: draws txtLivePreview's text over the
''' preview video the way the encoder will draw subtitles, on request or, with live preview
''' ticked, as the text is edited.
''' </summary>
Public Class frmRenderOptions

    ''' <summary>
    ''' Renders at the preview size with the current subtitle's outline, alignment, italics and
    ''' row. DrawBitmap reads the current subtitle, so without subtitles, as without a video, this
    ''' returns at once.
    ''' </summary>
    Public Sub ShowPreview()
        If lstSubtitle Is Nothing OrElse lstSubtitle.Count = 0 OrElse frmMain.IsVideoNothing() Then Exit Sub
        Dim xPos As Integer
        Dim yPos As Integer
        Dim bmp As Bitmap
        With lstSubtitle(currentSubtitle)
            bmp = DrawBitmap(frmMain.GetVideoPreviewWidth(), frmMain.GetVideoPreviewHeight(), txtLivePreview.Text, My.Settings.RenderFontColor, .Outline, 0, .HAlign, xPos, yPos, .AllItalics, .Row)
        End With
        frmMain.PreviewBitmapOnVideo(bmp, xPos, yPos)
        bmp.Dispose()
    End Sub

    Private Sub btnShowPreview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnShowPreview.Click
        ShowPreview()
    End Sub

    Private Sub txtLivePreview_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtLivePreview.TextChanged
        If chkLivePreview.Checked Then
            ShowPreview()
        End If
    End Sub
End Class
