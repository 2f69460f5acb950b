Option Strict Off
Option Explicit On 
Partial Class Aj_2524
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "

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

	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.tabGeneral = New System.Windows.Forms.TabPage
        Me.txtTestName = New System.Windows.Forms.TextBox
        Me.Label29 = New System.Windows.Forms.Label
        Me.numAttempts = New System.Windows.Forms.NumericUpDown
        Me.lblAttempts = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.txtComments = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.numTimeOut = New System.Windows.Forms.NumericUpDown
        Me.lblTimeOut = New System.Windows.Forms.Label
        Me.cmbProtocol = New System.Windows.Forms.ComboBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.cmbServer = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.tabParm = New System.Windows.Forms.TabPage
        Me.pnlPing = New System.Windows.Forms.Panel
        Me.TextBox2 = New System.Windows.Forms.TextBox
        Me.pnlPOP3 = New System.Windows.Forms.Panel
        Me.txtPOP3Port = New System.Windows.Forms.TextBox
        Me.Label21 = New System.Windows.Forms.Label
        Me.txtPOP3Password = New System.Windows.Forms.TextBox
        Me.txtPOP3LogonID = New System.Windows.Forms.TextBox
        Me.Label19 = New System.Windows.Forms.Label
        Me.Label20 = New System.Windows.Forms.Label
        Me.pnlSMTP = New System.Windows.Forms.Panel
        Me.txtSMTPMsg = New System.Windows.Forms.TextBox
        Me.txtSMTPToAddress = New System.Windows.Forms.TextBox
        Me.Label17 = New System.Windows.Forms.Label
        Me.Label16 = New System.Windows.Forms.Label
        Me.txtSMTPPort = New System.Windows.Forms.TextBox
        Me.txtSMTPPassword = New System.Windows.Forms.TextBox
        Me.txtSMTPLogonID = New System.Windows.Forms.TextBox
        Me.Label15 = New System.Windows.Forms.Label
        Me.Label14 = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.pnlDefault = New System.Windows.Forms.Panel
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.pnlFTP = New System.Windows.Forms.Panel
        Me.chkAnon = New System.Windows.Forms.CheckBox
        Me.cmbFTPFirewall = New System.Windows.Forms.ComboBox
        Me.Label30 = New System.Windows.Forms.Label
        Me.txtFTPPort = New System.Windows.Forms.TextBox
        Me.Label22 = New System.Windows.Forms.Label
        Me.txtFTPPassword = New System.Windows.Forms.TextBox
        Me.txtFTPLogonID = New System.Windows.Forms.TextBox
        Me.Label23 = New System.Windows.Forms.Label
        Me.Label24 = New System.Windows.Forms.Label
        Me.pnlHTTP = New System.Windows.Forms.Panel
        Me.Label31 = New System.Windows.Forms.Label
        Me.cmbProxyName = New System.Windows.Forms.ComboBox
        Me.Label28 = New System.Windows.Forms.Label
        Me.txtHTTPMaxReturn = New System.Windows.Forms.TextBox
        Me.txtHTTPPort = New System.Windows.Forms.TextBox
        Me.Label27 = New System.Windows.Forms.Label
        Me.txtHTTPPassword = New System.Windows.Forms.TextBox
        Me.txtHTTPLogonID = New System.Windows.Forms.TextBox
        Me.txtHTTPPage = New System.Windows.Forms.TextBox
        Me.Label26 = New System.Windows.Forms.Label
        Me.Label25 = New System.Windows.Forms.Label
        Me.Label18 = New System.Windows.Forms.Label
        Me.tabSchedule = New System.Windows.Forms.TabPage
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.cmbSchedule = New System.Windows.Forms.ComboBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.cmdCustomSchedule = New System.Windows.Forms.Button
        Me.Label9 = New System.Windows.Forms.Label
        Me.numRepeat = New System.Windows.Forms.NumericUpDown
        Me.Label8 = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.dtEndDate = New System.Windows.Forms.DateTimePicker
        Me.cbRepeat = New System.Windows.Forms.CheckBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.dtStartDate = New System.Windows.Forms.DateTimePicker
        Me.tabNotifications = New System.Windows.Forms.TabPage
        Me.txtWingding = New System.Windows.Forms.TextBox
        Me.lvNotify = New System.Windows.Forms.ListView
        Me.lvContacts = New System.Windows.Forms.ListView
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.cmdRemove = New System.Windows.Forms.Button
        Me.cmdAdd = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdApply = New System.Windows.Forms.Button
        Me.cmdSave = New System.Windows.Forms.Button
        Me.cmdTest = New System.Windows.Forms.Button
        Me.TabControl1.SuspendLayout()
        Me.tabGeneral.SuspendLayout()
        CType(Me.numAttempts, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numTimeOut, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabParm.SuspendLayout()
        Me.pnlPing.SuspendLayout()
        Me.pnlPOP3.SuspendLayout()
        Me.pnlSMTP.SuspendLayout()
        Me.pnlDefault.SuspendLayout()
        Me.pnlFTP.SuspendLayout()
        Me.pnlHTTP.SuspendLayout()
        Me.tabSchedule.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.numRepeat, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.tabNotifications.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.AddRange(New System.Windows.Forms.Control() {Me.tabGeneral, Me.tabParm, Me.tabSchedule, Me.tabNotifications})
        Me.TabControl1.Location = New System.Drawing.Point(8, 8)
        Me.TabControl1.Name = aj_44.aj_227("aj_1142")
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(568, 200)
        Me.TabControl1.TabIndex = 0
        '
        'tabGeneral
        '
        Me.tabGeneral.Controls.AddRange(New System.Windows.Forms.Control() {Me.txtTestName, Me.Label29, Me.numAttempts, Me.lblAttempts, Me.Label11, Me.txtComments, Me.Label4, Me.numTimeOut, Me.lblTimeOut, Me.cmbProtocol, Me.Label2, Me.cmbServer, Me.Label1})
        Me.tabGeneral.Location = New System.Drawing.Point(4, 22)
        Me.tabGeneral.Name = aj_44.aj_227("aj_2032")
        Me.tabGeneral.Size = New System.Drawing.Size(560, 174)
        Me.tabGeneral.TabIndex = 0
        Me.tabGeneral.Text = aj_44.aj_227("aj_2033")
        Me.tabGeneral.ToolTipText = aj_44.aj_227("aj_2584")
        '
        'txtTestName
        '
        Me.txtTestName.Location = New System.Drawing.Point(80, 8)
        Me.txtTestName.MaxLength = 50
        Me.txtTestName.Name = aj_44.aj_227("aj_2585")
        Me.txtTestName.Size = New System.Drawing.Size(304, 20)
        Me.txtTestName.TabIndex = 1
        Me.txtTestName.Text = aj_44.aj_227("aj_46")
        '
        'Label29
        '
        Me.Label29.Location = New System.Drawing.Point(16, 8)
        Me.Label29.Name = aj_44.aj_227("aj_2041")
        Me.Label29.Size = New System.Drawing.Size(64, 16)
        Me.Label29.TabIndex = 11
        Me.Label29.Text = aj_44.aj_227("aj_2586")
        Me.Label29.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'numAttempts
        '
        Me.numAttempts.Location = New System.Drawing.Point(416, 64)
        Me.numAttempts.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.numAttempts.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numAttempts.Name = aj_44.aj_227("aj_2587")
        Me.numAttempts.Size = New System.Drawing.Size(48, 20)
        Me.numAttempts.TabIndex = 6
        Me.numAttempts.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.numAttempts.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'lblAttempts
        '
        Me.lblAttempts.Location = New System.Drawing.Point(344, 66)
        Me.lblAttempts.Name = aj_44.aj_227("aj_2588")
        Me.lblAttempts.Size = New System.Drawing.Size(64, 16)
        Me.lblAttempts.TabIndex = 9
        Me.lblAttempts.Text = aj_44.aj_227("aj_2589")
        Me.lblAttempts.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(288, 66)
        Me.Label11.Name = aj_44.aj_227("aj_247")
        Me.Label11.Size = New System.Drawing.Size(32, 16)
        Me.Label11.TabIndex = 8
        Me.Label11.Text = aj_44.aj_227("aj_1328")
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'txtComments
        '
        Me.txtComments.Location = New System.Drawing.Point(16, 96)
        Me.txtComments.MaxLength = 5000
        Me.txtComments.Multiline = True
        Me.txtComments.Name = aj_44.aj_227("aj_2590")
        Me.txtComments.Size = New System.Drawing.Size(528, 72)
        Me.txtComments.TabIndex = 7
        Me.txtComments.Text = aj_44.aj_227("aj_46")
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(16, 66)
        Me.Label4.Name = aj_44.aj_227("aj_28")
        Me.Label4.Size = New System.Drawing.Size(72, 16)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = aj_44.aj_227("aj_2591")
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'numTimeOut
        '
        Me.numTimeOut.Increment = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.numTimeOut.Location = New System.Drawing.Point(232, 64)
        Me.numTimeOut.Maximum = New Decimal(New Integer() {30000, 0, 0, 0})
        Me.numTimeOut.Name = aj_44.aj_227("aj_2592")
        Me.numTimeOut.Size = New System.Drawing.Size(56, 20)
        Me.numTimeOut.TabIndex = 5
        Me.numTimeOut.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblTimeOut
        '
        Me.lblTimeOut.Location = New System.Drawing.Point(160, 66)
        Me.lblTimeOut.Name = aj_44.aj_227("aj_2091")
        Me.lblTimeOut.Size = New System.Drawing.Size(56, 16)
        Me.lblTimeOut.TabIndex = 4
        Me.lblTimeOut.Text = aj_44.aj_227("aj_2593")
        Me.lblTimeOut.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'cmbProtocol
        '
        Me.cmbProtocol.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbProtocol.Location = New System.Drawing.Point(416, 40)
        Me.cmbProtocol.Name = aj_44.aj_227("aj_2594")
        Me.cmbProtocol.Size = New System.Drawing.Size(136, 21)
        Me.cmbProtocol.TabIndex = 3
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(344, 40)
        Me.Label2.Name = aj_44.aj_227("aj_81")
        Me.Label2.Size = New System.Drawing.Size(64, 16)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = aj_44.aj_227("aj_2595")
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'cmbServer
        '
        Me.cmbServer.Location = New System.Drawing.Point(80, 40)
        Me.cmbServer.MaxLength = 50
        Me.cmbServer.Name = aj_44.aj_227("aj_2596")
        Me.cmbServer.Size = New System.Drawing.Size(208, 21)
        Me.cmbServer.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(16, 40)
        Me.Label1.Name = aj_44.aj_227("aj_18")
        Me.Label1.Size = New System.Drawing.Size(56, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = aj_44.aj_227("aj_2597")
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'tabParm
        '
        Me.tabParm.Controls.AddRange(New System.Windows.Forms.Control() {Me.pnlPing, Me.pnlPOP3, Me.pnlSMTP, Me.pnlDefault, Me.pnlFTP, Me.pnlHTTP})
        Me.tabParm.Location = New System.Drawing.Point(4, 22)
        Me.tabParm.Name = aj_44.aj_227("aj_2598")
        Me.tabParm.Size = New System.Drawing.Size(560, 174)
        Me.tabParm.TabIndex = 3
        Me.tabParm.Text = aj_44.aj_227("aj_2599")
        '
        'pnlPing
        '
        Me.pnlPing.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlPing.Controls.AddRange(New System.Windows.Forms.Control() {Me.TextBox2})
        Me.pnlPing.Location = New System.Drawing.Point(-264, 96)
        Me.pnlPing.Name = aj_44.aj_227("aj_2600")
        Me.pnlPing.Size = New System.Drawing.Size(416, 160)
        Me.pnlPing.TabIndex = 6
        '
        'TextBox2
        '
        Me.TextBox2.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBox2.Cursor = System.Windows.Forms.Cursors.Default
        Me.TextBox2.Location = New System.Drawing.Point(8, 136)
        Me.TextBox2.Multiline = True
        Me.TextBox2.Name = aj_44.aj_227("aj_2601")
        Me.TextBox2.ReadOnly = True
        Me.TextBox2.Size = New System.Drawing.Size(360, 16)
        Me.TextBox2.TabIndex = 0
        Me.TextBox2.Text = aj_44.aj_227("aj_2602")
        '
        'pnlPOP3
        '
        Me.pnlPOP3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlPOP3.Controls.AddRange(New System.Windows.Forms.Control() {Me.txtPOP3Port, Me.Label21, Me.txtPOP3Password, Me.txtPOP3LogonID, Me.Label19, Me.Label20})
        Me.pnlPOP3.Location = New System.Drawing.Point(480, 64)
        Me.pnlPOP3.Name = aj_44.aj_227("aj_2603")
        Me.pnlPOP3.Size = New System.Drawing.Size(544, 160)
        Me.pnlPOP3.TabIndex = 3
        '
        'txtPOP3Port
        '
        Me.txtPOP3Port.Location = New System.Drawing.Point(80, 88)
        Me.txtPOP3Port.MaxLength = 5
        Me.txtPOP3Port.Name = aj_44.aj_227("aj_2604")
        Me.txtPOP3Port.Size = New System.Drawing.Size(40, 20)
        Me.txtPOP3Port.TabIndex = 10
        Me.txtPOP3Port.Text = aj_44.aj_227("aj_2605")
        '
        'Label21
        '
        Me.Label21.Location = New System.Drawing.Point(24, 88)
        Me.Label21.Name = aj_44.aj_227("aj_2606")
        Me.Label21.Size = New System.Drawing.Size(48, 20)
        Me.Label21.TabIndex = 9
        Me.Label21.Text = aj_44.aj_227("aj_2070")
        Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtPOP3Password
        '
        Me.txtPOP3Password.Location = New System.Drawing.Point(80, 56)
        Me.txtPOP3Password.MaxLength = 50
        Me.txtPOP3Password.Name = aj_44.aj_227("aj_2607")
        Me.txtPOP3Password.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPOP3Password.Size = New System.Drawing.Size(176, 20)
        Me.txtPOP3Password.TabIndex = 8
        Me.txtPOP3Password.Text = aj_44.aj_227("aj_46")
        '
        'txtPOP3LogonID
        '
        Me.txtPOP3LogonID.Location = New System.Drawing.Point(80, 24)
        Me.txtPOP3LogonID.MaxLength = 50
        Me.txtPOP3LogonID.Name = aj_44.aj_227("aj_2608")
        Me.txtPOP3LogonID.Size = New System.Drawing.Size(176, 20)
        Me.txtPOP3LogonID.TabIndex = 7
        Me.txtPOP3LogonID.Text = aj_44.aj_227("aj_46")
        '
        'Label19
        '
        Me.Label19.Location = New System.Drawing.Point(8, 56)
        Me.Label19.Name = aj_44.aj_227("aj_2609")
        Me.Label19.Size = New System.Drawing.Size(64, 20)
        Me.Label19.TabIndex = 6
        Me.Label19.Text = aj_44.aj_227("aj_2063")
        Me.Label19.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label20
        '
        Me.Label20.Location = New System.Drawing.Point(16, 24)
        Me.Label20.Name = aj_44.aj_227("aj_2037")
        Me.Label20.Size = New System.Drawing.Size(56, 20)
        Me.Label20.TabIndex = 5
        Me.Label20.Text = aj_44.aj_227("aj_2610")
        Me.Label20.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'pnlSMTP
        '
        Me.pnlSMTP.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlSMTP.Controls.AddRange(New System.Windows.Forms.Control() {Me.txtSMTPMsg, Me.txtSMTPToAddress, Me.Label17, Me.Label16, Me.txtSMTPPort, Me.txtSMTPPassword, Me.txtSMTPLogonID, Me.Label15, Me.Label14, Me.Label12})
        Me.pnlSMTP.Location = New System.Drawing.Point(512, 56)
        Me.pnlSMTP.Name = aj_44.aj_227("aj_2611")
        Me.pnlSMTP.Size = New System.Drawing.Size(544, 160)
        Me.pnlSMTP.TabIndex = 2
        '
        'txtSMTPMsg
        '
        Me.txtSMTPMsg.Location = New System.Drawing.Point(32, 80)
        Me.txtSMTPMsg.MaxLength = 4000
        Me.txtSMTPMsg.Multiline = True
        Me.txtSMTPMsg.Name = aj_44.aj_227("aj_2612")
        Me.txtSMTPMsg.Size = New System.Drawing.Size(480, 56)
        Me.txtSMTPMsg.TabIndex = 9
        Me.txtSMTPMsg.Text = aj_44.aj_227("aj_46")
        '
        'txtSMTPToAddress
        '
        Me.txtSMTPToAddress.Location = New System.Drawing.Point(264, 40)
        Me.txtSMTPToAddress.MaxLength = 50
        Me.txtSMTPToAddress.Name = aj_44.aj_227("aj_2613")
        Me.txtSMTPToAddress.Size = New System.Drawing.Size(248, 20)
        Me.txtSMTPToAddress.TabIndex = 8
        Me.txtSMTPToAddress.Text = aj_44.aj_227("aj_46")
        '
        'Label17
        '
        Me.Label17.Location = New System.Drawing.Point(32, 64)
        Me.Label17.Name = aj_44.aj_227("aj_2079")
        Me.Label17.Size = New System.Drawing.Size(56, 20)
        Me.Label17.TabIndex = 7
        Me.Label17.Text = aj_44.aj_227("aj_2614")
        Me.Label17.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label16
        '
        Me.Label16.Location = New System.Drawing.Point(216, 40)
        Me.Label16.Name = aj_44.aj_227("aj_1032")
        Me.Label16.Size = New System.Drawing.Size(48, 20)
        Me.Label16.TabIndex = 6
        Me.Label16.Text = aj_44.aj_227("aj_2615")
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtSMTPPort
        '
        Me.txtSMTPPort.Location = New System.Drawing.Point(88, 40)
        Me.txtSMTPPort.MaxLength = 5
        Me.txtSMTPPort.Name = aj_44.aj_227("aj_2096")
        Me.txtSMTPPort.Size = New System.Drawing.Size(40, 20)
        Me.txtSMTPPort.TabIndex = 5
        Me.txtSMTPPort.Text = aj_44.aj_227("aj_2097")
        '
        'txtSMTPPassword
        '
        Me.txtSMTPPassword.Location = New System.Drawing.Point(336, 16)
        Me.txtSMTPPassword.MaxLength = 50
        Me.txtSMTPPassword.Name = aj_44.aj_227("aj_2083")
        Me.txtSMTPPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtSMTPPassword.Size = New System.Drawing.Size(176, 20)
        Me.txtSMTPPassword.TabIndex = 4
        Me.txtSMTPPassword.Text = aj_44.aj_227("aj_46")
        '
        'txtSMTPLogonID
        '
        Me.txtSMTPLogonID.Location = New System.Drawing.Point(88, 16)
        Me.txtSMTPLogonID.MaxLength = 50
        Me.txtSMTPLogonID.Name = aj_44.aj_227("aj_2616")
        Me.txtSMTPLogonID.Size = New System.Drawing.Size(176, 20)
        Me.txtSMTPLogonID.TabIndex = 3
        Me.txtSMTPLogonID.Text = aj_44.aj_227("aj_46")
        '
        'Label15
        '
        Me.Label15.Location = New System.Drawing.Point(40, 40)
        Me.Label15.Name = aj_44.aj_227("aj_1037")
        Me.Label15.Size = New System.Drawing.Size(48, 20)
        Me.Label15.TabIndex = 2
        Me.Label15.Text = aj_44.aj_227("aj_2070")
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label14
        '
        Me.Label14.Location = New System.Drawing.Point(272, 16)
        Me.Label14.Name = aj_44.aj_227("aj_180")
        Me.Label14.Size = New System.Drawing.Size(64, 20)
        Me.Label14.TabIndex = 1
        Me.Label14.Text = aj_44.aj_227("aj_2063")
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(32, 16)
        Me.Label12.Name = aj_44.aj_227("aj_188")
        Me.Label12.Size = New System.Drawing.Size(56, 20)
        Me.Label12.TabIndex = 0
        Me.Label12.Text = aj_44.aj_227("aj_2610")
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'pnlDefault
        '
        Me.pnlDefault.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlDefault.Controls.AddRange(New System.Windows.Forms.Control() {Me.TextBox1})
        Me.pnlDefault.Location = New System.Drawing.Point(352, 56)
        Me.pnlDefault.Name = aj_44.aj_227("aj_2617")
        Me.pnlDefault.Size = New System.Drawing.Size(544, 160)
        Me.pnlDefault.TabIndex = 0
        '
        'TextBox1
        '
        Me.TextBox1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBox1.Cursor = System.Windows.Forms.Cursors.Default
        Me.TextBox1.Location = New System.Drawing.Point(8, 104)
        Me.TextBox1.Multiline = True
        Me.TextBox1.Name = aj_44.aj_227("aj_23")
        Me.TextBox1.ReadOnly = True
        Me.TextBox1.Size = New System.Drawing.Size(504, 48)
        Me.TextBox1.TabIndex = 0
        Me.TextBox1.Text = aj_44.aj_227("aj_2618") & aj_44.aj_227("aj_2619") & aj_44.aj_227("aj_2620")
        '
        'pnlFTP
        '
        Me.pnlFTP.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlFTP.Controls.AddRange(New System.Windows.Forms.Control() {Me.chkAnon, Me.cmbFTPFirewall, Me.Label30, Me.txtFTPPort, Me.Label22, Me.txtFTPPassword, Me.txtFTPLogonID, Me.Label23, Me.Label24})
        Me.pnlFTP.Location = New System.Drawing.Point(456, 40)
        Me.pnlFTP.Name = aj_44.aj_227("aj_2621")
        Me.pnlFTP.Size = New System.Drawing.Size(536, 160)
        Me.pnlFTP.TabIndex = 4
        '
        'chkAnon
        '
        Me.chkAnon.Location = New System.Drawing.Point(288, 32)
        Me.chkAnon.Name = aj_44.aj_227("aj_2622")
        Me.chkAnon.Size = New System.Drawing.Size(192, 16)
        Me.chkAnon.TabIndex = 15
        Me.chkAnon.Text = aj_44.aj_227("aj_2623")
        '
        'cmbFTPFirewall
        '
        Me.cmbFTPFirewall.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFTPFirewall.Location = New System.Drawing.Point(240, 96)
        Me.cmbFTPFirewall.MaxLength = 50
        Me.cmbFTPFirewall.Name = aj_44.aj_227("aj_2624")
        Me.cmbFTPFirewall.Size = New System.Drawing.Size(224, 21)
        Me.cmbFTPFirewall.TabIndex = 18
        '
        'Label30
        '
        Me.Label30.Location = New System.Drawing.Point(160, 96)
        Me.Label30.Name = aj_44.aj_227("aj_2625")
        Me.Label30.Size = New System.Drawing.Size(56, 16)
        Me.Label30.TabIndex = 17
        Me.Label30.Text = aj_44.aj_227("aj_2626")
        Me.Label30.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtFTPPort
        '
        Me.txtFTPPort.Location = New System.Drawing.Point(83, 93)
        Me.txtFTPPort.MaxLength = 5
        Me.txtFTPPort.Name = aj_44.aj_227("aj_2627")
        Me.txtFTPPort.Size = New System.Drawing.Size(40, 20)
        Me.txtFTPPort.TabIndex = 16
        Me.txtFTPPort.Text = aj_44.aj_227("aj_2628")
        '
        'Label22
        '
        Me.Label22.Location = New System.Drawing.Point(24, 96)
        Me.Label22.Name = aj_44.aj_227("aj_2629")
        Me.Label22.Size = New System.Drawing.Size(48, 20)
        Me.Label22.TabIndex = 15
        Me.Label22.Text = aj_44.aj_227("aj_2070")
        Me.Label22.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtFTPPassword
        '
        Me.txtFTPPassword.Location = New System.Drawing.Point(83, 61)
        Me.txtFTPPassword.MaxLength = 50
        Me.txtFTPPassword.Name = aj_44.aj_227("aj_2630")
        Me.txtFTPPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtFTPPassword.Size = New System.Drawing.Size(176, 20)
        Me.txtFTPPassword.TabIndex = 14
        Me.txtFTPPassword.Text = aj_44.aj_227("aj_46")
        '
        'txtFTPLogonID
        '
        Me.txtFTPLogonID.Location = New System.Drawing.Point(83, 29)
        Me.txtFTPLogonID.MaxLength = 50
        Me.txtFTPLogonID.Name = aj_44.aj_227("aj_2631")
        Me.txtFTPLogonID.Size = New System.Drawing.Size(176, 20)
        Me.txtFTPLogonID.TabIndex = 13
        Me.txtFTPLogonID.Text = aj_44.aj_227("aj_46")
        '
        'Label23
        '
        Me.Label23.Location = New System.Drawing.Point(8, 64)
        Me.Label23.Name = aj_44.aj_227("aj_2632")
        Me.Label23.Size = New System.Drawing.Size(64, 20)
        Me.Label23.TabIndex = 12
        Me.Label23.Text = aj_44.aj_227("aj_2063")
        Me.Label23.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label24
        '
        Me.Label24.Location = New System.Drawing.Point(16, 32)
        Me.Label24.Name = aj_44.aj_227("aj_2116")
        Me.Label24.Size = New System.Drawing.Size(56, 20)
        Me.Label24.TabIndex = 11
        Me.Label24.Text = aj_44.aj_227("aj_2610")
        Me.Label24.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'pnlHTTP
        '
        Me.pnlHTTP.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlHTTP.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label31, Me.cmbProxyName, Me.Label28, Me.txtHTTPMaxReturn, Me.txtHTTPPort, Me.Label27, Me.txtHTTPPassword, Me.txtHTTPLogonID, Me.txtHTTPPage, Me.Label26, Me.Label25, Me.Label18})
        Me.pnlHTTP.Location = New System.Drawing.Point(504, 16)
        Me.pnlHTTP.Name = aj_44.aj_227("aj_2633")
        Me.pnlHTTP.Size = New System.Drawing.Size(544, 160)
        Me.pnlHTTP.TabIndex = 5
        '
        'Label31
        '
        Me.Label31.Location = New System.Drawing.Point(24, 112)
        Me.Label31.Name = aj_44.aj_227("aj_2634")
        Me.Label31.Size = New System.Drawing.Size(48, 16)
        Me.Label31.TabIndex = 11
        Me.Label31.Text = aj_44.aj_227("aj_2107")
        Me.Label31.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cmbProxyName
        '
        Me.cmbProxyName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbProxyName.Location = New System.Drawing.Point(96, 112)
        Me.cmbProxyName.MaxLength = 50
        Me.cmbProxyName.Name = aj_44.aj_227("aj_2066")
        Me.cmbProxyName.Size = New System.Drawing.Size(304, 21)
        Me.cmbProxyName.TabIndex = 10
        '
        'Label28
        '
        Me.Label28.Location = New System.Drawing.Point(336, 64)
        Me.Label28.Name = aj_44.aj_227("aj_2043")
        Me.Label28.Size = New System.Drawing.Size(96, 16)
        Me.Label28.TabIndex = 9
        Me.Label28.Text = aj_44.aj_227("aj_2635")
        Me.Label28.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtHTTPMaxReturn
        '
        Me.txtHTTPMaxReturn.Location = New System.Drawing.Point(448, 64)
        Me.txtHTTPMaxReturn.MaxLength = 5
        Me.txtHTTPMaxReturn.Name = aj_44.aj_227("aj_2636")
        Me.txtHTTPMaxReturn.Size = New System.Drawing.Size(48, 20)
        Me.txtHTTPMaxReturn.TabIndex = 8
        Me.txtHTTPMaxReturn.Text = aj_44.aj_227("aj_2040")
        '
        'txtHTTPPort
        '
        Me.txtHTTPPort.Location = New System.Drawing.Point(448, 40)
        Me.txtHTTPPort.MaxLength = 5
        Me.txtHTTPPort.Name = aj_44.aj_227("aj_2637")
        Me.txtHTTPPort.Size = New System.Drawing.Size(48, 20)
        Me.txtHTTPPort.TabIndex = 7
        Me.txtHTTPPort.Text = aj_44.aj_227("aj_46")
        '
        'Label27
        '
        Me.Label27.Location = New System.Drawing.Point(392, 40)
        Me.Label27.Name = aj_44.aj_227("aj_2110")
        Me.Label27.Size = New System.Drawing.Size(40, 16)
        Me.Label27.TabIndex = 6
        Me.Label27.Text = aj_44.aj_227("aj_2070")
        Me.Label27.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtHTTPPassword
        '
        Me.txtHTTPPassword.Location = New System.Drawing.Point(96, 64)
        Me.txtHTTPPassword.MaxLength = 50
        Me.txtHTTPPassword.Name = aj_44.aj_227("aj_2638")
        Me.txtHTTPPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtHTTPPassword.Size = New System.Drawing.Size(208, 20)
        Me.txtHTTPPassword.TabIndex = 5
        Me.txtHTTPPassword.Text = aj_44.aj_227("aj_46")
        '
        'txtHTTPLogonID
        '
        Me.txtHTTPLogonID.Location = New System.Drawing.Point(96, 40)
        Me.txtHTTPLogonID.MaxLength = 50
        Me.txtHTTPLogonID.Name = aj_44.aj_227("aj_2639")
        Me.txtHTTPLogonID.Size = New System.Drawing.Size(208, 20)
        Me.txtHTTPLogonID.TabIndex = 4
        Me.txtHTTPLogonID.Text = aj_44.aj_227("aj_46")
        '
        'txtHTTPPage
        '
        Me.txtHTTPPage.Location = New System.Drawing.Point(96, 16)
        Me.txtHTTPPage.MaxLength = 50
        Me.txtHTTPPage.Name = aj_44.aj_227("aj_2640")
        Me.txtHTTPPage.Size = New System.Drawing.Size(320, 20)
        Me.txtHTTPPage.TabIndex = 3
        Me.txtHTTPPage.Text = aj_44.aj_227("aj_46")
        '
        'Label26
        '
        Me.Label26.Location = New System.Drawing.Point(16, 40)
        Me.Label26.Name = aj_44.aj_227("aj_2045")
        Me.Label26.Size = New System.Drawing.Size(56, 16)
        Me.Label26.TabIndex = 2
        Me.Label26.Text = aj_44.aj_227("aj_2641")
        Me.Label26.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label25
        '
        Me.Label25.Location = New System.Drawing.Point(8, 64)
        Me.Label25.Name = aj_44.aj_227("aj_2114")
        Me.Label25.Size = New System.Drawing.Size(64, 16)
        Me.Label25.TabIndex = 1
        Me.Label25.Text = aj_44.aj_227("aj_2063")
        Me.Label25.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label18
        '
        Me.Label18.Location = New System.Drawing.Point(24, 16)
        Me.Label18.Name = aj_44.aj_227("aj_2642")
        Me.Label18.Size = New System.Drawing.Size(48, 16)
        Me.Label18.TabIndex = 0
        Me.Label18.Text = aj_44.aj_227("aj_2643")
        Me.Label18.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'tabSchedule
        '
        Me.tabSchedule.Controls.AddRange(New System.Windows.Forms.Control() {Me.GroupBox2, Me.GroupBox1})
        Me.tabSchedule.Location = New System.Drawing.Point(4, 22)
        Me.tabSchedule.Name = aj_44.aj_227("aj_2644")
        Me.tabSchedule.Size = New System.Drawing.Size(560, 174)
        Me.tabSchedule.TabIndex = 2
        Me.tabSchedule.Text = aj_44.aj_227("aj_476")
        Me.tabSchedule.ToolTipText = aj_44.aj_227("aj_2645")
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.AddRange(New System.Windows.Forms.Control() {Me.cmbSchedule, Me.Label10, Me.cmdCustomSchedule, Me.Label9, Me.numRepeat, Me.Label8})
        Me.GroupBox2.Location = New System.Drawing.Point(248, 16)
        Me.GroupBox2.Name = aj_44.aj_227("aj_75")
        Me.GroupBox2.Size = New System.Drawing.Size(264, 136)
        Me.GroupBox2.TabIndex = 5
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = aj_44.aj_227("aj_2646")
        '
        'cmbSchedule
        '
        Me.cmbSchedule.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSchedule.Location = New System.Drawing.Point(16, 72)
        Me.cmbSchedule.Name = aj_44.aj_227("aj_2647")
        Me.cmbSchedule.Size = New System.Drawing.Size(232, 21)
        Me.cmbSchedule.TabIndex = 6
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(16, 48)
        Me.Label10.Name = aj_44.aj_227("aj_237")
        Me.Label10.Size = New System.Drawing.Size(88, 16)
        Me.Label10.TabIndex = 5
        Me.Label10.Text = aj_44.aj_227("aj_2648")
        '
        'cmdCustomSchedule
        '
        Me.cmdCustomSchedule.Location = New System.Drawing.Point(56, 104)
        Me.cmdCustomSchedule.Name = aj_44.aj_227("aj_2649")
        Me.cmdCustomSchedule.Size = New System.Drawing.Size(152, 24)
        Me.cmdCustomSchedule.TabIndex = 4
        Me.cmdCustomSchedule.Text = aj_44.aj_227("aj_2650")
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(184, 24)
        Me.Label9.Name = aj_44.aj_227("aj_212")
        Me.Label9.Size = New System.Drawing.Size(48, 16)
        Me.Label9.TabIndex = 3
        Me.Label9.Text = aj_44.aj_227("aj_2651")
        '
        'numRepeat
        '
        Me.numRepeat.Location = New System.Drawing.Point(112, 20)
        Me.numRepeat.Maximum = New Decimal(New Integer() {1440, 0, 0, 0})
        Me.numRepeat.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numRepeat.Name = aj_44.aj_227("aj_2652")
        Me.numRepeat.Size = New System.Drawing.Size(72, 20)
        Me.numRepeat.TabIndex = 2
        Me.numRepeat.Value = New Decimal(New Integer() {60, 0, 0, 0})
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(16, 24)
        Me.Label8.Name = aj_44.aj_227("aj_228")
        Me.Label8.Size = New System.Drawing.Size(80, 16)
        Me.Label8.TabIndex = 0
        Me.Label8.Text = aj_44.aj_227("aj_2653")
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.AddRange(New System.Windows.Forms.Control() {Me.dtEndDate, Me.cbRepeat, Me.Label7, Me.dtStartDate})
        Me.GroupBox1.Location = New System.Drawing.Point(16, 16)
        Me.GroupBox1.Name = aj_44.aj_227("aj_177")
        Me.GroupBox1.Size = New System.Drawing.Size(200, 136)
        Me.GroupBox1.TabIndex = 4
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = aj_44.aj_227("aj_2654")
        '
        'dtEndDate
        '
        Me.dtEndDate.CustomFormat = aj_44.aj_227("aj_2655")
        Me.dtEndDate.Enabled = False
        Me.dtEndDate.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtEndDate.Location = New System.Drawing.Point(16, 104)
        Me.dtEndDate.Name = aj_44.aj_227("aj_1185")
        Me.dtEndDate.ShowUpDown = True
        Me.dtEndDate.Size = New System.Drawing.Size(152, 20)
        Me.dtEndDate.TabIndex = 6
        '
        'cbRepeat
        '
        Me.cbRepeat.Checked = True
        Me.cbRepeat.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbRepeat.Location = New System.Drawing.Point(16, 80)
        Me.cbRepeat.Name = aj_44.aj_227("aj_2656")
        Me.cbRepeat.Size = New System.Drawing.Size(144, 16)
        Me.cbRepeat.TabIndex = 5
        Me.cbRepeat.Text = aj_44.aj_227("aj_2657")
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(16, 56)
        Me.Label7.Name = aj_44.aj_227("aj_231")
        Me.Label7.Size = New System.Drawing.Size(56, 16)
        Me.Label7.TabIndex = 4
        Me.Label7.Text = aj_44.aj_227("aj_2658")
        '
        'dtStartDate
        '
        Me.dtStartDate.CustomFormat = aj_44.aj_227("aj_2655")
        Me.dtStartDate.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtStartDate.Location = New System.Drawing.Point(16, 24)
        Me.dtStartDate.Name = aj_44.aj_227("aj_1188")
        Me.dtStartDate.ShowUpDown = True
        Me.dtStartDate.Size = New System.Drawing.Size(152, 20)
        Me.dtStartDate.TabIndex = 3
        '
        'tabNotifications
        '
        Me.tabNotifications.Controls.AddRange(New System.Windows.Forms.Control() {Me.txtWingding, Me.lvNotify, Me.lvContacts, Me.Label6, Me.Label5, Me.cmdRemove, Me.cmdAdd})
        Me.tabNotifications.Location = New System.Drawing.Point(4, 22)
        Me.tabNotifications.Name = aj_44.aj_227("aj_2659")
        Me.tabNotifications.Size = New System.Drawing.Size(560, 174)
        Me.tabNotifications.TabIndex = 1
        Me.tabNotifications.Text = aj_44.aj_227("aj_2660")
        Me.tabNotifications.ToolTipText = aj_44.aj_227("aj_2661")
        '
        'txtWingding
        '
        Me.txtWingding.Font = New System.Drawing.Font(aj_44.aj_227("aj_2662"), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.txtWingding.Location = New System.Drawing.Point(240, 0)
        Me.txtWingding.Name = aj_44.aj_227("aj_2663")
        Me.txtWingding.Size = New System.Drawing.Size(96, 20)
        Me.txtWingding.TabIndex = 10
        Me.txtWingding.Text = aj_44.aj_227("aj_23")
        Me.txtWingding.Visible = False
        '
        'lvNotify
        '
        Me.lvNotify.FullRowSelect = True
        Me.lvNotify.GridLines = True
        Me.lvNotify.Location = New System.Drawing.Point(8, 24)
        Me.lvNotify.Name = aj_44.aj_227("aj_2664")
        Me.lvNotify.Size = New System.Drawing.Size(360, 136)
        Me.lvNotify.TabIndex = 9
        '
        'lvContacts
        '
        Me.lvContacts.Location = New System.Drawing.Point(424, 24)
        Me.lvContacts.Name = aj_44.aj_227("aj_2665")
        Me.lvContacts.Size = New System.Drawing.Size(128, 136)
        Me.lvContacts.TabIndex = 8
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(416, 8)
        Me.Label6.Name = aj_44.aj_227("aj_194")
        Me.Label6.Size = New System.Drawing.Size(80, 16)
        Me.Label6.TabIndex = 7
        Me.Label6.Text = aj_44.aj_227("aj_2666")
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(0, 8)
        Me.Label5.Name = aj_44.aj_227("aj_196")
        Me.Label5.Size = New System.Drawing.Size(120, 16)
        Me.Label5.TabIndex = 6
        Me.Label5.Text = aj_44.aj_227("aj_2667")
        '
        'cmdRemove
        '
        Me.cmdRemove.Location = New System.Drawing.Point(376, 96)
        Me.cmdRemove.Name = aj_44.aj_227("aj_1173")
        Me.cmdRemove.Size = New System.Drawing.Size(40, 24)
        Me.cmdRemove.TabIndex = 4
        Me.cmdRemove.Text = aj_44.aj_227("aj_1176")
        '
        'cmdAdd
        '
        Me.cmdAdd.Location = New System.Drawing.Point(376, 64)
        Me.cmdAdd.Name = aj_44.aj_227("aj_1175")
        Me.cmdAdd.Size = New System.Drawing.Size(40, 24)
        Me.cmdAdd.TabIndex = 3
        Me.cmdAdd.Text = aj_44.aj_227("aj_1174")
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(480, 224)
        Me.cmdCancel.Name = aj_44.aj_227("aj_245")
        Me.cmdCancel.TabIndex = 71
        Me.cmdCancel.Text = aj_44.aj_227("aj_1058")
        '
        'cmdApply
        '
        Me.cmdApply.Location = New System.Drawing.Point(392, 224)
        Me.cmdApply.Name = aj_44.aj_227("aj_1059")
        Me.cmdApply.TabIndex = 70
        Me.cmdApply.Text = aj_44.aj_227("aj_1060")
        '
        'cmdSave
        '
        Me.cmdSave.Location = New System.Drawing.Point(304, 224)
        Me.cmdSave.Name = aj_44.aj_227("aj_1061")
        Me.cmdSave.TabIndex = 69
        Me.cmdSave.Text = aj_44.aj_227("aj_1062")
        '
        'cmdTest
        '
        Me.cmdTest.Location = New System.Drawing.Point(48, 224)
        Me.cmdTest.Name = aj_44.aj_227("aj_2668")
        Me.cmdTest.TabIndex = 72
        Me.cmdTest.Text = aj_44.aj_227("aj_2669")
        '
        'Aj_2524
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(586, 266)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.cmdTest, Me.cmdCancel, Me.cmdApply, Me.cmdSave, Me.TabControl1})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = aj_44.aj_227("aj_2670")
        Me.ShowInTaskbar = False
        Me.Tag = aj_44.aj_227("aj_2670")
        Me.Text = aj_44.aj_227("aj_2671")
        Me.TabControl1.ResumeLayout(False)
        Me.tabGeneral.ResumeLayout(False)
        CType(Me.numAttempts, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numTimeOut, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabParm.ResumeLayout(False)
        Me.pnlPing.ResumeLayout(False)
        Me.pnlPOP3.ResumeLayout(False)
        Me.pnlSMTP.ResumeLayout(False)
        Me.pnlDefault.ResumeLayout(False)
        Me.pnlFTP.ResumeLayout(False)
        Me.pnlHTTP.ResumeLayout(False)
        Me.tabSchedule.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        CType(Me.numRepeat, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.tabNotifications.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
	Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
	Friend WithEvents tabGeneral As System.Windows.Forms.TabPage
	Friend WithEvents tabNotifications As System.Windows.Forms.TabPage
	Friend WithEvents tabSchedule As System.Windows.Forms.TabPage
	Friend WithEvents cmdCancel As System.Windows.Forms.Button
	Friend WithEvents cmdApply As System.Windows.Forms.Button
	Friend WithEvents cmdSave As System.Windows.Forms.Button
	Friend WithEvents cmdTest As System.Windows.Forms.Button
	Friend WithEvents Label1 As System.Windows.Forms.Label
	Friend WithEvents cmbServer As System.Windows.Forms.ComboBox
	Friend WithEvents Label2 As System.Windows.Forms.Label
	Friend WithEvents Label4 As System.Windows.Forms.Label
	Friend WithEvents txtComments As System.Windows.Forms.TextBox
	Friend WithEvents cmdAdd As System.Windows.Forms.Button
	Friend WithEvents cmdRemove As System.Windows.Forms.Button
	Friend WithEvents Label5 As System.Windows.Forms.Label
	Friend WithEvents Label6 As System.Windows.Forms.Label
	Friend WithEvents dtStartDate As System.Windows.Forms.DateTimePicker
	Friend WithEvents Label7 As System.Windows.Forms.Label
	Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
	Friend WithEvents Label8 As System.Windows.Forms.Label
	Friend WithEvents Label9 As System.Windows.Forms.Label
	Friend WithEvents Label10 As System.Windows.Forms.Label
	Friend WithEvents cmbProtocol As System.Windows.Forms.ComboBox
	Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
	Friend WithEvents cmdCustomSchedule As System.Windows.Forms.Button
	Friend WithEvents numRepeat As System.Windows.Forms.NumericUpDown
	Friend WithEvents dtEndDate As System.Windows.Forms.DateTimePicker
	Friend WithEvents cbRepeat As System.Windows.Forms.CheckBox
	Friend WithEvents lvNotify As System.Windows.Forms.ListView
	Friend WithEvents lvContacts As System.Windows.Forms.ListView
	Friend WithEvents txtWingding As System.Windows.Forms.TextBox
	Friend WithEvents numTimeOut As System.Windows.Forms.NumericUpDown
	Friend WithEvents numAttempts As System.Windows.Forms.NumericUpDown
	Friend WithEvents tabParm As System.Windows.Forms.TabPage
	Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
	Friend WithEvents pnlDefault As System.Windows.Forms.Panel
	Friend WithEvents Label12 As System.Windows.Forms.Label
	Friend WithEvents Label14 As System.Windows.Forms.Label
	Friend WithEvents Label15 As System.Windows.Forms.Label
	Friend WithEvents txtSMTPLogonID As System.Windows.Forms.TextBox
	Friend WithEvents txtSMTPPassword As System.Windows.Forms.TextBox
	Friend WithEvents txtSMTPPort As System.Windows.Forms.TextBox
	Friend WithEvents pnlSMTP As System.Windows.Forms.Panel
	Friend WithEvents txtPOP3Port As System.Windows.Forms.TextBox
	Friend WithEvents Label21 As System.Windows.Forms.Label
	Friend WithEvents txtSMTPMsg As System.Windows.Forms.TextBox
	Friend WithEvents txtSMTPToAddress As System.Windows.Forms.TextBox
	Friend WithEvents Label17 As System.Windows.Forms.Label
	Friend WithEvents Label16 As System.Windows.Forms.Label
	Friend WithEvents pnlPOP3 As System.Windows.Forms.Panel
	Friend WithEvents Label20 As System.Windows.Forms.Label
	Friend WithEvents Label19 As System.Windows.Forms.Label
	Friend WithEvents txtPOP3LogonID As System.Windows.Forms.TextBox
	Friend WithEvents txtPOP3Password As System.Windows.Forms.TextBox
	Friend WithEvents Label24 As System.Windows.Forms.Label
	Friend WithEvents Label23 As System.Windows.Forms.Label
	Friend WithEvents txtFTPLogonID As System.Windows.Forms.TextBox
	Friend WithEvents txtFTPPassword As System.Windows.Forms.TextBox
	Friend WithEvents Label22 As System.Windows.Forms.Label
	Friend WithEvents txtFTPPort As System.Windows.Forms.TextBox
	Friend WithEvents pnlFTP As System.Windows.Forms.Panel
	Friend WithEvents txtHTTPPort As System.Windows.Forms.TextBox
	Friend WithEvents Label27 As System.Windows.Forms.Label
	Friend WithEvents txtHTTPPassword As System.Windows.Forms.TextBox
	Friend WithEvents txtHTTPLogonID As System.Windows.Forms.TextBox
	Friend WithEvents txtHTTPPage As System.Windows.Forms.TextBox
	Friend WithEvents Label26 As System.Windows.Forms.Label
	Friend WithEvents Label25 As System.Windows.Forms.Label
	Friend WithEvents Label18 As System.Windows.Forms.Label
	Friend WithEvents pnlHTTP As System.Windows.Forms.Panel
	Friend WithEvents Label28 As System.Windows.Forms.Label
	Friend WithEvents txtHTTPMaxReturn As System.Windows.Forms.TextBox
	Friend WithEvents Label29 As System.Windows.Forms.Label
	Friend WithEvents txtTestName As System.Windows.Forms.TextBox
	Friend WithEvents Label11 As System.Windows.Forms.Label
	Friend WithEvents Label30 As System.Windows.Forms.Label
	Friend WithEvents cmbSchedule As System.Windows.Forms.ComboBox
	Friend WithEvents cmbFTPFirewall As System.Windows.Forms.ComboBox
	Friend WithEvents Label31 As System.Windows.Forms.Label
	Friend WithEvents cmbProxyName As System.Windows.Forms.ComboBox
	Friend WithEvents lblAttempts As System.Windows.Forms.Label
	Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
	Friend WithEvents pnlPing As System.Windows.Forms.Panel
	Friend WithEvents chkAnon As System.Windows.Forms.CheckBox
	Friend WithEvents lblTimeOut As System.Windows.Forms.Label
#End Region
End Class
