Partial Class RunStats
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblTaskQueSize As System.Windows.Forms.Label
    Friend WithEvents CmdClose As System.Windows.Forms.Button
    Friend WithEvents CmdRefresh As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lblMaxQueueSize As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lblCurDBConn As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents lblMaxConn As System.Windows.Forms.Label
    Friend WithEvents label10 As System.Windows.Forms.Label
    Friend WithEvents lclCurTask As System.Windows.Forms.Label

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
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label
        Me.lblTaskQueSize = New System.Windows.Forms.Label
        Me.CmdClose = New System.Windows.Forms.Button
        Me.CmdRefresh = New System.Windows.Forms.Button
        Me.Label2 = New System.Windows.Forms.Label
        Me.lblMaxQueueSize = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.lblCurDBConn = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.lblMaxConn = New System.Windows.Forms.Label
        Me.label10 = New System.Windows.Forms.Label
        Me.lclCurTask = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(16, 40)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(104, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Current Task In Q: "
        '
        'lblTaskQueSize
        '
        Me.lblTaskQueSize.Location = New System.Drawing.Point(152, 40)
        Me.lblTaskQueSize.Name = "lblTaskQueSize"
        Me.lblTaskQueSize.Size = New System.Drawing.Size(120, 16)
        Me.lblTaskQueSize.TabIndex = 1
        Me.lblTaskQueSize.Text = "0"
        '
        'CmdClose
        '
        Me.CmdClose.Location = New System.Drawing.Point(224, 232)
        Me.CmdClose.Name = "CmdClose"
        Me.CmdClose.Size = New System.Drawing.Size(56, 24)
        Me.CmdClose.TabIndex = 2
        Me.CmdClose.Text = "Close"
        '
        'CmdRefresh
        '
        Me.CmdRefresh.Location = New System.Drawing.Point(152, 232)
        Me.CmdRefresh.Name = "CmdRefresh"
        Me.CmdRefresh.Size = New System.Drawing.Size(56, 24)
        Me.CmdRefresh.TabIndex = 3
        Me.CmdRefresh.Text = "Refresh"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(16, 64)
        Me.Label2.Name = "0"
        Me.Label2.Size = New System.Drawing.Size(104, 16)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Highest Task Q: "
        '
        'lblMaxQueueSize
        '
        Me.lblMaxQueueSize.Location = New System.Drawing.Point(152, 64)
        Me.lblMaxQueueSize.Name = "lblMaxQueueSize"
        Me.lblMaxQueueSize.Size = New System.Drawing.Size(120, 16)
        Me.lblMaxQueueSize.TabIndex = 5
        Me.lblMaxQueueSize.Text = "0"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(16, 104)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(136, 16)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "Current DB Connections:"
        '
        'lblCurDBConn
        '
        Me.lblCurDBConn.Location = New System.Drawing.Point(152, 104)
        Me.lblCurDBConn.Name = "lblCurDBConn"
        Me.lblCurDBConn.Size = New System.Drawing.Size(120, 16)
        Me.lblCurDBConn.TabIndex = 7
        Me.lblCurDBConn.Text = "0"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(16, 128)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(120, 16)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "Max DB Connections"
        '
        'lblMaxConn
        '
        Me.lblMaxConn.Location = New System.Drawing.Point(152, 128)
        Me.lblMaxConn.Name = "lblMaxConn"
        Me.lblMaxConn.Size = New System.Drawing.Size(120, 16)
        Me.lblMaxConn.TabIndex = 9
        Me.lblMaxConn.Text = "0"
        '
        'label10
        '
        Me.label10.Location = New System.Drawing.Point(16, 168)
        Me.label10.Name = "label10"
        Me.label10.Size = New System.Drawing.Size(112, 16)
        Me.label10.TabIndex = 10
        Me.label10.Text = "Current Task Count: "
        '
        'lclCurTask
        '
        Me.lclCurTask.Location = New System.Drawing.Point(152, 168)
        Me.lclCurTask.Name = "lclCurTask"
        Me.lclCurTask.Size = New System.Drawing.Size(120, 16)
        Me.lclCurTask.TabIndex = 11
        Me.lclCurTask.Text = "0"
        '
        'RunStats
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(292, 266)
        Me.Controls.Add(Me.lclCurTask)
        Me.Controls.Add(Me.label10)
        Me.Controls.Add(Me.lblMaxConn)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.lblCurDBConn)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.lblMaxQueueSize)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.CmdRefresh)
        Me.Controls.Add(Me.CmdClose)
        Me.Controls.Add(Me.lblTaskQueSize)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "RunStats"
        Me.Text = "Run Time Statistics"
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
