''' <summary>
''' Opening a source video and playing it in the preview.
''' </summary>
Public Class VideoTests
    Inherits UiTest

    ''' <summary>
    ''' Each test gets its own instance and so its own newly started main form.
    ''' </summary>
    Private ReadOnly form As spotqte.frmMain

    Public Sub New()
        form = StartMain()
    End Sub

    Private Function Window() As PictureBox
        ' Returns Nothing until the preview PictureBox has been added to the panel;
        ' SingleOrDefault throws if more than one is present.
        Return form.PanelVideo.Controls.OfType(Of PictureBox)().SingleOrDefault()
    End Function

    <Fact>
    Public Sub OpeningASourceShowsItAndKeepsItInTheRecentList()
        Dim clip As String = Make.Avi(250)
        Using New Dialogs(Dialogs.PickFile(clip))
            form.btnVideoSource.PerformClick()
        End Using
        ' The 250 frames show as ten seconds, so the clip runs at 25 frames a second, and the seek
        ' bar has one step per second.
        Assert.Equal("00:00:10:00", form.labelVideoDuration.Text)
        Assert.Equal("00:00:10:00", form.labelEnd.Text)
        Assert.Equal(10, form.scrollVideo.Maximum)
        Assert.Equal(clip, form.cboVideoSource.Items(0))
        Assert.True(form.btnRun.Enabled AndAlso form.PlayToolStripMenuItem.Enabled AndAlso form.btnVideoTarget.Enabled AndAlso form.btnSubtitleSource.Enabled)
        ' The preview appears asynchronously, so WaitFor polls for a visible window with an image
        ' before its size is checked.
        Assert.True(WaitFor(Function() Window() IsNot Nothing AndAlso Window().Visible AndAlso Window().Image IsNot Nothing))
        Assert.Equal(New Size(320, 240), Window().Image.Size)
        ' Exit saves the recent list, so a newly started form must list the clip first.
        form.mnuExit.PerformClick()
        Assert.Equal(clip, spotqte.My.MySettings.Default.RecentSourceVideos(0))
        Assert.Equal(clip, StartMain().cboVideoSource.Items(0))
    End Sub

    <Fact>
    Public Sub ARecentEntryThatIsNotAnAviIsRefusedAndDropped()
        Dim bad As String = Make.TempFile(".avi")
        ' The file has an .avi name but plain-text content, so it is refused at render time.
        File.WriteAllText(bad, "not a video")
        Using d As New Dialogs(Dialogs.Press("OK"))
            OpenClip(form, bad)
            Assert.Equal({"Cannot render this media file: The file is not a RIFF AVI file."}, d.Messages)
        End Using
        Assert.False(form.cboVideoSource.Items.Contains(bad))
        Assert.False(form.btnRun.Enabled)
        ' The window is moved and resized between the failed open and the good one, and the good
        ' clip must still load.
        form.Left += 10
        form.Width += 10
        OpenClip(form, Make.Avi(250))
        Assert.Equal("00:00:10:00", form.labelVideoDuration.Text)
    End Sub

    <Fact>
    Public Sub PlayAndPauseFromButtonMenuAndKeypad()
        OpenClip(form, Make.Avi(250))
        Assert.Equal(1, Video(form).GetState())
        form.btnRun.PerformClick()
        Assert.Equal(2, Video(form).GetState())
        Pump(600)
        form.PauseToolStripMenuItem.PerformClick()
        Assert.Equal(1, Video(form).GetState())
        ' At 25 frames a second, 600 ms is about 15 frames. The 8 to 40 range allows for timer
        ' slack.
        Dim stoppedAt As Integer = Frame(form)
        Assert.InRange(stoppedAt, 8, 40)
        Pump(300)
        ' While paused, further pumping must not move the position.
        Assert.Equal(stoppedAt, Frame(form))
        KeyDown(form, Keys.NumPad5)
        Assert.Equal(2, Video(form).GetState())
        ' NumPad5 started playback, and the Play menu item now returns the state to 1.
        form.PlayToolStripMenuItem.PerformClick()
        Assert.Equal(1, Video(form).GetState())
        Assert.True(WaitFor(Function() form.labelVideoPosition.Text = spotqte.Utils.CalculateSMPTE(Frame(form), True, False)))
    End Sub

    <Fact>
    Public Sub ControlsMoveThePositionAndSetTheEncodingSection()
        OpenClip(form, Make.Avi(250))
        ' Fast forward and rewind move 25 frames and the frame steps move one. From 24, two fast
        ' forwards reach 74, shown as "00:00:02:24", and rewind then gives 49.
        form.FastForwardToolStripMenuItem.PerformClick()
        Assert.Equal(25, Frame(form))
        form.FrameForwardToolStripMenuItem.PerformClick()
        Assert.Equal(26, Frame(form))
        form.FrameBackToolStripMenuItem.PerformClick()
        form.FrameBackToolStripMenuItem.PerformClick()
        Assert.Equal(24, Frame(form))
        form.SetStartTimeToolStripMenuItem.PerformClick()
        form.btnFastForward.PerformClick()
        form.btnFastForward.PerformClick()
        form.SetStopTimeToolStripMenuItem.PerformClick()
        Assert.Equal({"00:00:00:24", "00:00:02:24"}, {form.labelStart.Text, form.labelEnd.Text})
        form.GoToStartTimeToolStripMenuItem.PerformClick()
        Assert.Equal(24, Frame(form))
        form.GoToStopTimeToolStripMenuItem.PerformClick()
        Assert.Equal(74, Frame(form))
        form.RewindToolStripMenuItem.PerformClick()
        Assert.Equal(49, Frame(form))
        form.ClearStartAndStopTimesToolStripMenuItem.PerformClick()
        Assert.Equal({"00:00:00:00", "00:00:10:00"}, {form.labelStart.Text, form.labelEnd.Text})
    End Sub

    <Fact>
    Public Sub KeypadKeysWorkTheControls()
        OpenClip(form, Make.Avi(250))
        ' On the keypad, 9 is fast forward, 6 frame forward, 4 frame back, 7 rewind, − set start,
        ' + set stop, * go to stop, / go to start and . clear. So start is set at frame 26
        ' ("00:00:01:01"), and 26+25−1 = 50 gives a stop of "00:00:02:00".
        KeyDown(form, Keys.NumPad9)
        KeyDown(form, Keys.NumPad6)
        Assert.Equal(26, Frame(form))
        KeyDown(form, Keys.Subtract)
        KeyDown(form, Keys.NumPad9)
        KeyDown(form, Keys.NumPad4)
        KeyDown(form, Keys.Add)
        Assert.Equal({"00:00:01:01", "00:00:02:00"}, {form.labelStart.Text, form.labelEnd.Text})
        KeyDown(form, Keys.NumPad7)
        Assert.Equal(25, Frame(form))
        KeyDown(form, Keys.Multiply)
        Assert.Equal(50, Frame(form))
        KeyDown(form, Keys.Divide)
        Assert.Equal(26, Frame(form))
        KeyDown(form, Keys.Decimal)
        Assert.Equal({"00:00:00:00", "00:00:10:00"}, {form.labelStart.Text, form.labelEnd.Text})
    End Sub

    <Fact>
    Public Sub TheSeekBarMovesThePositionAndFollowsIt()
        OpenClip(form, Make.Avi(250))
        Dim mouse As New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0)
        ' While the mouse is down, the timer that makes the seek bar follow playback is off, so it
        ' cannot overwrite the dragged value.
        Call_(form.scrollVideo, "OnMouseDown", mouse)
        Assert.False(form.timerUpdateSeekbarVideoPosition.Enabled)
        form.scrollVideo.Value = 4
        Call_(form.scrollVideo, "OnScroll", EventArgs.Empty)
        ' Seek-bar value 4 is four seconds, which is frame 100 at 25 frames a second.
        Assert.Equal(100, Frame(form))
        Call_(form.scrollVideo, "OnMouseUp", mouse)
        Assert.True(form.timerUpdateSeekbarVideoPosition.Enabled)
        form.btnFastForward.PerformClick()
        form.btnFastForward.PerformClick()
        ' Once the timer is back on, the bar follows the position: 100 + 2 × 25 = 150 frames reads
        ' as value 6.
        Assert.True(WaitFor(Function() form.scrollVideo.Value = 6))
    End Sub

    <Fact>
    Public Sub ASecondSourceReplacesTheFirst()
        OpenClip(form, Make.Avi(250))
        Dim first As spotqte.clsVideoFile = Video(form)
        ' The second clip has 100 frames at 160 × 120, so it shows as four seconds with a preview
        ' 160 wide.
        OpenClip(form, Make.Avi(100, 160, 120))
        Assert.NotSame(first, Video(form))
        Assert.Equal("00:00:04:00", form.labelVideoDuration.Text)
        Assert.True(WaitFor(Function() Window() IsNot Nothing AndAlso Window().Image IsNot Nothing AndAlso Window().Image.Width = 160))
    End Sub

    <Fact>
    Public Sub TheTargetIsChosenInTheSaveDialog()
        OpenClip(form, Make.Avi(250))
        Dim target As String = Make.TempFile(".mov")
        Using New Dialogs(Dialogs.PickFile(target))
            form.btnVideoTarget.PerformClick()
        End Using
        Assert.Equal(target, form.txtVideoTarget.Text)
        ' The chosen path is kept both in the text box and in the shared global.
        Assert.Equal(target, spotqte.Globals.videoTargetFileName)
    End Sub
End Class
