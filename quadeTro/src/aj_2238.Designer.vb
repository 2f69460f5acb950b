Partial Public Class Aj_2238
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
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents lblKey As System.Windows.Forms.Label
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents txtCompany As System.Windows.Forms.TextBox
    Friend WithEvents txtAddr1 As System.Windows.Forms.TextBox
    Friend WithEvents txtAddr2 As System.Windows.Forms.TextBox
    Friend WithEvents txtCity As System.Windows.Forms.TextBox
    Friend WithEvents txtReg As System.Windows.Forms.TextBox
    Friend WithEvents cmdSave As System.Windows.Forms.Button
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents txtemail As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents cmdPrint As System.Windows.Forms.Button
    Friend WithEvents PrintDialog1 As System.Windows.Forms.PrintDialog
    Friend WithEvents cmdemail As System.Windows.Forms.Button
    Friend WithEvents txtZip As System.Windows.Forms.TextBox
    Friend WithEvents txtState As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents cmdInternet As System.Windows.Forms.Button
    Friend WithEvents lblreg As System.Windows.Forms.Label
    Friend WithEvents PrintPreviewControl1 As System.Windows.Forms.PrintPreviewControl
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.txtemail = New System.Windows.Forms.TextBox
        Me.txtReg = New System.Windows.Forms.TextBox
        Me.lblreg = New System.Windows.Forms.Label
        Me.txtZip = New System.Windows.Forms.TextBox
        Me.txtState = New System.Windows.Forms.TextBox
        Me.txtCity = New System.Windows.Forms.TextBox
        Me.txtAddr2 = New System.Windows.Forms.TextBox
        Me.txtAddr1 = New System.Windows.Forms.TextBox
        Me.txtCompany = New System.Windows.Forms.TextBox
        Me.txtName = New System.Windows.Forms.TextBox
        Me.lblKey = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.cmdSave = New System.Windows.Forms.Button
        Me.cmdClose = New System.Windows.Forms.Button
        Me.cmdPrint = New System.Windows.Forms.Button
        Me.cmdemail = New System.Windows.Forms.Button
        Me.PrintDialog1 = New System.Windows.Forms.PrintDialog
        Me.cmdInternet = New System.Windows.Forms.Button
        Me.PrintPreviewControl1 = New System.Windows.Forms.PrintPreviewControl
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label10, Me.txtemail, Me.txtReg, Me.lblreg, Me.txtZip, Me.txtState, Me.txtCity, Me.txtAddr2, Me.txtAddr1, Me.txtCompany, Me.txtName, Me.lblKey, Me.Label8, Me.Label7, Me.Label6, Me.Label5, Me.Label4, Me.Label3, Me.Label2, Me.Label1})
        Me.GroupBox1.Location = New System.Drawing.Point(16, 16)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(488, 256)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Scout Registration"
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(24, 152)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(64, 16)
        Me.Label10.TabIndex = 26
        Me.Label10.Text = "Email:"
        '
        'txtemail
        '
        Me.txtemail.Location = New System.Drawing.Point(104, 144)
        Me.txtemail.MaxLength = 255
        Me.txtemail.Name = "txtemail"
        Me.txtemail.Size = New System.Drawing.Size(352, 20)
        Me.txtemail.TabIndex = 7
        Me.txtemail.Text = ""
        '
        'txtReg
        '
        Me.txtReg.Location = New System.Drawing.Point(104, 216)
        Me.txtReg.MaxLength = 255
        Me.txtReg.Name = "txtReg"
        Me.txtReg.Size = New System.Drawing.Size(352, 20)
        Me.txtReg.TabIndex = 8
        Me.txtReg.Text = ""
        '
        'lblreg
        '
        Me.lblreg.Location = New System.Drawing.Point(24, 208)
        Me.lblreg.Name = "lblreg"
        Me.lblreg.Size = New System.Drawing.Size(80, 32)
        Me.lblreg.TabIndex = 23
        Me.lblreg.Text = "Registration Key:"
        '
        'txtZip
        '
        Me.txtZip.Location = New System.Drawing.Point(392, 120)
        Me.txtZip.MaxLength = 10
        Me.txtZip.Name = "txtZip"
        Me.txtZip.Size = New System.Drawing.Size(64, 20)
        Me.txtZip.TabIndex = 6
        Me.txtZip.Text = ""
        '
        'txtState
        '
        Me.txtState.Location = New System.Drawing.Point(304, 120)
        Me.txtState.MaxLength = 2
        Me.txtState.Name = "txtState"
        Me.txtState.Size = New System.Drawing.Size(36, 20)
        Me.txtState.TabIndex = 5
        Me.txtState.Text = ""
        '
        'txtCity
        '
        Me.txtCity.Location = New System.Drawing.Point(104, 120)
        Me.txtCity.MaxLength = 50
        Me.txtCity.Name = "txtCity"
        Me.txtCity.Size = New System.Drawing.Size(160, 20)
        Me.txtCity.TabIndex = 4
        Me.txtCity.Text = ""
        '
        'txtAddr2
        '
        Me.txtAddr2.Location = New System.Drawing.Point(104, 96)
        Me.txtAddr2.MaxLength = 255
        Me.txtAddr2.Name = "txtAddr2"
        Me.txtAddr2.Size = New System.Drawing.Size(352, 20)
        Me.txtAddr2.TabIndex = 3
        Me.txtAddr2.Text = ""
        '
        'txtAddr1
        '
        Me.txtAddr1.Location = New System.Drawing.Point(104, 72)
        Me.txtAddr1.MaxLength = 255
        Me.txtAddr1.Name = "txtAddr1"
        Me.txtAddr1.Size = New System.Drawing.Size(352, 20)
        Me.txtAddr1.TabIndex = 2
        Me.txtAddr1.Text = ""
        '
        'txtCompany
        '
        Me.txtCompany.Location = New System.Drawing.Point(104, 48)
        Me.txtCompany.MaxLength = 255
        Me.txtCompany.Name = "txtCompany"
        Me.txtCompany.Size = New System.Drawing.Size(352, 20)
        Me.txtCompany.TabIndex = 1
        Me.txtCompany.Text = ""
        '
        'txtName
        '
        Me.txtName.Location = New System.Drawing.Point(104, 24)
        Me.txtName.MaxLength = 255
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(352, 20)
        Me.txtName.TabIndex = 0
        Me.txtName.Text = ""
        '
        'lblKey
        '
        Me.lblKey.Location = New System.Drawing.Point(96, 184)
        Me.lblKey.Name = "lblKey"
        Me.lblKey.Size = New System.Drawing.Size(360, 16)
        Me.lblKey.TabIndex = 15
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(24, 184)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(40, 16)
        Me.Label8.TabIndex = 14
        Me.Label8.Text = "Key:"
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(344, 128)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(40, 16)
        Me.Label7.TabIndex = 13
        Me.Label7.Text = "Zip:"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(272, 128)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(24, 16)
        Me.Label6.TabIndex = 12
        Me.Label6.Text = "St:"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(24, 128)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(64, 16)
        Me.Label5.TabIndex = 11
        Me.Label5.Text = "City:"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(24, 104)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(64, 16)
        Me.Label4.TabIndex = 10
        Me.Label4.Text = "Address 2:"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(24, 80)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(64, 16)
        Me.Label3.TabIndex = 9
        Me.Label3.Text = "Address 1:"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(24, 56)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(64, 16)
        Me.Label2.TabIndex = 8
        Me.Label2.Text = "Company"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(24, 32)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(64, 16)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "Name:"
        '
        'cmdSave
        '
        Me.cmdSave.Location = New System.Drawing.Point(360, 280)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(64, 24)
        Me.cmdSave.TabIndex = 3
        Me.cmdSave.Text = "Save"
        '
        'cmdClose
        '
        Me.cmdClose.Location = New System.Drawing.Point(440, 280)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(64, 24)
        Me.cmdClose.TabIndex = 4
        Me.cmdClose.Text = "Close"
        '
        'cmdPrint
        '
        Me.cmdPrint.Location = New System.Drawing.Point(280, 280)
        Me.cmdPrint.Name = "cmdPrint"
        Me.cmdPrint.Size = New System.Drawing.Size(64, 24)
        Me.cmdPrint.TabIndex = 2
        Me.cmdPrint.Text = "Print"
        '
        'cmdemail
        '
        Me.cmdemail.Location = New System.Drawing.Point(200, 280)
        Me.cmdemail.Name = "cmdemail"
        Me.cmdemail.Size = New System.Drawing.Size(64, 24)
        Me.cmdemail.TabIndex = 1
        Me.cmdemail.Text = "e-mail"
        '
        'cmdInternet
        '
        Me.cmdInternet.Location = New System.Drawing.Point(120, 280)
        Me.cmdInternet.Name = "cmdInternet"
        Me.cmdInternet.Size = New System.Drawing.Size(64, 24)
        Me.cmdInternet.TabIndex = 5
        Me.cmdInternet.Text = "Internet"
        '
        'PrintPreviewControl1
        '
        Me.PrintPreviewControl1.AutoZoom = False
        Me.PrintPreviewControl1.Name = "PrintPreviewControl1"
        Me.PrintPreviewControl1.Size = New System.Drawing.Size(100, 100)
        Me.PrintPreviewControl1.TabIndex = 6
        Me.PrintPreviewControl1.Visible = False
        Me.PrintPreviewControl1.Zoom = 0.30000001192092896
        '
        'Aj_2238
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(528, 312)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.PrintPreviewControl1, Me.cmdInternet, Me.cmdemail, Me.cmdPrint, Me.cmdClose, Me.cmdSave, Me.GroupBox1})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Aj_2238"
        Me.ShowInTaskbar = False
        Me.Tag = "618"
        Me.Text = "Registration Information"
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
