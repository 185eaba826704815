<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmGetPACFontLanguages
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
        Me.labelFontOneTitle = New System.Windows.Forms.Label
        Me.cboFontOne = New System.Windows.Forms.ComboBox
        Me.labelFontOne = New System.Windows.Forms.Label
        Me.labelFontTwoTitle = New System.Windows.Forms.Label
        Me.cboFontTwo = New System.Windows.Forms.ComboBox
        Me.labelFontTwo = New System.Windows.Forms.Label
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'labelFontOneTitle
        '
        Me.labelFontOneTitle.AutoSize = True
        Me.labelFontOneTitle.Location = New System.Drawing.Point(12, 15)
        Me.labelFontOneTitle.Name = "labelFontOneTitle"
        Me.labelFontOneTitle.Size = New System.Drawing.Size(40, 13)
        Me.labelFontOneTitle.TabIndex = 0
        Me.labelFontOneTitle.Text = "Font 1:"
        '
        'cboFontOne
        '
        Me.cboFontOne.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboFontOne.FormattingEnabled = True
        Me.cboFontOne.Location = New System.Drawing.Point(62, 12)
        Me.cboFontOne.Name = "cboFontOne"
        Me.cboFontOne.Size = New System.Drawing.Size(120, 21)
        Me.cboFontOne.TabIndex = 1
        '
        'labelFontOne
        '
        Me.labelFontOne.AutoSize = True
        Me.labelFontOne.Location = New System.Drawing.Point(192, 15)
        Me.labelFontOne.Name = "labelFontOne"
        Me.labelFontOne.Size = New System.Drawing.Size(60, 13)
        Me.labelFontOne.TabIndex = 2
        Me.labelFontOne.Text = ""
        '
        'labelFontTwoTitle
        '
        Me.labelFontTwoTitle.AutoSize = True
        Me.labelFontTwoTitle.Location = New System.Drawing.Point(12, 44)
        Me.labelFontTwoTitle.Name = "labelFontTwoTitle"
        Me.labelFontTwoTitle.Size = New System.Drawing.Size(40, 13)
        Me.labelFontTwoTitle.TabIndex = 3
        Me.labelFontTwoTitle.Text = "Font 2:"
        '
        'cboFontTwo
        '
        Me.cboFontTwo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboFontTwo.FormattingEnabled = True
        Me.cboFontTwo.Location = New System.Drawing.Point(62, 41)
        Me.cboFontTwo.Name = "cboFontTwo"
        Me.cboFontTwo.Size = New System.Drawing.Size(120, 21)
        Me.cboFontTwo.TabIndex = 4
        '
        'labelFontTwo
        '
        Me.labelFontTwo.AutoSize = True
        Me.labelFontTwo.Location = New System.Drawing.Point(192, 44)
        Me.labelFontTwo.Name = "labelFontTwo"
        Me.labelFontTwo.Size = New System.Drawing.Size(60, 13)
        Me.labelFontTwo.TabIndex = 5
        Me.labelFontTwo.Text = ""
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(98, 76)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(90, 27)
        Me.btnOK.TabIndex = 6
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(192, 76)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(90, 27)
        Me.btnCancel.TabIndex = 7
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'frmGetPACFontLanguages
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(294, 115)
        Me.Controls.Add(Me.labelFontOneTitle)
        Me.Controls.Add(Me.cboFontOne)
        Me.Controls.Add(Me.labelFontOne)
        Me.Controls.Add(Me.labelFontTwoTitle)
        Me.Controls.Add(Me.cboFontTwo)
        Me.Controls.Add(Me.labelFontTwo)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmGetPACFontLanguages"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "PAC Font Languages"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents labelFontOneTitle As System.Windows.Forms.Label
    Friend WithEvents cboFontOne As System.Windows.Forms.ComboBox
    Friend WithEvents labelFontOne As System.Windows.Forms.Label
    Friend WithEvents labelFontTwoTitle As System.Windows.Forms.Label
    Friend WithEvents cboFontTwo As System.Windows.Forms.ComboBox
    Friend WithEvents labelFontTwo As System.Windows.Forms.Label
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
End Class
