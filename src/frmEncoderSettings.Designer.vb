<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEncoderSettings
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmEncoderSettings))
        Me.labelAudioFormat = New System.Windows.Forms.Label
        Me.cboAudioFormat = New System.Windows.Forms.ComboBox
        Me.cboChannels = New System.Windows.Forms.ComboBox
        Me.labelChannels = New System.Windows.Forms.Label
        Me.cboSampleRate = New System.Windows.Forms.ComboBox
        Me.labelSampleRate = New System.Windows.Forms.Label
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnOK = New System.Windows.Forms.Button
        Me.labelBitrate = New System.Windows.Forms.Label
        Me.txtBitrate = New System.Windows.Forms.NumericUpDown
        Me.labelFrameRate = New System.Windows.Forms.Label
        Me.cboFrameRate = New System.Windows.Forms.ComboBox
        Me.cboAspectPreserve = New System.Windows.Forms.ComboBox
        Me.labelAspectPreserve = New System.Windows.Forms.Label
        Me.txtKeyFrameInterval = New System.Windows.Forms.NumericUpDown
        Me.labelKeyFrameInterval = New System.Windows.Forms.Label
        Me.labelPixelAspect = New System.Windows.Forms.Label
        Me.cboPixelAspect = New System.Windows.Forms.ComboBox
        Me.chkMaximumEncodingSpeed = New System.Windows.Forms.CheckBox
        Me.labelSyncOffset = New System.Windows.Forms.Label
        Me.txtSyncOffset = New System.Windows.Forms.NumericUpDown
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.chkUseColorSpace = New System.Windows.Forms.CheckBox
        Me.labelTimingMethod = New System.Windows.Forms.Label
        Me.cboTimingMethod = New System.Windows.Forms.ComboBox
        Me.chkUseTCD = New System.Windows.Forms.CheckBox
        Me.txtFreeDiskSpaceLimit = New System.Windows.Forms.NumericUpDown
        Me.labelFreeDiskSpaceLimit = New System.Windows.Forms.Label
        Me.chkNoUpsampling = New System.Windows.Forms.CheckBox
        CType(Me.txtBitrate, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtKeyFrameInterval, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtSyncOffset, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.txtFreeDiskSpaceLimit, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'labelAudioFormat
        '
        Me.labelAudioFormat.AutoSize = True
        Me.labelAudioFormat.Location = New System.Drawing.Point(15, 20)
        Me.labelAudioFormat.Margin = New System.Windows.Forms.Padding(3)
        Me.labelAudioFormat.Name = "labelAudioFormat"
        Me.labelAudioFormat.Size = New System.Drawing.Size(73, 13)
        Me.labelAudioFormat.TabIndex = 0
        Me.labelAudioFormat.Text = "Audio format:"
        Me.labelAudioFormat.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cboAudioFormat
        '
        Me.cboAudioFormat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboAudioFormat.FormattingEnabled = True
        Me.cboAudioFormat.Items.AddRange(New Object() {"aLaw 2:1", "Linear PCM", "Apple Lossless", "IMA 4:1", "MACE 3:1", "MACE 6:1", "Q Design Music 2", "Qualcomm PureVoice", "µLaw 2:1"})
        Me.cboAudioFormat.Location = New System.Drawing.Point(176, 17)
        Me.cboAudioFormat.Name = "cboAudioFormat"
        Me.cboAudioFormat.Size = New System.Drawing.Size(166, 21)
        Me.cboAudioFormat.TabIndex = 1
        Me.cboAudioFormat.Tag = ""
        '
        'cboChannels
        '
        Me.cboChannels.BackColor = System.Drawing.SystemColors.Window
        Me.cboChannels.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboChannels.FormattingEnabled = True
        Me.cboChannels.Items.AddRange(New Object() {"Mono", "Stereo"})
        Me.cboChannels.Location = New System.Drawing.Point(176, 71)
        Me.cboChannels.Name = "cboChannels"
        Me.cboChannels.Size = New System.Drawing.Size(166, 21)
        Me.cboChannels.TabIndex = 7
        Me.cboChannels.Tag = ""
        '
        'labelChannels
        '
        Me.labelChannels.AutoSize = True
        Me.labelChannels.BackColor = System.Drawing.Color.Transparent
        Me.labelChannels.Location = New System.Drawing.Point(15, 74)
        Me.labelChannels.Margin = New System.Windows.Forms.Padding(3)
        Me.labelChannels.Name = "labelChannels"
        Me.labelChannels.Size = New System.Drawing.Size(55, 13)
        Me.labelChannels.TabIndex = 6
        Me.labelChannels.Tag = "skin"
        Me.labelChannels.Text = "Channels:"
        Me.labelChannels.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cboSampleRate
        '
        Me.cboSampleRate.BackColor = System.Drawing.SystemColors.Window
        Me.cboSampleRate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSampleRate.FormattingEnabled = True
        Me.cboSampleRate.Items.AddRange(New Object() {"8000", "11025", "12000", "16000", "22050", "24000", "32000", "44100", "48000", "88200", "96000", "192000", ""})
        Me.cboSampleRate.Location = New System.Drawing.Point(176, 44)
        Me.cboSampleRate.Name = "cboSampleRate"
        Me.cboSampleRate.Size = New System.Drawing.Size(166, 21)
        Me.cboSampleRate.TabIndex = 3
        Me.cboSampleRate.Tag = ""
        '
        'labelSampleRate
        '
        Me.labelSampleRate.AutoSize = True
        Me.labelSampleRate.BackColor = System.Drawing.Color.Transparent
        Me.labelSampleRate.Location = New System.Drawing.Point(15, 47)
        Me.labelSampleRate.Margin = New System.Windows.Forms.Padding(3)
        Me.labelSampleRate.Name = "labelSampleRate"
        Me.labelSampleRate.Size = New System.Drawing.Size(91, 13)
        Me.labelSampleRate.TabIndex = 2
        Me.labelSampleRate.Tag = "skin"
        Me.labelSampleRate.Text = "Sample rate (Hz):"
        Me.labelSampleRate.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(276, 451)
        Me.btnCancel.Margin = New System.Windows.Forms.Padding(2)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(90, 27)
        Me.btnCancel.TabIndex = 1
        Me.btnCancel.Tag = ""
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(182, 451)
        Me.btnOK.Margin = New System.Windows.Forms.Padding(2)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(90, 27)
        Me.btnOK.TabIndex = 0
        Me.btnOK.Tag = ""
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'labelBitrate
        '
        Me.labelBitrate.AutoSize = True
        Me.labelBitrate.BackColor = System.Drawing.Color.Transparent
        Me.labelBitrate.Location = New System.Drawing.Point(15, 47)
        Me.labelBitrate.Margin = New System.Windows.Forms.Padding(3)
        Me.labelBitrate.Name = "labelBitrate"
        Me.labelBitrate.Size = New System.Drawing.Size(79, 13)
        Me.labelBitrate.TabIndex = 2
        Me.labelBitrate.Tag = "skin"
        Me.labelBitrate.Text = "Bit rate (kbps):"
        Me.labelBitrate.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtBitrate
        '
        Me.txtBitrate.BackColor = System.Drawing.SystemColors.Window
        Me.txtBitrate.Increment = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.txtBitrate.Location = New System.Drawing.Point(176, 44)
        Me.txtBitrate.Maximum = New Decimal(New Integer() {20000, 0, 0, 0})
        Me.txtBitrate.Minimum = New Decimal(New Integer() {200, 0, 0, 0})
        Me.txtBitrate.Name = "txtBitrate"
        Me.txtBitrate.Size = New System.Drawing.Size(166, 21)
        Me.txtBitrate.TabIndex = 3
        Me.txtBitrate.Tag = ""
        Me.txtBitrate.Value = New Decimal(New Integer() {2000, 0, 0, 0})
        '
        'labelFrameRate
        '
        Me.labelFrameRate.AutoSize = True
        Me.labelFrameRate.Location = New System.Drawing.Point(15, 20)
        Me.labelFrameRate.Margin = New System.Windows.Forms.Padding(3)
        Me.labelFrameRate.Name = "labelFrameRate"
        Me.labelFrameRate.Size = New System.Drawing.Size(90, 13)
        Me.labelFrameRate.TabIndex = 0
        Me.labelFrameRate.Text = "Frame rate (fps):"
        Me.labelFrameRate.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cboFrameRate
        '
        Me.cboFrameRate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboFrameRate.FormattingEnabled = True
        Me.cboFrameRate.Items.AddRange(New Object() {"Auto", "23.976", "24", "25", "29.97", "30", "50", "59.94", "60"})
        Me.cboFrameRate.Location = New System.Drawing.Point(176, 17)
        Me.cboFrameRate.Name = "cboFrameRate"
        Me.cboFrameRate.Size = New System.Drawing.Size(166, 21)
        Me.cboFrameRate.TabIndex = 1
        Me.cboFrameRate.Tag = ""
        '
        'cboAspectPreserve
        '
        Me.cboAspectPreserve.BackColor = System.Drawing.SystemColors.Window
        Me.cboAspectPreserve.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboAspectPreserve.FormattingEnabled = True
        Me.cboAspectPreserve.Items.AddRange(New Object() {"None", "Letter/pillar box", "Crop", "Best fit"})
        Me.cboAspectPreserve.Location = New System.Drawing.Point(176, 71)
        Me.cboAspectPreserve.Name = "cboAspectPreserve"
        Me.cboAspectPreserve.Size = New System.Drawing.Size(166, 21)
        Me.cboAspectPreserve.TabIndex = 5
        Me.cboAspectPreserve.Tag = ""
        '
        'labelAspectPreserve
        '
        Me.labelAspectPreserve.AutoSize = True
        Me.labelAspectPreserve.BackColor = System.Drawing.Color.Transparent
        Me.labelAspectPreserve.Location = New System.Drawing.Point(15, 74)
        Me.labelAspectPreserve.Margin = New System.Windows.Forms.Padding(3)
        Me.labelAspectPreserve.Name = "labelAspectPreserve"
        Me.labelAspectPreserve.Size = New System.Drawing.Size(90, 13)
        Me.labelAspectPreserve.TabIndex = 4
        Me.labelAspectPreserve.Tag = "skin"
        Me.labelAspectPreserve.Text = "Aspect preserve:"
        Me.labelAspectPreserve.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtKeyFrameInterval
        '
        Me.txtKeyFrameInterval.BackColor = System.Drawing.SystemColors.Window
        Me.txtKeyFrameInterval.Location = New System.Drawing.Point(176, 125)
        Me.txtKeyFrameInterval.Name = "txtKeyFrameInterval"
        Me.txtKeyFrameInterval.Size = New System.Drawing.Size(166, 21)
        Me.txtKeyFrameInterval.TabIndex = 9
        Me.txtKeyFrameInterval.Tag = ""
        '
        'labelKeyFrameInterval
        '
        Me.labelKeyFrameInterval.AutoSize = True
        Me.labelKeyFrameInterval.BackColor = System.Drawing.Color.Transparent
        Me.labelKeyFrameInterval.Location = New System.Drawing.Point(15, 128)
        Me.labelKeyFrameInterval.Margin = New System.Windows.Forms.Padding(3)
        Me.labelKeyFrameInterval.Name = "labelKeyFrameInterval"
        Me.labelKeyFrameInterval.Size = New System.Drawing.Size(99, 13)
        Me.labelKeyFrameInterval.TabIndex = 8
        Me.labelKeyFrameInterval.Tag = "skin"
        Me.labelKeyFrameInterval.Text = "Key frame interval:"
        Me.labelKeyFrameInterval.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'labelPixelAspect
        '
        Me.labelPixelAspect.AutoSize = True
        Me.labelPixelAspect.BackColor = System.Drawing.Color.Transparent
        Me.labelPixelAspect.Location = New System.Drawing.Point(15, 101)
        Me.labelPixelAspect.Margin = New System.Windows.Forms.Padding(3)
        Me.labelPixelAspect.Name = "labelPixelAspect"
        Me.labelPixelAspect.Size = New System.Drawing.Size(68, 13)
        Me.labelPixelAspect.TabIndex = 6
        Me.labelPixelAspect.Tag = "skin"
        Me.labelPixelAspect.Text = "Pixel aspect:"
        Me.labelPixelAspect.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cboPixelAspect
        '
        Me.cboPixelAspect.BackColor = System.Drawing.SystemColors.Window
        Me.cboPixelAspect.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPixelAspect.FormattingEnabled = True
        Me.cboPixelAspect.Items.AddRange(New Object() {"Source", "Square"})
        Me.cboPixelAspect.Location = New System.Drawing.Point(176, 98)
        Me.cboPixelAspect.Name = "cboPixelAspect"
        Me.cboPixelAspect.Size = New System.Drawing.Size(166, 21)
        Me.cboPixelAspect.TabIndex = 7
        Me.cboPixelAspect.Tag = ""
        '
        'chkMaximumEncodingSpeed
        '
        Me.chkMaximumEncodingSpeed.AutoSize = True
        Me.chkMaximumEncodingSpeed.BackColor = System.Drawing.Color.Transparent
        Me.chkMaximumEncodingSpeed.Location = New System.Drawing.Point(24, 409)
        Me.chkMaximumEncodingSpeed.Name = "chkMaximumEncodingSpeed"
        Me.chkMaximumEncodingSpeed.Size = New System.Drawing.Size(148, 17)
        Me.chkMaximumEncodingSpeed.TabIndex = 12
        Me.chkMaximumEncodingSpeed.Text = "Maximum encoding speed"
        Me.chkMaximumEncodingSpeed.UseVisualStyleBackColor = False
        '
        'labelSyncOffset
        '
        Me.labelSyncOffset.AutoSize = True
        Me.labelSyncOffset.BackColor = System.Drawing.Color.Transparent
        Me.labelSyncOffset.Location = New System.Drawing.Point(21, 281)
        Me.labelSyncOffset.Margin = New System.Windows.Forms.Padding(3)
        Me.labelSyncOffset.Name = "labelSyncOffset"
        Me.labelSyncOffset.Size = New System.Drawing.Size(104, 13)
        Me.labelSyncOffset.TabIndex = 4
        Me.labelSyncOffset.Text = "Subtitle sync offset:"
        Me.labelSyncOffset.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtSyncOffset
        '
        Me.txtSyncOffset.BackColor = System.Drawing.SystemColors.Window
        Me.txtSyncOffset.Location = New System.Drawing.Point(182, 279)
        Me.txtSyncOffset.Maximum = New Decimal(New Integer() {15, 0, 0, 0})
        Me.txtSyncOffset.Minimum = New Decimal(New Integer() {15, 0, 0, -2147483648})
        Me.txtSyncOffset.Name = "txtSyncOffset"
        Me.txtSyncOffset.Size = New System.Drawing.Size(166, 21)
        Me.txtSyncOffset.TabIndex = 5
        Me.txtSyncOffset.Tag = ""
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox1.Controls.Add(Me.labelFrameRate)
        Me.GroupBox1.Controls.Add(Me.labelBitrate)
        Me.GroupBox1.Controls.Add(Me.txtKeyFrameInterval)
        Me.GroupBox1.Controls.Add(Me.cboFrameRate)
        Me.GroupBox1.Controls.Add(Me.txtBitrate)
        Me.GroupBox1.Controls.Add(Me.cboAspectPreserve)
        Me.GroupBox1.Controls.Add(Me.labelAspectPreserve)
        Me.GroupBox1.Controls.Add(Me.cboPixelAspect)
        Me.GroupBox1.Controls.Add(Me.labelKeyFrameInterval)
        Me.GroupBox1.Controls.Add(Me.labelPixelAspect)
        Me.GroupBox1.Location = New System.Drawing.Point(6, 5)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(0)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(360, 158)
        Me.GroupBox1.TabIndex = 10
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Video"
        '
        'GroupBox2
        '
        Me.GroupBox2.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox2.Controls.Add(Me.cboAudioFormat)
        Me.GroupBox2.Controls.Add(Me.labelSampleRate)
        Me.GroupBox2.Controls.Add(Me.labelChannels)
        Me.GroupBox2.Controls.Add(Me.cboSampleRate)
        Me.GroupBox2.Controls.Add(Me.cboChannels)
        Me.GroupBox2.Controls.Add(Me.labelAudioFormat)
        Me.GroupBox2.Location = New System.Drawing.Point(6, 163)
        Me.GroupBox2.Margin = New System.Windows.Forms.Padding(0)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(360, 105)
        Me.GroupBox2.TabIndex = 11
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Audio"
        '
        'chkUseColorSpace
        '
        Me.chkUseColorSpace.AutoSize = True
        Me.chkUseColorSpace.BackColor = System.Drawing.Color.Transparent
        Me.chkUseColorSpace.Location = New System.Drawing.Point(24, 386)
        Me.chkUseColorSpace.Name = "chkUseColorSpace"
        Me.chkUseColorSpace.Size = New System.Drawing.Size(171, 17)
        Me.chkUseColorSpace.TabIndex = 11
        Me.chkUseColorSpace.Text = "Force colour space conversion"
        Me.chkUseColorSpace.UseVisualStyleBackColor = False
        '
        'labelTimingMethod
        '
        Me.labelTimingMethod.AutoSize = True
        Me.labelTimingMethod.BackColor = System.Drawing.Color.Transparent
        Me.labelTimingMethod.Location = New System.Drawing.Point(21, 309)
        Me.labelTimingMethod.Margin = New System.Windows.Forms.Padding(3)
        Me.labelTimingMethod.Name = "labelTimingMethod"
        Me.labelTimingMethod.Size = New System.Drawing.Size(80, 13)
        Me.labelTimingMethod.TabIndex = 6
        Me.labelTimingMethod.Tag = "skin"
        Me.labelTimingMethod.Text = "Timing method:"
        Me.labelTimingMethod.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cboTimingMethod
        '
        Me.cboTimingMethod.BackColor = System.Drawing.SystemColors.Window
        Me.cboTimingMethod.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTimingMethod.FormattingEnabled = True
        Me.cboTimingMethod.Items.AddRange(New Object() {"Encoder frame in", "Encoder frame out", "Current position"})
        Me.cboTimingMethod.Location = New System.Drawing.Point(182, 306)
        Me.cboTimingMethod.Name = "cboTimingMethod"
        Me.cboTimingMethod.Size = New System.Drawing.Size(166, 21)
        Me.cboTimingMethod.TabIndex = 7
        Me.cboTimingMethod.Tag = ""
        '
        'chkUseTCD
        '
        Me.chkUseTCD.AutoSize = True
        Me.chkUseTCD.BackColor = System.Drawing.Color.Transparent
        Me.chkUseTCD.Location = New System.Drawing.Point(24, 363)
        Me.chkUseTCD.Name = "chkUseTCD"
        Me.chkUseTCD.Size = New System.Drawing.Size(211, 17)
        Me.chkUseTCD.TabIndex = 10
        Me.chkUseTCD.Text = "Use Spot TCD file for timing if available"
        Me.chkUseTCD.UseVisualStyleBackColor = False
        '
        'txtFreeDiskSpaceLimit
        '
        Me.txtFreeDiskSpaceLimit.BackColor = System.Drawing.SystemColors.Window
        Me.txtFreeDiskSpaceLimit.Increment = New Decimal(New Integer() {10, 0, 0, 0})
        Me.txtFreeDiskSpaceLimit.Location = New System.Drawing.Point(182, 334)
        Me.txtFreeDiskSpaceLimit.Maximum = New Decimal(New Integer() {66000, 0, 0, 0})
        Me.txtFreeDiskSpaceLimit.Minimum = New Decimal(New Integer() {50, 0, 0, 0})
        Me.txtFreeDiskSpaceLimit.Name = "txtFreeDiskSpaceLimit"
        Me.txtFreeDiskSpaceLimit.Size = New System.Drawing.Size(166, 21)
        Me.txtFreeDiskSpaceLimit.TabIndex = 9
        Me.txtFreeDiskSpaceLimit.Tag = ""
        Me.txtFreeDiskSpaceLimit.Value = New Decimal(New Integer() {50, 0, 0, 0})
        '
        'labelFreeDiskSpaceLimit
        '
        Me.labelFreeDiskSpaceLimit.AutoSize = True
        Me.labelFreeDiskSpaceLimit.BackColor = System.Drawing.Color.Transparent
        Me.labelFreeDiskSpaceLimit.Location = New System.Drawing.Point(21, 336)
        Me.labelFreeDiskSpaceLimit.Margin = New System.Windows.Forms.Padding(3)
        Me.labelFreeDiskSpaceLimit.Name = "labelFreeDiskSpaceLimit"
        Me.labelFreeDiskSpaceLimit.Size = New System.Drawing.Size(131, 13)
        Me.labelFreeDiskSpaceLimit.TabIndex = 8
        Me.labelFreeDiskSpaceLimit.Text = "Free disk space limit (MB):"
        Me.labelFreeDiskSpaceLimit.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'chkNoUpsampling
        '
        Me.chkNoUpsampling.AutoSize = True
        Me.chkNoUpsampling.BackColor = System.Drawing.Color.Transparent
        Me.chkNoUpsampling.Location = New System.Drawing.Point(24, 432)
        Me.chkNoUpsampling.Name = "chkNoUpsampling"
        Me.chkNoUpsampling.Size = New System.Drawing.Size(135, 17)
        Me.chkNoUpsampling.TabIndex = 13
        Me.chkNoUpsampling.Text = "Do not upsample video"
        Me.chkNoUpsampling.UseVisualStyleBackColor = False
        '
        'frmEncoderSettings
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), System.Drawing.Image)
        Me.ClientSize = New System.Drawing.Size(371, 489)
        Me.Controls.Add(Me.chkNoUpsampling)
        Me.Controls.Add(Me.txtFreeDiskSpaceLimit)
        Me.Controls.Add(Me.labelFreeDiskSpaceLimit)
        Me.Controls.Add(Me.chkUseTCD)
        Me.Controls.Add(Me.labelTimingMethod)
        Me.Controls.Add(Me.cboTimingMethod)
        Me.Controls.Add(Me.chkUseColorSpace)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.txtSyncOffset)
        Me.Controls.Add(Me.labelSyncOffset)
        Me.Controls.Add(Me.chkMaximumEncodingSpeed)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmEncoderSettings"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Tag = "skin"
        Me.Text = "Encoder Settings"
        CType(Me.txtBitrate, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtKeyFrameInterval, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtSyncOffset, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.txtFreeDiskSpaceLimit, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents labelAudioFormat As System.Windows.Forms.Label
    Friend WithEvents cboAudioFormat As System.Windows.Forms.ComboBox
    Friend WithEvents cboChannels As System.Windows.Forms.ComboBox
    Friend WithEvents labelChannels As System.Windows.Forms.Label
    Friend WithEvents cboSampleRate As System.Windows.Forms.ComboBox
    Friend WithEvents labelSampleRate As System.Windows.Forms.Label
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents labelBitrate As System.Windows.Forms.Label
    Friend WithEvents txtBitrate As System.Windows.Forms.NumericUpDown
    Friend WithEvents labelFrameRate As System.Windows.Forms.Label
    Friend WithEvents cboFrameRate As System.Windows.Forms.ComboBox
    Friend WithEvents cboAspectPreserve As System.Windows.Forms.ComboBox
    Friend WithEvents labelAspectPreserve As System.Windows.Forms.Label
    Friend WithEvents txtKeyFrameInterval As System.Windows.Forms.NumericUpDown
    Friend WithEvents labelKeyFrameInterval As System.Windows.Forms.Label
    Friend WithEvents labelPixelAspect As System.Windows.Forms.Label
    Friend WithEvents cboPixelAspect As System.Windows.Forms.ComboBox
    Friend WithEvents chkMaximumEncodingSpeed As System.Windows.Forms.CheckBox
    Friend WithEvents labelSyncOffset As System.Windows.Forms.Label
    Friend WithEvents txtSyncOffset As System.Windows.Forms.NumericUpDown
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents chkUseColorSpace As System.Windows.Forms.CheckBox
    Friend WithEvents labelTimingMethod As System.Windows.Forms.Label
    Friend WithEvents cboTimingMethod As System.Windows.Forms.ComboBox
    Friend WithEvents chkUseTCD As System.Windows.Forms.CheckBox
    Friend WithEvents txtFreeDiskSpaceLimit As System.Windows.Forms.NumericUpDown
    Friend WithEvents labelFreeDiskSpaceLimit As System.Windows.Forms.Label
    Friend WithEvents chkNoUpsampling As System.Windows.Forms.CheckBox
End Class
