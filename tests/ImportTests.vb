''' <summary>
''' Importing subtitles through the Subtitles button, in each of the four formats.
''' </summary>
Public Class ImportTests
    Inherits UiTest

    ''' <summary>
    ''' A fresh instance is built for each test, and the UiTest constructor has already reset forms
    ''' and settings, so this window is the only one the test drives.
    ''' </summary>
    Private ReadOnly form As spotqte.frmMain

    Public Sub New()
        ' StartMain cancels the activation dialog. The 250-frame AVI uses the default 40000
        ' microseconds per frame, which gives the clip 1000000 / 40000 = 25 fps, the rate every
        ' import below is measured against.
        form = StartMain()
        OpenClip(form, Make.Avi(250))
    End Sub

    ''' <summary>
    ''' Picks the file with the dialog's filter at filterIndex, keeps 25 fps for it, then gives the
    ''' format's own dialogs their answers. Returns the messages shown.
    ''' </summary>
    Friend Shared Function Import(ByVal form As spotqte.frmMain, ByVal file As String, ByVal filterIndex As Integer, ByVal ParamArray answers() As Action(Of Form)) As List(Of String)
        ' This setting is written before the click so the file dialog opens on the format the test
        ' wants.
        spotqte.My.MySettings.Default.LastSubtitleFileFilterIndex = filterIndex
        ' Answers go to modal windows in the order they appear. The file dialog gets the path, the
        ' second window gets OK, and any later ones get the caller's answers. The return value is
        ' read before Dispose runs, and Dispose then asserts that every answer was used and none
        ' failed.
        Using d As New Dialogs({Dialogs.PickFile(file), Dialogs.Press("OK")}.Concat(answers).ToArray())
            ' PerformClick returns only after the whole import, and with it every dialog it
            ' opened, has finished.
            form.btnSubtitleSource.PerformClick()
            Return d.Messages
        End Using
    End Function

    <Fact>
    Public Sub SpotFilesKeepCuesAttributesAndForcedAlignment()
        ' The ForcedAlign=1 header makes the file carry one forced-alignment record per subtitle,
        ' after all the text records. Only the third subtitle's record is not the default.
        Dim file As String = Make.Spot({
            New SpotSub With {.InCue = "00001000", .OutCue = "00001200", .Align = 2, .Italics = 1, .Outline = &H82, .Row = 9, .Text = "First line" & vbCrLf & "Second line", .Comment = "note"},
            New SpotSub With {.InCue = "00001500", .OutCue = "00001700", .Align = 3, .Row = 1, .Text = "Two"},
            New SpotSub With {.InCue = "00002000", .OutCue = "00002200", .Align = 1, .Row = 4, .Text = "Three", .ForcedAlign = "12000000000"}}, forcedAlign:=True)
        ' No message boxes are expected, so the returned message list must be empty.
        Assert.Empty(Import(form, file, spotqte.Globals.FILTER_SPOT))
        Assert.Equal(file, form.txtSubtitleSource.Text)
        Assert.True(form.btnViewSubtitles.Enabled)
        Assert.Equal(3, lstSubtitle.Count)
        With lstSubtitle(0)
            Assert.Equal({"00001000", "00001200", "First line" & vbCrLf & "Second line", "note"}, {.TimeIn, .TimeOut, .Text, .Comment})
            ' The asserts fix the mapping. File Align 2 becomes HAlign 0, 3 becomes 1, and 1
            ' becomes 2. Row 9 gives VAlign 2, row 1 gives 0, and row 4 gives 1. Italics 1 sets
            ' AllItalics, and the outline byte passes through unchanged.
            Assert.Equal({0, 9, 2, &H82}, {.HAlign, .Row, .VAlign, .Outline})
            Assert.True(.AllItalics)
        End With
        Assert.Equal({1, 0, &H80}, {lstSubtitle(1).HAlign, lstSubtitle(1).VAlign, lstSubtitle(1).Outline})
        Assert.False(lstSubtitle(1).AllItalics)
        Assert.Equal({2, 1}, {lstSubtitle(2).HAlign, lstSubtitle(2).VAlign})
        Assert.Equal("12000000000", lstSubtitle(2).ForcedAlign)
    End Sub

    <Fact>
    Public Sub ASpotFileWithTheWrongHeaderSizeIsRefused()
        ' The first header field reads 150 instead of 158, while the rest of the file stays well
        ' formed.
        Dim file As String = Make.Spot({New SpotSub With {.InCue = "00001000", .OutCue = "00001200", .Text = "x"}}, headerLength:=150)
        ' Four modal windows must appear for the queue to empty, and two of them must be message
        ' boxes, in this order.
        Assert.Equal({"This is not a valid Spot 4 file", "Unable to open " & file}, Import(form, file, spotqte.Globals.FILTER_SPOT, Dialogs.Press("OK"), Dialogs.Press("OK")))
        ' A refused Spot file leaves an empty list, whereas declining the frame-rate warning below
        ' leaves the list Nothing.
        Assert.Empty(lstSubtitle)
        Assert.Equal("", form.txtSubtitleSource.Text)
    End Sub

    <Fact>
    Public Sub AnotherFrameRateAsksWhetherToGoOn()
        Dim file As String = Make.Spot({New SpotSub With {.InCue = "00001000", .OutCue = "00001200", .Text = "x"}})
        ' This test drives the dialogs itself instead of calling Import, so it sets the filter
        ' here.
        spotqte.My.MySettings.Default.LastSubtitleFileFilterIndex = spotqte.Globals.FILTER_SPOT
        ' The frame-rate dialog has to offer 25 first. Index 4 is the choice the warning below
        ' reports as 30.
        Dim thirty As Action(Of Form) = Dialogs.Answer(Of spotqte.frmFileFrameRate)(Sub(f)
                                                                                       Assert.Equal("25", f.cboFrameRate.Text)
                                                                                       f.cboFrameRate.SelectedIndex = 4
                                                                                       f.btnOK.PerformClick()
                                                                                   End Sub)
        ' The queue covers two imports. Each takes the file dialog, the frame-rate dialog and the
        ' mismatch warning. The first answers No and the second answers Yes.
        Using d As New Dialogs(Dialogs.PickFile(file), thirty, Dialogs.Press("No"), Dialogs.PickFile(file), thirty, Dialogs.Press("Yes"))
            form.btnSubtitleSource.PerformClick()
            Assert.Equal("", form.txtSubtitleSource.Text)
            Assert.Null(lstSubtitle)
            form.mnuSubtitleSource.PerformClick()
            ' Both messages are mismatch warnings, one for each attempt.
            Assert.Equal(2, d.Messages.Count)
            Assert.StartsWith("The subtitle file frame rate (30) does not match the video source frame rate (25).", d.Messages(0))
        End Using
        ' The Using block has ended by this point, so Dispose has already confirmed that all six
        ' answers were consumed.
        Assert.Equal(file, form.txtSubtitleSource.Text)
        Assert.Equal(1, lstSubtitle.Count)
    End Sub

    <Fact>
    Public Sub PacRowsAreReadInTheCharacterSetOfTheirFont()
        ' Times are written as HHMM and SSFF shorts, so {0, 1012} reads back as "00001012". The
        ' first subtitle has two rows with different font bytes, and the second has one.
        Dim file As String = Make.Pac({
            (New Short() {0, 1012}, New Short() {0, 1200}, CByte(10), CByte(&H82), {(CByte(&H2), New Byte() {&H43, &H61, &H66, &HE9}), (CByte(&HA), New Byte() {&HE1, &HE2, &HE3})}),
            (New Short() {0, 1300}, New Short() {0, 1400}, CByte(8), CByte(&H80), {(CByte(&H1), New Byte() {&H42, &H79, &H65})})})
        ' The font-language dialog is the third modal window. Choosing index 1 for the second font
        ' changes how the second row's bytes are read, as the assert on the text shows.
        Dim greekSecond As Action(Of Form) = Dialogs.Answer(Of spotqte.frmGetPACFontLanguages)(Sub(f)
                                                                                                  Assert.Equal({"ROMANPAC", "ROMANPAC"}, {f.labelFontOne.Text, f.labelFontTwo.Text})
                                                                                                  f.cboFontTwo.SelectedIndex = 1
                                                                                                  f.btnOK.PerformClick()
                                                                                              End Sub)
        Assert.Empty(Import(form, file, spotqte.Globals.FILTER_PAC, greekSecond))
        Assert.Equal(2, lstSubtitle.Count)
        With lstSubtitle(0)
            Assert.Equal({"00001012", "00001200", "Café" & vbCrLf & "αβγ"}, {.TimeIn, .TimeOut, .Text})
            ' Per the asserts, row byte 10 gives Row 0 and VAlign 0, row byte 8 gives Row 3 and
            ' VAlign 1, and format byte 2 gives HAlign 2 where format byte 1 gives HAlign 0.
            Assert.Equal({2, 0, 0, &H82}, {.HAlign, .Row, .VAlign, .Outline})
        End With
        Assert.Equal({"Bye", "00001300"}, {lstSubtitle(1).Text, lstSubtitle(1).TimeIn})
        Assert.Equal({0, 3, 1}, {lstSubtitle(1).HAlign, lstSubtitle(1).Row, lstSubtitle(1).VAlign})
    End Sub

    <Fact>
    Public Sub PacImportCanBeCancelledAndNeedsItsFirstByte()
        Dim row As (Byte, Byte())() = {(CByte(&H2), New Byte() {&H41})}
        Dim good As String = Make.Pac({(New Short() {0, 1012}, New Short() {0, 1200}, CByte(10), CByte(&H80), row)})
        ' Cancelling the font dialog ends the import without a message and without setting the
        ' source box.
        Assert.Empty(Import(form, good, spotqte.Globals.FILTER_PAC, Dialogs.Press("Cancel")))
        Assert.Empty(lstSubtitle)
        Assert.Equal("", form.txtSubtitleSource.Text)
        Dim bad As String = Make.Pac({(New Short() {0, 1012}, New Short() {0, 1200}, CByte(10), CByte(&H80), row)}, firstByte:=2)
        ' With first byte 2 the file is refused with a single message. The two OK answers cover
        ' that message box and one other modal window.
        Assert.Equal({"Unable to open " & bad}, Import(form, bad, spotqte.Globals.FILTER_PAC, Dialogs.Press("OK"), Dialogs.Press("OK")))
        ' Empty UTF-8 text (1F EF) and comment (1F 43) runs, in a file another reader holds open.
        Dim markers As String = Make.Pac({(New Short() {0, 1012}, New Short() {0, 1200}, CByte(10), CByte(&H80), {(CByte(&H2), New Byte() {&H1F, &HEF, 0, 0, &H2E, &H41, &H1F, &H43, &H2E, &H42})})})
        ' The handle opened here shares only reading, so the import succeeds only if it opens the
        ' file for reading alone.
        Using IO.File.Open(markers, FileMode.Open, FileAccess.Read, FileShare.Read)
            Assert.Empty(Import(form, markers, spotqte.Globals.FILTER_PAC, Dialogs.Press("OK")))
        End Using
        Assert.Equal({"AB", ""}, {lstSubtitle.Single().Text, lstSubtitle.Single().Comment})
    End Sub

    ''' <summary>
    ''' The Latin table puts the accent C2 on the letter after it; in code table 03, Greek, E1 to E3
    ''' are α, β and γ. A comment block and the first part of a longer subtitle leave no entry of
    ''' their own, so the list can be viewed and encoded.
    ''' </summary>
    <Fact>
    Public Sub EbuCommentsAndTextOverSeveralBlocksJoinTheirSubtitle()
        ' The comment block's cues are all 255 bytes, and the asserts never read them.
        Dim none As Byte() = {255, 255, 255, 255}
        ' Make.Ebu counts a subtitle number up only after an extension block of 255. The comment
        ' block, the 0 block and the 255 block therefore share one number, and the import must
        ' fold them into one entry.
        Dim file As String = Make.Ebu({
            (CByte(254), none, none, CByte(0), CByte(1), Make.EbuText("A comment")),
            (CByte(0), New Byte() {0, 0, 0, 10}, New Byte() {0, 0, 1, 0}, CByte(2), CByte(0), Make.EbuText("Line one", "Li")),
            (CByte(255), New Byte() {0, 0, 0, 10}, New Byte() {0, 0, 1, 0}, CByte(2), CByte(0), Make.EbuText("ne two")),
            (CByte(255), New Byte() {0, 0, 1, 5}, New Byte() {0, 0, 2, 0}, CByte(1), CByte(0), Make.EbuText("CafÂe £5 ±2°"))})
        Assert.Empty(Import(form, file, spotqte.Globals.FILTER_EBU))
        Assert.Equal(2, lstSubtitle.Count)
        With lstSubtitle(0)
            ' Cue bytes are HH MM SS FF, so {0, 0, 0, 10} reads as "00000010". The 8A break gives
            ' the CrLf, and "Li" joins "ne two" across the two blocks.
            Assert.Equal({"00000010", "00000100", "Line one" & vbCrLf & "Line two", "A comment"}, {.TimeIn, .TimeOut, .Text, .Comment})
            ' Justification 2 gives HAlign 1 and justification 1 gives HAlign 2.
            Assert.Equal(1, .HAlign)
        End With
        With lstSubtitle(1)
            Assert.Equal({"00000105", "00000200", "Café £5 ±2°", ""}, {.TimeIn, .TimeOut, .Text, .Comment})
            Assert.Equal({2, 1}, {.HAlign, .Number})
        End With
        Dim rows As String()() = Nothing
        ' Column 1 of the quick view must show each entry's lines joined by ¶, which means the
        ' comment block produced no row.
        QuickViewTests.View(form, Sub(f) rows = Enumerable.Range(0, f.SubtitleListView.Items.Count).Select(Function(i) QuickViewTests.Row(f, i)).ToArray())
        Assert.Equal({"Line one¶Line two", "Café £5 ±2°"}, rows.Select(Function(r) r(1)).ToArray())
        Dim target As String = Make.TempFile(".mov")
        ' A target file is needed before the encoder can run. Its dialog is the only modal window
        ' expected here.
        Using New Dialogs(Dialogs.PickFile(target))
            form.btnVideoTarget.PerformClick()
        End Using
        KeyDown(form, Keys.NumPad9)
        KeyDown(form, Keys.NumPad9)
        KeyDown(form, Keys.Add)
        ' Encoding the folded list must finish, and the message box that reports it is answered
        ' with OK.
        Assert.Contains("Encoding complete", EncodeTests.Encode(form, form.btnEncode, Dialogs.Press("OK")))

        ' EbuText writes each character as its Latin-1 byte, so "áâã" become E1 to E3. Code table
        ' 03 reads those bytes as Greek, while the other bytes keep the characters the assert
        ' expects.
        Dim greek As String = Make.Ebu({(CByte(255), New Byte() {0, 0, 1, 0}, New Byte() {0, 0, 2, 0}, CByte(1), CByte(0), Make.EbuText("áâã´A¨B"))}, "03")
        Assert.Empty(Import(form, greek, spotqte.Globals.FILTER_EBU))
        Assert.Equal("αβγ΄A¨B", lstSubtitle.Single().Text)
        ' The Latin-1 bytes B0 to B2, read under code table 01, must give the asserted Cyrillic
        ' letters.
        Dim cyrillic As String = Make.Ebu({(CByte(255), New Byte() {0, 0, 1, 0}, New Byte() {0, 0, 2, 0}, CByte(1), CByte(0), Make.EbuText("°±²"))}, "01")
        Assert.Empty(Import(form, cyrillic, spotqte.Globals.FILTER_EBU))
        Assert.Equal("АБВ", lstSubtitle.Single().Text)
    End Sub

    <Fact>
    Public Sub SubRipTextIsReadInTheEncodingChosen()
        ' The file is UTF-16 little-endian with no byte order mark, so the default encoding choice
        ' cannot show the umlauts.
        Dim file As String = Make.Srt("1" & vbLf & "00:00:01,000 --> 00:00:02,520" & vbLf & "Grüße" & vbLf & "zwei" & vbLf & vbLf &
                                      "2" & vbLf & "00:00:03,000 --> 00:00:04,000" & vbLf & "Ende" & vbLf & vbLf, New Text.UnicodeEncoding(False, False))
        Dim chooseUnicode As Action(Of Form) = Dialogs.Answer(Of spotqte.frmGetFileEncoding)(Sub(f)
                                                                                                ' The preview follows the selection. It must lack
                                                                                                ' "Grüße" at index 0 and show both lines at index 1.
                                                                                                Assert.Equal(0, f.cboEncoding.SelectedIndex)
                                                                                                Assert.DoesNotContain("Grüße", f.txtPreview.Text)
                                                                                                f.cboEncoding.SelectedIndex = 1
                                                                                                Assert.Contains("Grüße" & vbCrLf & "zwei", f.txtPreview.Text)
                                                                                                f.btnOK.PerformClick()
                                                                                            End Sub)
        Assert.Empty(Import(form, file, spotqte.Globals.FILTER_SRT, chooseUnicode))
        Assert.Equal(2, lstSubtitle.Count)
        With lstSubtitle(0)
            ' 02,520 seconds becomes frame 0.52 × 25 = 13, which gives "00000213".
            Assert.Equal({"00000100", "00000213", "Grüße" & vbCrLf & "zwei"}, {.TimeIn, .TimeOut, .Text})
            Assert.Equal({1, 2}, {.Number, .HAlign})
        End With
        Assert.Equal("Ende", lstSubtitle(1).Text)
        ' Cancelling the encoding dialog clears the list instead of keeping the previous import.
        Assert.Empty(Import(form, file, spotqte.Globals.FILTER_SRT, Dialogs.Press("Cancel")))
        Assert.Empty(lstSubtitle)
        ' The first cue has no text line, so only the second entry, at 00:00:03 ("00000300"), must
        ' survive.
        Dim noText As String = Make.Srt("1" & vbLf & "00:00:01,000 --> 00:00:02,000" & vbLf & vbLf & "2" & vbLf & "00:00:03,000 --> 00:00:04,000" & vbLf & "Ende" & vbLf & vbLf, Text.Encoding.ASCII)
        Assert.Empty(Import(form, noText, spotqte.Globals.FILTER_SRT, Dialogs.Press("OK")))
        Assert.Equal({"Ende", "00000300"}, {lstSubtitle.Single().Text, lstSubtitle.Single().TimeIn})
    End Sub
End Class
