<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEditQuickView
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
        Me.txtSubtitle = New System.Windows.Forms.TextBox
        Me.labelCueIn = New System.Windows.Forms.Label
        Me.CueIn = New System.Windows.Forms.TextBox
        Me.labelCueOut = New System.Windows.Forms.Label
        Me.CueOut = New System.Windows.Forms.TextBox
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'txtSubtitle
        '
        Me.txtSubtitle.AcceptsReturn = True
        Me.txtSubtitle.Location = New System.Drawing.Point(12, 12)
        Me.txtSubtitle.Multiline = True
        Me.txtSubtitle.Name = "txtSubtitle"
        Me.txtSubtitle.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtSubtitle.Size = New System.Drawing.Size(400, 90)
        Me.txtSubtitle.TabIndex = 0
        '
        'labelCueIn
        '
        Me.labelCueIn.AutoSize = True
        Me.labelCueIn.Location = New System.Drawing.Point(12, 115)
        Me.labelCueIn.Name = "labelCueIn"
        Me.labelCueIn.Size = New System.Drawing.Size(21, 13)
        Me.labelCueIn.TabIndex = 1
        Me.labelCueIn.Text = "In:"
        '
        'CueIn
        '
        Me.CueIn.Location = New System.Drawing.Point(42, 112)
        Me.CueIn.Name = "CueIn"
        Me.CueIn.Size = New System.Drawing.Size(80, 21)
        Me.CueIn.TabIndex = 2
        '
        'labelCueOut
        '
        Me.labelCueOut.AutoSize = True
        Me.labelCueOut.Location = New System.Drawing.Point(136, 115)
        Me.labelCueOut.Name = "labelCueOut"
        Me.labelCueOut.Size = New System.Drawing.Size(29, 13)
        Me.labelCueOut.TabIndex = 3
        Me.labelCueOut.Text = "Out:"
        '
        'CueOut
        '
        Me.CueOut.Location = New System.Drawing.Point(172, 112)
        Me.CueOut.Name = "CueOut"
        Me.CueOut.Size = New System.Drawing.Size(80, 21)
        Me.CueOut.TabIndex = 4
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(228, 146)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(90, 27)
        Me.btnOK.TabIndex = 5
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(322, 146)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(90, 27)
        Me.btnCancel.TabIndex = 6
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'frmEditQuickView
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(424, 185)
        Me.Controls.Add(Me.txtSubtitle)
        Me.Controls.Add(Me.labelCueIn)
        Me.Controls.Add(Me.CueIn)
        Me.Controls.Add(Me.labelCueOut)
        Me.Controls.Add(Me.CueOut)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmEditQuickView"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Edit Subtitle"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtSubtitle As System.Windows.Forms.TextBox
    Friend WithEvents labelCueIn As System.Windows.Forms.Label
    Friend WithEvents CueIn As System.Windows.Forms.TextBox
    Friend WithEvents labelCueOut As System.Windows.Forms.Label
    Friend WithEvents CueOut As System.Windows.Forms.TextBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
End Class
