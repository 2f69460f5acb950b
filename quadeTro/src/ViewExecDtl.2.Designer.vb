Partial Class ViewExecDtl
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
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.CmdClose = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtServer = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.txtRunTime = New System.Windows.Forms.TextBox
        Me.txtProtocol = New System.Windows.Forms.TextBox
        Me.txtElapsedTime = New System.Windows.Forms.TextBox
        Me.txtStatus = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.lstResults = New System.Windows.Forms.ListBox
        Me.lstData = New System.Windows.Forms.ListBox
        Me.lstNotifications = New System.Windows.Forms.ListBox
        Me.SuspendLayout()
        '
        'CmdClose
        '
        Me.CmdClose.Location = New System.Drawing.Point(488, 256)
        Me.CmdClose.Name = "CmdClose"
        Me.CmdClose.Size = New System.Drawing.Size(80, 24)
        Me.CmdClose.TabIndex = 0
        Me.CmdClose.Text = "&Close"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(16, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(80, 16)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Server Name:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.BottomRight
        '
        'txtServer
        '
        Me.txtServer.Location = New System.Drawing.Point(96, 16)
        Me.txtServer.Name = "txtServer"
        Me.txtServer.ReadOnly = True
        Me.txtServer.Size = New System.Drawing.Size(144, 20)
        Me.txtServer.TabIndex = 2
        Me.txtServer.Text = ""
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(240, 16)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(80, 16)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Protocol:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.BottomRight
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(8, 40)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(88, 16)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Run Time:"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.BottomRight
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(240, 40)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(88, 16)
        Me.Label4.TabIndex = 5
        Me.Label4.Text = "Elapsed Secs:"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.BottomRight
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(440, 40)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(40, 16)
        Me.Label5.TabIndex = 6
        Me.Label5.Text = "Status:"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.BottomRight
        '
        'txtRunTime
        '
        Me.txtRunTime.Location = New System.Drawing.Point(96, 40)
        Me.txtRunTime.Name = "txtRunTime"
        Me.txtRunTime.ReadOnly = True
        Me.txtRunTime.Size = New System.Drawing.Size(144, 20)
        Me.txtRunTime.TabIndex = 7
        Me.txtRunTime.Text = ""
        '
        'txtProtocol
        '
        Me.txtProtocol.Location = New System.Drawing.Point(328, 16)
        Me.txtProtocol.Name = "txtProtocol"
        Me.txtProtocol.ReadOnly = True
        Me.txtProtocol.Size = New System.Drawing.Size(104, 20)
        Me.txtProtocol.TabIndex = 8
        Me.txtProtocol.Text = ""
        '
        'txtElapsedTime
        '
        Me.txtElapsedTime.Location = New System.Drawing.Point(328, 40)
        Me.txtElapsedTime.Name = "txtElapsedTime"
        Me.txtElapsedTime.ReadOnly = True
        Me.txtElapsedTime.Size = New System.Drawing.Size(104, 20)
        Me.txtElapsedTime.TabIndex = 9
        Me.txtElapsedTime.Text = ""
        '
        'txtStatus
        '
        Me.txtStatus.Location = New System.Drawing.Point(480, 40)
        Me.txtStatus.Name = "txtStatus"
        Me.txtStatus.ReadOnly = True
        Me.txtStatus.Size = New System.Drawing.Size(88, 20)
        Me.txtStatus.TabIndex = 10
        Me.txtStatus.Text = ""
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(0, 72)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(88, 16)
        Me.Label6.TabIndex = 11
        Me.Label6.Text = "Output Lines:"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.BottomRight
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(0, 128)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(88, 16)
        Me.Label7.TabIndex = 12
        Me.Label7.Text = "Data Return:"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.BottomRight
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(0, 184)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(88, 16)
        Me.Label8.TabIndex = 13
        Me.Label8.Text = "Notifications:"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.BottomRight
        '
        'lstResults
        '
        Me.lstResults.HorizontalScrollbar = True
        Me.lstResults.Location = New System.Drawing.Point(96, 72)
        Me.lstResults.Name = "lstResults"
        Me.lstResults.Size = New System.Drawing.Size(472, 56)
        Me.lstResults.TabIndex = 14
        '
        'lstData
        '
        Me.lstData.HorizontalScrollbar = True
        Me.lstData.Location = New System.Drawing.Point(96, 128)
        Me.lstData.Name = "lstData"
        Me.lstData.Size = New System.Drawing.Size(472, 56)
        Me.lstData.TabIndex = 15
        '
        'lstNotifications
        '
        Me.lstNotifications.HorizontalScrollbar = True
        Me.lstNotifications.Location = New System.Drawing.Point(96, 184)
        Me.lstNotifications.Name = "lstNotifications"
        Me.lstNotifications.Size = New System.Drawing.Size(472, 56)
        Me.lstNotifications.TabIndex = 16
        '
        'ViewExecDtl
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(578, 288)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.lstNotifications, Me.lstData, Me.lstResults, Me.Label8, Me.Label7, Me.Label6, Me.txtStatus, Me.txtElapsedTime, Me.txtProtocol, Me.txtRunTime, Me.Label5, Me.Label4, Me.Label3, Me.Label2, Me.txtServer, Me.Label1, Me.CmdClose})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ViewExecDtl"
        Me.ShowInTaskbar = False
        Me.Tag = "ViewExecDtl"
        Me.Text = "Execution Details"
        Me.ResumeLayout(False)

    End Sub

End Class
