Partial Public Class ViewExecLog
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

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.ListView1 = New System.Windows.Forms.ListView()
        Me.ContextMenu1 = New System.Windows.Forms.ContextMenu()
        Me.mnuLog_View = New System.Windows.Forms.MenuItem()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.cmdClose = New System.Windows.Forms.Button()
        Me.lblCount = New System.Windows.Forms.Label()
        Me.txtResource = New System.Windows.Forms.TextBox()
        Me.txtProtocol = New System.Windows.Forms.TextBox()
        Me.txtSchedule = New System.Windows.Forms.TextBox()
        Me.txtStatus = New System.Windows.Forms.TextBox()
        Me.txtNextRunTime = New System.Windows.Forms.TextBox()
        Me.txtFailed = New System.Windows.Forms.TextBox()
        Me.txtPassed = New System.Windows.Forms.TextBox()
        Me.txtExecutions = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(24, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(56, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Resource:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.BottomRight
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(176, 64)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(88, 16)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Next Run Time:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.BottomRight
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(16, 40)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(64, 16)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Protocol:"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.BottomRight
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(216, 40)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(48, 16)
        Me.Label5.TabIndex = 4
        Me.Label5.Text = "Status:"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.BottomRight
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(208, 16)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(56, 16)
        Me.Label6.TabIndex = 5
        Me.Label6.Text = "Schedule:"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.BottomRight
        '
        'ListView1
        '
        Me.ListView1.ContextMenu = Me.ContextMenu1
        Me.ListView1.FullRowSelect = True
        Me.ListView1.Location = New System.Drawing.Point(16, 96)
        Me.ListView1.MultiSelect = False
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(560, 136)
        Me.ListView1.TabIndex = 6
        '
        'ContextMenu1
        '
        Me.ContextMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuLog_View})
        '
        'mnuLog_View
        '
        Me.mnuLog_View.Index = 0
        Me.mnuLog_View.Text = "&View Message"
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(16, 72)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(80, 16)
        Me.Label7.TabIndex = 7
        Me.Label7.Text = "Recent Tests:"
        '
        'cmdClose
        '
        Me.cmdClose.Location = New System.Drawing.Point(504, 248)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.TabIndex = 19
        Me.cmdClose.Text = "&Close"
        '
        'lblCount
        '
        Me.lblCount.Location = New System.Drawing.Point(32, 240)
        Me.lblCount.Name = "lblCount"
        Me.lblCount.Size = New System.Drawing.Size(224, 16)
        Me.lblCount.TabIndex = 20
        Me.lblCount.Text = "lblCount"
        '
        'txtResource
        '
        Me.txtResource.Location = New System.Drawing.Point(96, 16)
        Me.txtResource.Name = "txtResource"
        Me.txtResource.ReadOnly = True
        Me.txtResource.Size = New System.Drawing.Size(104, 20)
        Me.txtResource.TabIndex = 21
        Me.txtResource.Text = ""
        '
        'txtProtocol
        '
        Me.txtProtocol.Location = New System.Drawing.Point(96, 40)
        Me.txtProtocol.Name = "txtProtocol"
        Me.txtProtocol.ReadOnly = True
        Me.txtProtocol.Size = New System.Drawing.Size(104, 20)
        Me.txtProtocol.TabIndex = 22
        Me.txtProtocol.Text = "Passed"
        '
        'txtSchedule
        '
        Me.txtSchedule.Location = New System.Drawing.Point(272, 16)
        Me.txtSchedule.Name = "txtSchedule"
        Me.txtSchedule.ReadOnly = True
        Me.txtSchedule.Size = New System.Drawing.Size(104, 20)
        Me.txtSchedule.TabIndex = 23
        Me.txtSchedule.Text = ""
        '
        'txtStatus
        '
        Me.txtStatus.Location = New System.Drawing.Point(272, 40)
        Me.txtStatus.Name = "txtStatus"
        Me.txtStatus.ReadOnly = True
        Me.txtStatus.Size = New System.Drawing.Size(80, 20)
        Me.txtStatus.TabIndex = 24
        Me.txtStatus.Text = ""
        '
        'txtNextRunTime
        '
        Me.txtNextRunTime.Location = New System.Drawing.Point(272, 64)
        Me.txtNextRunTime.Name = "txtNextRunTime"
        Me.txtNextRunTime.ReadOnly = True
        Me.txtNextRunTime.Size = New System.Drawing.Size(160, 20)
        Me.txtNextRunTime.TabIndex = 25
        Me.txtNextRunTime.Text = ""
        '
        'txtFailed
        '
        Me.txtFailed.Location = New System.Drawing.Point(512, 64)
        Me.txtFailed.Name = "txtFailed"
        Me.txtFailed.ReadOnly = True
        Me.txtFailed.Size = New System.Drawing.Size(56, 20)
        Me.txtFailed.TabIndex = 27
        Me.txtFailed.Text = "txtFailed"
        '
        'txtPassed
        '
        Me.txtPassed.Location = New System.Drawing.Point(512, 40)
        Me.txtPassed.Name = "txtPassed"
        Me.txtPassed.ReadOnly = True
        Me.txtPassed.Size = New System.Drawing.Size(56, 20)
        Me.txtPassed.TabIndex = 28
        Me.txtPassed.Text = "Passed"
        '
        'txtExecutions
        '
        Me.txtExecutions.Location = New System.Drawing.Point(512, 16)
        Me.txtExecutions.Name = "txtExecutions"
        Me.txtExecutions.ReadOnly = True
        Me.txtExecutions.Size = New System.Drawing.Size(56, 20)
        Me.txtExecutions.TabIndex = 29
        Me.txtExecutions.Text = "Tests"
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(440, 16)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(64, 16)
        Me.Label8.TabIndex = 30
        Me.Label8.Text = "Total Tests:"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.BottomRight
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(440, 40)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(64, 16)
        Me.Label9.TabIndex = 31
        Me.Label9.Text = "Tests Passed:"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.BottomRight
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(464, 64)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(40, 16)
        Me.Label10.TabIndex = 32
        Me.Label10.Text = "Failed:"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.BottomRight
        '
        'ViewExecLog
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(586, 286)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label10, Me.Label9, Me.Label8, Me.txtExecutions, Me.txtPassed, Me.txtFailed, Me.txtNextRunTime, Me.txtStatus, Me.txtSchedule, Me.txtProtocol, Me.txtResource, Me.lblCount, Me.cmdClose, Me.Label7, Me.ListView1, Me.Label6, Me.Label5, Me.Label3, Me.Label2, Me.Label1})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ViewExecLog"
        Me.ShowInTaskbar = False
        Me.Tag = "ViewExecLog"
        Me.Text = "quadeTro Resource Execution History"
        Me.ResumeLayout(False)

    End Sub

End Class
