Partial Class ScheduleBuilder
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
        Me.components = New System.ComponentModel.Container
        Me.cmbSchedName = New System.Windows.Forms.ComboBox
        Me.txtSchedDesc = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.ListBox1 = New System.Windows.Forms.ListBox
        Me.lblMsg = New System.Windows.Forms.Label
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdApply = New System.Windows.Forms.Button
        Me.cmdSave = New System.Windows.Forms.Button
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.chkHoliday = New System.Windows.Forms.CheckBox
        Me.cmdNew = New System.Windows.Forms.Button
        Me.CmdDel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'cmbSchedName
        '
        Me.cmbSchedName.Location = New System.Drawing.Point(128, 24)
        Me.cmbSchedName.MaxLength = 50
        Me.cmbSchedName.Name = "cmbSchedName"
        Me.cmbSchedName.Size = New System.Drawing.Size(320, 21)
        Me.cmbSchedName.TabIndex = 0
        '
        'txtSchedDesc
        '
        Me.txtSchedDesc.Location = New System.Drawing.Point(128, 48)
        Me.txtSchedDesc.MaxLength = 4000
        Me.txtSchedDesc.Multiline = True
        Me.txtSchedDesc.Name = "txtSchedDesc"
        Me.txtSchedDesc.Size = New System.Drawing.Size(320, 56)
        Me.txtSchedDesc.TabIndex = 1
        Me.txtSchedDesc.Text = ""
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(24, 56)
        Me.Label2.Name = "Label2"
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "Description"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(24, 32)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(100, 16)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "Schedule Name"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(528, 24)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(120, 16)
        Me.Label3.TabIndex = 11
        Me.Label3.Text = "Effective Times ->"
        '
        'ListBox1
        '
        Me.ListBox1.Location = New System.Drawing.Point(520, 48)
        Me.ListBox1.Name = "ListBox1"
        Me.ListBox1.Size = New System.Drawing.Size(184, 56)
        Me.ListBox1.TabIndex = 12
        '
        'lblMsg
        '
        Me.lblMsg.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblMsg.Location = New System.Drawing.Point(80, 280)
        Me.lblMsg.Name = "lblMsg"
        Me.lblMsg.Size = New System.Drawing.Size(272, 16)
        Me.lblMsg.TabIndex = 13
        Me.lblMsg.Text = ""
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(632, 272)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.TabIndex = 21
        Me.cmdCancel.Text = "Cancel"
        '
        'cmdApply
        '
        Me.cmdApply.Location = New System.Drawing.Point(544, 272)
        Me.cmdApply.Name = "cmdApply"
        Me.cmdApply.TabIndex = 20
        Me.cmdApply.Text = "Apply Chges"
        '
        'cmdSave
        '
        Me.cmdSave.Location = New System.Drawing.Point(456, 272)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.TabIndex = 19
        Me.cmdSave.Text = "Save"
        '
        'chkHoliday
        '
        Me.chkHoliday.Location = New System.Drawing.Point(520, 104)
        Me.chkHoliday.Name = "chkHoliday"
        Me.chkHoliday.Size = New System.Drawing.Size(176, 16)
        Me.chkHoliday.TabIndex = 22
        Me.chkHoliday.Text = "Default to Holiday Schedule?"
        '
        'cmdNew
        '
        Me.cmdNew.Location = New System.Drawing.Point(456, 24)
        Me.cmdNew.Name = "cmdNew"
        Me.cmdNew.Size = New System.Drawing.Size(56, 23)
        Me.cmdNew.TabIndex = 23
        Me.cmdNew.Text = "New"
        '
        'CmdDel
        '
        Me.CmdDel.Location = New System.Drawing.Point(456, 56)
        Me.CmdDel.Name = "CmdDel"
        Me.CmdDel.Size = New System.Drawing.Size(56, 23)
        Me.CmdDel.TabIndex = 24
        Me.CmdDel.Text = "Delete"
        '
        'ScheduleBuilder
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(720, 310)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.CmdDel, Me.cmdNew, Me.chkHoliday, Me.cmdCancel, Me.cmdApply, Me.cmdSave, Me.lblMsg, Me.ListBox1, Me.Label3, Me.cmbSchedName, Me.txtSchedDesc, Me.Label2, Me.Label1})
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ScheduleBuilder"
        Me.ShowInTaskbar = False
        Me.Tag = "ScheduleBuilder"
        Me.Text = "OBNETO Station Schedule Maintenance"
        Me.ResumeLayout(False)

    End Sub

End Class
