<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRenderOptions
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
        Me.labelLivePreview = New System.Windows.Forms.Label
        Me.txtLivePreview = New System.Windows.Forms.TextBox
        Me.chkLivePreview = New System.Windows.Forms.CheckBox
        Me.btnShowPreview = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'labelLivePreview
        '
        Me.labelLivePreview.AutoSize = True
        Me.labelLivePreview.Location = New System.Drawing.Point(12, 15)
        Me.labelLivePreview.Name = "labelLivePreview"
        Me.labelLivePreview.Size = New System.Drawing.Size(70, 13)
        Me.labelLivePreview.TabIndex = 0
        Me.labelLivePreview.Text = "Preview text:"
        '
        'txtLivePreview
        '
        Me.txtLivePreview.Location = New System.Drawing.Point(92, 12)
        Me.txtLivePreview.Name = "txtLivePreview"
        Me.txtLivePreview.Size = New System.Drawing.Size(320, 21)
        Me.txtLivePreview.TabIndex = 1
        '
        'chkLivePreview
        '
        Me.chkLivePreview.AutoSize = True
        Me.chkLivePreview.Location = New System.Drawing.Point(92, 44)
        Me.chkLivePreview.Name = "chkLivePreview"
        Me.chkLivePreview.Size = New System.Drawing.Size(86, 17)
        Me.chkLivePreview.TabIndex = 2
        Me.chkLivePreview.Text = "Live preview"
        Me.chkLivePreview.UseVisualStyleBackColor = True
        '
        'btnShowPreview
        '
        Me.btnShowPreview.Location = New System.Drawing.Point(322, 40)
        Me.btnShowPreview.Name = "btnShowPreview"
        Me.btnShowPreview.Size = New System.Drawing.Size(90, 27)
        Me.btnShowPreview.TabIndex = 3
        Me.btnShowPreview.Text = "Show preview"
        Me.btnShowPreview.UseVisualStyleBackColor = True
        '
        'frmRenderOptions
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(424, 79)
        Me.Controls.Add(Me.labelLivePreview)
        Me.Controls.Add(Me.txtLivePreview)
        Me.Controls.Add(Me.chkLivePreview)
        Me.Controls.Add(Me.btnShowPreview)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "frmRenderOptions"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Subtitle Display"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents labelLivePreview As System.Windows.Forms.Label
    Friend WithEvents txtLivePreview As System.Windows.Forms.TextBox
    Friend WithEvents chkLivePreview As System.Windows.Forms.CheckBox
    Friend WithEvents btnShowPreview As System.Windows.Forms.Button
End Class
