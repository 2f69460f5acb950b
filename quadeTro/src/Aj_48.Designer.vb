Partial Public Class Aj_48
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ' Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

#Region " Class Attributes "
    Friend WithEvents chkInclFail As System.Windows.Forms.CheckBox
    Friend WithEvents PrgFrame As System.Windows.Forms.GroupBox
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents spinResourceAge As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtArchiveFileName As System.Windows.Forms.TextBox
    Friend WithEvents chkHistory As System.Windows.Forms.CheckBox
    Friend WithEvents spinHistAge As System.Windows.Forms.NumericUpDown
#End Region

    ' Required by Designer
    Private components As System.ComponentModel.IContainer

    ' NOTE: The following procedure is required by the Windows Form Designer
    ' It can be modified using the Windows Form Designer. 
    ' Do not modify it using the code editor.
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents cmdFileLookup As System.Windows.Forms.Button
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmdStart As System.Windows.Forms.Button
    Friend WithEvents lblProgress As System.Windows.Forms.Label
    Friend WithEvents chkResource As System.Windows.Forms.CheckBox

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.cmdClose = New System.Windows.Forms.Button
        Me.cmdStart = New System.Windows.Forms.Button
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog
        Me.cmdFileLookup = New System.Windows.Forms.Button
        Me.txtArchiveFileName = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.PrgFrame = New System.Windows.Forms.GroupBox
        Me.lblProgress = New System.Windows.Forms.Label
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
        Me.spinResourceAge = New System.Windows.Forms.NumericUpDown
        Me.Label2 = New System.Windows.Forms.Label
        Me.chkResource = New System.Windows.Forms.CheckBox
        Me.chkInclFail = New System.Windows.Forms.CheckBox
        Me.spinHistAge = New System.Windows.Forms.NumericUpDown
        Me.Label1 = New System.Windows.Forms.Label
        Me.chkHistory = New System.Windows.Forms.CheckBox
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.GroupBox2.SuspendLayout()
        Me.PrgFrame.SuspendLayout()
        CType(Me.spinResourceAge, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.spinHistAge, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmdClose
        '
        Me.cmdClose.Location = New System.Drawing.Point(376, 192)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(72, 24)
        Me.cmdClose.TabIndex = 8
        Me.cmdClose.Text = "Close"
        '
        'cmdStart
        '
        Me.cmdStart.Location = New System.Drawing.Point(288, 192)
        Me.cmdStart.Name = "cmdStart"
        Me.cmdStart.Size = New System.Drawing.Size(72, 24)
        Me.cmdStart.TabIndex = 7
        Me.cmdStart.Text = "Start"
        '
        'SaveFileDialog1
        '
        Me.SaveFileDialog1.FileName = "doc1"
        '
        'cmdFileLookup
        '
        Me.cmdFileLookup.Location = New System.Drawing.Point(416, 160)
        Me.cmdFileLookup.Name = "cmdFileLookup"
        Me.cmdFileLookup.Size = New System.Drawing.Size(32, 20)
        Me.cmdFileLookup.TabIndex = 11
        Me.cmdFileLookup.Text = "..."
        '
        'txtArchiveFileName
        '
        Me.HelpProvider1.SetHelpNavigator(Me.txtArchiveFileName, System.Windows.Forms.HelpNavigator.Topic)
        Me.txtArchiveFileName.Location = New System.Drawing.Point(80, 160)
        Me.txtArchiveFileName.Name = "txtArchiveFileName"
        Me.HelpProvider1.SetShowHelp(Me.txtArchiveFileName, True)
        Me.txtArchiveFileName.Size = New System.Drawing.Size(336, 20)
        Me.txtArchiveFileName.TabIndex = 10
        Me.txtArchiveFileName.Text = ""
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(16, 160)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(56, 16)
        Me.Label3.TabIndex = 9
        Me.Label3.Text = "Location:"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.AddRange(New System.Windows.Forms.Control() {Me.PrgFrame, Me.spinResourceAge, Me.Label2, Me.chkResource, Me.chkInclFail, Me.spinHistAge, Me.Label1, Me.chkHistory})
        Me.GroupBox2.Location = New System.Drawing.Point(16, 24)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(432, 128)
        Me.GroupBox2.TabIndex = 12
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Archive Selection"
        '
        'PrgFrame
        '
        Me.PrgFrame.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblProgress, Me.ProgressBar1})
        Me.PrgFrame.Location = New System.Drawing.Point(56, 32)
        Me.PrgFrame.Name = "PrgFrame"
        Me.PrgFrame.Size = New System.Drawing.Size(320, 64)
        Me.PrgFrame.TabIndex = 9
        Me.PrgFrame.TabStop = False
        Me.PrgFrame.Visible = False
        '
        'lblProgress
        '
        Me.lblProgress.Location = New System.Drawing.Point(16, 40)
        Me.lblProgress.Name = "lblProgress"
        Me.lblProgress.Size = New System.Drawing.Size(288, 16)
        Me.lblProgress.TabIndex = 1
        Me.lblProgress.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(16, 16)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(288, 16)
        Me.ProgressBar1.TabIndex = 0
        '
        'spinResourceAge
        '
        Me.spinResourceAge.Increment = New Decimal(New Integer() {15, 0, 0, 0})
        Me.spinResourceAge.Location = New System.Drawing.Point(256, 80)
        Me.spinResourceAge.Maximum = New Decimal(New Integer() {360, 0, 0, 0})
        Me.spinResourceAge.Minimum = New Decimal(New Integer() {30, 0, 0, 0})
        Me.spinResourceAge.Name = "spinResourceAge"
        Me.spinResourceAge.Size = New System.Drawing.Size(56, 20)
        Me.spinResourceAge.TabIndex = 7
        Me.spinResourceAge.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.spinResourceAge.Value = New Decimal(New Integer() {30, 0, 0, 0})
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(312, 80)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(40, 16)
        Me.Label2.TabIndex = 8
        Me.Label2.Text = "Days"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'chkResource
        '
        Me.chkResource.Location = New System.Drawing.Point(16, 80)
        Me.chkResource.Name = "chkResource"
        Me.chkResource.Size = New System.Drawing.Size(248, 24)
        Me.chkResource.TabIndex = 5
        Me.chkResource.Text = "Resource Event Age Gt"
        '
        'chkInclFail
        '
        Me.chkInclFail.Enabled = False
        Me.chkInclFail.Location = New System.Drawing.Point(64, 56)
        Me.chkInclFail.Name = "chkInclFail"
        Me.chkInclFail.Size = New System.Drawing.Size(208, 16)
        Me.chkInclFail.TabIndex = 3
        Me.chkInclFail.Text = "Include Failures from History File"
        '
        'spinHistAge
        '
        Me.spinHistAge.Increment = New Decimal(New Integer() {15, 0, 0, 0})
        Me.spinHistAge.Location = New System.Drawing.Point(144, 24)
        Me.spinHistAge.Maximum = New Decimal(New Integer() {360, 0, 0, 0})
        Me.spinHistAge.Minimum = New Decimal(New Integer() {30, 0, 0, 0})
        Me.spinHistAge.Name = "spinHistAge"
        Me.spinHistAge.Size = New System.Drawing.Size(56, 20)
        Me.spinHistAge.TabIndex = 2
        Me.spinHistAge.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.spinHistAge.Value = New Decimal(New Integer() {30, 0, 0, 0})
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(200, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(40, 24)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Days"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'chkHistory
        '
        Me.chkHistory.Location = New System.Drawing.Point(16, 24)
        Me.chkHistory.Name = "chkHistory"
        Me.chkHistory.Size = New System.Drawing.Size(128, 24)
        Me.chkHistory.TabIndex = 1
        Me.chkHistory.Text = "Event History Age Gt"
        '
        'Aj_48
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(466, 224)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.GroupBox2, Me.cmdFileLookup, Me.txtArchiveFileName, Me.Label3, Me.cmdStart, Me.cmdClose})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Aj_48"
        Me.ShowInTaskbar = False
        Me.Tag = "aj_xxx_48.frm"
        Me.Text = "Archive Event Log Messages"
        Me.GroupBox2.ResumeLayout(False)
        Me.PrgFrame.ResumeLayout(False)
        CType(Me.spinResourceAge, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.spinHistAge, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
