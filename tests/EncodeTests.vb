''' <summary>
''' Encoding with the subtitles burnt in, and the settings and preview it rests on.
''' </summary>
Public Class EncodeTests
    Inherits UiTest

    ''' <summary>
    ''' Each test builds its own main window in the constructor. xUnit creates a new instance of the
    ''' class for every [Fact], so no test sees another's form or target file.
    ''' </summary>
    Private ReadOnly form As spotqte.frmMain
    ''' <summary>
    ''' The encoder writes into this path, and the tests read it back frame by frame with
    ''' Make.Frames. The .mov extension has no effect on what is written there.
    ''' </summary>
    Private ReadOnly target As String = Make.TempFile(".mov")
    ''' <summary>
    ''' The lower half of a 320 by 240 frame (rows 120 to 239) is where subtitle pixels are looked
    ''' for. The trial notice is checked in the top 40 rows.
    ''' </summary>
    Private ReadOnly subtitleArea As New Rectangle(0, 120, 320, 120)
    Private ReadOnly noticeArea As New Rectangle(0, 0, 320, 40)
    ''' <summary>
    ''' One cue running from 400 ms to 1200 ms. At 40 ms a frame that is frame 400/40 = 10 up to
    ''' 1200/40 = 30, so the last frame wholly inside the cue is 29. UTF8Encoding(False) writes the
    ''' file without a byte order mark.
    ''' </summary>
    Private ReadOnly srt As String = Make.Srt("1" & vbLf & "00:00:00,400 --> 00:00:01,200" & vbLf & "Hello there" & vbLf & vbLf, New Text.UTF8Encoding(False))

    Public Sub New()
        form = StartMain()
    End Sub

    ''' <summary>
    ''' Opens the clip, imports one SubRip subtitle from frame 10 up to frame 30 and picks the target.
    ''' </summary>
    Private Sub Prepare(ByVal frames As Integer)
        OpenClip(form, Make.Avi(frames))
        ' The single Press("OK") answers the one dialog that the import opens.
        ImportTests.Import(form, srt, spotqte.Globals.FILTER_SRT, Dialogs.Press("OK"))
        ' The PickFile answer is used by the file dialog that btnVideoTarget opens; it stays
        ' active only within this Using block.
        Using New Dialogs(Dialogs.PickFile(target))
            form.btnVideoTarget.PerformClick()
        End Using
        ' Source, subtitles and target all being set is what the test relies on to enable Encode.
        Assert.True(form.btnEncode.Enabled)
    End Sub

    Private Function Encode(ByVal ParamArray answers() As Action(Of Form)) As List(Of String)
        Return Encode(form, form.btnEncode, answers)
    End Function

    ''' <summary>
    ''' Shared so other test classes can start encoding from another button or menu item. The list
    ''' mixes two things: the status text sampled each time Dialogs calls OnTick while the click
    ''' runs, and the texts of the messages the dialogs showed. Callers therefore test it with
    ''' Contains rather than by position.
    ''' </summary>
    Friend Shared Function Encode(ByVal form As spotqte.frmMain, ByVal trigger As ToolStripItem, ByVal ParamArray answers() As Action(Of Form)) As List(Of String)
        Dim statuses As New List(Of String)
        Using d As New Dialogs(answers)
            d.OnTick = Sub() statuses.Add(form.statusLabel.Text)
            trigger.PerformClick()
            ' The dialog messages are added only after PerformClick has returned, so they come
            ' after every sampled status.
            statuses.AddRange(d.Messages)
        End Using
        Return statuses
    End Function

    ''' <summary>
    ''' The indices of the frames that carry a subtitle.
    ''' </summary>
    Private Function WithSubtitle(ByVal frames As List(Of Bitmap)) As Integer()
        ' A frame counts as carrying the subtitle when Lit gives more than 100 for the subtitle
        ' area. An empty area gives 0 (see the preview test), so the threshold separates the two.
        Return Enumerable.Range(0, frames.Count).Where(Function(i) Lit(frames(i), subtitleArea) > 100).ToArray()
    End Function

    ''' <summary>
    ''' The overlay timer ticks every 20 ms beside 40 ms frames, so a subtitle may come and go a
    ''' frame or two late, never early.
    ''' </summary>
    Private Sub AssertShownFromTo(ByVal first As Integer, ByVal last As Integer, ByVal shown As Integer())
        ' Enumerable.First throws on an empty array, so a run with no subtitle at all fails here.
        Assert.InRange(shown.First(), first, first + 2)
        Assert.InRange(shown.Last(), last, last + 2)
        ' This makes the shown frames one unbroken run. For example, 11..30 has 20 frames, and 30
        ' - 11 + 1 = 20 passes. The same span with frame 20 missing has 19 frames and fails.
        Assert.Equal(shown.Last() - shown.First() + 1, shown.Length)
    End Sub

    <Fact>
    Public Sub EncodingBurnsTheSubtitleAndTrialNoticeIntoEveryFrame()
        Prepare(50)
        Dim seen As List(Of String) = Encode(Dialogs.Press("OK"))
        Assert.Contains("Encoding complete", seen)
        ' In Like, "#" is one digit and "*" any text, so this matches a status sampled during the
        ' run, such as "Encoding frame 7. Press Esc to abort".
        Assert.Contains(seen, Function(s) s Like "Encoding frame #*. Press Esc to abort")
        Dim frames As List(Of Bitmap) = Make.Frames(target)
        ' All 50 source frames come out, none dropped or repeated.
        Assert.Equal(50, frames.Count)
        Assert.All(frames, Sub(f) Assert.True(Lit(f, noticeArea) > 100))
        AssertShownFromTo(10, 29, WithSubtitle(frames))
        Assert.Equal("Encoder status: stopped", form.statusLabel.Text)
        Assert.True(form.btnRun.Enabled AndAlso form.btnVideoSource.Enabled)
        ' After encoding, Frame(form) is expected to be back at 0.
        Assert.Equal(0, Frame(form))
    End Sub

    <Fact>
    Public Sub StartAndEndPointsLimitTheFramesEncoded()
        Prepare(75)
        form.scrollVideo.Value = 1
        Call_(form.scrollVideo, "OnScroll", EventArgs.Empty)
        ' The Subtract, NumPad9, Add sequence must leave a 25-frame section. The 10..29 cue
        ' therefore has to be cut off at output frame 24, the last one written.
        KeyDown(form, Keys.Subtract)
        KeyDown(form, Keys.NumPad9)
        KeyDown(form, Keys.Add)
        Encode(form, form.EncodeToolStripMenuItem, Dialogs.Press("OK"))
        Assert.Equal(25, Make.Frames(target).Count)
        AssertShownFromTo(10, 24, WithSubtitle(Make.Frames(target)))
        ' Here Frame(form) is expected to be 25 after encoding, not 0 as in the full run.
        Assert.Equal(25, Frame(form))
    End Sub

    <Fact>
    Public Sub EscStopsEncodingAndKeepsWhatWasWritten()
        Prepare(250)
        Using d As New Dialogs()
            d.OnTick = Sub()
                           ' "##*" needs at least two leading digits, so Esc is pressed only once
                           ' the status shows frame 10 or later.
                           If form.statusLabel.Text Like "Encoding frame ##*" Then KeyDown(form, Keys.Escape)
                       End Sub
            form.btnEncode.PerformClick()
        End Using
        Dim written As Integer = Make.Frames(target).Count
        ' At least the frames before Esc must be kept, and stopping must come well short of the
        ' 250 frames.
        Assert.InRange(written, 10, 100)
        Assert.Equal("Encoder status: stopped", form.statusLabel.Text)
    End Sub

    <Fact>
    Public Sub BadSectionsAndTargetsAreRefused()
        Prepare(50)
        form.scrollVideo.Value = 1
        Call_(form.scrollVideo, "OnScroll", EventArgs.Empty)
        KeyDown(form, Keys.Subtract)
        ' NumPad7 instead of NumPad9 is meant to put the end point at or before the start point.
        KeyDown(form, Keys.NumPad7)
        KeyDown(form, Keys.Add)
        ' Exactly one status starting with "E" and mentioning "time" may appear. The encoding
        ' statuses contain no "time", so this also shows the refused run never started.
        Assert.Equal({"Encoding end time must be greater than start time"}, Encode(Dialogs.Press("OK")).Where(Function(s) s.StartsWith("E") AndAlso s.Contains("time")).ToArray())
        KeyDown(form, Keys.Decimal)
        ' Frame 5 is 5 × 40 = 200 ms, before the cue's 400 ms start.
        form.labelEnd.Text = "00:00:00:05"
        Assert.Contains("The first subtitle in the file is set to appear after the end of the video", Encode(Dialogs.Press("OK")))
        KeyDown(form, Keys.Decimal)
        form.txtVideoTarget.Text = form.cboVideoSource.Text
        Assert.Contains("Video source file and target file cannot be the same", Encode(Dialogs.Press("OK")))
        ' FileInfo.Length throws if the file is missing, so the target must still exist and be
        ' empty: none of the refused runs wrote to it.
        Assert.Equal(0, New FileInfo(target).Length)
        Assert.True(form.btnEncode.Enabled AndAlso Not form.IsVideoNothing())
        form.txtVideoTarget.Text = target
        ' An empty file replaces the subtitles, and encoding is then refused because it holds
        ' none.
        ImportTests.Import(form, Make.Srt("", Text.Encoding.ASCII), spotqte.Globals.FILTER_SRT, Dialogs.Press("OK"))
        Assert.Contains("The subtitle file holds no subtitles", Encode(Dialogs.Press("OK")))
    End Sub

    ''' <summary>
    ''' A source and a target typed into their boxes, neither opened nor picked in a dialog. With
    ''' no source open, the subtitles' frame rate needs a Yes.
    ''' </summary>
    <Fact>
    Public Sub TypedSourceAndTargetAreEncoded()
        form.cboVideoSource.Text = Make.Avi(50)
        ImportTests.Import(form, srt, spotqte.Globals.FILTER_SRT, Dialogs.Press("Yes"), Dialogs.Press("OK"))
        form.txtVideoTarget.Text = target
        Assert.Contains("Encoding complete", Encode(Dialogs.Press("OK")))
        Assert.Equal(50, Make.Frames(target).Count)
    End Sub

    ''' <summary>
    ''' RenderBorderBlur passes of the blur feather the outline: more of its pixels are partly
    ''' transparent.
    ''' </summary>
    <Fact>
    Public Sub ABorderBlurFeathersTheOutline()
        Prepare(50)
        ' Counts the pixels whose alpha lies strictly between 0 and 255, that is, the partly
        ' transparent ones.
        Dim partlyTransparent As Func(Of Bitmap, Integer) = Function(b) (From y In Enumerable.Range(0, b.Height) From x In Enumerable.Range(0, b.Width) Where b.GetPixel(x, y).A > 0 AndAlso b.GetPixel(x, y).A < 255).Count()
        Dim sharp As Integer = partlyTransparent(spotqte.Globals.DrawBitmap(320, 240, "Hello there", Color.White, 128, 0, 2))
        spotqte.My.MySettings.Default.RenderBorderBlur = 2
        ' With a blur of 2, at least 100 more such pixels are required than without it.
        Assert.InRange(partlyTransparent(spotqte.Globals.DrawBitmap(320, 240, "Hello there", Color.White, 128, 0, 2)), sharp + 100, Integer.MaxValue)
    End Sub

    <Fact>
    Public Sub SyncOffsetDelaysTheSubtitles()
        ' Set before Prepare. An offset of 5 moves the 10..29 cue to 15..34, five frames later.
        spotqte.My.MySettings.Default.EncoderSubtitleSyncOffset = 5
        Prepare(50)
        Encode(Dialogs.Press("OK"))
        AssertShownFromTo(15, 34, WithSubtitle(Make.Frames(target)))
    End Sub

    ''' <summary>
    ''' Encoding from frame 20: the frame counts start at the start point, the position does not.
    ''' </summary>
    <Fact>
    Public Sub PositionTimingFollowsTheSourcePosition()
        spotqte.My.MySettings.Default.EncoderTimingMethod = 2
        Prepare(50)
        form.FastForwardToolStripMenuItem.PerformClick()
        form.FrameBackToolStripMenuItem.PerformClick()
        form.FrameBackToolStripMenuItem.PerformClick()
        form.FrameBackToolStripMenuItem.PerformClick()
        form.FrameBackToolStripMenuItem.PerformClick()
        form.FrameBackToolStripMenuItem.PerformClick()
        form.SetStartTimeToolStripMenuItem.PerformClick()
        Encode(Dialogs.Press("OK"))
        ' Output frame k is source frame 20 + k. The cue on source frames 10..29 is therefore
        ' expected on output 0..9, the part from source frame 20 to 29.
        AssertShownFromTo(0, 9, WithSubtitle(Make.Frames(target)))
    End Sub

    ''' <summary>
    ''' The .tcd file beside the source gives the timecode of each source frame: here frame 20 is
    ''' 00:00:00:00, so the subtitle at 00:00:00:10 goes on source frame 30.
    ''' </summary>
    <Fact>
    Public Sub ATimecodeFileMovesTheSubtitles()
        spotqte.My.MySettings.Default.EncoderUseTCDFile = True
        Prepare(50)
        ' The file is written after the clip is opened, so the test relies on it being read when
        ' encoding starts.
        Using w As New BinaryWriter(File.Create(form.cboVideoSource.Text & ".tcd"))
            For i As Integer = 0 To 49
                ' Each record is the timecode text followed by 18 zero bytes. Frames 0 to 19 get
                ' "--:--:--:--", and frame 20 onwards counts from 0.
                w.Write(Text.Encoding.ASCII.GetBytes(If(i < 20, "--:--:--:--", spotqte.Utils.CalculateSMPTE(i - 20, True, False))))
                w.Write(New Byte(17) {})
            Next
        End Using
        Encode(Dialogs.Press("OK"))
        ' Timecodes 10..29 fall on source frames 30..49. The cue is then cut by the clip's last
        ' frame, 49.
        AssertShownFromTo(30, 49, WithSubtitle(Make.Frames(target)))
    End Sub

    <Fact>
    Public Sub ADepthDrawsTheSubtitleInBothThreeDColours()
        Prepare(50)
        ' Changes the first loaded subtitle directly in the shared list, after import and before
        ' encoding.
        spotqte.Files.lstSubtitle(0).ZDepth = 6
        Encode(Dialogs.Press("OK"))
        ' Frame 20 lies inside the cue, so it must show the subtitle.
        Dim frame As Bitmap = Make.Frames(target)(20)
        Dim pixels As Color() = (From y In Enumerable.Range(subtitleArea.Top, subtitleArea.Height) From x In Enumerable.Range(0, 320) Select frame.GetPixel(x, y)).ToArray()
        ' One pixel must be strongly red, and another must be strongly cyan (high green and blue,
        ' low red).
        Assert.Contains(pixels, Function(c) c.R > 180 AndAlso c.G < 90 AndAlso c.B < 90)
        Assert.Contains(pixels, Function(c) c.R < 90 AndAlso c.G > 180 AndAlso c.B > 180)
    End Sub

    <Fact>
    Public Sub EncoderSettingsShowStoreAndCancel()
        Dim shown As spotqte.frmEncoderSettings = Nothing
        ' The two answers are used in the order the settings dialogs open: the first by
        ' btnAdvanced, the second by mnuEncoderSettings.
        Using New Dialogs(Dialogs.Answer(Of spotqte.frmEncoderSettings)(Sub(f)
                                                                            shown = f
                                                                            ' These are the defaults the dialog must show before
                                                                            ' anything is stored.
                                                                            Assert.Equal({2000D, 25D}, {f.txtBitrate.Value, f.txtKeyFrameInterval.Value})
                                                                            Assert.Equal("Linear PCM", f.cboAudioFormat.Text)
                                                                            Assert.True(f.chkNoUpsampling.Checked)
                                                                            f.txtBitrate.Value = 3000
                                                                            f.cboFrameRate.SelectedIndex = 3
                                                                            f.chkNoUpsampling.Checked = False
                                                                            f.btnOK.PerformClick()
                                                                        End Sub),
                          Dialogs.Answer(Of spotqte.frmEncoderSettings)(Sub(f)
                                                                            ' The second opening must start from the values
                                                                            ' stored by the first OK.
                                                                            Assert.Equal(3000D, f.txtBitrate.Value)
                                                                            Assert.False(f.chkNoUpsampling.Checked)
                                                                            f.txtBitrate.Value = 500
                                                                            f.btnCancel.PerformClick()
                                                                        End Sub))
            form.btnAdvanced.PerformClick()
            ' Clearing chkNoUpsampling stores EncoderUpsample as True, so the setting is the
            ' inverse of the box.
            Assert.True(spotqte.My.MySettings.Default.EncoderUpsample)
            Assert.Equal({"3000 kbps", "25 fps"}, {form.statusLabelBitrate.Text, form.statusLabelFrameRate.Text})
            form.mnuEncoderSettings.PerformClick()
        End Using
        ' Cancel discards the 500, so the stored bitrate and its label stay at 3000.
        Assert.Equal(3000, spotqte.My.MySettings.Default.EncoderVideoBitrate)
        Assert.Equal("3000 kbps", form.statusLabelBitrate.Text)
    End Sub

    <Fact>
    Public Sub ThePreviewDrawsTheTextOverThePausedVideo()
        Prepare(50)
        form.btnSubtitleDisplay.PerformClick()
        Dim options As spotqte.frmRenderOptions = spotqte.My.MyProject.Forms.frmRenderOptions
        Assert.True(options.Visible AndAlso options.btnShowPreview.Enabled)
        options.txtLivePreview.Text = "Preview"
        options.btnShowPreview.PerformClick()
        Dim window As PictureBox = form.PanelVideo.Controls.OfType(Of PictureBox)().Single()
        ' Resizing the form must keep the same PictureBox rather than creating a new one.
        form.Width += 10
        Assert.Same(window, form.PanelVideo.Controls.OfType(Of PictureBox)().Single())
        Assert.Equal(1, Video(form).GetItemCount())
        Assert.True(WaitFor(Function() Lit(CType(window.Image, Bitmap), subtitleArea) > 100))
        options.chkLivePreview.Checked = True
        options.txtLivePreview.Text = ""
        ' With live preview on, clearing the text must leave the subtitle area completely dark.
        Assert.True(WaitFor(Function() Lit(CType(window.Image, Bitmap), subtitleArea) = 0))
        options.txtLivePreview.Text = "Bigger"
        form.cboVideoSize.SelectedIndex = 3
        ' Size index 3 is expected to give a 640-wide picture, with the text in rows 300 to 479 of
        ' it.
        Assert.True(WaitFor(Function() window.Image.Width = 640 AndAlso Lit(CType(window.Image, Bitmap), New Rectangle(0, 300, 640, 180)) > 100))
        ' Resizing and the live preview must not add an item to Video(form).
        Assert.Equal(1, Video(form).GetItemCount())
    End Sub
End Class
