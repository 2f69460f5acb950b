Partial Class Holiday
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

    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents calHoliday As System.Windows.Forms.MonthCalendar
    Friend WithEvents cmdApply As System.Windows.Forms.Button
    Friend WithEvents lstHoliday As System.Windows.Forms.ListBox
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents cmdSave As System.Windows.Forms.Button
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.calHoliday = New System.Windows.Forms.MonthCalendar
        Me.lstHoliday = New System.Windows.Forms.ListBox
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdApply = New System.Windows.Forms.Button
        Me.cmdSave = New System.Windows.Forms.Button
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.SuspendLayout()
        '
        'calHoliday
        '
        Me.calHoliday.Location = New System.Drawing.Point(24, 32)
        Me.calHoliday.MaxSelectionCount = 1000
        Me.calHoliday.Name = "calHoliday"
        Me.calHoliday.TabIndex = 0
        '
        'lstHoliday
        '
        Me.lstHoliday.Location = New System.Drawing.Point(248, 32)
        Me.lstHoliday.Name = "lstHoliday"
        Me.lstHoliday.Size = New System.Drawing.Size(232, 160)
        Me.lstHoliday.TabIndex = 1
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(408, 224)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.TabIndex = 21
        Me.cmdCancel.Text = "Cancel"
        '
        'cmdApply
        '
        Me.cmdApply.Location = New System.Drawing.Point(320, 224)
        Me.cmdApply.Name = "cmdApply"
        Me.cmdApply.TabIndex = 20
        Me.cmdApply.Text = "Apply"
        '
        'cmdSave
        '
        Me.cmdSave.Location = New System.Drawing.Point(232, 224)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.TabIndex = 19
        Me.cmdSave.Text = "Save"
        '
        'TextBox1
        '
        Me.TextBox1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBox1.Location = New System.Drawing.Point(24, 200)
        Me.TextBox1.Multiline = True
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.ReadOnly = True
        Me.TextBox1.Size = New System.Drawing.Size(184, 48)
        Me.TextBox1.TabIndex = 22
        Me.TextBox1.Text = "All Sundays are assumed to be holidays automatically."
        '
        'Holiday
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(498, 266)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.TextBox1, Me.cmdCancel, Me.cmdApply, Me.cmdSave, Me.lstHoliday, Me.calHoliday})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Holiday"
        Me.ShowInTaskbar = False
        Me.Tag = "Holiday"
        Me.Text = "Dates Holiday Dates"
        Me.ResumeLayout(False)

    End Sub

End Class
