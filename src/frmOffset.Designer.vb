<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmOffset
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
        Me.labelStart = New System.Windows.Forms.Label
        Me.cboStart = New System.Windows.Forms.ComboBox
        Me.labelEnd = New System.Windows.Forms.Label
        Me.cboEnd = New System.Windows.Forms.ComboBox
        Me.labelCueIn = New System.Windows.Forms.Label
        Me.CueIn = New System.Windows.Forms.TextBox
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'labelStart
        '
        Me.labelStart.AutoSize = True
        Me.labelStart.Location = New System.Drawing.Point(12, 15)
        Me.labelStart.Name = "labelStart"
        Me.labelStart.Size = New System.Drawing.Size(100, 13)
        Me.labelStart.TabIndex = 0
        Me.labelStart.Text = "From subtitle:"
        '
        'cboStart
        '
        Me.cboStart.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboStart.FormattingEnabled = True
        Me.cboStart.Location = New System.Drawing.Point(150, 12)
        Me.cboStart.Name = "cboStart"
        Me.cboStart.Size = New System.Drawing.Size(90, 21)
        Me.cboStart.TabIndex = 1
        '
        'labelEnd
        '
        Me.labelEnd.AutoSize = True
        Me.labelEnd.Location = New System.Drawing.Point(12, 44)
        Me.labelEnd.Name = "labelEnd"
        Me.labelEnd.Size = New System.Drawing.Size(100, 13)
        Me.labelEnd.TabIndex = 2
        Me.labelEnd.Text = "To subtitle:"
        '
        'cboEnd
        '
        Me.cboEnd.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboEnd.FormattingEnabled = True
        Me.cboEnd.Location = New System.Drawing.Point(150, 41)
        Me.cboEnd.Name = "cboEnd"
        Me.cboEnd.Size = New System.Drawing.Size(90, 21)
        Me.cboEnd.TabIndex = 3
        '
        'labelCueIn
        '
        Me.labelCueIn.AutoSize = True
        Me.labelCueIn.Location = New System.Drawing.Point(12, 73)
        Me.labelCueIn.Name = "labelCueIn"
        Me.labelCueIn.Size = New System.Drawing.Size(130, 13)
        Me.labelCueIn.TabIndex = 4
        Me.labelCueIn.Text = "New in cue of the first:"
        '
        'CueIn
        '
        Me.CueIn.Location = New System.Drawing.Point(150, 70)
        Me.CueIn.Name = "CueIn"
        Me.CueIn.Size = New System.Drawing.Size(90, 21)
        Me.CueIn.TabIndex = 5
        Me.CueIn.Text = "00:00:00:00"
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(56, 104)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(90, 27)
        Me.btnOK.TabIndex = 6
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(150, 104)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(90, 27)
        Me.btnCancel.TabIndex = 7
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'frmOffset
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(252, 143)
        Me.Controls.Add(Me.labelStart)
        Me.Controls.Add(Me.cboStart)
        Me.Controls.Add(Me.labelEnd)
        Me.Controls.Add(Me.cboEnd)
        Me.Controls.Add(Me.labelCueIn)
        Me.Controls.Add(Me.CueIn)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmOffset"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Offset Cues"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents labelStart As System.Windows.Forms.Label
    Friend WithEvents cboStart As System.Windows.Forms.ComboBox
    Friend WithEvents labelEnd As System.Windows.Forms.Label
    Friend WithEvents cboEnd As System.Windows.Forms.ComboBox
    Friend WithEvents labelCueIn As System.Windows.Forms.Label
    Friend WithEvents CueIn As System.Windows.Forms.TextBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
End Class
