<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmActivate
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
        Me.labelMessage = New System.Windows.Forms.Label
        Me.labelKey = New System.Windows.Forms.Label
        Me.txtKey = New System.Windows.Forms.TextBox
        Me.labelMachineID = New System.Windows.Forms.Label
        Me.txtMachineID = New System.Windows.Forms.TextBox
        Me.btnActivate = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'labelMessage
        '
        Me.labelMessage.Location = New System.Drawing.Point(12, 12)
        Me.labelMessage.Name = "labelMessage"
        Me.labelMessage.Size = New System.Drawing.Size(400, 72)
        Me.labelMessage.TabIndex = 0
        '
        'labelKey
        '
        Me.labelKey.AutoSize = True
        Me.labelKey.Location = New System.Drawing.Point(12, 95)
        Me.labelKey.Name = "labelKey"
        Me.labelKey.Size = New System.Drawing.Size(92, 13)
        Me.labelKey.TabIndex = 1
        Me.labelKey.Text = "Registration key:"
        '
        'txtKey
        '
        Me.txtKey.Location = New System.Drawing.Point(122, 92)
        Me.txtKey.MaxLength = 35
        Me.txtKey.Name = "txtKey"
        Me.txtKey.Size = New System.Drawing.Size(290, 21)
        Me.txtKey.TabIndex = 2
        '
        'labelMachineID
        '
        Me.labelMachineID.AutoSize = True
        Me.labelMachineID.Location = New System.Drawing.Point(12, 124)
        Me.labelMachineID.Name = "labelMachineID"
        Me.labelMachineID.Size = New System.Drawing.Size(66, 13)
        Me.labelMachineID.TabIndex = 3
        Me.labelMachineID.Text = "Machine ID:"
        '
        'txtMachineID
        '
        Me.txtMachineID.Location = New System.Drawing.Point(122, 121)
        Me.txtMachineID.Name = "txtMachineID"
        Me.txtMachineID.ReadOnly = True
        Me.txtMachineID.Size = New System.Drawing.Size(290, 21)
        Me.txtMachineID.TabIndex = 4
        '
        'btnActivate
        '
        Me.btnActivate.Location = New System.Drawing.Point(228, 156)
        Me.btnActivate.Name = "btnActivate"
        Me.btnActivate.Size = New System.Drawing.Size(90, 27)
        Me.btnActivate.TabIndex = 5
        Me.btnActivate.Text = "Activate"
        Me.btnActivate.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(322, 156)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(90, 27)
        Me.btnCancel.TabIndex = 6
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'frmActivate
        '
        Me.AcceptButton = Me.btnActivate
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(424, 195)
        Me.Controls.Add(Me.labelMessage)
        Me.Controls.Add(Me.labelKey)
        Me.Controls.Add(Me.txtKey)
        Me.Controls.Add(Me.labelMachineID)
        Me.Controls.Add(Me.txtMachineID)
        Me.Controls.Add(Me.btnActivate)
        Me.Controls.Add(Me.btnCancel)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmActivate"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Activate Spot QTE"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents labelMessage As System.Windows.Forms.Label
    Friend WithEvents labelKey As System.Windows.Forms.Label
    Friend WithEvents txtKey As System.Windows.Forms.TextBox
    Friend WithEvents labelMachineID As System.Windows.Forms.Label
    Friend WithEvents txtMachineID As System.Windows.Forms.TextBox
    Friend WithEvents btnActivate As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
End Class
