<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
	Inherits System.Windows.Forms.Form

	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> _
	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		Try
			If disposing AndAlso components IsNot Nothing Then
				components.Dispose()
			End If
		Finally
			MyBase.Dispose(disposing)
		End Try
	End Sub

	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer

	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.  
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.grpEncoder = New System.Windows.Forms.GroupBox()
        Me.PanelToolbarVideo = New System.Windows.Forms.Panel()
        Me.ToolbarVideo = New System.Windows.Forms.ToolStrip()
        Me.btnRun = New System.Windows.Forms.ToolStripButton()
        Me.btnRewind = New System.Windows.Forms.ToolStripButton()
        Me.btnStepBack = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.btnGotoStart = New System.Windows.Forms.ToolStripButton()
        Me.btnSetStart = New System.Windows.Forms.ToolStripButton()
        Me.labelStart = New System.Windows.Forms.ToolStripLabel()
        Me.btnClearStartEndPoints = New System.Windows.Forms.ToolStripButton()
        Me.labelEnd = New System.Windows.Forms.ToolStripLabel()
        Me.btnSetEnd = New System.Windows.Forms.ToolStripButton()
        Me.btnGotoEnd = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.btnStep = New System.Windows.Forms.ToolStripButton()
        Me.btnFastForward = New System.Windows.Forms.ToolStripButton()
        Me.btnEncode = New System.Windows.Forms.ToolStripButton()
        Me.btnAdvanced = New System.Windows.Forms.Button()
        Me.PanelVideoHolder = New System.Windows.Forms.Panel()
        Me.PanelVideo = New System.Windows.Forms.Panel()
        Me.panelTrackbar = New System.Windows.Forms.Panel()
        Me.panelTrackbarCentre = New System.Windows.Forms.Panel()
        Me.scrollVideo = New System.Windows.Forms.TrackBar()
        Me.panelTrackbarTextRight = New System.Windows.Forms.Panel()
        Me.labelVideoDuration = New System.Windows.Forms.Label()
        Me.panelTrackbarTextLeft = New System.Windows.Forms.Panel()
        Me.labelVideoPosition = New System.Windows.Forms.Label()
        Me.cboVideoSize = New System.Windows.Forms.ComboBox()
        Me.cboEncoder = New System.Windows.Forms.ComboBox()
        Me.grpSourceTargetVideo = New System.Windows.Forms.GroupBox()
        Me.btnSubtitleDisplay = New System.Windows.Forms.Button()
        Me.btnViewSubtitles = New System.Windows.Forms.Button()
        Me.cboVideoSource = New System.Windows.Forms.ComboBox()
        Me.txtSubtitleSource = New System.Windows.Forms.TextBox()
        Me.btnVideoTarget = New System.Windows.Forms.Button()
        Me.btnSubtitleSource = New System.Windows.Forms.Button()
        Me.txtVideoTarget = New System.Windows.Forms.TextBox()
        Me.btnVideoSource = New System.Windows.Forms.Button()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSourceVideo = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTargetVideo = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSubtitleSource = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuEncoderSettings = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSubtitleDisplay = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuViewSubtitles = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuExit = New System.Windows.Forms.ToolStripMenuItem()
        Me.MediaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EncodeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.PlayToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PauseToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.RewindToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FrameBackToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FrameForwardToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FastForwardToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.SetStartTimeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GoToStartTimeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ClearStartAndStopTimesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GoToStopTimeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SetStopTimeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AboutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.StatusStrip = New System.Windows.Forms.StatusStrip()
        Me.statusLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.statusLabelVideoFormat = New System.Windows.Forms.ToolStripStatusLabel()
        Me.statusLabelVideoSize = New System.Windows.Forms.ToolStripStatusLabel()
        Me.statusLabelFrameRate = New System.Windows.Forms.ToolStripStatusLabel()
        Me.statusLabelBitrate = New System.Windows.Forms.ToolStripStatusLabel()
        Me.statusLabelAudioFormat = New System.Windows.Forms.ToolStripStatusLabel()
        Me.timerUpdateSeekbarVideoPosition = New System.Windows.Forms.Timer(Me.components)
        Me.timerUpdateSeekbarEncoderPosition = New System.Windows.Forms.Timer(Me.components)
        Me.statusLabelDiskSpace = New System.Windows.Forms.ToolStripStatusLabel()
        Me.grpEncoder.SuspendLayout()
        Me.PanelToolbarVideo.SuspendLayout()
        Me.ToolbarVideo.SuspendLayout()
        Me.PanelVideoHolder.SuspendLayout()
        Me.panelTrackbar.SuspendLayout()
        Me.panelTrackbarCentre.SuspendLayout()
        CType(Me.scrollVideo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panelTrackbarTextRight.SuspendLayout()
        Me.panelTrackbarTextLeft.SuspendLayout()
        Me.grpSourceTargetVideo.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.StatusStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpEncoder
        '
        Me.grpEncoder.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpEncoder.BackColor = System.Drawing.Color.Transparent
        Me.grpEncoder.Controls.Add(Me.PanelToolbarVideo)
        Me.grpEncoder.Controls.Add(Me.btnAdvanced)
        Me.grpEncoder.Controls.Add(Me.PanelVideoHolder)
        Me.grpEncoder.Controls.Add(Me.cboVideoSize)
        Me.grpEncoder.Controls.Add(Me.cboEncoder)
        Me.grpEncoder.Location = New System.Drawing.Point(12, 137)
        Me.grpEncoder.Margin = New System.Windows.Forms.Padding(9, 1, 3, 3)
        Me.grpEncoder.Name = "grpEncoder"
        Me.grpEncoder.Size = New System.Drawing.Size(639, 422)
        Me.grpEncoder.TabIndex = 1
        Me.grpEncoder.TabStop = False
        Me.grpEncoder.Text = "Encoder"
        '
        'PanelToolbarVideo
        '
        Me.PanelToolbarVideo.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.PanelToolbarVideo.Controls.Add(Me.ToolbarVideo)
        Me.PanelToolbarVideo.Location = New System.Drawing.Point(37, 375)
        Me.PanelToolbarVideo.Name = "PanelToolbarVideo"
        Me.PanelToolbarVideo.Size = New System.Drawing.Size(576, 41)
        Me.PanelToolbarVideo.TabIndex = 0
        '
        'ToolbarVideo
        '
        Me.ToolbarVideo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ToolbarVideo.AutoSize = False
        Me.ToolbarVideo.BackColor = System.Drawing.Color.Transparent
        Me.ToolbarVideo.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ToolbarVideo.CanOverflow = False
        Me.ToolbarVideo.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolbarVideo.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolbarVideo.ImageScalingSize = New System.Drawing.Size(40, 40)
        Me.ToolbarVideo.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnRun, Me.btnRewind, Me.btnStepBack, Me.ToolStripSeparator1, Me.btnGotoStart, Me.btnSetStart, Me.labelStart, Me.btnClearStartEndPoints, Me.labelEnd, Me.btnSetEnd, Me.btnGotoEnd, Me.ToolStripSeparator2, Me.btnStep, Me.btnFastForward, Me.btnEncode})
        Me.ToolbarVideo.Location = New System.Drawing.Point(30, 1)
        Me.ToolbarVideo.Name = "ToolbarVideo"
        Me.ToolbarVideo.Size = New System.Drawing.Size(516, 39)
        Me.ToolbarVideo.TabIndex = 0
        Me.ToolbarVideo.Tag = "skin"
        Me.ToolbarVideo.Text = "ToolStrip1"
        '
        'btnRun
        '
        Me.btnRun.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnRun.Enabled = False
        Me.btnRun.Image = My.Resources.Resources.Play32
        Me.btnRun.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.btnRun.ImageTransparentColor = System.Drawing.Color.Red
        Me.btnRun.Name = "btnRun"
        Me.btnRun.Size = New System.Drawing.Size(36, 36)
        Me.btnRun.Text = "Play"
        '
        'btnRewind
        '
        Me.btnRewind.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnRewind.Enabled = False
        Me.btnRewind.Image = CType(resources.GetObject("btnRewind.Image"), System.Drawing.Image)
        Me.btnRewind.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.btnRewind.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnRewind.Name = "btnRewind"
        Me.btnRewind.Size = New System.Drawing.Size(28, 36)
        Me.btnRewind.ToolTipText = "Rewind"
        '
        'btnStepBack
        '
        Me.btnStepBack.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnStepBack.Enabled = False
        Me.btnStepBack.Image = CType(resources.GetObject("btnStepBack.Image"), System.Drawing.Image)
        Me.btnStepBack.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.btnStepBack.ImageTransparentColor = System.Drawing.Color.Red
        Me.btnStepBack.Name = "btnStepBack"
        Me.btnStepBack.Size = New System.Drawing.Size(28, 36)
        Me.btnStepBack.Text = "Frame back"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 39)
        '
        'btnGotoStart
        '
        Me.btnGotoStart.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnGotoStart.Enabled = False
        Me.btnGotoStart.Image = CType(resources.GetObject("btnGotoStart.Image"), System.Drawing.Image)
        Me.btnGotoStart.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.btnGotoStart.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnGotoStart.Name = "btnGotoStart"
        Me.btnGotoStart.Size = New System.Drawing.Size(28, 36)
        Me.btnGotoStart.Text = "Go to encoding start"
        '
        'btnSetStart
        '
        Me.btnSetStart.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.btnSetStart.Enabled = False
        Me.btnSetStart.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSetStart.ForeColor = System.Drawing.Color.Black
        Me.btnSetStart.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.btnSetStart.ImageTransparentColor = System.Drawing.Color.Silver
        Me.btnSetStart.Name = "btnSetStart"
        Me.btnSetStart.Size = New System.Drawing.Size(38, 36)
        Me.btnSetStart.Tag = ""
        Me.btnSetStart.Text = "Start"
        Me.btnSetStart.TextImageRelation = System.Windows.Forms.TextImageRelation.Overlay
        Me.btnSetStart.ToolTipText = "Set encoding start position"
        '
        'labelStart
        '
        Me.labelStart.Enabled = False
        Me.labelStart.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labelStart.ForeColor = System.Drawing.Color.Black
        Me.labelStart.Name = "labelStart"
        Me.labelStart.Size = New System.Drawing.Size(78, 36)
        Me.labelStart.Text = "00:00:00.00"
        Me.labelStart.ToolTipText = "Encoding start position"
        '
        'btnClearStartEndPoints
        '
        Me.btnClearStartEndPoints.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnClearStartEndPoints.Enabled = False
        Me.btnClearStartEndPoints.Image = CType(resources.GetObject("btnClearStartEndPoints.Image"), System.Drawing.Image)
        Me.btnClearStartEndPoints.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.btnClearStartEndPoints.ImageTransparentColor = System.Drawing.Color.Silver
        Me.btnClearStartEndPoints.Name = "btnClearStartEndPoints"
        Me.btnClearStartEndPoints.Size = New System.Drawing.Size(28, 36)
        Me.btnClearStartEndPoints.Text = "Clear encoding start and end positions"
        '
        'labelEnd
        '
        Me.labelEnd.Enabled = False
        Me.labelEnd.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labelEnd.ForeColor = System.Drawing.Color.Black
        Me.labelEnd.Name = "labelEnd"
        Me.labelEnd.Size = New System.Drawing.Size(78, 36)
        Me.labelEnd.Text = "00:00:00.00"
        Me.labelEnd.ToolTipText = "Encoding end position"
        '
        'btnSetEnd
        '
        Me.btnSetEnd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.btnSetEnd.Enabled = False
        Me.btnSetEnd.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSetEnd.ForeColor = System.Drawing.Color.Black
        Me.btnSetEnd.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.btnSetEnd.ImageTransparentColor = System.Drawing.Color.Silver
        Me.btnSetEnd.Name = "btnSetEnd"
        Me.btnSetEnd.Size = New System.Drawing.Size(32, 36)
        Me.btnSetEnd.Text = "End"
        '
        'btnGotoEnd
        '
        Me.btnGotoEnd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnGotoEnd.Enabled = False
        Me.btnGotoEnd.Image = CType(resources.GetObject("btnGotoEnd.Image"), System.Drawing.Image)
        Me.btnGotoEnd.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.btnGotoEnd.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnGotoEnd.Name = "btnGotoEnd"
        Me.btnGotoEnd.Size = New System.Drawing.Size(28, 36)
        Me.btnGotoEnd.Text = "Go to encoding end"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 39)
        '
        'btnStep
        '
        Me.btnStep.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnStep.Enabled = False
        Me.btnStep.Image = CType(resources.GetObject("btnStep.Image"), System.Drawing.Image)
        Me.btnStep.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.btnStep.ImageTransparentColor = System.Drawing.Color.Red
        Me.btnStep.Name = "btnStep"
        Me.btnStep.Size = New System.Drawing.Size(28, 36)
        Me.btnStep.Text = "Frame forward"
        '
        'btnFastForward
        '
        Me.btnFastForward.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnFastForward.Enabled = False
        Me.btnFastForward.Image = CType(resources.GetObject("btnFastForward.Image"), System.Drawing.Image)
        Me.btnFastForward.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.btnFastForward.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnFastForward.Name = "btnFastForward"
        Me.btnFastForward.Size = New System.Drawing.Size(28, 36)
        Me.btnFastForward.ToolTipText = "Fast forward"
        '
        'btnEncode
        '
        Me.btnEncode.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnEncode.Enabled = False
        Me.btnEncode.Image = CType(resources.GetObject("btnEncode.Image"), System.Drawing.Image)
        Me.btnEncode.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.btnEncode.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnEncode.Name = "btnEncode"
        Me.btnEncode.Size = New System.Drawing.Size(36, 36)
        Me.btnEncode.Text = "Encode"
        '
        'btnAdvanced
        '
        Me.btnAdvanced.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAdvanced.FlatAppearance.BorderSize = 0
        Me.btnAdvanced.Location = New System.Drawing.Point(569, 19)
        Me.btnAdvanced.Name = "btnAdvanced"
        Me.btnAdvanced.Size = New System.Drawing.Size(57, 23)
        Me.btnAdvanced.TabIndex = 3
        Me.btnAdvanced.Tag = ""
        Me.btnAdvanced.Text = "Setup"
        Me.btnAdvanced.UseVisualStyleBackColor = True
        '
        'PanelVideoHolder
        '
        Me.PanelVideoHolder.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PanelVideoHolder.BackColor = System.Drawing.Color.Gray
        Me.PanelVideoHolder.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PanelVideoHolder.Controls.Add(Me.PanelVideo)
        Me.PanelVideoHolder.Controls.Add(Me.panelTrackbar)
        Me.PanelVideoHolder.Location = New System.Drawing.Point(12, 52)
        Me.PanelVideoHolder.Name = "PanelVideoHolder"
        Me.PanelVideoHolder.Size = New System.Drawing.Size(618, 319)
        Me.PanelVideoHolder.TabIndex = 0
        '
        'PanelVideo
        '
        Me.PanelVideo.BackColor = System.Drawing.Color.Black
        Me.PanelVideo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelVideo.Location = New System.Drawing.Point(0, 0)
        Me.PanelVideo.Name = "PanelVideo"
        Me.PanelVideo.Size = New System.Drawing.Size(614, 283)
        Me.PanelVideo.TabIndex = 0
        '
        'panelTrackbar
        '
        Me.panelTrackbar.BackColor = System.Drawing.Color.DarkGray
        Me.panelTrackbar.Controls.Add(Me.panelTrackbarCentre)
        Me.panelTrackbar.Controls.Add(Me.panelTrackbarTextRight)
        Me.panelTrackbar.Controls.Add(Me.panelTrackbarTextLeft)
        Me.panelTrackbar.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.panelTrackbar.Location = New System.Drawing.Point(0, 283)
        Me.panelTrackbar.Name = "panelTrackbar"
        Me.panelTrackbar.Size = New System.Drawing.Size(614, 32)
        Me.panelTrackbar.TabIndex = 0
        '
        'panelTrackbarCentre
        '
        Me.panelTrackbarCentre.BackColor = System.Drawing.Color.LightGray
        Me.panelTrackbarCentre.Controls.Add(Me.scrollVideo)
        Me.panelTrackbarCentre.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panelTrackbarCentre.Location = New System.Drawing.Point(98, 0)
        Me.panelTrackbarCentre.Name = "panelTrackbarCentre"
        Me.panelTrackbarCentre.Size = New System.Drawing.Size(418, 32)
        Me.panelTrackbarCentre.TabIndex = 7
        '
        'scrollVideo
        '
        Me.scrollVideo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.scrollVideo.AutoSize = False
        Me.scrollVideo.Location = New System.Drawing.Point(2, 5)
        Me.scrollVideo.Name = "scrollVideo"
        Me.scrollVideo.Size = New System.Drawing.Size(417, 22)
        Me.scrollVideo.TabIndex = 0
        Me.scrollVideo.TickStyle = System.Windows.Forms.TickStyle.None
        '
        'panelTrackbarTextRight
        '
        Me.panelTrackbarTextRight.BackgroundImage = CType(resources.GetObject("panelTrackbarTextRight.BackgroundImage"), System.Drawing.Image)
        Me.panelTrackbarTextRight.Controls.Add(Me.labelVideoDuration)
        Me.panelTrackbarTextRight.Dock = System.Windows.Forms.DockStyle.Right
        Me.panelTrackbarTextRight.Location = New System.Drawing.Point(516, 0)
        Me.panelTrackbarTextRight.Name = "panelTrackbarTextRight"
        Me.panelTrackbarTextRight.Size = New System.Drawing.Size(98, 32)
        Me.panelTrackbarTextRight.TabIndex = 8
        '
        'labelVideoDuration
        '
        Me.labelVideoDuration.BackColor = System.Drawing.Color.Transparent
        Me.labelVideoDuration.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labelVideoDuration.ForeColor = System.Drawing.Color.Black
        Me.labelVideoDuration.Location = New System.Drawing.Point(7, 7)
        Me.labelVideoDuration.Name = "labelVideoDuration"
        Me.labelVideoDuration.Size = New System.Drawing.Size(85, 18)
        Me.labelVideoDuration.TabIndex = 2
        Me.labelVideoDuration.Text = "00:00:00.00"
        Me.labelVideoDuration.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'panelTrackbarTextLeft
        '
        Me.panelTrackbarTextLeft.BackgroundImage = CType(resources.GetObject("panelTrackbarTextLeft.BackgroundImage"), System.Drawing.Image)
        Me.panelTrackbarTextLeft.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.panelTrackbarTextLeft.Controls.Add(Me.labelVideoPosition)
        Me.panelTrackbarTextLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.panelTrackbarTextLeft.Location = New System.Drawing.Point(0, 0)
        Me.panelTrackbarTextLeft.Name = "panelTrackbarTextLeft"
        Me.panelTrackbarTextLeft.Size = New System.Drawing.Size(98, 32)
        Me.panelTrackbarTextLeft.TabIndex = 7
        '
        'labelVideoPosition
        '
        Me.labelVideoPosition.BackColor = System.Drawing.Color.Transparent
        Me.labelVideoPosition.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labelVideoPosition.ForeColor = System.Drawing.Color.Black
        Me.labelVideoPosition.Location = New System.Drawing.Point(7, 7)
        Me.labelVideoPosition.Name = "labelVideoPosition"
        Me.labelVideoPosition.Size = New System.Drawing.Size(85, 18)
        Me.labelVideoPosition.TabIndex = 0
        Me.labelVideoPosition.Text = "00:00:00.00"
        Me.labelVideoPosition.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cboVideoSize
        '
        Me.cboVideoSize.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboVideoSize.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboVideoSize.FormattingEnabled = True
        Me.cboVideoSize.Location = New System.Drawing.Point(300, 20)
        Me.cboVideoSize.Name = "cboVideoSize"
        Me.cboVideoSize.Size = New System.Drawing.Size(265, 21)
        Me.cboVideoSize.TabIndex = 2
        Me.cboVideoSize.Tag = ""
        '
        'cboEncoder
        '
        Me.cboEncoder.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboEncoder.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboEncoder.FormattingEnabled = True
        Me.cboEncoder.Items.AddRange(New Object() {"Component", "DV-PAL", "DV/DVCPRO - NTSC", "DVCPRO - PAL", "H.261", "H.263", "H.264", "MPEG-4", "None"})
        Me.cboEncoder.Location = New System.Drawing.Point(12, 20)
        Me.cboEncoder.Name = "cboEncoder"
        Me.cboEncoder.Size = New System.Drawing.Size(282, 21)
        Me.cboEncoder.TabIndex = 0
        Me.cboEncoder.Tag = ""
        '
        'grpSourceTargetVideo
        '
        Me.grpSourceTargetVideo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpSourceTargetVideo.BackColor = System.Drawing.Color.Transparent
        Me.grpSourceTargetVideo.Controls.Add(Me.btnSubtitleDisplay)
        Me.grpSourceTargetVideo.Controls.Add(Me.btnViewSubtitles)
        Me.grpSourceTargetVideo.Controls.Add(Me.cboVideoSource)
        Me.grpSourceTargetVideo.Controls.Add(Me.txtSubtitleSource)
        Me.grpSourceTargetVideo.Controls.Add(Me.btnVideoTarget)
        Me.grpSourceTargetVideo.Controls.Add(Me.btnSubtitleSource)
        Me.grpSourceTargetVideo.Controls.Add(Me.txtVideoTarget)
        Me.grpSourceTargetVideo.Controls.Add(Me.btnVideoSource)
        Me.grpSourceTargetVideo.Location = New System.Drawing.Point(12, 28)
        Me.grpSourceTargetVideo.Name = "grpSourceTargetVideo"
        Me.grpSourceTargetVideo.Size = New System.Drawing.Size(639, 105)
        Me.grpSourceTargetVideo.TabIndex = 0
        Me.grpSourceTargetVideo.TabStop = False
        Me.grpSourceTargetVideo.Text = "Source and target video"
        '
        'btnSubtitleDisplay
        '
        Me.btnSubtitleDisplay.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSubtitleDisplay.FlatAppearance.BorderSize = 0
        Me.btnSubtitleDisplay.Location = New System.Drawing.Point(569, 73)
        Me.btnSubtitleDisplay.Name = "btnSubtitleDisplay"
        Me.btnSubtitleDisplay.Size = New System.Drawing.Size(57, 23)
        Me.btnSubtitleDisplay.TabIndex = 7
        Me.btnSubtitleDisplay.Tag = ""
        Me.btnSubtitleDisplay.Text = "Setup"
        Me.btnSubtitleDisplay.UseVisualStyleBackColor = True
        '
        'btnViewSubtitles
        '
        Me.btnViewSubtitles.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnViewSubtitles.Enabled = False
        Me.btnViewSubtitles.FlatAppearance.BorderSize = 0
        Me.btnViewSubtitles.Location = New System.Drawing.Point(508, 73)
        Me.btnViewSubtitles.Name = "btnViewSubtitles"
        Me.btnViewSubtitles.Size = New System.Drawing.Size(57, 23)
        Me.btnViewSubtitles.TabIndex = 6
        Me.btnViewSubtitles.Tag = ""
        Me.btnViewSubtitles.Text = "View"
        Me.btnViewSubtitles.UseVisualStyleBackColor = True
        '
        'cboVideoSource
        '
        Me.cboVideoSource.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboVideoSource.FormattingEnabled = True
        Me.cboVideoSource.Location = New System.Drawing.Point(133, 20)
        Me.cboVideoSource.Name = "cboVideoSource"
        Me.cboVideoSource.Size = New System.Drawing.Size(492, 21)
        Me.cboVideoSource.TabIndex = 0
        '
        'txtSubtitleSource
        '
        Me.txtSubtitleSource.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSubtitleSource.BackColor = System.Drawing.Color.White
        Me.txtSubtitleSource.Location = New System.Drawing.Point(133, 74)
        Me.txtSubtitleSource.Name = "txtSubtitleSource"
        Me.txtSubtitleSource.ReadOnly = True
        Me.txtSubtitleSource.Size = New System.Drawing.Size(371, 21)
        Me.txtSubtitleSource.TabIndex = 5
        Me.txtSubtitleSource.Tag = ""
        '
        'btnVideoTarget
        '
        Me.btnVideoTarget.Enabled = False
        Me.btnVideoTarget.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.btnVideoTarget.Location = New System.Drawing.Point(12, 46)
        Me.btnVideoTarget.Name = "btnVideoTarget"
        Me.btnVideoTarget.Size = New System.Drawing.Size(110, 23)
        Me.btnVideoTarget.TabIndex = 2
        Me.btnVideoTarget.Tag = ""
        Me.btnVideoTarget.Text = "Target"
        Me.btnVideoTarget.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnVideoTarget.UseVisualStyleBackColor = True
        '
        'btnSubtitleSource
        '
        Me.btnSubtitleSource.Enabled = False
        Me.btnSubtitleSource.Location = New System.Drawing.Point(12, 73)
        Me.btnSubtitleSource.Name = "btnSubtitleSource"
        Me.btnSubtitleSource.Size = New System.Drawing.Size(110, 23)
        Me.btnSubtitleSource.TabIndex = 4
        Me.btnSubtitleSource.Tag = ""
        Me.btnSubtitleSource.Text = "Subtitles"
        Me.btnSubtitleSource.UseVisualStyleBackColor = True
        '
        'txtVideoTarget
        '
        Me.txtVideoTarget.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtVideoTarget.BackColor = System.Drawing.Color.White
        Me.txtVideoTarget.Location = New System.Drawing.Point(133, 47)
        Me.txtVideoTarget.Name = "txtVideoTarget"
        Me.txtVideoTarget.Size = New System.Drawing.Size(492, 21)
        Me.txtVideoTarget.TabIndex = 3
        Me.txtVideoTarget.Tag = ""
        '
        'btnVideoSource
        '
        Me.btnVideoSource.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.btnVideoSource.Location = New System.Drawing.Point(12, 19)
        Me.btnVideoSource.Name = "btnVideoSource"
        Me.btnVideoSource.Size = New System.Drawing.Size(110, 23)
        Me.btnVideoSource.TabIndex = 0
        Me.btnVideoSource.Tag = ""
        Me.btnVideoSource.Text = "Source"
        Me.btnVideoSource.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnVideoSource.UseVisualStyleBackColor = True
        '
        'MenuStrip1
        '
        Me.MenuStrip1.BackgroundImage = CType(resources.GetObject("MenuStrip1.BackgroundImage"), System.Drawing.Image)
        Me.MenuStrip1.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.MediaToolStripMenuItem, Me.HelpToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(661, 24)
        Me.MenuStrip1.TabIndex = 3
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuSourceVideo, Me.mnuTargetVideo, Me.mnuSubtitleSource, Me.ToolStripSeparator3, Me.mnuEncoderSettings, Me.mnuSubtitleDisplay, Me.mnuViewSubtitles, Me.ToolStripSeparator4, Me.mnuExit})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Size = New System.Drawing.Size(37, 20)
        Me.FileToolStripMenuItem.Text = "&File"
        '
        'mnuSourceVideo
        '
        Me.mnuSourceVideo.Image = CType(resources.GetObject("mnuSourceVideo.Image"), System.Drawing.Image)
        Me.mnuSourceVideo.Name = "mnuSourceVideo"
        Me.mnuSourceVideo.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.O), System.Windows.Forms.Keys)
        Me.mnuSourceVideo.Size = New System.Drawing.Size(237, 22)
        Me.mnuSourceVideo.Text = "Select Video S&ource..."
        '
        'mnuTargetVideo
        '
        Me.mnuTargetVideo.Enabled = False
        Me.mnuTargetVideo.Image = CType(resources.GetObject("mnuTargetVideo.Image"), System.Drawing.Image)
        Me.mnuTargetVideo.Name = "mnuTargetVideo"
        Me.mnuTargetVideo.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.S), System.Windows.Forms.Keys)
        Me.mnuTargetVideo.Size = New System.Drawing.Size(237, 22)
        Me.mnuTargetVideo.Text = "&Save Target Video As..."
        '
        'mnuSubtitleSource
        '
        Me.mnuSubtitleSource.Enabled = False
        Me.mnuSubtitleSource.Image = CType(resources.GetObject("mnuSubtitleSource.Image"), System.Drawing.Image)
        Me.mnuSubtitleSource.Name = "mnuSubtitleSource"
        Me.mnuSubtitleSource.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.B), System.Windows.Forms.Keys)
        Me.mnuSubtitleSource.Size = New System.Drawing.Size(237, 22)
        Me.mnuSubtitleSource.Text = "Select Su&btitle Source..."
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(234, 6)
        '
        'mnuEncoderSettings
        '
        Me.mnuEncoderSettings.Image = CType(resources.GetObject("mnuEncoderSettings.Image"), System.Drawing.Image)
        Me.mnuEncoderSettings.Name = "mnuEncoderSettings"
        Me.mnuEncoderSettings.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.E), System.Windows.Forms.Keys)
        Me.mnuEncoderSettings.Size = New System.Drawing.Size(237, 22)
        Me.mnuEncoderSettings.Text = "&Encoder Settings..."
        '
        'mnuSubtitleDisplay
        '
        Me.mnuSubtitleDisplay.Image = CType(resources.GetObject("mnuSubtitleDisplay.Image"), System.Drawing.Image)
        Me.mnuSubtitleDisplay.Name = "mnuSubtitleDisplay"
        Me.mnuSubtitleDisplay.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.D), System.Windows.Forms.Keys)
        Me.mnuSubtitleDisplay.Size = New System.Drawing.Size(237, 22)
        Me.mnuSubtitleDisplay.Text = "Subtitle &Display..."
        '
        'mnuViewSubtitles
        '
        Me.mnuViewSubtitles.Enabled = False
        Me.mnuViewSubtitles.Image = CType(resources.GetObject("mnuViewSubtitles.Image"), System.Drawing.Image)
        Me.mnuViewSubtitles.Name = "mnuViewSubtitles"
        Me.mnuViewSubtitles.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.V), System.Windows.Forms.Keys)
        Me.mnuViewSubtitles.Size = New System.Drawing.Size(237, 22)
        Me.mnuViewSubtitles.Text = "&View Subtitles..."
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(234, 6)
        '
        'mnuExit
        '
        Me.mnuExit.Image = CType(resources.GetObject("mnuExit.Image"), System.Drawing.Image)
        Me.mnuExit.Name = "mnuExit"
        Me.mnuExit.Size = New System.Drawing.Size(237, 22)
        Me.mnuExit.Text = "E&xit"
        '
        'MediaToolStripMenuItem
        '
        Me.MediaToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.EncodeToolStripMenuItem, Me.ToolStripMenuItem1, Me.ToolStripMenuItem2})
        Me.MediaToolStripMenuItem.Name = "MediaToolStripMenuItem"
        Me.MediaToolStripMenuItem.Size = New System.Drawing.Size(49, 20)
        Me.MediaToolStripMenuItem.Text = "&Video"
        '
        'EncodeToolStripMenuItem
        '
        Me.EncodeToolStripMenuItem.Enabled = False
        Me.EncodeToolStripMenuItem.Image = CType(resources.GetObject("EncodeToolStripMenuItem.Image"), System.Drawing.Image)
        Me.EncodeToolStripMenuItem.Name = "EncodeToolStripMenuItem"
        Me.EncodeToolStripMenuItem.ShortcutKeys = System.Windows.Forms.Keys.F5
        Me.EncodeToolStripMenuItem.Size = New System.Drawing.Size(132, 22)
        Me.EncodeToolStripMenuItem.Text = "&Encode"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(129, 6)
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PlayToolStripMenuItem, Me.PauseToolStripMenuItem, Me.ToolStripSeparator6, Me.RewindToolStripMenuItem, Me.FrameBackToolStripMenuItem, Me.FrameForwardToolStripMenuItem, Me.FastForwardToolStripMenuItem, Me.ToolStripSeparator5, Me.SetStartTimeToolStripMenuItem, Me.GoToStartTimeToolStripMenuItem, Me.ClearStartAndStopTimesToolStripMenuItem, Me.GoToStopTimeToolStripMenuItem, Me.SetStopTimeToolStripMenuItem})
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(132, 22)
        Me.ToolStripMenuItem2.Text = "&Controls"
        '
        'PlayToolStripMenuItem
        '
        Me.PlayToolStripMenuItem.Image = CType(resources.GetObject("PlayToolStripMenuItem.Image"), System.Drawing.Image)
        Me.PlayToolStripMenuItem.Name = "PlayToolStripMenuItem"
        Me.PlayToolStripMenuItem.ShortcutKeyDisplayString = "Numpad 5"
        Me.PlayToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.NumPad5), System.Windows.Forms.Keys)
        Me.PlayToolStripMenuItem.Size = New System.Drawing.Size(287, 22)
        Me.PlayToolStripMenuItem.Text = "&Play"
        '
        'PauseToolStripMenuItem
        '
        Me.PauseToolStripMenuItem.Image = CType(resources.GetObject("PauseToolStripMenuItem.Image"), System.Drawing.Image)
        Me.PauseToolStripMenuItem.Name = "PauseToolStripMenuItem"
        Me.PauseToolStripMenuItem.ShortcutKeyDisplayString = "Numpad 5"
        Me.PauseToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.NumPad0), System.Windows.Forms.Keys)
        Me.PauseToolStripMenuItem.Size = New System.Drawing.Size(287, 22)
        Me.PauseToolStripMenuItem.Text = "P&ause"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(284, 6)
        '
        'RewindToolStripMenuItem
        '
        Me.RewindToolStripMenuItem.Image = CType(resources.GetObject("RewindToolStripMenuItem.Image"), System.Drawing.Image)
        Me.RewindToolStripMenuItem.Name = "RewindToolStripMenuItem"
        Me.RewindToolStripMenuItem.ShortcutKeyDisplayString = "Numpad 7"
        Me.RewindToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.NumPad7), System.Windows.Forms.Keys)
        Me.RewindToolStripMenuItem.Size = New System.Drawing.Size(287, 22)
        Me.RewindToolStripMenuItem.Text = "&Rewind"
        '
        'FrameBackToolStripMenuItem
        '
        Me.FrameBackToolStripMenuItem.Image = CType(resources.GetObject("FrameBackToolStripMenuItem.Image"), System.Drawing.Image)
        Me.FrameBackToolStripMenuItem.Name = "FrameBackToolStripMenuItem"
        Me.FrameBackToolStripMenuItem.ShortcutKeyDisplayString = "Numpad 4"
        Me.FrameBackToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.NumPad4), System.Windows.Forms.Keys)
        Me.FrameBackToolStripMenuItem.Size = New System.Drawing.Size(287, 22)
        Me.FrameBackToolStripMenuItem.Text = "Frame &Back"
        '
        'FrameForwardToolStripMenuItem
        '
        Me.FrameForwardToolStripMenuItem.Image = CType(resources.GetObject("FrameForwardToolStripMenuItem.Image"), System.Drawing.Image)
        Me.FrameForwardToolStripMenuItem.Name = "FrameForwardToolStripMenuItem"
        Me.FrameForwardToolStripMenuItem.ShortcutKeyDisplayString = "Numpad 6"
        Me.FrameForwardToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.NumPad6), System.Windows.Forms.Keys)
        Me.FrameForwardToolStripMenuItem.Size = New System.Drawing.Size(287, 22)
        Me.FrameForwardToolStripMenuItem.Text = "Frame &Forward"
        '
        'FastForwardToolStripMenuItem
        '
        Me.FastForwardToolStripMenuItem.Image = CType(resources.GetObject("FastForwardToolStripMenuItem.Image"), System.Drawing.Image)
        Me.FastForwardToolStripMenuItem.Name = "FastForwardToolStripMenuItem"
        Me.FastForwardToolStripMenuItem.ShortcutKeyDisplayString = "Numpad 9"
        Me.FastForwardToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.NumPad9), System.Windows.Forms.Keys)
        Me.FastForwardToolStripMenuItem.Size = New System.Drawing.Size(287, 22)
        Me.FastForwardToolStripMenuItem.Text = "Fast For&ward"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(284, 6)
        '
        'SetStartTimeToolStripMenuItem
        '
        Me.SetStartTimeToolStripMenuItem.Image = CType(resources.GetObject("SetStartTimeToolStripMenuItem.Image"), System.Drawing.Image)
        Me.SetStartTimeToolStripMenuItem.Name = "SetStartTimeToolStripMenuItem"
        Me.SetStartTimeToolStripMenuItem.ShortcutKeyDisplayString = "Numpad Subtract"
        Me.SetStartTimeToolStripMenuItem.Size = New System.Drawing.Size(287, 22)
        Me.SetStartTimeToolStripMenuItem.Text = "Set &Start Time"
        '
        'GoToStartTimeToolStripMenuItem
        '
        Me.GoToStartTimeToolStripMenuItem.Image = CType(resources.GetObject("GoToStartTimeToolStripMenuItem.Image"), System.Drawing.Image)
        Me.GoToStartTimeToolStripMenuItem.Name = "GoToStartTimeToolStripMenuItem"
        Me.GoToStartTimeToolStripMenuItem.ShortcutKeyDisplayString = "Numpad Divide"
        Me.GoToStartTimeToolStripMenuItem.Size = New System.Drawing.Size(287, 22)
        Me.GoToStartTimeToolStripMenuItem.Text = "&Go To Start Time"
        '
        'ClearStartAndStopTimesToolStripMenuItem
        '
        Me.ClearStartAndStopTimesToolStripMenuItem.Image = CType(resources.GetObject("ClearStartAndStopTimesToolStripMenuItem.Image"), System.Drawing.Image)
        Me.ClearStartAndStopTimesToolStripMenuItem.Name = "ClearStartAndStopTimesToolStripMenuItem"
        Me.ClearStartAndStopTimesToolStripMenuItem.ShortcutKeyDisplayString = "Numpad Del"
        Me.ClearStartAndStopTimesToolStripMenuItem.Size = New System.Drawing.Size(287, 22)
        Me.ClearStartAndStopTimesToolStripMenuItem.Text = "&Clear Start and Stop Times"
        '
        'GoToStopTimeToolStripMenuItem
        '
        Me.GoToStopTimeToolStripMenuItem.Image = CType(resources.GetObject("GoToStopTimeToolStripMenuItem.Image"), System.Drawing.Image)
        Me.GoToStopTimeToolStripMenuItem.Name = "GoToStopTimeToolStripMenuItem"
        Me.GoToStopTimeToolStripMenuItem.ShortcutKeyDisplayString = "Numpad Multiply"
        Me.GoToStopTimeToolStripMenuItem.Size = New System.Drawing.Size(287, 22)
        Me.GoToStopTimeToolStripMenuItem.Text = "Go &To Stop Time"
        '
        'SetStopTimeToolStripMenuItem
        '
        Me.SetStopTimeToolStripMenuItem.Image = CType(resources.GetObject("SetStopTimeToolStripMenuItem.Image"), System.Drawing.Image)
        Me.SetStopTimeToolStripMenuItem.Name = "SetStopTimeToolStripMenuItem"
        Me.SetStopTimeToolStripMenuItem.ShortcutKeyDisplayString = "Numpad Add"
        Me.SetStopTimeToolStripMenuItem.Size = New System.Drawing.Size(287, 22)
        Me.SetStopTimeToolStripMenuItem.Text = "Set Stop Ti&me"
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AboutToolStripMenuItem})
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        Me.HelpToolStripMenuItem.Size = New System.Drawing.Size(44, 20)
        Me.HelpToolStripMenuItem.Text = "&Help"
        '
        'AboutToolStripMenuItem
        '
        Me.AboutToolStripMenuItem.Name = "AboutToolStripMenuItem"
        Me.AboutToolStripMenuItem.Size = New System.Drawing.Size(116, 22)
        Me.AboutToolStripMenuItem.Text = "&About..."
        '
        'StatusStrip
        '
        Me.StatusStrip.BackgroundImage = CType(resources.GetObject("StatusStrip.BackgroundImage"), System.Drawing.Image)
        Me.StatusStrip.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.StatusStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.statusLabel, Me.statusLabelVideoFormat, Me.statusLabelVideoSize, Me.statusLabelFrameRate, Me.statusLabelBitrate, Me.statusLabelAudioFormat, Me.statusLabelDiskSpace})
        Me.StatusStrip.Location = New System.Drawing.Point(0, 569)
        Me.StatusStrip.Name = "StatusStrip"
        Me.StatusStrip.RenderMode = System.Windows.Forms.ToolStripRenderMode.ManagerRenderMode
        Me.StatusStrip.Size = New System.Drawing.Size(661, 22)
        Me.StatusStrip.TabIndex = 27
        Me.StatusStrip.Text = "StatusStrip1"
        '
        'statusLabel
        '
        Me.statusLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.statusLabel.Name = "statusLabel"
        Me.statusLabel.Size = New System.Drawing.Size(254, 17)
        Me.statusLabel.Spring = True
        Me.statusLabel.Text = "Encoder status: stopped"
        Me.statusLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'statusLabelVideoFormat
        '
        Me.statusLabelVideoFormat.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Left
        Me.statusLabelVideoFormat.BorderStyle = System.Windows.Forms.Border3DStyle.RaisedOuter
        Me.statusLabelVideoFormat.Name = "statusLabelVideoFormat"
        Me.statusLabelVideoFormat.Padding = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.statusLabelVideoFormat.Size = New System.Drawing.Size(62, 17)
        Me.statusLabelVideoFormat.Text = "Encoder"
        Me.statusLabelVideoFormat.ToolTipText = "Encoder compression format"
        '
        'statusLabelVideoSize
        '
        Me.statusLabelVideoSize.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Left
        Me.statusLabelVideoSize.BorderStyle = System.Windows.Forms.Border3DStyle.RaisedOuter
        Me.statusLabelVideoSize.Name = "statusLabelVideoSize"
        Me.statusLabelVideoSize.Padding = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.statusLabelVideoSize.Size = New System.Drawing.Size(70, 17)
        Me.statusLabelVideoSize.Text = "Video size"
        Me.statusLabelVideoSize.ToolTipText = "Encoder video size"
        '
        'statusLabelFrameRate
        '
        Me.statusLabelFrameRate.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Left
        Me.statusLabelFrameRate.BorderStyle = System.Windows.Forms.Border3DStyle.RaisedOuter
        Me.statusLabelFrameRate.Name = "statusLabelFrameRate"
        Me.statusLabelFrameRate.Padding = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.statusLabelFrameRate.Size = New System.Drawing.Size(76, 17)
        Me.statusLabelFrameRate.Text = "Frame rate"
        Me.statusLabelFrameRate.ToolTipText = "Encoder frame rate"
        '
        'statusLabelBitrate
        '
        Me.statusLabelBitrate.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Left
        Me.statusLabelBitrate.BorderStyle = System.Windows.Forms.Border3DStyle.RaisedOuter
        Me.statusLabelBitrate.Name = "statusLabelBitrate"
        Me.statusLabelBitrate.Padding = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.statusLabelBitrate.Size = New System.Drawing.Size(55, 17)
        Me.statusLabelBitrate.Text = "Bitrate"
        Me.statusLabelBitrate.ToolTipText = "Encoder video bitrate"
        '
        'statusLabelAudioFormat
        '
        Me.statusLabelAudioFormat.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Left
        Me.statusLabelAudioFormat.BorderStyle = System.Windows.Forms.Border3DStyle.RaisedOuter
        Me.statusLabelAudioFormat.Name = "statusLabelAudioFormat"
        Me.statusLabelAudioFormat.Padding = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.statusLabelAudioFormat.Size = New System.Drawing.Size(50, 17)
        Me.statusLabelAudioFormat.Text = "Audio"
        Me.statusLabelAudioFormat.ToolTipText = "Encoder audio format"
        '
        'timerUpdateSeekbarVideoPosition
        '
        Me.timerUpdateSeekbarVideoPosition.Interval = 250
        '
        'timerUpdateSeekbarEncoderPosition
        '
        Me.timerUpdateSeekbarEncoderPosition.Interval = 250
        '
        'statusLabelDiskSpace
        '
        Me.statusLabelDiskSpace.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Left
        Me.statusLabelDiskSpace.BorderStyle = System.Windows.Forms.Border3DStyle.RaisedOuter
        Me.statusLabelDiskSpace.Name = "statusLabelDiskSpace"
        Me.statusLabelDiskSpace.Size = New System.Drawing.Size(34, 17)
        Me.statusLabelDiskSpace.Text = "0 MB"
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), System.Drawing.Image)
        Me.ClientSize = New System.Drawing.Size(661, 591)
        Me.Controls.Add(Me.StatusStrip)
        Me.Controls.Add(Me.grpEncoder)
        Me.Controls.Add(Me.grpSourceTargetVideo)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MinimumSize = New System.Drawing.Size(565, 600)
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Spot QTE"
        Me.grpEncoder.ResumeLayout(False)
        Me.PanelToolbarVideo.ResumeLayout(False)
        Me.ToolbarVideo.ResumeLayout(False)
        Me.ToolbarVideo.PerformLayout()
        Me.PanelVideoHolder.ResumeLayout(False)
        Me.panelTrackbar.ResumeLayout(False)
        Me.panelTrackbarCentre.ResumeLayout(False)
        CType(Me.scrollVideo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panelTrackbarTextRight.ResumeLayout(False)
        Me.panelTrackbarTextLeft.ResumeLayout(False)
        Me.grpSourceTargetVideo.ResumeLayout(False)
        Me.grpSourceTargetVideo.PerformLayout()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.StatusStrip.ResumeLayout(False)
        Me.StatusStrip.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents grpEncoder As System.Windows.Forms.GroupBox
    Friend WithEvents btnAdvanced As System.Windows.Forms.Button
    Friend WithEvents ToolbarVideo As System.Windows.Forms.ToolStrip
    Friend WithEvents btnRun As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnRewind As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnStepBack As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnSetStart As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnGotoStart As System.Windows.Forms.ToolStripButton
    Friend WithEvents labelStart As System.Windows.Forms.ToolStripLabel
    Friend WithEvents btnClearStartEndPoints As System.Windows.Forms.ToolStripButton
    Friend WithEvents labelEnd As System.Windows.Forms.ToolStripLabel
    Friend WithEvents btnGotoEnd As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnSetEnd As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnStep As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnFastForward As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnEncode As System.Windows.Forms.ToolStripButton
    Friend WithEvents PanelVideoHolder As System.Windows.Forms.Panel
    Friend WithEvents PanelVideo As System.Windows.Forms.Panel
    Friend WithEvents panelTrackbar As System.Windows.Forms.Panel
    Friend WithEvents panelTrackbarCentre As System.Windows.Forms.Panel
    Friend WithEvents scrollVideo As System.Windows.Forms.TrackBar
    Friend WithEvents panelTrackbarTextRight As System.Windows.Forms.Panel
    Friend WithEvents labelVideoDuration As System.Windows.Forms.Label
    Friend WithEvents panelTrackbarTextLeft As System.Windows.Forms.Panel
    Friend WithEvents labelVideoPosition As System.Windows.Forms.Label
    Friend WithEvents cboVideoSize As System.Windows.Forms.ComboBox
    Friend WithEvents cboEncoder As System.Windows.Forms.ComboBox
    Friend WithEvents grpSourceTargetVideo As System.Windows.Forms.GroupBox
    Friend WithEvents txtSubtitleSource As System.Windows.Forms.TextBox
    Friend WithEvents btnVideoTarget As System.Windows.Forms.Button
    Friend WithEvents btnSubtitleSource As System.Windows.Forms.Button
    Friend WithEvents txtVideoTarget As System.Windows.Forms.TextBox
    Friend WithEvents btnVideoSource As System.Windows.Forms.Button
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents StatusStrip As System.Windows.Forms.StatusStrip
    Friend WithEvents timerUpdateSeekbarVideoPosition As System.Windows.Forms.Timer
    Friend WithEvents FileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PanelToolbarVideo As System.Windows.Forms.Panel
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cboVideoSource As System.Windows.Forms.ComboBox
    Friend WithEvents btnViewSubtitles As System.Windows.Forms.Button
    Friend WithEvents btnSubtitleDisplay As System.Windows.Forms.Button
    Friend WithEvents mnuExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSourceVideo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTargetVideo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSubtitleSource As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuSubtitleDisplay As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEncoderSettings As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MediaToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EncodeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents HelpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AboutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents statusLabel As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents statusLabelVideoSize As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents statusLabelVideoFormat As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents statusLabelFrameRate As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents statusLabelAudioFormat As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents timerUpdateSeekbarEncoderPosition As System.Windows.Forms.Timer
    Friend WithEvents statusLabelBitrate As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PlayToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PauseToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents RewindToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FrameBackToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FrameForwardToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FastForwardToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SetStartTimeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GoToStartTimeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ClearStartAndStopTimesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GoToStopTimeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SetStopTimeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuViewSubtitles As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents statusLabelDiskSpace As System.Windows.Forms.ToolStripStatusLabel

End Class
