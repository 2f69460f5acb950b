Partial Class Welcome
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents CmdNext As System.Windows.Forms.Button
    Friend WithEvents CmdPrev As System.Windows.Forms.Button
    Friend WithEvents CmdCancel As System.Windows.Forms.Button
    Friend WithEvents TxtInfo As System.Windows.Forms.RichTextBox
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.CmdNext = New System.Windows.Forms.Button
        Me.CmdPrev = New System.Windows.Forms.Button
        Me.CmdCancel = New System.Windows.Forms.Button
        Me.TxtInfo = New System.Windows.Forms.RichTextBox
        Me.SuspendLayout()
        '
        'CmdNext
        '
        Me.CmdNext.Location = New System.Drawing.Point(232, 232)
        Me.CmdNext.Name = "CmdNext"
        Me.CmdNext.Size = New System.Drawing.Size(56, 24)
        Me.CmdNext.TabIndex = 0
        Me.CmdNext.Text = "Next >"
        '
        'CmdPrev
        '
        Me.CmdPrev.Location = New System.Drawing.Point(304, 232)
        Me.CmdPrev.Name = "CmdPrev"
        Me.CmdPrev.Size = New System.Drawing.Size(56, 24)
        Me.CmdPrev.TabIndex = 1
        Me.CmdPrev.Text = "< Back"
        '
        'CmdCancel
        '
        Me.CmdCancel.Location = New System.Drawing.Point(376, 232)
        Me.CmdCancel.Name = "CmdCancel"
        Me.CmdCancel.Size = New System.Drawing.Size(56, 24)
        Me.CmdCancel.TabIndex = 2
        Me.CmdCancel.Text = "Cancel"
        '
        'TxtInfo
        '
        Me.TxtInfo.Location = New System.Drawing.Point(16, 16)
        Me.TxtInfo.Name = "TxtInfo"
        Me.TxtInfo.Size = New System.Drawing.Size(416, 200)
        Me.TxtInfo.TabIndex = 3
        Me.TxtInfo.Text = ""
        '
        'Welcome
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(456, 266)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.TxtInfo, Me.CmdCancel, Me.CmdPrev, Me.CmdNext})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Welcome"
        Me.Tag = "Welcome"
        Me.Text = "Welcome"
        Me.ResumeLayout(False)

    End Sub

End Class
