' Runs the main window that previews a source video, marks start and end timecodes, imports a
' subtitle file and encodes the video to a target file with the subtitles overlaid as images.
' OpenMediaFile builds the preview object in Video, and timers poll it to move the timecode label
' and seek bar. StartEncoding releases that preview, turns subtitle times into frame numbers,
' builds clsEncoder and starts timers that report progress and free disk space and that add, show
' and remove each subtitle bitmap at its frames. StopEncoding tears the encoder down, reopens the
' preview and resets the subtitle flags for the next session. Shared variables such as
' gbTCFrameRate, oneFrameinSecs, lstSubtitle and currentSubtitle tie these steps together.
Imports System.IO
Imports DirectShowLib
Imports eWorker.QTEncoderLib

Public Class frmMain

    ''' <summary>
    ''' Preview of the opened source file; Nothing whenever no source is open or while the encoder
    ''' owns the file, and every preview action checks for that first.
    ''' </summary>
    Dim WithEvents Video As clsVideoFile
    Dim timerVideoPlayPosition As New System.Timers.Timer
    Dim timerVideoEncoderStatus As New System.Timers.Timer
    Dim timerPicMixer As New System.Timers.Timer
    ''' <summary>
    ''' Set around changes the code makes to cboVideoSource, so its SelectedIndexChanged handler
    ''' does not reopen the file or remove entries in response.
    ''' </summary>
    Dim meChanging As Boolean = False
    ''' <summary>
    ''' Read from the preview when a file opens; chooses between encoder position and output frame
    ''' count for the timecode label and the timing method during encoding.
    ''' </summary>
    Dim videoCanGetCurrentPos As Boolean

    Dim encVideoSettings As eWorker.QTEncoderLib.IVideoSettings
    Dim encAudioSettings As eWorker.QTEncoderLib.IAudioSettings
    Dim encAudioChannels As eWorker.QTEncoderLib.AudioChannels
    Dim encVideoFormat As eWorker.QTEncoderLib.VideoFormat
    Dim encVideoWidth As Integer
    Dim encVideoHeight As Integer
    Dim encVideoBitRate As Integer
    Dim encoder As clsEncoder
    ''' <summary>
    ''' True from just before encoder.Run until StopEncoding; decides whether the Encode button and
    ''' the Esc key start or stop a session.
    ''' </summary>
    Dim encoding As Boolean = False
    ''' <summary>
    ''' Index into My.Computer.FileSystem.Drives for the target drive, read on every status tick to
    ''' check free space.
    ''' </summary>
    Dim diskDeviceNumber As Integer

    ''' <summary>
    ''' Copied from My.Settings when encoding starts; selects which counter the subtitle mixer
    ''' compares with subtitle frames.
    ''' </summary>
    Dim encoderTimingMethod As Integer
    ''' <summary>
    ''' Compare subtitle frames with frames fed into the encoder.
    ''' </summary>
    Const ENCODER_TIMING_FRAME_IN As Integer = 0
    ''' <summary>
    ''' Compare subtitle frames with frames the encoder has written out.
    ''' </summary>
    Const ENCODER_TIMING_FRAME_OUT As Integer = 1
    ''' <summary>
    ''' Convert the encoder's seek position to frames, falling back to the input frame count when
    ''' the source cannot report its position.
    ''' </summary>
    Const ENCODER_TIMING_POSITION As Integer = 2

    ''' <summary>
    ''' Signature used with BeginInvoke to move timer callbacks onto the UI thread.
    ''' </summary>
    Public Delegate Sub InvokeDelegate()

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()

        ' The order matters: GetSettings fills the size list before UpdateStatusBar reads its
        ' index, and the recent-file list is loaded before the user can pick from it.
        InitToolbar()
        GetSettings()
        UpdateStatusBar()
        GetRecentSourceVideos()
        CheckLogFile()
    End Sub


    ' Form events
    ' ----------

    Private Sub frmMain_Move(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Move
        If Not Video Is Nothing Then
            ' Reattaches the preview to the panel at its new screen position, keeping the chosen
            ' encoder size.
            Video.ConfigureVideo(PanelVideo, GetEncoderVideoWidth, GetEncoderVideoHeight)
        End If
    End Sub

    Private Sub frmMain_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' Runs after the window is visible, so the activation dialog appears over the main form.
        CheckIfRegistered()
    End Sub

    Private Sub frmMain_Resize(sender As Object, e As System.EventArgs) Handles Me.Resize
        If Not Video Is Nothing Then
            ' Resizes the preview output to the panel; during encoding the encoder's own output
            ' window is resized as well.
            Video.ConfigureVideo(PanelVideo, GetEncoderVideoWidth, GetEncoderVideoHeight)
        End If
        If Not encoder Is Nothing Then
            encoder.ConfigureVideoWindow(PanelVideo)
        End If
    End Sub

    Private Sub frmMain_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        If Not encoder Is Nothing Then
            ' Closing is refused while an encoder object exists, but the preview is still released
            ' and the settings are still saved below.
            e.Cancel = True
        End If

        ClearUpVideo(True)
        SaveRecentSourceVideos()
        SaveSettings()

    End Sub

    Private Sub GetSettings()
        ' Starts from the configured rate; it is replaced by the file's own rate once a video is
        ' opened.
        gbTCFrameRate = GetEncoderFrameRate()
        With cboVideoSize
            ' The order of these entries must match the index tables in GetEncoderVideoWidth and
            ' GetEncoderVideoHeight; "Auto" at index 0 maps to 0 x 0.
            .Items.Add("Auto")
            .Items.Add("352 x 240")
            .Items.Add("352 x 288")
            .Items.Add("640 x 480")
            .Items.Add("720 x 480")
            .Items.Add("720 x 576")
            .Items.Add("960 x 720")
            .Items.Add("1280 x 720")
            .Items.Add("1440 x 1080")
            .Items.Add("1920 x 1080")
            ' Setting SelectedIndex raises SelectedIndexChanged, which already refreshes the
            ' status bar; no video is open yet, so nothing else happens.
            .SelectedIndex = My.Settings.EncoderVideoSize
        End With
        cboEncoder.SelectedIndex = My.Settings.EncoderCompression
    End Sub

    Private Sub UpdateStatusBar()
        ' Every label is rebuilt from the current combo selections and saved settings, so it can
        ' be called after any of them changes.
        statusLabelVideoFormat.Text = GetEncoderCompressionString()

        Dim lWidth As Integer
        Dim lHeight As Integer
        lWidth = GetEncoderVideoWidth()
        lHeight = GetEncoderVideoHeight()
        ' Both dimensions are 0 only for the "Auto" entry, which means the source size is kept.
        If lWidth = 0 And lHeight = 0 Then
            statusLabelVideoSize.Text = "Auto"
        Else
            statusLabelVideoSize.Text = lWidth & "x" & lHeight
        End If

        statusLabelFrameRate.Text = GetEncoderFrameRate.ToString & " fps"
        statusLabelBitrate.Text = GetEncoderVideoBitrate.ToString & " kbps"
        statusLabelAudioFormat.Text = GetEncoderAudioFormat.ToString
    End Sub

    Private Sub SaveSettings()
        ' Stores combo indexes, not sizes or formats, so the item order in GetSettings and the
        ' index tables must stay in step.
        My.Settings.EncoderVideoSize = cboVideoSize.SelectedIndex
        My.Settings.EncoderCompression = cboEncoder.SelectedIndex
    End Sub


    Private Sub InitToolbar()
        ToolbarVideo.Renderer = New clsMyToolStripRenderer
        ' Turns off the rounded corners the professional renderer draws by default.
        CType(ToolbarVideo.Renderer, ToolStripProfessionalRenderer).RoundedEdges = False

        btnRun.Image = My.Resources.Play32
        btnRewind.Image = My.Resources.Rewind
        btnStepBack.Image = My.Resources.Previous
        btnGotoStart.Image = My.Resources.First
        btnClearStartEndPoints.Image = My.Resources.del24

        btnGotoEnd.Image = My.Resources.Last
        btnStep.Image = My.Resources._Next
        btnFastForward.Image = My.Resources.Forward
        btnEncode.Image = My.Resources.Record32
    End Sub

    Private Sub GetRecentSourceVideos()
        ' The setting is Nothing until the list has been saved once, so the null test keeps the
        ' first run from failing.
        If Not My.Settings.RecentSourceVideos Is Nothing Then
            If My.Settings.RecentSourceVideos.Count > 0 Then
                For Ct As Integer = 0 To My.Settings.RecentSourceVideos.Count - 1
                    cboVideoSource.Items.Add(My.Settings.RecentSourceVideos(Ct))
                Next
            End If
        End If
    End Sub

    Private Sub CheckIfRegistered()
        Dim msg As String = ""
        Dim result As Byte
        GetCurrentKey(result, msg)
        ' A result of 0 shows the activation dialog; any other value lets the program start
        ' without it.
        If result = 0 Then
            frmActivate.labelMessage.Text = "This version of Spot QTE has not been registered. To register it now, enter your 35 character registration key in the field below and click Activate." & vbNewLine & "Make sure you are connected to the Internet before proceeding."
            frmActivate.ShowDialog()
        End If
    End Sub

    Private Sub CheckLogFile()
        Try
            If File.Exists(logFileName) Then
                Dim inf As New FileInfo(logFileName)
                ' Deletes the whole log once it passes 250000 bytes instead of trimming it; any
                ' error, such as a locked file, is ignored and the log is kept.
                If inf.Length > 250000 Then
                    File.Delete(logFileName)
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub frmMain_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Esc only stops a running session; other keys still drive the player controls below.
        If encoding Then
            If e.KeyCode = Keys.Escape Then
                StopEncoding()
            End If
        End If

        If e.KeyCode = Keys.NumPad5 Then
            ' Suppressing the key press stops the keystroke from also reaching the control that
            ' has focus.
            e.SuppressKeyPress = True
            PlayVideo()
        ElseIf e.KeyCode = Keys.NumPad4 Then
            MediaStepBack()
            e.SuppressKeyPress = True
        ElseIf e.KeyCode = Keys.NumPad6 Then
            MediaStep()
            e.SuppressKeyPress = True
        ElseIf e.KeyCode = Keys.NumPad7 Then
            e.SuppressKeyPress = True
            MediaRewind()
        ElseIf e.KeyCode = Keys.NumPad9 Then
            e.SuppressKeyPress = True
            MediaForward()
        ElseIf e.KeyCode = Keys.Subtract Then
            ' Keypad minus and plus mark the current position as the encode start and end.
            e.SuppressKeyPress = True
            MediaSetEncoderStart()
        ElseIf e.KeyCode = Keys.Add Then
            e.SuppressKeyPress = True
            MediaSetEncoderEnd()
        ElseIf e.KeyCode = Keys.Divide Then
            e.SuppressKeyPress = True
            MediaGotoStart()
        ElseIf e.KeyCode = Keys.Multiply Then
            e.SuppressKeyPress = True
            MediaGotoEnd()
        ElseIf e.KeyCode = Keys.Decimal Then
            e.SuppressKeyPress = True
            MediaClearStartStopTimes()
        End If
    End Sub



    Private Sub SaveRecentSourceVideos()
        Dim sc As New Specialized.StringCollection
        For Ct As Integer = 0 To cboVideoSource.Items.Count - 1
            ' Copies the combo items in display order, newest first, so the next start shows them
            ' in the same order.
            sc.Add(cboVideoSource.Items(Ct))
        Next
        My.Settings.RecentSourceVideos = sc
    End Sub

    Private Sub mnuExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExit.Click
        Me.Close()
    End Sub

    ' Open About box
    ' --------------
    Private Sub AboutToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AboutToolStripMenuItem.Click
        About.ShowDialog()
    End Sub

    ' Open Source Video
    ' -----------------
    Private Sub btnVideoSource_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnVideoSource.Click, mnuSourceVideo.Click

        ' The filter index is saved so the next dialog opens on the same file type.
        Dim ofd As New OpenFileDialog

        Dim bContinue As Boolean = False
        Dim sSelectedFileName As String = ""

        ' The audio list is built but not used in the filter below.
        Dim lVideoList As String = "*.avi;*.mov;*.mp4;*.mpg;*.mpeg;*.wmv;*.asf;*.vob"
        Dim lAudioList As String = "*.wav;*.wma;*.mp3;*.aac"

        With ofd
            .Title = "Select Encoder Video Source"
            .Filter = "Video files|" & lVideoList
            .FilterIndex = My.Settings.LastVideoSourceFilterIndex
            .FileName = ""
        End With

        If ofd.ShowDialog = Windows.Forms.DialogResult.OK Then

            ' Lets the dialog finish repainting the form before the slow media graph build starts.
            Application.DoEvents()

            My.Settings.LastVideoSourceFilterIndex = ofd.FilterIndex
            sSelectedFileName = ofd.FileName

            ' OpenMediaFile already puts the name at the top of the recent list; the guard only
            ' keeps the text change from reopening the file.
            If OpenMediaFile(sSelectedFileName) Then
                meChanging = True
                cboVideoSource.Text = sSelectedFileName
                meChanging = False
            End If

        End If

        ofd.Dispose()
    End Sub

    Private Sub cboVideoSource_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cboVideoSource.SelectedIndexChanged
        ' Skips changes made by the code itself.
        If meChanging Then Exit Sub

        ' An entry that no longer opens, for example a moved file, is dropped from the recent
        ' list.
        If Not OpenMediaFile(cboVideoSource.Text) Then
            meChanging = True
            cboVideoSource.Items.Remove(cboVideoSource.Text)
            meChanging = False
        End If
    End Sub

    Private Sub AddVideoNameToComboBox(ByVal videoName As String)
        ' New names go to the top of the list; a name already present is neither moved nor added
        ' again.
        If Not ComboItemExists(videoName, cboVideoSource) Then
            meChanging = True
            cboVideoSource.Items.Insert(0, videoName)
            meChanging = False
        End If
    End Sub

    Private Function OpenMediaFile(ByVal mediaFilename As String) As Boolean

        ' Releases any previous preview and its timers first, so only one graph holds a source
        ' file at a time.
        ClearUpVideo()

        Dim errText As String = ""

        ' errText is filled by the constructor when building fails and is shown in the message
        ' below.
        Video = New clsVideoFile(mediaFilename, PanelVideo, gbTCFrameRate, GetEncoderVideoWidth, GetEncoderVideoHeight, errText)

        ' Failed is read instead of catching an exception, so the constructor reports errors
        ' through that flag and errText.
        If Not Video.Failed Then
            videoSourceFileName = mediaFilename

            AddVideoNameToComboBox(videoSourceFileName)

            ' Configure start and end points (editor and encoder)
            GetRequiredVideoInfo()

            ' Enable video playback controls and menu items
            SetVideoPlayEnabledState(True)

            ' Start playing the video
            Video.StopWhenReady()
            Video.Pause()
            ' The timer starts only after the graph is ready, because its callbacks read the
            ' position from Video.
            StartVideoTimer()

            Return True
        Else
            ' The failed object is released again, leaving Video as Nothing and the player
            ' controls disabled.
            MsgBox("Cannot render this media file: " & errText, vbCritical)
            ClearUpVideo()
            Return False
        End If
    End Function

    Private Sub GetRequiredVideoInfo()
        ' lSeek is read but not used further.
        Dim lSeek As Boolean
        ' Editor list
        lSeek = Video.CanSeekAbsolute()
        ' Stored for the encoding session, when Video itself has already been released.
        videoCanGetCurrentPos = Video.CanGetCurrentPos()

        ' Get video position seeking information 
        Dim dblDurationSeeking As Double
        dblDurationSeeking = Video.GetDurationSeeking()

        ' Set the video position scroll range (seeking)
        scrollVideo.Maximum = CInt(dblDurationSeeking)

        ' Get (encoder only) video frame rate
        gbTCFrameRate = CSng(Video.GetFrameRateFPS())
        ' A rate of 0 would make the frame duration below infinite, so the default rate from the
        ' settings is used instead.
        If gbTCFrameRate = 0 Then
            MsgBox("The frame rate of this video cannot be determined." & vbNewLine & "The default frame rate of " & My.Settings.DefaultFrameRate & " will be used instead", MsgBoxStyle.Information)
            gbTCFrameRate = My.Settings.DefaultFrameRate
        End If

        ' Calculate and store the duration of one frame in seconds 
        oneFrameinSecs = 1 / gbTCFrameRate ' (in video editing only) duration of one video frame in seconds at the current fps
        oneFrameinMS = oneFrameinSecs * 1000 ' (in video editing only) duration of one video frame in milliseconds at the current fps

        ' Convert the video duration (in seconds) to a timecode value
        labelVideoDuration.Text = CalculateSMPTE(CInt(dblDurationSeeking * gbTCFrameRate), True, False)

        ' Set encoder end timecode to video duration timecode
        labelEnd.Text = labelVideoDuration.Text
    End Sub

    Private Sub ClearUpVideo(Optional FormClosing As Boolean = False)
        ' The position timer is stopped before Video is released, so no callback reads a disposed
        ' object.
        StopVideoTimer()
        If Not Video Is Nothing Then
            ' The graph is stopped before it is disposed, and the field is cleared so every later
            ' null check sees that no source is open.
            Video.StopGraph()
            Video.Dispose()
            Video = Nothing
        End If
        ' While the form is closing the controls are left alone, as they are being destroyed.
        If Not FormClosing Then
            SetVideoPlayEnabledState(False)
        End If
    End Sub

    Private Sub SetVideoPlayEnabledState(ByVal Enable As Boolean)
        ' The position label is reset in both cases; the duration is reset only when disabling,
        ' because GetRequiredVideoInfo fills it in after enabling.
        labelVideoPosition.Text = "00:00:00:00"
        If Not Enable Then
            labelVideoDuration.Text = "00:00:00:00"
        End If
        If Enable Then
            EnablePlayerControls()
        Else
            DisablePlayerControls()
        End If
    End Sub

    ' Open Video Target
    ' -----------------
    Private Sub btnVideoTarget_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnVideoTarget.Click, mnuTargetVideo.Click

        Dim sfd As New SaveFileDialog

        With sfd
            .Title = "Select Encoded File Name"
            .Filter = "QuickTime video files (*.mov)|*.mov"
            ' Reuses the source dialog's saved index; this dialog has only one filter entry.
            .FilterIndex = My.Settings.LastVideoSourceFilterIndex
            .FileName = ""
        End With

        If sfd.ShowDialog = Windows.Forms.DialogResult.OK Then
            ' Only the text box is shown to the user; StartEncoding reads the target from the text
            ' box.
            videoTargetFileName = sfd.FileName
            txtVideoTarget.Text = videoTargetFileName
        End If

        sfd.Dispose()
    End Sub

    ' Video playing timer
    ' -------------------

    Public Sub StartVideoTimer()
        Dim intTimerInterval As Double

        ' 40 ms gives about 25 label updates a second.
        intTimerInterval = 40                          ' interval time (in milliseconds)
        ' The handler is attached here and detached in StopVideoTimer; the two calls must stay
        ' paired, or each extra start adds another handler and doubles the updates.
        AddHandler timerVideoPlayPosition.Elapsed, AddressOf OnTimerVideoTCEvent ' actions to be completed every time the timer interval 'goes off'
        timerVideoPlayPosition.Interval = intTimerInterval   ' get interval time
        timerVideoPlayPosition.Enabled = True

        ' This second timer is a Windows Forms timer on the UI thread and moves the seek bar,
        ' while the timer above moves the timecode label.
        timerUpdateSeekbarVideoPosition.Enabled = True      ' slider 'get video position'
    End Sub

    Public Sub StopVideoTimer()
        timerVideoPlayPosition.Enabled = False
        ' Detaching here keeps the next StartVideoTimer from adding a second handler.
        RemoveHandler timerVideoPlayPosition.Elapsed, AddressOf OnTimerVideoTCEvent
        timerUpdateSeekbarVideoPosition.Enabled = False
    End Sub

    ''' <summary>
    ''' System.Timers.Timer raises this on a pool thread, so the label is updated through
    ''' BeginInvoke on the UI thread; errors, for example when the window handle is gone, are
    ''' ignored.
    ''' </summary>
    Private Sub OnTimerVideoTCEvent(ByVal source As Object, ByVal e As System.Timers.ElapsedEventArgs)
        If Not Video Is Nothing Then
            Try
                labelVideoPosition.BeginInvoke(New InvokeDelegate(AddressOf InvokeVideoPlayPosition))
            Catch Ex As Exception

            End Try
        End If
    End Sub

    Public Sub InvokeVideoPlayPosition()
        Try
            Dim dblCurrentPos As Double

            ' Video can be cleared between the timer tick and this call; the Try swallows the
            ' resulting error.
            dblCurrentPos = Video.GetPositionSeeking()
            ' Seconds times frame rate gives the frame number, e.g. 12.5 s at 25 fps gives 312.5,
            ' which CInt rounds to the even value 312.
            labelVideoPosition.Text = CalculateSMPTE(CInt(dblCurrentPos * gbTCFrameRate), True, False)
        Catch Ex As Exception

        End Try
    End Sub

    Private Sub timerUpdateSeekbarPosition_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles timerUpdateSeekbarVideoPosition.Tick
        If Video Is Nothing Then Exit Sub

        ' The seek bar counts seconds, so the position is rounded to the nearest whole second.
        scrollVideo.Value = CInt(Video.GetPositionSeeking())

    End Sub

    Private Sub Video_Paused() Handles Video.Paused
        ' The play image is restored from the Paused event, so pauses started anywhere, not only
        ' by this button, update it.
        btnRun.Image = My.Resources.Play32
    End Sub

    Private Sub btnPause_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PauseToolStripMenuItem.Click
        ' The Pause menu item uses the same toggle as Play, so it also starts playback when the
        ' video is paused.
        PlayVideo()
    End Sub

    Private Sub btnRun_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRun.Click, PlayToolStripMenuItem.Click
        PlayVideo()
    End Sub

    Private Sub PlayVideo()
        If Not Video Is Nothing Then
            Dim state As Int32 = Video.GetState()
            ' Paused or stopped starts playback; running pauses it, and the Paused event then
            ' resets the button image.
            If state = GraphState.Paused Or state = GraphState.Stopped Then
                Video.Run()
                btnRun.Image = My.Resources.Pause32
            ElseIf state = GraphState.Running Then
                Video.Pause()
            End If
        End If
    End Sub

    Private Sub btnRewind_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRewind.Click, RewindToolStripMenuItem.Click
        MediaRewind()
    End Sub

    Private Sub MediaRewind()
        If Not Video Is Nothing Then
            Dim state As Int32 = Video.GetState()
            ' Each seek command pauses first, so it acts on a still frame and leaves playback
            ' paused.
            If state <> GraphState.Paused Then
                Video.Pause()
            End If
            Video.RewindSeeking()
        End If
    End Sub

    Private Sub btnForward_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFastForward.Click, FastForwardToolStripMenuItem.Click
        MediaForward()
    End Sub

    Private Sub MediaForward()
        If Not Video Is Nothing Then
            Dim state As Int32 = Video.GetState()
            If state <> GraphState.Paused Then
                Video.Pause()
            End If
            Video.ForwardSeeking()
        End If
    End Sub

    Private Sub btnStepBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStepBack.Click, FrameBackToolStripMenuItem.Click
        MediaStepBack()
    End Sub

    Private Sub MediaStepBack(Optional WithAudio As Boolean = False)
        If Not Video Is Nothing Then
            Dim state As Int32 = Video.GetState()
            If state <> GraphState.Paused Then
                Video.Pause()
            End If
            ' Frame steps go through the seeking interface by default; the audio variants are only
            ' used when a caller asks for them.
            If WithAudio = False Then
                Video.StepBackSeeking()
            Else
                Video.StepBackWithAudio()
            End If
        End If
    End Sub

    Private Sub btnStep_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStep.Click, FrameForwardToolStripMenuItem.Click
        MediaStep()
    End Sub

    Private Sub MediaStep(Optional WithAudio As Boolean = False)
        If Not Video Is Nothing Then
            Dim state As Int32 = Video.GetState()
            If state <> GraphState.Paused Then
                Video.Pause()
            End If
            If WithAudio Then
                Video.StepForwardWithAudio()
            Else
                Video.StepForwardSeeking()
            End If
        End If
    End Sub

    Private Sub btnGotoStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGotoStart.Click, GoToStartTimeToolStripMenuItem.Click
        MediaGotoStart()
    End Sub

    Private Sub MediaGotoStart()
        If Not Video Is Nothing Then
            Video.Pause()

            ' The start timecode becomes a frame count and then seconds, e.g. frame 250 times 0.04
            ' s gives 10 s at 25 fps.
            Dim seekLocalStart As Double = FramesToPosition(CalculateFrames(labelStart.Text), oneFrameinSecs)
            Video.SetPositionSeeking(seekLocalStart)
        End If
    End Sub

    Private Sub btnGotoEnd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGotoEnd.Click, GoToStopTimeToolStripMenuItem.Click
        MediaGotoEnd()
    End Sub

    Private Sub MediaGotoEnd()
        If Not Video Is Nothing Then
            Video.Pause()

            ' Same conversion as the start, using the end timecode.
            Dim seekLocalEnd As Double = FramesToPosition(CalculateFrames(labelEnd.Text), oneFrameinSecs)
            Video.SetPositionSeeking(seekLocalEnd)
        End If
    End Sub


    Private Sub scrollVideo_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles scrollVideo.MouseDown
        If Not Video Is Nothing Then
            ' The seek-bar timer is paused while the user drags, so it does not move the thumb
            ' back to the playing position.
            timerUpdateSeekbarVideoPosition.Enabled = False
            Dim state As Int32 = Video.GetState()
            If state <> GraphState.Paused Then
                Video.Pause()
            End If
        End If
    End Sub

    Private Sub scrollVideo_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles scrollVideo.MouseUp
        If Not Video Is Nothing Then
            ' Seeks to the released position before the timer takes over the bar again.
            Video.SetPositionSeeking(scrollVideo.Value)
            timerUpdateSeekbarVideoPosition.Enabled = True
        End If
    End Sub

    Private Sub scrollVideo_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles scrollVideo.Scroll
        If Not Video Is Nothing Then
            ' Seeks while dragging so the picture follows the thumb; the value is in whole
            ' seconds.
            Video.SetPositionSeeking(scrollVideo.Value)
        End If
    End Sub

    Private Sub btnClearStartEndPoints_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClearStartEndPoints.Click, ClearStartAndStopTimesToolStripMenuItem.Click
        MediaClearStartStopTimes()
    End Sub

    Private Sub MediaClearStartStopTimes()
        ' Resets the range to the whole file, the same range GetRequiredVideoInfo sets when a file
        ' opens.
        labelStart.Text = "00:00:00:00"
        labelEnd.Text = labelVideoDuration.Text
    End Sub

    Private Sub btnSetStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetStart.Click, SetStartTimeToolStripMenuItem.Click
        MediaSetEncoderStart()
    End Sub

    Private Sub MediaSetEncoderStart()
        If Not Video Is Nothing Then
            Dim dblCurrentPos As Double
            dblCurrentPos = Video.GetPositionSeeking()
            ' Marks the current position as a timecode, rounded to the nearest frame; the end
            ' marker below works the same way.
            labelStart.Text = CalculateSMPTE(CInt(dblCurrentPos * gbTCFrameRate), True, False)
        End If
    End Sub

    Private Sub btnSetEnd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetEnd.Click, SetStopTimeToolStripMenuItem.Click
        MediaSetEncoderEnd()
    End Sub

    Private Sub MediaSetEncoderEnd()
        If Not Video Is Nothing Then
            Dim dblCurrentPos As Double
            dblCurrentPos = Video.GetPositionSeeking()
            labelEnd.Text = CalculateSMPTE(CInt(dblCurrentPos * gbTCFrameRate), True, False)
        End If
    End Sub

    Private Sub btnSubtitleSource_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSubtitleSource.Click, mnuSubtitleSource.Click
        Dim ofd As New OpenFileDialog
        With ofd
            .Title = "Select Subtitle File"
            .Filter = GetFileImportFilterList()
            .FileName = ""
            ' The filter index picked here also tells OpenSubtitleFile which format parser to use.
            .FilterIndex = My.Settings.LastSubtitleFileFilterIndex
        End With

        If ofd.ShowDialog = Windows.Forms.DialogResult.OK Then

            My.Settings.LastSubtitleFileFilterIndex = ofd.FilterIndex

            ' Get the frame rate of the subs before it is imported
            If frmFileFrameRate.ShowDialog = Windows.Forms.DialogResult.OK Then
                Dim frameRate As Single = 0

                ' Get the frame rate of the file
                Select Case frmFileFrameRate.cboFrameRate.SelectedIndex
                    ' The list order of the frame-rate combo must match these cases; an index
                    ' outside them leaves 0, which then differs from any real video rate.
                    Case 0 : frameRate = 23.976
                    Case 1 : frameRate = 24
                    Case 2 : frameRate = 25
                    Case 3 : frameRate = 29.97
                    Case 4 : frameRate = 30
                    Case 5 : frameRate = 50
                    Case 6 : frameRate = 59.94
                    Case 7 : frameRate = 60
                End Select

                ' Single values are compared exactly, so 29.97 against a measured 29.970029 also
                ' asks the user.
                If frameRate <> gbTCFrameRate Then
                    Dim msg As String = "The subtitle file frame rate (" & frameRate & ") does not match the video source frame rate (" & gbTCFrameRate & "). This is not necessarily an error and may simply be due to a small variation in the frame rate of the source video." & vbNewLine & vbNewLine & "Continue anyway?"
                    Dim result As MsgBoxResult = MsgBox(msg, MsgBoxStyle.YesNo + MsgBoxStyle.Information)
                    If result = MsgBoxResult.No Then
                        txtSubtitleSource.Text = ""
                        ofd.Dispose()
                        frmFileFrameRate.Dispose()
                        Exit Sub
                    End If
                End If
            End If

            ' Close the window
            frmFileFrameRate.Dispose()

            ' The text box is only filled on success, and filling it is what enables the encode
            ' and view buttons.
            If OpenSubtitleFile(ofd.FileName, ofd.FilterIndex) Then
                txtSubtitleSource.Text = ofd.FileName
            End If

        End If

        ofd.Dispose()
    End Sub

    Private Function OpenSubtitleFile(ByVal fileName As String, ByVal importFileType As Integer) As Boolean

        ' The list is replaced before parsing, so a failed import leaves an empty list rather than
        ' the previous subtitles.
        Dim errString As String = "Unable to open " & fileName

        ' Wipe the existing subtitle file
        If Not lstSubtitle Is Nothing Then
            lstSubtitle.Clear()
        End If
        lstSubtitle = New List(Of clsSubtitleTemplate)

        ' importFileType is the save dialog's filter index, matched against the FILTER_ constants;
        ' an index outside them keeps the empty list and still returns True.
        Select Case importFileType
            Case FILTER_SPOT ' .spot
                If Not OpenSpotFile(fileName) Then
                    MsgBox(errString)
                    Return False
                End If
            Case FILTER_PAC ' .pac
                Dim cancel As Boolean
                If Not OpenPACFile(fileName, cancel) Then
                    ' A PAC import the user cancels returns False without an error message.
                    If cancel = False Then
                        MsgBox(errString)
                    End If
                    Return False
                End If
            Case FILTER_EBU ' .stl
                If Not OpenEBUFile(fileName) Then
                    MsgBox(errString)
                    Return False
                End If
            Case FILTER_SRT ' .srt
                ' Get the encoding of the file
                frmGetFileEncoding.fileToAdd = fileName
                ' SRT text has no fixed encoding, so the user picks one; cancelling that dialog
                ' ends the import with False.
                If frmGetFileEncoding.ShowDialog = Windows.Forms.DialogResult.OK Then
                    Dim SRTEncoding As System.Text.Encoding = GetEncodingFromIndex(frmGetFileEncoding.cboEncoding.SelectedIndex)
                    frmGetFileEncoding.Close()
                    frmGetFileEncoding.Dispose()
                    If Not OpenSRTFile(fileName, SRTEncoding) Then
                        MsgBox(errString)
                        Return False
                    End If
                Else
                    frmGetFileEncoding.Close()
                    frmGetFileEncoding.Dispose()
                    Return False
                End If
        End Select

        Return True

    End Function

    Private Sub btnViewSubtitles_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnViewSubtitles.Click, mnuViewSubtitles.Click
        ' Nothing to show until a subtitle file has been imported.
        If lstSubtitle Is Nothing Then Exit Sub
        frmQuickView.ShowDialog()
        frmQuickView.Close()
        frmQuickView.Dispose()
    End Sub

    Private Sub btnSubtitleDisplay_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSubtitleDisplay.Click, mnuSubtitleDisplay.Click
        ' The preview needs an open source video, so its controls are only enabled when Video
        ' exists.
        frmRenderOptions.btnShowPreview.Enabled = Not Video Is Nothing
        frmRenderOptions.chkLivePreview.Enabled = frmRenderOptions.btnShowPreview.Enabled
        frmRenderOptions.txtLivePreview.Enabled = frmRenderOptions.btnShowPreview.Enabled
        frmRenderOptions.Show()
    End Sub


    Private Sub AddSpoiler()
        Dim msg As String = ""
        Dim result As Byte
        GetCurrentKey(result, msg)
        ' When the key check returns 0, the same case that shows the activation dialog, the
        ' encoder's AddSpoiler is called for this session.
        If result = 0 Then
            encoder.AddSpoiler()
        End If
    End Sub

    Private Sub ProcessTCDFile()
        ' The timecode file sits next to the source with ".tcd" appended, e.g. "clip.avi" gives
        ' "clip.avi.tcd"; without it the subtitle frames stay as ConvertTimesToFrames set them.
        Dim tcdFileName As String = cboVideoSource.Text & ".tcd"
        If Not File.Exists(tcdFileName) Then Exit Sub

        Dim filenum As Integer = FreeFile()

        Dim TCDData As TCDFILE
        Try
            FileOpen(filenum, tcdFileName, OpenMode.Binary)
        Catch ex As Exception
            Exit Sub
        End Try

        Dim bytes As Integer
        ' The file holds fixed-size TCDFILE records, so the record count is the file length
        ' divided by the record size.
        bytes = CInt(FileLen(tcdFileName) / Len(TCDData))
        ' Needs at least one subtitle; StartEncoding checks the count before calling this.
        Dim firstSubTC As String = lstSubtitle(0).TimeIn

        Dim i As Integer
        Dim ix As Integer = 0
        Dim idxMatch As Integer
        Dim TCDDataNothing As TCDFILE
        ' Finds the first record whose timecode equals the first subtitle's in-time; if none
        ' matches, idxMatch stays 0.
        For i = ix To bytes - 1
            FileGet(filenum, TCDData)
            If UnformatCues(TCDData.TC) = firstSubTC Then
                idxMatch = i
                Exit For
            End If
        Next
        Dim offSetLength As Integer
        FileClose(filenum)

        Dim offSetFramesDifference As Integer
        ' The difference between the subtitle's timecode frame and its record index becomes an
        ' offset, e.g. frame 250 matched at record 10 gives 240.
        offSetFramesDifference = CalculateFrames(firstSubTC) - idxMatch

        Dim ct As Integer
        For ct = 0 To lstSubtitle.Count - 1
            ' Every subtitle is shifted by the same offset, so with the example above the first
            ' one starts at frame 10; this overwrites the frames ConvertTimesToFrames set, so it
            ' must run after it.
            lstSubtitle(ct).FramesIn = CalculateFrames(lstSubtitle(ct).TimeIn) - offSetFramesDifference
            lstSubtitle(ct).FramesOut = CalculateFrames(lstSubtitle(ct).TimeOut) - offSetFramesDifference
        Next

    End Sub


    Private Sub CheckEnableEncoderButton() Handles txtSubtitleSource.TextChanged, txtVideoTarget.TextChanged, cboVideoSource.TextChanged
        ' Target and subtitle choices are only offered once a source name has been entered.
        btnVideoTarget.Enabled = cboVideoSource.Text.Length > 0
        mnuTargetVideo.Enabled = cboVideoSource.Text.Length > 0
        btnSubtitleSource.Enabled = cboVideoSource.Text.Length > 0
        mnuSubtitleSource.Enabled = cboVideoSource.Text.Length > 0
        ' Encoding is enabled only when subtitle source, target and video source are all filled
        ' in.
        If txtSubtitleSource.Text.Length > 0 Then
            If txtVideoTarget.Text.Length > 0 Then
                If cboVideoSource.Text.Length > 0 Then
                    btnEncode.Enabled = True
                    EncodeToolStripMenuItem.Enabled = True
                Else
                    btnEncode.Enabled = False
                    EncodeToolStripMenuItem.Enabled = False
                End If
            Else
                btnEncode.Enabled = False
                EncodeToolStripMenuItem.Enabled = False
            End If
        Else
            btnEncode.Enabled = False
            EncodeToolStripMenuItem.Enabled = False
        End If

        ' The view button depends only on the subtitle file name being set.
        btnViewSubtitles.Enabled = txtSubtitleSource.Text.Length > 0
        mnuViewSubtitles.Enabled = btnViewSubtitles.Enabled
    End Sub

    ''' <summary>
    ''' The player buttons and their menu items are switched together; DisablePlayerControls below
    ''' must list the same controls.
    ''' </summary>
    Private Sub EnablePlayerControls()
        btnRun.Enabled = True
        btnRewind.Enabled = True
        btnStepBack.Enabled = True
        btnSetStart.Enabled = True
        btnGotoStart.Enabled = True
        labelStart.Enabled = True
        btnClearStartEndPoints.Enabled = True
        labelEnd.Enabled = True
        btnGotoEnd.Enabled = True
        btnSetEnd.Enabled = True
        btnStep.Enabled = True
        btnFastForward.Enabled = True

        PlayToolStripMenuItem.Enabled = True
        PauseToolStripMenuItem.Enabled = True
        RewindToolStripMenuItem.Enabled = True
        FastForwardToolStripMenuItem.Enabled = True
        FrameBackToolStripMenuItem.Enabled = True
        FrameForwardToolStripMenuItem.Enabled = True
        SetStartTimeToolStripMenuItem.Enabled = True
        GoToStartTimeToolStripMenuItem.Enabled = True
        ClearStartAndStopTimesToolStripMenuItem.Enabled = True
        SetStopTimeToolStripMenuItem.Enabled = True
        GoToStopTimeToolStripMenuItem.Enabled = True
    End Sub

    Private Sub DisablePlayerControls()
        btnRun.Enabled = False
        btnRewind.Enabled = False
        btnStepBack.Enabled = False
        btnSetStart.Enabled = False
        btnGotoStart.Enabled = False
        labelStart.Enabled = False
        btnClearStartEndPoints.Enabled = False
        labelEnd.Enabled = False
        btnGotoEnd.Enabled = False
        btnSetEnd.Enabled = False
        btnStep.Enabled = False
        btnFastForward.Enabled = False

        PlayToolStripMenuItem.Enabled = False
        PauseToolStripMenuItem.Enabled = False
        RewindToolStripMenuItem.Enabled = False
        FastForwardToolStripMenuItem.Enabled = False
        FrameBackToolStripMenuItem.Enabled = False
        FrameForwardToolStripMenuItem.Enabled = False
        SetStartTimeToolStripMenuItem.Enabled = False
        GoToStartTimeToolStripMenuItem.Enabled = False
        ClearStartAndStopTimesToolStripMenuItem.Enabled = False
        SetStopTimeToolStripMenuItem.Enabled = False
        GoToStopTimeToolStripMenuItem.Enabled = False
    End Sub

    ''' <summary>
    ''' Restores what DisableScreenControls turns off when a session starts; both lists must hold
    ''' the same controls.
    ''' </summary>
    Private Sub EnableScreenControls()
        FileToolStripMenuItem.Enabled = True
        HelpToolStripMenuItem.Enabled = True
        btnVideoSource.Enabled = True
        cboVideoSource.Enabled = True
        btnVideoTarget.Enabled = True
        txtVideoTarget.Enabled = True
        btnSubtitleSource.Enabled = True
        txtSubtitleSource.Enabled = True
        btnViewSubtitles.Enabled = True
        btnSubtitleDisplay.Enabled = True
        cboEncoder.Enabled = True
        cboVideoSize.Enabled = True
        btnAdvanced.Enabled = True

    End Sub

    Private Sub DisableScreenControls()
        FileToolStripMenuItem.Enabled = False
        HelpToolStripMenuItem.Enabled = False
        btnVideoSource.Enabled = False
        cboVideoSource.Enabled = False
        btnVideoTarget.Enabled = False
        txtVideoTarget.Enabled = False
        btnSubtitleSource.Enabled = False
        txtSubtitleSource.Enabled = False
        btnViewSubtitles.Enabled = False
        btnSubtitleDisplay.Enabled = False
        cboEncoder.Enabled = False
        cboVideoSize.Enabled = False
        btnAdvanced.Enabled = False
    End Sub

    Private Function CheckInputFilesExist(SubtitleSource As String, VideoSource As String) As Boolean
        ' Checks the video source only; the subtitle path argument is not checked here.
        If File.Exists(VideoSource) = False Then
            MsgBox("Video file does not exist", MsgBoxStyle.Exclamation)
            cboVideoSource.Focus()
            Return False
        End If
        ' A plain text comparison, so the same file written with different letter case or path
        ' form is not caught.
        If cboVideoSource.Text = txtVideoTarget.Text Then
            MsgBox("Video source file and target file cannot be the same", MsgBoxStyle.Exclamation)
            txtVideoTarget.Focus()
            Return False
        End If

        ' Check whether target file can be written to
        Dim tf As Microsoft.VisualBasic.FileIO.FileSystem
        Dim inf As System.IO.FileInfo
        ' Creating the target file proves it can be written; FileInfo.Create creates it or empties
        ' an existing file, so an old target is emptied here.
        inf = My.Computer.FileSystem.GetFileInfo(txtVideoTarget.Text)
        Dim strm As FileStream
        Try
            strm = inf.Create()
            strm.Close()
        Catch ex As Exception
            MsgBox("Cannot write to target file: " & vbNewLine & vbNewLine & ex.Message, MsgBoxStyle.Critical)
            Return False
        End Try
        Return True
    End Function

    ' Encoding
    ' --------

    Private Sub btnEncode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEncode.Click, EncodeToolStripMenuItem.Click
        ' One button both starts and stops, depending on whether a session is running.
        If encoding = False Then
            StartEncoding()
        Else
            StopEncoding()
        End If
    End Sub

    Private Sub StartEncoding()
        If CheckInputFilesExist(txtSubtitleSource.Text, cboVideoSource.Text) = False Then Exit Sub
        ' A source typed into the combo has not been opened yet.
        If Video Is Nothing AndAlso Not OpenMediaFile(cboVideoSource.Text) Then Exit Sub

        Dim encStartFrame As Integer
        Dim encEndFrame As Integer
        ' Timecodes become frame counts so the range and the first subtitle can be checked before
        ' any graph is built.
        encStartFrame = CalculateFrames(labelStart.Text)
        encEndFrame = CalculateFrames(labelEnd.Text)

        ' Equal start and end frames are allowed; only a reversed range is refused.
        If encStartFrame > encEndFrame Then
            MsgBox("Encoding end time must be greater than start time", MsgBoxStyle.Critical)
            Exit Sub
        End If

        If lstSubtitle.Count = 0 Then
            MsgBox("The subtitle file holds no subtitles", MsgBoxStyle.Critical)
            Exit Sub
        End If

        ' A first subtitle at or after the end frame would never appear, so encoding is refused.
        If CalculateFrames(lstSubtitle(0).TimeIn) >= encEndFrame Then
            MsgBox("The first subtitle in the file is set to appear after the end of the video", MsgBoxStyle.Critical)
            Exit Sub
        End If

        Log("-------------------------------------------")
        Log("START ENCODING SESSION")

        Dim videoWidth As Integer
        Dim videoHeight As Integer
        Dim actualVideoWidth As Integer
        Dim actualVideoHeight As Integer

        ' Source size is read from the preview before it is released below.
        videoWidth = Video.sourceWidth
        videoHeight = Video.sourceHeight
        actualVideoWidth = GetEncoderVideoWidth()
        actualVideoHeight = GetEncoderVideoHeight()

        ' "Auto" gives 0 x 0, which means the output keeps the source size.
        If actualVideoWidth = 0 And actualVideoHeight = 0 Then
            actualVideoWidth = videoWidth
            actualVideoHeight = videoHeight
        End If

        Log("Source width: " & videoWidth)
        Log("Source height: " & videoHeight)
        Log("Target width: " & actualVideoWidth)
        Log("Target height: " & actualVideoHeight)

        ' Release the currently open media file so that the encoder can open it
        ClearUpVideo()
        ' The encode end becomes the shown duration, and the source is released first so the
        ' encoder can open the file.
        labelVideoDuration.Text = labelEnd.Text
        ' Subtitle frame numbers are built here and may then be shifted by the timecode file, so
        ' the order of these two calls matters.
        ConvertTimesToFrames()

        ' Check whether a ".tcd" file exists for the source video file, and if so, use that to calculate the video start frame...
        If My.Settings.EncoderUseTCDFile Then
            ProcessTCDFile()
        End If

        encoderTimingMethod = My.Settings.EncoderTimingMethod

        ' Create the encoder object
        Dim iResizeVideo As Integer
        ' Upsizing only counts when both target dimensions exceed the source, e.g. 1920 x 1080
        ' from a 720 x 576 source; 720 x 1080 from 1280 x 720 does not.
        If actualVideoWidth > videoWidth And actualVideoHeight > videoHeight Then
            ' Video will be upsized
            iResizeVideo = 1
        Else
            iResizeVideo = 0
        End If

        Dim bShowVideo As Boolean

        Dim bUpsampleVideo As Boolean
        ' 1 converts to True and 0 to False; the setting below can still turn upsampling off.
        bUpsampleVideo = iResizeVideo

        If My.Settings.EncoderUpsample = False Then
            bUpsampleVideo = False
        End If

        Dim sVideoSrc As String
        Dim sVideoDst As String
        Dim bUseColorSpace As Boolean

        sVideoSrc = cboVideoSource.Text
        sVideoDst = txtVideoTarget.Text
        bShowVideo = True
        bUseColorSpace = My.Settings.EncoderUseColorSpace

        encoder = New clsEncoder(sVideoSrc, sVideoDst, PanelVideo, bShowVideo, actualVideoWidth, actualVideoHeight, bUpsampleVideo, bUseColorSpace)

        ' Failed is set by the constructor, which reports errors through errorMessage instead of
        ' throwing.
        If encoder.Failed = False Then

            Log("Encoder.Failed = False")
            ' The drive comes from the first three characters of the target path, whether
            ' typed or set by the save dialog, e.g. "D:\video\out.mov" gives "D:\". The number
            ' is later used as a position in My.Computer.FileSystem.Drives.
            diskDeviceNumber = GetDiskDeviceNumber(sVideoDst.Substring(0, 3))

            ' Source, target, subtitle and settings controls are locked for the whole session;
            ' StopEncoding unlocks them.
            DisableScreenControls()
            DisablePlayerControls()

            ' Video settings must be set before SetStartStopTimes below.
            encoder.ConfigureVideoSettings(actualVideoWidth, actualVideoHeight, GetEncoderCompression(), My.Settings.EncoderVideoBitrate, GetEncoderFrameRate, GetEncoderAspectPreserve(), My.Settings.EncoderPixelAspect, My.Settings.EncoderKeyFrameInterval)
            encoder.ConfigureAudioSettings(My.Settings.EncoderAudioFormat, AudioChannels.Stereo, My.Settings.EncoderAudioSampleRate)

            Log("Encoder.ConfigureVideo")

            AddSpoiler()

            btnEncode.Image = My.Resources.Stop32
            btnEncode.ToolTipText = "Stop encoding"
            encoding = True

            ' The range is only set when a start or end frame is not 0; with both at 0 the encoder
            ' runs without a set section.
            If encStartFrame <> 0 Or encEndFrame <> 0 Then
                ' Set the encoding section (note: this method must be called after ConfigureVideo)
                encoder.SetStartStopTimes(encoder.TimeToMediaPosition(labelStart.Text), encoder.TimeToMediaPosition(labelEnd.Text))
            End If

            Log("Encoder.Run")
            encoder.Run(My.Settings.EncoderMaximumEncodingSpeed)

            ' Timers start after Run, so their callbacks always find a running encoder.
            StartEncoderTimer()

            encoder.WaitUntilDone()
            ' StopEncoding runs once WaitUntilDone returns; if Esc or the disk-space check has
            ' already stopped the session, encoder is Nothing and the call does nothing.
            StopEncoding()
            Log("END ENCODING SESSION")
            Log("-------------------------------------------")
        Else
            ' The failed encoder is disposed and cleared, so frmMain_FormClosing and StopEncoding
            ' see no session.
            MsgBox("Cannot create encoder graph: " & encoder.errorMessage, MsgBoxStyle.Critical)
            Log("Failed to create encoder graph")
            encoder.Dispose()
            encoder = Nothing
        End If

    End Sub

    Private Sub StopEncoding()

        ' The File menu is re-enabled even when no encoder exists.
        FileToolStripMenuItem.Enabled = True

        If Not encoder Is Nothing Then
            ' Timers stop first, so no callback reaches the encoder while it is being halted and
            ' disposed.
            StopEncoderTimer()
            encoder.cancel = True
            encoder.Halt()
            encoder.Dispose()
            ' MoveTargetFile is called after Dispose, so it must not need the encoding graph.
            encoder.MoveTargetFile()

            encoder = Nothing
            encoding = False
            Log("Stopped encoding")

            ' The source is reopened for preview and then positioned at the encode start.
            OpenMediaFile(cboVideoSource.Text)

            Video.SetPositionSeeking(Video.TimeToMediaPosition(labelStart.Text))
            Log("Set video position")

            btnEncode.Image = My.Resources.Record32
            btnEncode.ToolTipText = "Encode"

            statusLabel.Text = "Encoder status: stopped"
            statusLabelDiskSpace.Text = "0 MB"
            ' Subtitle progress is reset, so the next session adds, shows and removes every image
            ' again from the first subtitle.
            currentSubtitle = 0

            For Ct As Integer = 0 To lstSubtitle.Count - 1
                lstSubtitle(Ct).Added = False
                lstSubtitle(Ct).Shown = False
                lstSubtitle(Ct).Removed = False
            Next

            EnableScreenControls()
            Log("Enabled screen controls")
        End If
    End Sub

    Public Sub StartEncoderTimer()

        Dim intTimerInterval As Double

        ' Status and disk-space checks run every 100 ms.
        intTimerInterval = 100 ' interval time (in milliseconds)
        AddHandler timerVideoEncoderStatus.Elapsed, AddressOf OnTimerEncoderEvent ' actions to be completed every time the timer interval 'goes off'
        timerVideoEncoderStatus.Interval = intTimerInterval   ' get interval number
        timerVideoEncoderStatus.Enabled = True

        ' The subtitle mixer runs every 20 ms, more than once per frame at common rates, so images
        ' change close to their frames.
        intTimerInterval = 20 ' interval time (in milliseconds)
        AddHandler timerPicMixer.Elapsed, AddressOf OnTimerPicMixerEvent ' actions to be completed every time the timer interval 'goes off'
        timerPicMixer.Interval = intTimerInterval   ' get interval number
        timerPicMixer.Enabled = True

        ' Seek-bar updates during encoding come from a separate Windows Forms timer on the UI
        ' thread.
        timerUpdateSeekbarEncoderPosition.Enabled = True      ' slider 'get video position'

    End Sub

    Public Sub StopEncoderTimer()
        timerVideoEncoderStatus.Enabled = False
        ' Each handler is detached here so a later StartEncoderTimer does not attach it twice.
        RemoveHandler timerVideoEncoderStatus.Elapsed, AddressOf OnTimerEncoderEvent

        timerPicMixer.Enabled = False
        RemoveHandler timerPicMixer.Elapsed, AddressOf OnTimerPicMixerEvent

        timerUpdateSeekbarEncoderPosition.Enabled = False
    End Sub

    Private Sub OnTimerEncoderEvent(ByVal source As Object, ByVal e As System.Timers.ElapsedEventArgs)
        If Not encoder Is Nothing Then
            Try
                ' Runs on a pool thread, so the status update is queued onto the UI thread; errors
                ' are ignored.
                StatusStrip.BeginInvoke(New InvokeDelegate(AddressOf InvokeEncoderStatus))
            Catch Ex As Exception

            End Try
        End If
    End Sub

    Public Sub InvokeEncoderStatus()
        Try
            statusLabel.Text = "Encoding frame " & encoder.frameCountOut & ". Press Esc to abort"

            ' Without a readable position the output frame count is used as the timecode.
            If videoCanGetCurrentPos = False Then
                labelVideoPosition.Text = CalculateSMPTE(encoder.frameCountOut, True, False)
            Else
                labelVideoPosition.Text = CalculateSMPTE(CInt(encoder.GetPositionSeeking * gbTCFrameRate), True, False)
            End If

            Dim lFileSize = encoder.GetOutputFileSize

            Dim bytesInMB As Integer
            Dim freeBytes As Long
            Dim freeMB As Integer
            Dim freeDiskSpaceLimit As Integer

            ' Output size in MB, e.g. 524288000 bytes gives 500.
            bytesInMB = lFileSize / 1024 / 1024
            statusLabelDiskSpace.Text = bytesInMB & " MB"

            freeBytes = My.Computer.FileSystem.Drives(diskDeviceNumber).AvailableFreeSpace
            ' Free space on the target drive in MB, read from the drive list by index.
            freeMB = My.Computer.FileSystem.Drives(diskDeviceNumber).AvailableFreeSpace / 1024 / 1024
            freeDiskSpaceLimit = My.Settings.FreeDiskSpaceLimit

            ' The session stops when free space minus output size falls under the limit, e.g. 2000
            ' MB free, 500 MB written and a 1600 MB limit gives 1500 < 1600.
            If freeMB - bytesInMB < freeDiskSpaceLimit Then
                ' Stop encoding graph
                StopEncoding()
                MsgBox("There is less than " & freeDiskSpaceLimit & " MB of free space left on the target drive. The encoding session has been stopped.", MsgBoxStyle.Critical)
                Exit Sub
            End If
        Catch ex As Exception

        End Try

    End Sub


    Private Sub OnTimerPicMixerEvent(ByVal source As Object, ByVal e As System.Timers.ElapsedEventArgs)
        Static busyWithNextFrame As Integer

        ' After the last subtitle is removed, currentSubtitle passes the end of the list and every
        ' later tick returns here.
        If currentSubtitle > lstSubtitle.Count - 1 Then Exit Sub

        ' System.Timers.Timer can raise Elapsed again while an earlier call is still running.
        ' The static flag, set in one atomic step, makes an overlapping call return at once, so
        ' the same image is not added or removed twice. Finally clears it even when a tick fails.
        If Threading.Interlocked.CompareExchange(busyWithNextFrame, 1, 0) = 1 Then Exit Sub
        Try
            Dim currentFrame As Integer

            If Not encoder Is Nothing Then

                ' Only the current subtitle is handled; its image is added hidden as soon as it
                ' becomes current, then shown once its in-frame is reached.
                If lstSubtitle(currentSubtitle).Added = False Then
                    Dim videoWidth As Integer
                    Dim videoHeight As Integer

                    videoWidth = encoder.GetWidth()
                    videoHeight = encoder.GetHeight()

                    Dim posX As Integer = 0, posY As Integer = 0
                    Dim outline As Integer
                    outline = lstSubtitle(currentSubtitle).Outline

                    Dim bmp As Bitmap

                    If lstSubtitle(currentSubtitle).ZDepth = 0 Then
                        ' A ZDepth of 0 draws one flat bitmap in the render colour; DrawBitmap
                        ' sets posX and posY for placement.
                        bmp = DrawBitmap(videoWidth, videoHeight, lstSubtitle(currentSubtitle).Text, My.Settings.RenderFontColor, outline, 0, lstSubtitle(currentSubtitle).HAlign, posX, posY, lstSubtitle(currentSubtitle).AllItalics, lstSubtitle(currentSubtitle).Row)
                    Else
                        ' For 3D, posX is irrelevant
                        Dim bmp1 As Bitmap
                        Dim bmp2 As Bitmap
                        Dim bmpZDepth As Single
                        If My.Settings.Render3DDefaultZDepthUnit = 0 Then
                            bmpZDepth = lstSubtitle(currentSubtitle).ZDepth
                        Else
                            ' With the percent unit, depth is a share of the frame width, e.g. 2
                            ' on a 1920-pixel frame gives 38.4 pixels.
                            bmpZDepth = videoWidth / 100 * lstSubtitle(currentSubtitle).ZDepth
                        End If
                        ' Two copies are drawn in the two 3D colours, shifted by minus and plus
                        ' the depth, and then merged into one bitmap.
                        bmp1 = DrawBitmap(videoWidth, videoHeight, lstSubtitle(currentSubtitle).Text, My.Settings.Render3DColorOne, outline, -bmpZDepth, lstSubtitle(currentSubtitle).HAlign, posX, posY, lstSubtitle(currentSubtitle).AllItalics, lstSubtitle(currentSubtitle).Row)
                        bmp2 = DrawBitmap(videoWidth, videoHeight, lstSubtitle(currentSubtitle).Text, My.Settings.Render3DColorTwo, outline, bmpZDepth, lstSubtitle(currentSubtitle).HAlign, posX, posY, lstSubtitle(currentSubtitle).AllItalics, lstSubtitle(currentSubtitle).Row)
                        bmp = CombineBitmapPixels(bmp1, bmp2, My.Settings.Render3DColorOne)
                        bmp1.Dispose()
                        bmp2.Dispose()
                    End If

                    Dim tempFile As String
                    tempFile = My.Computer.FileSystem.GetTempFileName()
                    ' The encoder takes images from a file path, so the bitmap goes through a
                    ' temporary PNG that is deleted once added.
                    bmp.Save(tempFile, Drawing.Imaging.ImageFormat.Png)

                    Dim bRes As Boolean
                    Dim eRes As Int32
                    ' The cookie returned here identifies the image in later position, show and
                    ' remove calls.
                    eRes = encoder.AddImage(tempFile, lstSubtitle(currentSubtitle).Cookie)
                    encoder.SetItemPos(lstSubtitle(currentSubtitle).Cookie, posX, posY)
                    lstSubtitle(currentSubtitle).Added = True   ' Flag to indicate that the subtitle has been added to the encoder
                    bmp.Dispose()

                    My.Computer.FileSystem.DeleteFile(tempFile)
                End If

                ' Subtracting the sync offset delays subtitles, e.g. offset 2 with input frame 103
                ' gives frame 101.
                If encoderTimingMethod = ENCODER_TIMING_FRAME_IN Then
                    currentFrame = encoder.frameCountIn - My.Settings.EncoderSubtitleSyncOffset
                ElseIf encoderTimingMethod = ENCODER_TIMING_FRAME_OUT Then
                    currentFrame = encoder.frameCountOut - My.Settings.EncoderSubtitleSyncOffset
                ElseIf encoderTimingMethod = ENCODER_TIMING_POSITION Then
                    If videoCanGetCurrentPos Then
                        Dim lPos As Double
                        lPos = encoder.GetPositionSeeking
                        currentFrame = PositionToFrames(lPos, oneFrameinSecs) - My.Settings.EncoderSubtitleSyncOffset
                    Else
                        currentFrame = encoder.frameCountIn - My.Settings.EncoderSubtitleSyncOffset
                    End If
                End If

                ' Shown while FramesIn <= frame < FramesOut, e.g. 100 to 149 for in 100 and out
                ' 150; Shown keeps ShowHideImage from running on every tick.
                If currentFrame >= lstSubtitle(currentSubtitle).FramesIn And currentFrame < lstSubtitle(currentSubtitle).FramesOut Then
                    If lstSubtitle(currentSubtitle).Shown = False Then
                        encoder.ShowHideImage(lstSubtitle(currentSubtitle).Cookie, 1)
                        lstSubtitle(currentSubtitle).Shown = True
                    End If
                ElseIf currentFrame >= lstSubtitle(currentSubtitle).FramesOut Then
                    If lstSubtitle(currentSubtitle).Removed = False Then
                        encoder.RemoveImage(lstSubtitle(currentSubtitle).Cookie)
                        lstSubtitle(currentSubtitle).Removed = True
                        currentSubtitle += 1
                    End If
                End If

            End If
        Finally
            busyWithNextFrame = 0 'the bit about preventing retriguring the event
        End Try

    End Sub


    Private Sub timerUpdateSeekbarEncoderPosition_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles timerUpdateSeekbarEncoderPosition.Tick
        If encoder Is Nothing Then Exit Sub
        Try

            Dim dblCurrentPos As Double
            dblCurrentPos = encoder.GetPositionSeeking()
            ' A position of 0 or less falls back to output frames times frame duration, e.g. 250
            ' frames at 25 fps gives 250 x 40 / 1000 = 10 s.
            If dblCurrentPos > 0 Then
                scrollVideo.Value = CInt(dblCurrentPos)
            Else
                scrollVideo.Value = encoder.GetFrameCountOut * (1000 / gbTCFrameRate) / 1000
            End If
        Catch ex As Exception

        End Try

    End Sub

    ' Encoder settings
    ' ----------------

    Private Function GetEncoderVideoWidth() As Integer
        ' The indexes match the order of the items added in GetSettings; index 0, "Auto", and any
        ' unknown index give 0.
        Select Case cboVideoSize.SelectedIndex
            Case 0 : Return 0
            Case 1 : Return 352
            Case 2 : Return 352
            Case 3 : Return 640
            Case 4 : Return 720
            Case 5 : Return 720
            Case 6 : Return 960
            Case 7 : Return 1280
            Case 8 : Return 1440
            Case 9 : Return 1920
            Case Else : Return 0
        End Select
    End Function

    ''' <summary>
    ''' Must stay in step with the width table above, e.g. index 5 gives 720 x 576.
    ''' </summary>
    Private Function GetEncoderVideoHeight() As Integer
        Select Case cboVideoSize.SelectedIndex
            Case 0 : Return 0
            Case 1 : Return 240
            Case 2 : Return 288
            Case 3 : Return 480
            Case 4 : Return 480
            Case 5 : Return 576
            Case 6 : Return 720
            Case 7 : Return 720
            Case 8 : Return 1080
            Case 9 : Return 1080
            Case Else : Return 0
        End Select
    End Function

    Private Function GetEncoderCompression() As VideoFormat
        ' Indexes match the order of cboEncoder's items; an unknown index falls back to H.264.
        Select Case cboEncoder.SelectedIndex
            Case 0 : Return VideoFormat.yuv2 '   "Component Video"
            Case 1 : Return VideoFormat.dvcp '   "DV-PAL - Digital Video"
            Case 2 : Return VideoFormat.dvc '   "DVCPRO NTSC"
            Case 3 : Return VideoFormat.dvpp '   "DVCPRO PAL"
            Case 4 : Return VideoFormat.H261 ' H.261"
            Case 5 : Return VideoFormat.H263 '   "H.263"
            Case 6 : Return VideoFormat.H264 '   "H.264"
            Case 7 : Return VideoFormat.mp4v '   "MPEG-4 Video"
            Case 8 : Return VideoFormat.none '   "None"
            Case Else
                Return VideoFormat.H264
        End Select
    End Function

    Private Function GetEncoderCompressionString() As String
        ' Short names for the status bar, in the same index order as GetEncoderCompression.
        Select Case cboEncoder.SelectedIndex
            Case 0 : Return "Component" '   "Component Video"
            Case 1 : Return "DV-PAL" '   "DV-PAL - Digital Video"
            Case 2 : Return "DVCPRO NTSC" '   "DVCPRO NTSC"
            Case 3 : Return "DVCPRO PAL" '   "DVCPRO PAL"
            Case 4 : Return "H.261" ' H.261"
            Case 5 : Return "H.263" '   "H.263"
            Case 6 : Return "H.264" '   "H.264"
            Case 7 : Return "MPEG-4" '   "MPEG-4 Video"
            Case 8 : Return "None" '   "None"
            Case Else
                Return VideoFormat.H264
        End Select
    End Function

    Private Function GetEncoderAspectPreserve() As PreserveAspect
        ' Setting indexes 0 to 3 map to the values -1 to 2; unknown values fall back to -1.
        Select Case My.Settings.EncoderAspectPreserve
            Case 0 ' Auto
                Return -1
            Case 1 ' Vertical
                Return 0
            Case 2 ' Horizontal 
                Return 1
            Case 3 ' None 
                Return 2
            Case Else
                Return -1
        End Select
    End Function

    Private Function GetEncoderFrameRate() As Single
        ' Index 0 gives 0, which means the file's own rate; the rates follow the settings dialog's
        ' list order.
        Select Case My.Settings.EncoderFrameRate
            Case 0 ' use file
                Return 0
            Case 1
                Return 23.976
            Case 2
                Return 24
            Case 3
                Return 25
            Case 4
                Return 29.97
            Case 5
                Return 30
            Case 6
                Return 50
            Case 7
                Return 59.94
            Case 8
                Return 60
            Case Else
                Return 0
        End Select
    End Function

    Private Function GetEncoderVideoBitrate() As Integer
        Return My.Settings.EncoderVideoBitrate
    End Function

    Private Function GetEncoderAudioFormat() As String
        ' Labels for the status bar, in the same order as the settings dialog's audio format list.
        Select Case My.Settings.EncoderAudioFormat
            Case 0 : Return "aLaw 2:1"
            Case 1 : Return "LPCM"
            Case 2 : Return "Apple Lossless"
            Case 3 : Return "IMA 4:1"
            Case 4 : Return "MACE 3:1"
            Case 5 : Return "MACE 6:1"
            Case 6 : Return "QDesign Music 2"
            Case 7 : Return "Qualcomm PureVoice"
            Case 8 : Return "µLaw 2:1"
        End Select
    End Function

    Private Sub btnAdvanced_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdvanced.Click, mnuEncoderSettings.Click
        With frmEncoderSettings
            ' The dialog is filled from the saved settings and written back only on OK, so Cancel
            ' leaves every setting unchanged.
            .cboFrameRate.SelectedIndex = My.Settings.EncoderFrameRate
            .txtBitrate.Value = My.Settings.EncoderVideoBitrate
            .cboAspectPreserve.SelectedIndex = My.Settings.EncoderAspectPreserve
            .cboPixelAspect.SelectedIndex = My.Settings.EncoderPixelAspect
            .txtKeyFrameInterval.Value = My.Settings.EncoderKeyFrameInterval
            .cboAudioFormat.SelectedIndex = My.Settings.EncoderAudioFormat
            .cboSampleRate.SelectedIndex = My.Settings.EncoderAudioSampleRate
            .cboChannels.SelectedIndex = My.Settings.EncoderAudioChannels
            .txtSyncOffset.Value = My.Settings.EncoderSubtitleSyncOffset
            .cboTimingMethod.SelectedIndex = My.Settings.EncoderTimingMethod
            .chkUseTCD.Checked = My.Settings.EncoderUseTCDFile
            .chkMaximumEncodingSpeed.Checked = My.Settings.EncoderMaximumEncodingSpeed
            .chkUseColorSpace.Checked = My.Settings.EncoderUseColorSpace
            .txtFreeDiskSpaceLimit.Value = My.Settings.FreeDiskSpaceLimit
            ' The dialog's checkbox is the inverse of the saved upsample setting, on load and on
            ' save.
            .chkNoUpsampling.Checked = Not My.Settings.EncoderUpsample

            If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                My.Settings.EncoderFrameRate = .cboFrameRate.SelectedIndex
                My.Settings.EncoderVideoBitrate = .txtBitrate.Value
                My.Settings.EncoderAspectPreserve = .cboAspectPreserve.SelectedIndex
                My.Settings.EncoderPixelAspect = .cboPixelAspect.SelectedIndex
                My.Settings.EncoderKeyFrameInterval = .txtKeyFrameInterval.Value
                My.Settings.EncoderAudioFormat = .cboAudioFormat.SelectedIndex
                My.Settings.EncoderAudioSampleRate = .cboSampleRate.SelectedIndex
                My.Settings.EncoderAudioChannels = .cboChannels.SelectedIndex
                My.Settings.EncoderSubtitleSyncOffset = .txtSyncOffset.Value
                My.Settings.EncoderTimingMethod = .cboTimingMethod.SelectedIndex
                My.Settings.EncoderUseTCDFile = .chkUseTCD.Checked
                My.Settings.EncoderMaximumEncodingSpeed = .chkMaximumEncodingSpeed.Checked
                My.Settings.EncoderUseColorSpace = .chkUseColorSpace.Checked
                My.Settings.FreeDiskSpaceLimit = .txtFreeDiskSpaceLimit.Value
                My.Settings.EncoderUpsample = Not .chkNoUpsampling.Checked

                statusLabelVideoFormat.Text = GetEncoderCompression.ToString
                statusLabelFrameRate.Text = GetEncoderFrameRate.ToString

                ' UpdateStatusBar rebuilds all the labels, including the two set just above.
                UpdateStatusBar()
            End If
        End With
        ' The dialog is disposed, so each opening starts from a fresh instance loaded from the
        ' settings.
        frmEncoderSettings.Dispose()
    End Sub

    Private Sub cboEncoder_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboEncoder.SelectedIndexChanged, cboVideoSize.SelectedIndexChanged
        ' Shared by both combos; the preview output is rebuilt at the new size whenever a source
        ' is open.
        UpdateStatusBar()
        If Not Video Is Nothing Then
            Try
                ' The overlay is removed before the converter changes size and is rebuilt
                ' afterwards by the render options window; any error is ignored.
                HidePreviewBitmapOnVideo()
                Video.ConfigureVideoConverter(GetEncoderVideoWidth, GetEncoderVideoHeight)
                Video.ConfigureVideo(PanelVideo, GetEncoderVideoWidth, GetEncoderVideoHeight)
                frmRenderOptions.ShowPreview()
            Catch ex As Exception

            End Try
        End If
    End Sub

    Public Sub PreviewBitmapOnVideo(ByVal b As Bitmap, ByVal xPos As Integer, ByVal yPos As Integer)
        If Video Is Nothing Then Exit Sub
        Dim bRes As Boolean
        Dim eres As Integer

        Dim tempFile As String
        tempFile = My.Computer.FileSystem.GetTempFileName()
        ' Overlays are added from files, so the bitmap goes through a temporary PNG deleted right
        ' after it is added.
        b.Save(tempFile, Drawing.Imaging.ImageFormat.Png)

        ' Removing every image first keeps only one preview overlay on the video.
        Video.RemoveAll()

        Dim cookie As UInt32
        eres = Video.AddImage(tempFile, cookie)
        Video.SetItemPos(cookie, xPos, yPos)
        My.Computer.FileSystem.DeleteFile(tempFile)

        Video.ShowHideImage(cookie, 1)
        ' When GetState returns 1, stepping one frame forward and back leaves the position
        ' unchanged while the frame is drawn again with the overlay change.
        If Video.GetState = 1 Then
            Video.StepForwardSeeking()
            Video.StepBackSeeking()
        End If

    End Sub

    Public Sub HidePreviewBitmapOnVideo()
        If Video Is Nothing Then Exit Sub
        ' Same removal and frame refresh as above, with no new image added.
        Video.RemoveAll()
        If Video.GetState = 1 Then
            Video.StepForwardSeeking()
            Video.StepBackSeeking()
        End If
    End Sub

    Public Function IsVideoNothing() As Boolean
        Return Video Is Nothing
    End Function

    Public Function GetVideoPreviewWidth() As Integer
        If Video Is Nothing Then Return 0
        ' "Auto" gives 0 for width and height together, so the width test stands for both; the
        ' height function below uses the same test.
        If GetEncoderVideoWidth() = 0 Then
            Return Video.sourceWidth
        End If
        Return GetEncoderVideoWidth()
    End Function

    Public Function GetVideoPreviewHeight() As Integer
        If Video Is Nothing Then Return 0
        If GetEncoderVideoWidth() = 0 Then
            Return Video.sourceHeight
        End If
        Return GetEncoderVideoHeight()
    End Function

    ' Registration
    ' ------------

    Public Function GetHardwareKey() As String
        ' Each registration call makes its own encoder-library object and reaches it through the
        ' IRegistration interface.
        Dim dllInstance As New QTEncoder
        Dim regInterface As IRegistration = dllInstance
        Dim hardwareKey As String = ""
        regInterface.GetMachineID(hardwareKey)
        dllInstance = Nothing
        Return hardwareKey
    End Function

    Public Function TryKey(ByVal key As String) As Boolean
        Dim dllInstance As New QTEncoder
        Dim regInterface As IRegistration = dllInstance
        Dim result As Byte
        regInterface.TryKey(key, result)
        dllInstance = Nothing
        ' The Byte result becomes the Boolean, so any non-zero value counts as True.
        Return result
    End Function

    Public Function GetCurrentKey(ByRef result As Byte, ByRef msg As String) As String
        Dim dllInstance As New QTEncoder
        Dim regInterface As IRegistration = dllInstance
        Dim keyString As String = ""
        ' The result and message reach the caller through ByRef; CheckIfRegistered and AddSpoiler
        ' test the result for 0.
        regInterface.GetCurrentKey(keyString, result, msg)
        dllInstance = Nothing
        Return keyString
    End Function

End Class
