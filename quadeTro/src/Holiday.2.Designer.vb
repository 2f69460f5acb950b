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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        calHoliday = New System.Windows.Forms.MonthCalendar()
        lstHoliday = New System.Windows.Forms.ListBox()
        cmdCancel = New System.Windows.Forms.Button()
        cmdApply = New System.Windows.Forms.Button()
        cmdSave = New System.Windows.Forms.Button()
        TextBox1 = New System.Windows.Forms.TextBox()
        SuspendLayout()
        '
        'calHoliday
        '
        calHoliday.Location = New System.Drawing.Point(24, 32)
        calHoliday.MaxSelectionCount = 1000
        calHoliday.Name = "calHoliday"
        calHoliday.TabIndex = 0
        '
        'lstHoliday
        '
        lstHoliday.Location = New System.Drawing.Point(248, 32)
        lstHoliday.Name = "lstHoliday"
        lstHoliday.Size = New System.Drawing.Size(232, 160)
        lstHoliday.TabIndex = 1
        '
        'cmdCancel
        '
        cmdCancel.Location = New System.Drawing.Point(408, 224)
        cmdCancel.Name = "cmdCancel"
        cmdCancel.TabIndex = 21
        cmdCancel.Text = "&Cancel"
        '
        'cmdApply
        '
        cmdApply.Location = New System.Drawing.Point(320, 224)
        cmdApply.Name = "cmdApply"
        cmdApply.TabIndex = 20
        cmdApply.Text = "&Apply"
        '
        'cmdSave
        '
        cmdSave.Location = New System.Drawing.Point(232, 224)
        cmdSave.Name = "cmdSave"
        cmdSave.TabIndex = 19
        cmdSave.Text = "&OK"
        '
        'TextBox1
        '
        TextBox1.BorderStyle = System.Windows.Forms.BorderStyle.None
        TextBox1.Location = New System.Drawing.Point(24, 200)
        TextBox1.Multiline = True
        TextBox1.Name = "TextBox1"
        TextBox1.ReadOnly = True
        TextBox1.Size = New System.Drawing.Size(184, 48)
        TextBox1.TabIndex = 22
        TextBox1.Text = "Click dates on the calendar to add or delete them in the holiday list.  Double-cl" & "ick the list to edit one date."
        '
        'Holiday
        '
        AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        ClientSize = New System.Drawing.Size(498, 266)
        Controls.Add(TextBox1)
        Controls.Add(cmdCancel)
        Controls.Add(cmdApply)
        Controls.Add(cmdSave)
        Controls.Add(lstHoliday)
        Controls.Add(calHoliday)
        FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        Name = "Holiday"
        ShowInTaskbar = False
        Tag = "Holiday"
        Text = "Maintain Holidays"
        ResumeLayout(False)
    End Sub

End Class
