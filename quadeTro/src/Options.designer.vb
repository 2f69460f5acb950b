<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Options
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

    Private components As System.ComponentModel.IContainer

    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents tabGeneral As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents txtanonPW As System.Windows.Forms.TextBox
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents txtMaxLog As System.Windows.Forms.TextBox
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents txtLogSize As System.Windows.Forms.TextBox
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents chkDispDateUTC As System.Windows.Forms.CheckBox
    Friend WithEvents txtDefTimeOut As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdApply As System.Windows.Forms.Button
    Friend WithEvents cmdSave As System.Windows.Forms.Button
    Friend WithEvents tabEmail As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents chkSecure As System.Windows.Forms.CheckBox
    Friend WithEvents tbTimeOut As System.Windows.Forms.TrackBar
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents lblTimeOut As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents txtProxy As System.Windows.Forms.TextBox
    Friend WithEvents txtProxyPort As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents chkSPA As System.Windows.Forms.CheckBox
    Friend WithEvents txtServer As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents chkCDO As System.Windows.Forms.CheckBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents txtReturnAddr As System.Windows.Forms.TextBox
    Friend WithEvents chkLogon As System.Windows.Forms.CheckBox
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents spinSyncfreq As System.Windows.Forms.NumericUpDown
    Friend WithEvents cmbTimeServer1 As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents tabTime As System.Windows.Forms.TabPage
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents tabProxy As System.Windows.Forms.TabPage
    Friend WithEvents txtLogon As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents cmbProxyName As System.Windows.Forms.ComboBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents txtLoginScript As System.Windows.Forms.TextBox
    Friend WithEvents cmdEditScript As System.Windows.Forms.Button
    Friend WithEvents cmdFileLookup As System.Windows.Forms.Button
    Friend WithEvents cmdNewProxy As System.Windows.Forms.Button
    Friend WithEvents cmdDeleteProxy As System.Windows.Forms.Button
    Friend WithEvents txtProxyPassword As System.Windows.Forms.TextBox
    Protected WithEvents txtSMTPPort As System.Windows.Forms.TextBox
    Friend WithEvents txtSMTPAccount As System.Windows.Forms.TextBox
    Friend WithEvents txtSMTPPassword As System.Windows.Forms.TextBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents cmbTimeProxy As System.Windows.Forms.ComboBox
    Friend WithEvents cmbTimeServer2 As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cmdDetails1 As System.Windows.Forms.Button
    Friend WithEvents cmdDetails2 As System.Windows.Forms.Button
    Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel
    Friend WithEvents Label1 As System.Windows.Forms.Label

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.tabGeneral = New System.Windows.Forms.TabPage
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.txtanonPW = New System.Windows.Forms.TextBox
        Me.Label20 = New System.Windows.Forms.Label
        Me.txtMaxLog = New System.Windows.Forms.TextBox
        Me.Label29 = New System.Windows.Forms.Label
        Me.Label28 = New System.Windows.Forms.Label
        Me.txtLogSize = New System.Windows.Forms.TextBox
        Me.Label26 = New System.Windows.Forms.Label
        Me.chkDispDateUTC = New System.Windows.Forms.CheckBox
        Me.txtDefTimeOut = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.tabProxy = New System.Windows.Forms.TabPage
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.cmdNewProxy = New System.Windows.Forms.Button
        Me.cmdEditScript = New System.Windows.Forms.Button
        Me.cmdFileLookup = New System.Windows.Forms.Button
        Me.txtLoginScript = New System.Windows.Forms.TextBox
        Me.Label14 = New System.Windows.Forms.Label
        Me.cmdDeleteProxy = New System.Windows.Forms.Button
        Me.txtProxyPassword = New System.Windows.Forms.TextBox
        Me.txtLogon = New System.Windows.Forms.TextBox
        Me.Label13 = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.cmbProxyName = New System.Windows.Forms.ComboBox
        Me.txtProxyPort = New System.Windows.Forms.TextBox
        Me.txtProxy = New System.Windows.Forms.TextBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.tabEmail = New System.Windows.Forms.TabPage
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.chkLogon = New System.Windows.Forms.CheckBox
        Me.txtReturnAddr = New System.Windows.Forms.TextBox
        Me.Label17 = New System.Windows.Forms.Label
        Me.chkSPA = New System.Windows.Forms.CheckBox
        Me.txtSMTPPassword = New System.Windows.Forms.TextBox
        Me.txtSMTPAccount = New System.Windows.Forms.TextBox
        Me.txtServer = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.chkCDO = New System.Windows.Forms.CheckBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.lblTimeOut = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.tbTimeOut = New System.Windows.Forms.TrackBar
        Me.chkSecure = New System.Windows.Forms.CheckBox
        Me.txtSMTPPort = New System.Windows.Forms.TextBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.tabTime = New System.Windows.Forms.TabPage
        Me.GroupBox5 = New System.Windows.Forms.GroupBox
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel
        Me.Label1 = New System.Windows.Forms.Label
        Me.cmdDetails2 = New System.Windows.Forms.Button
        Me.cmdDetails1 = New System.Windows.Forms.Button
        Me.cmbTimeProxy = New System.Windows.Forms.ComboBox
        Me.Label15 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.cmbTimeServer2 = New System.Windows.Forms.ComboBox
        Me.Label27 = New System.Windows.Forms.Label
        Me.cmbTimeServer1 = New System.Windows.Forms.ComboBox
        Me.spinSyncfreq = New System.Windows.Forms.NumericUpDown
        Me.Label25 = New System.Windows.Forms.Label
        Me.Label24 = New System.Windows.Forms.Label
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdApply = New System.Windows.Forms.Button
        Me.cmdSave = New System.Windows.Forms.Button
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.TabControl1.SuspendLayout()
        Me.tabGeneral.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.tabProxy.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.tabEmail.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.tbTimeOut, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabTime.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        CType(Me.spinSyncfreq, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.tabGeneral)
        Me.TabControl1.Controls.Add(Me.tabProxy)
        Me.TabControl1.Controls.Add(Me.tabEmail)
        Me.TabControl1.Controls.Add(Me.tabTime)
        Me.TabControl1.Location = New System.Drawing.Point(10, 10)
        Me.TabControl1.Multiline = True
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(520, 248)
        Me.TabControl1.TabIndex = 0
        '
        'tabGeneral
        '
        Me.tabGeneral.Controls.Add(Me.GroupBox4)
        Me.tabGeneral.Location = New System.Drawing.Point(4, 22)
        Me.tabGeneral.Name = "tabGeneral"
        Me.tabGeneral.Size = New System.Drawing.Size(512, 222)
        Me.tabGeneral.TabIndex = 0
        Me.tabGeneral.Text = "General"
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.txtanonPW)
        Me.GroupBox4.Controls.Add(Me.Label20)
        Me.GroupBox4.Controls.Add(Me.txtMaxLog)
        Me.GroupBox4.Controls.Add(Me.Label29)
        Me.GroupBox4.Controls.Add(Me.Label28)
        Me.GroupBox4.Controls.Add(Me.txtLogSize)
        Me.GroupBox4.Controls.Add(Me.Label26)
        Me.GroupBox4.Controls.Add(Me.chkDispDateUTC)
        Me.GroupBox4.Controls.Add(Me.txtDefTimeOut)
        Me.GroupBox4.Controls.Add(Me.Label3)
        Me.GroupBox4.Location = New System.Drawing.Point(16, 16)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(464, 184)
        Me.GroupBox4.TabIndex = 15
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Configuration information"
        '
        'txtanonPW
        '
        Me.txtanonPW.Location = New System.Drawing.Point(160, 136)
        Me.txtanonPW.MaxLength = 255
        Me.txtanonPW.Name = "txtanonPW"
        Me.txtanonPW.Size = New System.Drawing.Size(264, 20)
        Me.txtanonPW.TabIndex = 24
        Me.txtanonPW.Text = "user@mail.example"
        '
        'Label20
        '
        Me.Label20.Location = New System.Drawing.Point(24, 136)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(128, 16)
        Me.Label20.TabIndex = 23
        Me.Label20.Text = "FTP Anonymous Password:"
        Me.Label20.TextAlign = System.Drawing.ContentAlignment.BottomRight
        '
        'txtMaxLog
        '
        Me.txtMaxLog.Location = New System.Drawing.Point(160, 104)
        Me.txtMaxLog.MaxLength = 4
        Me.txtMaxLog.Name = "txtMaxLog"
        Me.txtMaxLog.Size = New System.Drawing.Size(72, 20)
        Me.txtMaxLog.TabIndex = 22
        Me.txtMaxLog.Text = "0"
        Me.txtMaxLog.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label29
        '
        Me.Label29.Location = New System.Drawing.Point(24, 104)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(128, 16)
        Me.Label29.TabIndex = 21
        Me.Label29.Text = "Maximum log length:"
        Me.Label29.TextAlign = System.Drawing.ContentAlignment.BottomRight
        '
        'Label28
        '
        Me.Label28.Location = New System.Drawing.Point(240, 40)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(24, 16)
        Me.Label28.TabIndex = 20
        Me.Label28.Text = "sec"
        Me.Label28.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'txtLogSize
        '
        Me.txtLogSize.Location = New System.Drawing.Point(160, 72)
        Me.txtLogSize.MaxLength = 3
        Me.txtLogSize.Name = "txtLogSize"
        Me.txtLogSize.Size = New System.Drawing.Size(72, 20)
        Me.txtLogSize.TabIndex = 17
        Me.txtLogSize.Text = "0"
        Me.txtLogSize.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label26
        '
        Me.Label26.Location = New System.Drawing.Point(24, 72)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(128, 16)
        Me.Label26.TabIndex = 19
        Me.Label26.Text = "Log truncate threshold:"
        Me.Label26.TextAlign = System.Drawing.ContentAlignment.BottomRight
        '
        'chkDispDateUTC
        '
        Me.chkDispDateUTC.Location = New System.Drawing.Point(24, 16)
        Me.chkDispDateUTC.Name = "chkDispDateUTC"
        Me.chkDispDateUTC.Size = New System.Drawing.Size(176, 16)
        Me.chkDispDateUTC.TabIndex = 15
        Me.chkDispDateUTC.Text = "Display date/time w/GMT offset"
        Me.chkDispDateUTC.Visible = False
        '
        'txtDefTimeOut
        '
        Me.txtDefTimeOut.Location = New System.Drawing.Point(160, 40)
        Me.txtDefTimeOut.MaxLength = 5
        Me.txtDefTimeOut.Name = "txtDefTimeOut"
        Me.txtDefTimeOut.Size = New System.Drawing.Size(72, 20)
        Me.txtDefTimeOut.TabIndex = 16
        Me.txtDefTimeOut.Text = "2000"
        Me.txtDefTimeOut.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(24, 40)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(128, 16)
        Me.Label3.TabIndex = 18
        Me.Label3.Text = "Default timeout:"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.BottomRight
        '
        'tabProxy
        '
        Me.tabProxy.Controls.Add(Me.GroupBox2)
        Me.tabProxy.Location = New System.Drawing.Point(4, 22)
        Me.tabProxy.Name = "tabProxy"
        Me.tabProxy.Size = New System.Drawing.Size(512, 222)
        Me.tabProxy.TabIndex = 4
        Me.tabProxy.Text = "Proxies"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.cmdNewProxy)
        Me.GroupBox2.Controls.Add(Me.cmdEditScript)
        Me.GroupBox2.Controls.Add(Me.cmdFileLookup)
        Me.GroupBox2.Controls.Add(Me.txtLoginScript)
        Me.GroupBox2.Controls.Add(Me.Label14)
        Me.GroupBox2.Controls.Add(Me.cmdDeleteProxy)
        Me.GroupBox2.Controls.Add(Me.txtProxyPassword)
        Me.GroupBox2.Controls.Add(Me.txtLogon)
        Me.GroupBox2.Controls.Add(Me.Label13)
        Me.GroupBox2.Controls.Add(Me.Label12)
        Me.GroupBox2.Controls.Add(Me.Label11)
        Me.GroupBox2.Controls.Add(Me.cmbProxyName)
        Me.GroupBox2.Controls.Add(Me.txtProxyPort)
        Me.GroupBox2.Controls.Add(Me.txtProxy)
        Me.GroupBox2.Controls.Add(Me.Label10)
        Me.GroupBox2.Controls.Add(Me.Label9)
        Me.GroupBox2.Location = New System.Drawing.Point(8, 8)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(496, 208)
        Me.GroupBox2.TabIndex = 0
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Proxy Server Configuration"
        '
        'cmdNewProxy
        '
        Me.cmdNewProxy.Location = New System.Drawing.Point(344, 176)
        Me.cmdNewProxy.Name = "cmdNewProxy"
        Me.cmdNewProxy.Size = New System.Drawing.Size(56, 24)
        Me.cmdNewProxy.TabIndex = 9
        Me.cmdNewProxy.Text = "&New"
        '
        'cmdEditScript
        '
        Me.cmdEditScript.Location = New System.Drawing.Point(376, 144)
        Me.cmdEditScript.Name = "cmdEditScript"
        Me.cmdEditScript.Size = New System.Drawing.Size(56, 20)
        Me.cmdEditScript.TabIndex = 8
        Me.cmdEditScript.Text = "&Edit"
        '
        'cmdFileLookup
        '
        Me.cmdFileLookup.Location = New System.Drawing.Point(336, 144)
        Me.cmdFileLookup.Name = "cmdFileLookup"
        Me.cmdFileLookup.Size = New System.Drawing.Size(24, 20)
        Me.cmdFileLookup.TabIndex = 7
        Me.cmdFileLookup.Text = "..."
        '
        'txtLoginScript
        '
        Me.txtLoginScript.Location = New System.Drawing.Point(144, 144)
        Me.txtLoginScript.MaxLength = 128
        Me.txtLoginScript.Name = "txtLoginScript"
        Me.txtLoginScript.Size = New System.Drawing.Size(192, 20)
        Me.txtLoginScript.TabIndex = 6
        Me.txtLoginScript.Text = ""
        '
        'Label14
        '
        Me.Label14.Location = New System.Drawing.Point(24, 144)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(120, 16)
        Me.Label14.TabIndex = 26
        Me.Label14.Text = "Login Script:"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cmdDeleteProxy
        '
        Me.cmdDeleteProxy.Location = New System.Drawing.Point(416, 176)
        Me.cmdDeleteProxy.Name = "cmdDeleteProxy"
        Me.cmdDeleteProxy.Size = New System.Drawing.Size(56, 24)
        Me.cmdDeleteProxy.TabIndex = 11
        Me.cmdDeleteProxy.Text = "&Delete"
        '
        'txtProxyPassword
        '
        Me.txtProxyPassword.Location = New System.Drawing.Point(144, 112)
        Me.txtProxyPassword.MaxLength = 50
        Me.txtProxyPassword.Name = "txtProxyPassword"
        Me.txtProxyPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtProxyPassword.Size = New System.Drawing.Size(192, 20)
        Me.txtProxyPassword.TabIndex = 5
        Me.txtProxyPassword.Text = ""
        '
        'txtLogon
        '
        Me.txtLogon.Location = New System.Drawing.Point(144, 80)
        Me.txtLogon.MaxLength = 50
        Me.txtLogon.Name = "txtLogon"
        Me.txtLogon.Size = New System.Drawing.Size(192, 20)
        Me.txtLogon.TabIndex = 4
        Me.txtLogon.Text = ""
        '
        'Label13
        '
        Me.Label13.Location = New System.Drawing.Point(24, 112)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(120, 16)
        Me.Label13.TabIndex = 25
        Me.Label13.Text = "Authentication Password:"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(24, 80)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(120, 16)
        Me.Label12.TabIndex = 24
        Me.Label12.Text = "Authentication Login:"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(24, 16)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(120, 16)
        Me.Label11.TabIndex = 23
        Me.Label11.Text = "Proxy Name:"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.BottomRight
        '
        'cmbProxyName
        '
        Me.cmbProxyName.Location = New System.Drawing.Point(144, 16)
        Me.cmbProxyName.MaxLength = 50
        Me.cmbProxyName.Name = "cmbProxyName"
        Me.cmbProxyName.Size = New System.Drawing.Size(304, 21)
        Me.cmbProxyName.TabIndex = 1
        '
        'txtProxyPort
        '
        Me.txtProxyPort.Location = New System.Drawing.Point(400, 48)
        Me.txtProxyPort.MaxLength = 5
        Me.txtProxyPort.Name = "txtProxyPort"
        Me.txtProxyPort.Size = New System.Drawing.Size(64, 20)
        Me.txtProxyPort.TabIndex = 3
        Me.txtProxyPort.Text = "8080"
        '
        'txtProxy
        '
        Me.txtProxy.Location = New System.Drawing.Point(144, 48)
        Me.txtProxy.MaxLength = 50
        Me.txtProxy.Name = "txtProxy"
        Me.txtProxy.Size = New System.Drawing.Size(192, 20)
        Me.txtProxy.TabIndex = 2
        Me.txtProxy.Text = ""
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(352, 56)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(40, 16)
        Me.Label10.TabIndex = 2
        Me.Label10.Text = "Port:"
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(24, 48)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(120, 16)
        Me.Label9.TabIndex = 1
        Me.Label9.Text = "IP Address:"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'tabEmail
        '
        Me.tabEmail.Controls.Add(Me.GroupBox3)
        Me.tabEmail.Controls.Add(Me.GroupBox1)
        Me.tabEmail.Location = New System.Drawing.Point(4, 22)
        Me.tabEmail.Name = "tabEmail"
        Me.tabEmail.Size = New System.Drawing.Size(512, 222)
        Me.tabEmail.TabIndex = 6
        Me.tabEmail.Text = "Email/Paging"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.chkLogon)
        Me.GroupBox3.Controls.Add(Me.txtReturnAddr)
        Me.GroupBox3.Controls.Add(Me.Label17)
        Me.GroupBox3.Controls.Add(Me.chkSPA)
        Me.GroupBox3.Controls.Add(Me.txtSMTPPassword)
        Me.GroupBox3.Controls.Add(Me.txtSMTPAccount)
        Me.GroupBox3.Controls.Add(Me.txtServer)
        Me.GroupBox3.Controls.Add(Me.Label6)
        Me.GroupBox3.Controls.Add(Me.Label5)
        Me.GroupBox3.Controls.Add(Me.chkCDO)
        Me.GroupBox3.Controls.Add(Me.Label4)
        Me.GroupBox3.Location = New System.Drawing.Point(8, 8)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(320, 200)
        Me.GroupBox3.TabIndex = 9
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "SMTP Server Configuration"
        '
        'chkLogon
        '
        Me.chkLogon.Location = New System.Drawing.Point(16, 104)
        Me.chkLogon.Name = "chkLogon"
        Me.chkLogon.Size = New System.Drawing.Size(112, 16)
        Me.chkLogon.TabIndex = 31
        Me.chkLogon.Text = "SMTP Requires Logon"
        '
        'txtReturnAddr
        '
        Me.txtReturnAddr.Location = New System.Drawing.Point(160, 48)
        Me.txtReturnAddr.MaxLength = 50
        Me.txtReturnAddr.Name = "txtReturnAddr"
        Me.txtReturnAddr.Size = New System.Drawing.Size(152, 20)
        Me.txtReturnAddr.TabIndex = 29
        Me.txtReturnAddr.Text = "scout@mail.example"
        '
        'Label17
        '
        Me.Label17.Location = New System.Drawing.Point(24, 48)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(128, 16)
        Me.Label17.TabIndex = 19
        Me.Label17.Text = "Return email address:"
        Me.Label17.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'chkSPA
        '
        Me.chkSPA.Enabled = False
        Me.chkSPA.Location = New System.Drawing.Point(16, 168)
        Me.chkSPA.Name = "chkSPA"
        Me.chkSPA.Size = New System.Drawing.Size(272, 16)
        Me.chkSPA.TabIndex = 34
        Me.chkSPA.Text = "Use Secure Password Authentication"
        Me.chkSPA.Visible = False
        '
        'txtSMTPPassword
        '
        Me.txtSMTPPassword.Enabled = False
        Me.txtSMTPPassword.Location = New System.Drawing.Point(160, 144)
        Me.txtSMTPPassword.MaxLength = 50
        Me.txtSMTPPassword.Name = "txtSMTPPassword"
        Me.txtSMTPPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtSMTPPassword.Size = New System.Drawing.Size(152, 20)
        Me.txtSMTPPassword.TabIndex = 33
        Me.txtSMTPPassword.Text = ""
        '
        'txtSMTPAccount
        '
        Me.txtSMTPAccount.Enabled = False
        Me.txtSMTPAccount.Location = New System.Drawing.Point(160, 120)
        Me.txtSMTPAccount.MaxLength = 50
        Me.txtSMTPAccount.Name = "txtSMTPAccount"
        Me.txtSMTPAccount.Size = New System.Drawing.Size(152, 20)
        Me.txtSMTPAccount.TabIndex = 32
        Me.txtSMTPAccount.Text = ""
        '
        'txtServer
        '
        Me.txtServer.Location = New System.Drawing.Point(160, 24)
        Me.txtServer.MaxLength = 50
        Me.txtServer.Name = "txtServer"
        Me.txtServer.Size = New System.Drawing.Size(152, 20)
        Me.txtServer.TabIndex = 28
        Me.txtServer.Text = ""
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(24, 144)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(128, 16)
        Me.Label6.TabIndex = 14
        Me.Label6.Text = "Authentication Password:"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(24, 128)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(128, 16)
        Me.Label5.TabIndex = 13
        Me.Label5.Text = "SMTP account:"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'chkCDO
        '
        Me.chkCDO.Location = New System.Drawing.Point(16, 80)
        Me.chkCDO.Name = "chkCDO"
        Me.chkCDO.Size = New System.Drawing.Size(184, 16)
        Me.chkCDO.TabIndex = 30
        Me.chkCDO.Text = "CDOSYS SMTP Server"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(12, 24)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(160, 16)
        Me.Label4.TabIndex = 10
        Me.Label4.Text = "SMTP Server name or address:"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.lblTimeOut)
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Controls.Add(Me.tbTimeOut)
        Me.GroupBox1.Controls.Add(Me.chkSecure)
        Me.GroupBox1.Controls.Add(Me.txtSMTPPort)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Location = New System.Drawing.Point(336, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(160, 200)
        Me.GroupBox1.TabIndex = 8
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "SMTP Options"
        '
        'lblTimeOut
        '
        Me.lblTimeOut.Location = New System.Drawing.Point(56, 160)
        Me.lblTimeOut.Name = "lblTimeOut"
        Me.lblTimeOut.Size = New System.Drawing.Size(56, 16)
        Me.lblTimeOut.TabIndex = 5
        Me.lblTimeOut.Text = "Msg System Time Out:"
        Me.lblTimeOut.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(48, 104)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(48, 16)
        Me.Label8.TabIndex = 4
        Me.Label8.Text = "Timeout"
        '
        'tbTimeOut
        '
        Me.tbTimeOut.LargeChange = 30
        Me.tbTimeOut.Location = New System.Drawing.Point(16, 128)
        Me.tbTimeOut.Maximum = 300
        Me.tbTimeOut.Minimum = 30
        Me.tbTimeOut.Name = "tbTimeOut"
        Me.tbTimeOut.Size = New System.Drawing.Size(128, 45)
        Me.tbTimeOut.SmallChange = 5
        Me.tbTimeOut.TabIndex = 37
        Me.tbTimeOut.TickFrequency = 60
        Me.tbTimeOut.Value = 60
        '
        'chkSecure
        '
        Me.chkSecure.Location = New System.Drawing.Point(16, 48)
        Me.chkSecure.Name = "chkSecure"
        Me.chkSecure.Size = New System.Drawing.Size(128, 32)
        Me.chkSecure.TabIndex = 36
        Me.chkSecure.Text = "Server Uses Secure Communication"
        Me.chkSecure.Visible = False
        '
        'txtSMTPPort
        '
        Me.txtSMTPPort.Location = New System.Drawing.Point(72, 24)
        Me.txtSMTPPort.MaxLength = 5
        Me.txtSMTPPort.Name = "txtSMTPPort"
        Me.txtSMTPPort.Size = New System.Drawing.Size(56, 20)
        Me.txtSMTPPort.TabIndex = 35
        Me.txtSMTPPort.Text = "25"
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(16, 24)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(40, 16)
        Me.Label7.TabIndex = 0
        Me.Label7.Text = "Port:"
        '
        'tabTime
        '
        Me.tabTime.Controls.Add(Me.GroupBox5)
        Me.tabTime.Location = New System.Drawing.Point(4, 22)
        Me.tabTime.Name = "tabTime"
        Me.tabTime.Size = New System.Drawing.Size(512, 222)
        Me.tabTime.TabIndex = 8
        Me.tabTime.Text = "Time Servers"
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.LinkLabel1)
        Me.GroupBox5.Controls.Add(Me.Label1)
        Me.GroupBox5.Controls.Add(Me.cmdDetails2)
        Me.GroupBox5.Controls.Add(Me.cmdDetails1)
        Me.GroupBox5.Controls.Add(Me.cmbTimeProxy)
        Me.GroupBox5.Controls.Add(Me.Label15)
        Me.GroupBox5.Controls.Add(Me.Label2)
        Me.GroupBox5.Controls.Add(Me.cmbTimeServer2)
        Me.GroupBox5.Controls.Add(Me.Label27)
        Me.GroupBox5.Controls.Add(Me.cmbTimeServer1)
        Me.GroupBox5.Controls.Add(Me.spinSyncfreq)
        Me.GroupBox5.Controls.Add(Me.Label25)
        Me.GroupBox5.Controls.Add(Me.Label24)
        Me.GroupBox5.Location = New System.Drawing.Point(20, 16)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(472, 184)
        Me.GroupBox5.TabIndex = 4
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Time Service Information"
        '
        'LinkLabel1
        '
        Me.LinkLabel1.Location = New System.Drawing.Point(218, 152)
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.Size = New System.Drawing.Size(224, 16)
        Me.LinkLabel1.TabIndex = 7
        Me.LinkLabel1.TabStop = True
        Me.LinkLabel1.Text = "uspto.gov/web/offices/com/iso8601/timecode.htm"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(16, 152)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(224, 16)
        Me.Label1.TabIndex = 18
        Me.Label1.Text = "MM/dd/yy hh:nn:ss"
        '
        'cmdDetails2
        '
        Me.cmdDetails2.Location = New System.Drawing.Point(376, 56)
        Me.cmdDetails2.Name = "cmdDetails2"
        Me.cmdDetails2.Size = New System.Drawing.Size(48, 20)
        Me.cmdDetails2.TabIndex = 4
        Me.cmdDetails2.Text = "Details"
        '
        'cmdDetails1
        '
        Me.cmdDetails1.Location = New System.Drawing.Point(376, 24)
        Me.cmdDetails1.Name = "cmdDetails1"
        Me.cmdDetails1.Size = New System.Drawing.Size(48, 20)
        Me.cmdDetails1.TabIndex = 2
        Me.cmdDetails1.Text = "Details"
        '
        'cmbTimeProxy
        '
        Me.cmbTimeProxy.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbTimeProxy.Location = New System.Drawing.Point(160, 120)
        Me.cmbTimeProxy.MaxLength = 50
        Me.cmbTimeProxy.Name = "cmbTimeProxy"
        Me.cmbTimeProxy.Size = New System.Drawing.Size(192, 21)
        Me.cmbTimeProxy.TabIndex = 6
        '
        'Label15
        '
        Me.Label15.Location = New System.Drawing.Point(40, 120)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(104, 16)
        Me.Label15.TabIndex = 14
        Me.Label15.Text = "Proxy for Time:"
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.BottomRight
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(208, 88)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(32, 16)
        Me.Label2.TabIndex = 13
        Me.Label2.Text = "hours"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'cmbTimeServer2
        '
        Me.cmbTimeServer2.Location = New System.Drawing.Point(160, 56)
        Me.cmbTimeServer2.MaxLength = 50
        Me.cmbTimeServer2.Name = "cmbTimeServer2"
        Me.cmbTimeServer2.Size = New System.Drawing.Size(192, 21)
        Me.cmbTimeServer2.TabIndex = 3
        '
        'Label27
        '
        Me.Label27.Location = New System.Drawing.Point(24, 56)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(124, 16)
        Me.Label27.TabIndex = 12
        Me.Label27.Text = "Secondary Time Server:"
        Me.Label27.TextAlign = System.Drawing.ContentAlignment.BottomRight
        '
        'cmbTimeServer1
        '
        Me.cmbTimeServer1.Location = New System.Drawing.Point(160, 24)
        Me.cmbTimeServer1.MaxLength = 50
        Me.cmbTimeServer1.Name = "cmbTimeServer1"
        Me.cmbTimeServer1.Size = New System.Drawing.Size(192, 21)
        Me.cmbTimeServer1.TabIndex = 1
        '
        'spinSyncfreq
        '
        Me.spinSyncfreq.Location = New System.Drawing.Point(160, 88)
        Me.spinSyncfreq.Maximum = New Decimal(New Integer() {168, 0, 0, 0})
        Me.spinSyncfreq.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.spinSyncfreq.Name = "spinSyncfreq"
        Me.spinSyncfreq.Size = New System.Drawing.Size(48, 20)
        Me.spinSyncfreq.TabIndex = 5
        Me.spinSyncfreq.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label25
        '
        Me.Label25.Location = New System.Drawing.Point(24, 88)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(128, 16)
        Me.Label25.TabIndex = 10
        Me.Label25.Text = "Synchronization Freq:"
        Me.Label25.TextAlign = System.Drawing.ContentAlignment.BottomRight
        '
        'Label24
        '
        Me.Label24.Location = New System.Drawing.Point(24, 24)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(124, 16)
        Me.Label24.TabIndex = 9
        Me.Label24.Text = "Primary Time Server:"
        Me.Label24.TextAlign = System.Drawing.ContentAlignment.BottomRight
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(440, 272)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.TabIndex = 3
        Me.cmdCancel.Text = "Cance&l"
        '
        'cmdApply
        '
        Me.cmdApply.Location = New System.Drawing.Point(352, 272)
        Me.cmdApply.Name = "cmdApply"
        Me.cmdApply.TabIndex = 2
        Me.cmdApply.Text = "A&pply"
        '
        'cmdSave
        '
        Me.cmdSave.Location = New System.Drawing.Point(264, 272)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.TabIndex = 1
        Me.cmdSave.Text = "Save"
        '
        'Options
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(546, 312)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdApply)
        Me.Controls.Add(Me.cmdSave)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Options"
        Me.ShowInTaskbar = False
        Me.Tag = "Options"
        Me.Text = "Application Options"
        Me.TabControl1.ResumeLayout(False)
        Me.tabGeneral.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.tabProxy.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.tabEmail.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.tbTimeOut, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabTime.ResumeLayout(False)
        Me.GroupBox5.ResumeLayout(False)
        CType(Me.spinSyncfreq, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
