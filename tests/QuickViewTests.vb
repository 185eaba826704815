''' <summary>
''' Viewing and editing the imported subtitles in Quick View.
''' </summary>
Public Class QuickViewTests
    Inherits UiTest

    ''' <summary>
    ''' Each test gets its own instance, so this main form starts fresh every time with the clip and
    ''' the three imported subtitles already loaded.
    ''' </summary>
    Private ReadOnly form As spotqte.frmMain

    Public Sub New()
        form = StartMain()
        ' The 250-frame clip is opened before the import, so the subtitles are imported against an
        ' open video.
        OpenClip(form, Make.Avi(250))
        ' The three subtitles differ in alignment, row, outline and line count, so the list test
        ' can tell their columns apart. The first one's CRLF comes back as "¶" in the list, and
        ' its cue "00001000" is shown as "00:00:10:00".
        ImportTests.Import(form, Make.Spot({
            New SpotSub With {.InCue = "00001000", .OutCue = "00001200", .Align = 2, .Outline = &H82, .Row = 9, .Text = "First line" & vbCrLf & "Second line"},
            New SpotSub With {.InCue = "00001500", .OutCue = "00001700", .Align = 3, .Row = 1, .Text = "Two"},
            New SpotSub With {.InCue = "00002000", .OutCue = "00002200", .Align = 1, .Row = 4, .Text = "Three"}}), spotqte.Globals.FILTER_SPOT)
    End Sub

    ''' <summary>
    ''' Opens Quick View, runs the steps in it (their own dialogs answered by the answers that
    ''' follow), then closes it with OK.
    ''' </summary>
    Private Function View(ByVal steps As Action(Of spotqte.frmQuickView), ByVal ParamArray answers() As Action(Of Form)) As List(Of String)
        ' Always uses the fixture's form. The Shared overload below takes the form as a parameter
        ' so it can be called with any main form.
        Return View(form, steps, answers)
    End Function

    Friend Shared Function View(ByVal form As spotqte.frmMain, ByVal steps As Action(Of spotqte.frmQuickView), ByVal ParamArray answers() As Action(Of Form)) As List(Of String)
        ' The Quick View answer goes first in the array given to Dialogs, ahead of the caller's
        ' answers, because Quick View is the first dialog to open.
        Dim quickView As Action(Of Form) = Dialogs.Answer(Of spotqte.frmQuickView)(Sub(f)
                                                                                      steps(f)
                                                                                      ' OK is pressed after the steps so their changes are
                                                                                      ' kept. The tests then read lstSubtitle after View
                                                                                      ' returns and expect those changes there.
                                                                                      f.btnOK.PerformClick()
                                                                                  End Sub)
        Using d As New Dialogs({quickView}.Concat(answers).ToArray())
            ' The menu click returns only after the answers have closed Quick View, so everything
            ' the steps did has finished by this point.
            form.mnuViewSubtitles.PerformClick()
            ' Messages is read inside the Using block, before d is disposed. The Z-position test
            ' uses it to check the text of the conflict message box.
            Return d.Messages
        End Using
    End Function

    Friend Shared Function Row(ByVal f As spotqte.frmQuickView, ByVal index As Integer) As String()
        ' Takes every subitem text in order; subitem 0 is the item's own text. The assertions read
        ' the columns as number, text, in cue, out cue, alignment, row, outline and depth.
        Return f.SubtitleListView.Items(index).SubItems.Cast(Of ListViewItem.ListViewSubItem)().Select(Function(s) s.Text).ToArray()
    End Function

    <Fact>
    Public Sub TheListShowsEverySubtitle()
        Dim rows As New List(Of String())
        ' The rows are copied while the dialog is still open, because it is closed by the time
        ' View returns.
        View(Sub(f) rows.AddRange(Enumerable.Range(0, f.SubtitleListView.Items.Count).Select(Function(i) Row(f, i))))
        Assert.Equal(3, rows.Count)
        Assert.Equal({"1", "First line¶Second line", "00:00:10:00", "00:00:12:00", "Left", "1", "Boxed outline", "0"}, rows(0))
        Assert.Equal({"2", "Two", "00:00:15:00", "00:00:17:00", "Right", "10", "None", "0"}, rows(1))
        ' Only the text, alignment and row columns of the third subtitle are checked.
        Assert.Equal({"Three", "Centre", "7"}, {rows(2)(1), rows(2)(4), rows(2)(5)})
    End Sub

    <Fact>
    Public Sub EditChangesTextAndCuesFromDoubleClickEnterAndMenu()
        ' The first editor must receive the stored CRLF text and the raw cue strings. It is given
        ' LF-only text, which is stored back with CRLF.
        Dim edit As Action(Of Form) = Dialogs.Answer(Of spotqte.frmEditQuickView)(Sub(f)
                                                                                     Assert.Equal({"First line" & vbCrLf & "Second line", "00001000", "00001200"}, {f.txtSubtitle.Text, f.CueIn.Text, f.CueOut.Text})
                                                                                     f.txtSubtitle.Text = "New" & vbLf & "text"
                                                                                     f.CueIn.Text = "00001100"
                                                                                     f.btnOK.PerformClick()
                                                                                 End Sub)
        ' This answer is passed twice because both Enter and the Edit menu open an editor on the
        ' second subtitle. Cancel must leave "Two" unchanged.
        Dim cancelOnSecond As Action(Of Form) = Dialogs.Answer(Of spotqte.frmEditQuickView)(Sub(f)
                                                                                               Assert.Equal("Two", f.txtSubtitle.Text)
                                                                                               f.txtSubtitle.Text = "Changed"
                                                                                               f.btnCancel.PerformClick()
                                                                                           End Sub)
        Dim shown As String() = Nothing
        View(Sub(f)
                 f.SubtitleListView.Items(0).Selected = True
                 Call_(f.SubtitleListView, "OnDoubleClick", EventArgs.Empty)
                 ' Item 0 is deselected so that Enter and the menu act only on item 1.
                 f.SubtitleListView.Items(0).Selected = False
                 f.SubtitleListView.Items(1).Selected = True
                 KeyDown(f.SubtitleListView, Keys.Enter)
                 f.EditToolStripMenuItem.PerformClick()
                 ' Row 0 is captured while the dialog is open, to show that the list itself was
                 ' refreshed after the edit.
                 shown = Row(f, 0)
             End Sub, edit, cancelOnSecond, cancelOnSecond)
        ' The edited cue "00001100" must appear as "00:00:11:00" in the list.
        Assert.Equal({"New" & vbCrLf & "text", "00001100"}, {lstSubtitle(0).Text, lstSubtitle(0).TimeIn})
        Assert.Equal({"New¶text", "00:00:11:00"}, {shown(1), shown(2)})
        Assert.Equal("Two", lstSubtitle(1).Text)
    End Sub

    <Fact>
    Public Sub SelectedSubtitlesAreAlignedOutlinedRowedAndDeleted()
        View(Sub(f)
                 ' Ctrl+A on the form selects all three items; the next assertion checks this.
                 KeyDown(f, Keys.Control Or Keys.A)
                 Assert.Equal(3, f.SubtitleListView.SelectedIndices.Count)
                 f.RightToolStripMenuItem.PerformClick()
                 f.GhostBoxToolStripMenuItem.PerformClick()
                 f.mnuRow3.PerformClick()
                 ' Each command was applied to every selected item, so checking the last item is
                 ' enough.
                 Assert.Equal({"Right", "3", "Ghost boxed outline"}, {Row(f, 2)(4), Row(f, 2)(5), Row(f, 2)(6)})
                 ' The selection is narrowed to "Two" alone, so only that subtitle is deleted.
                 f.SubtitleListView.SelectedIndices.Clear()
                 f.SubtitleListView.Items(1).Selected = True
                 f.DeleteToolStripMenuItem.PerformClick()
                 Assert.Equal(2, f.SubtitleListView.Items.Count)
                 f.mnuSelectAll.PerformClick()
                 f.CentreToolStripMenuItem.PerformClick()
             End Sub)
        Assert.Equal({"First line" & vbCrLf & "Second line", "Three"}, lstSubtitle.Select(Function(s) s.Text).ToArray())
        ' Right was applied first and Centre last, and every remaining subtitle stores HAlign 2.
        ' The Ghost box command leaves Outline &H83 on every one, including the subtitle imported
        ' with &H82.
        Assert.All(lstSubtitle, Sub(s) Assert.Equal({2, &H83}, {s.HAlign, s.Outline}))
        ' Both subtitles were set from the row 3 menu, yet the two-line subtitle is stored with
        ' Row 7 and the one-line subtitle with Row 8.
        Assert.Equal({7, 8}, {lstSubtitle(0).Row, lstSubtitle(1).Row})
    End Sub

    <Fact>
    Public Sub OffsetCuesMovesARange()
        Dim offset As Action(Of Form) = Dialogs.Answer(Of spotqte.frmOffset)(Sub(f)
                                                                                ' The offset dialog lists all three subtitles, and
                                                                                ' the end box preselects the last one.
                                                                                Assert.Equal(3, f.cboStart.Items.Count)
                                                                                Assert.Equal(2, f.cboEnd.SelectedIndex)
                                                                                ' Moving the second subtitle's in cue from 15:00 to
                                                                                ' 20:00 shifts it and every later subtitle by 5
                                                                                ' seconds. The third subtitle therefore goes from
                                                                                ' 20:00–22:00 to 25:00–27:00, and the first stays at
                                                                                ' 10:00.
                                                                                f.cboStart.SelectedIndex = 1
                                                                                f.CueIn.Text = "00:00:20:00"
                                                                                f.btnOK.PerformClick()
                                                                            End Sub)
        View(Sub(f) f.mnuOffsetCues.PerformClick(), offset)
        Assert.Equal({"00001000", "00002000", "00002200", "00002500", "00002700"}, {lstSubtitle(0).TimeIn, lstSubtitle(1).TimeIn, lstSubtitle(1).TimeOut, lstSubtitle(2).TimeIn, lstSubtitle(2).TimeOut})
    End Sub

    ''' <summary>
    ''' The ranges: frames 0 to 400 at depth 2, 401 to 540 at 4.5. The second subtitle (375 to 425)
    ''' spans both; the third (500 to 550) runs past the last range.
    ''' </summary>
    <Fact>
    Public Sub ZPositionRangesSetDepthsAndReportConflicts()
        ' The range file is written in the same format as a subtitle file, with each entry's text
        ' holding the depth for its cue span.
        Dim ranges As String = Make.Spot({New SpotSub With {.InCue = "00000000", .OutCue = "00001600", .Text = "2"},
                                          New SpotSub With {.InCue = "00001601", .OutCue = "00002115", .Text = "4.5"}})
        Dim depths As String() = Nothing
        Dim messages As List(Of String) = View(Sub(f)
                                                   f.mnuLoadZPositionRanges.PerformClick()
                                                   ' Column 7 of each row holds the depth, read here
                                                   ' while the dialog is open.
                                                   depths = Enumerable.Range(0, 3).Select(Function(i) Row(f, i)(7)).ToArray()
                                               End Sub, Dialogs.PickFile(ranges), Dialogs.Press("Cancel"))
        Assert.Equal({"Some subtitles have conflicting offset values." & vbNewLine & "Click OK to see a list of these subtitles."}, messages)
        ' The second subtitle, which spans both ranges, gets 2, and the third, which runs past the
        ' last range, gets 4.5.
        Assert.Equal({2.0F, 2.0F, 4.5F}, lstSubtitle.Select(Function(s) s.ZDepth).ToArray())
        Assert.Equal({"2", "2", "4.5"}, depths)
    End Sub
End Class
