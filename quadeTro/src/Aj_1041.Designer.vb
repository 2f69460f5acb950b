Partial Class Aj_1041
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
    Friend WithEvents txtCity As System.Windows.Forms.TextBox
    Friend WithEvents txtPager3 As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtZip As System.Windows.Forms.TextBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents txtPager2 As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents txtcName As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents txtemail1 As System.Windows.Forms.TextBox
    Friend WithEvents cmdSave As System.Windows.Forms.Button
    Friend WithEvents cmdApply As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents txtOrg As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtState As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents cmbPrefContact As System.Windows.Forms.ComboBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txtHPhone As System.Windows.Forms.TextBox
    Friend WithEvents txtemail2 As System.Windows.Forms.TextBox
    Friend WithEvents txtWPhone As System.Windows.Forms.TextBox
    Friend WithEvents txtAddr1 As System.Windows.Forms.TextBox
    Friend WithEvents txtMobile As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtAddr2 As System.Windows.Forms.TextBox
    Friend WithEvents txtPager1 As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Label16 = New System.Windows.Forms.Label
        Me.txtemail2 = New System.Windows.Forms.TextBox
        Me.txtPager3 = New System.Windows.Forms.TextBox
        Me.txtPager2 = New System.Windows.Forms.TextBox
        Me.Label15 = New System.Windows.Forms.Label
        Me.Label14 = New System.Windows.Forms.Label
        Me.Label13 = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.cmbPrefContact = New System.Windows.Forms.ComboBox
        Me.txtcName = New System.Windows.Forms.TextBox
        Me.txtemail1 = New System.Windows.Forms.TextBox
        Me.txtPager1 = New System.Windows.Forms.TextBox
        Me.txtMobile = New System.Windows.Forms.TextBox
        Me.txtWPhone = New System.Windows.Forms.TextBox
        Me.txtHPhone = New System.Windows.Forms.TextBox
        Me.txtZip = New System.Windows.Forms.TextBox
        Me.txtState = New System.Windows.Forms.TextBox
        Me.txtCity = New System.Windows.Forms.TextBox
        Me.txtAddr2 = New System.Windows.Forms.TextBox
        Me.txtAddr1 = New System.Windows.Forms.TextBox
        Me.txtOrg = New System.Windows.Forms.TextBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdApply = New System.Windows.Forms.Button
        Me.cmdSave = New System.Windows.Forms.Button
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label16, Me.txtemail2, Me.txtPager3, Me.txtPager2, Me.Label15, Me.Label14, Me.Label13, Me.Label12, Me.Label11, Me.Label10, Me.cmbPrefContact, Me.txtcName, Me.txtemail1, Me.txtPager1, Me.txtMobile, Me.txtWPhone, Me.txtHPhone, Me.txtZip, Me.txtState, Me.txtCity, Me.txtAddr2, Me.txtAddr1, Me.txtOrg, Me.Label9, Me.Label8, Me.Label7, Me.Label6, Me.Label5, Me.Label4, Me.Label3, Me.Label2, Me.Label1})
        Me.GroupBox1.Location = New System.Drawing.Point(8, 16)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(624, 280)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        '
        'Label16
        '
        Me.Label16.Location = New System.Drawing.Point(26, 208)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(64, 16)
        Me.Label16.TabIndex = 72
        Me.Label16.Text = "Email 2:"
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtemail2
        '
        Me.txtemail2.Location = New System.Drawing.Point(98, 208)
        Me.txtemail2.MaxLength = 255
        Me.txtemail2.Name = "txtemail2"
        Me.txtemail2.Size = New System.Drawing.Size(280, 20)
        Me.txtemail2.TabIndex = 9
        Me.txtemail2.Text = ""
        '
        'txtPager3
        '
        Me.txtPager3.Location = New System.Drawing.Point(498, 176)
        Me.txtPager3.MaxLength = 20
        Me.txtPager3.Name = "txtPager3"
        Me.txtPager3.TabIndex = 15
        Me.txtPager3.Text = ""
        '
        'txtPager2
        '
        Me.txtPager2.Location = New System.Drawing.Point(498, 144)
        Me.txtPager2.MaxLength = 20
        Me.txtPager2.Name = "txtPager2"
        Me.txtPager2.TabIndex = 14
        Me.txtPager2.Text = ""
        '
        'Label15
        '
        Me.Label15.Location = New System.Drawing.Point(410, 176)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(80, 16)
        Me.Label15.TabIndex = 71
        Me.Label15.Text = "Pager 3:"
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label14
        '
        Me.Label14.Location = New System.Drawing.Point(410, 144)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(80, 16)
        Me.Label14.TabIndex = 70
        Me.Label14.Text = "Pager 2:"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label13
        '
        Me.Label13.Location = New System.Drawing.Point(410, 112)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(80, 16)
        Me.Label13.TabIndex = 69
        Me.Label13.Text = "Pager 1:"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(410, 80)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(80, 16)
        Me.Label12.TabIndex = 68
        Me.Label12.Text = "Mobile Phone:"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(410, 48)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(80, 16)
        Me.Label11.TabIndex = 67
        Me.Label11.Text = "Work Phone:"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(410, 16)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(80, 16)
        Me.Label10.TabIndex = 66
        Me.Label10.Text = "Home Phone:"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cmbPrefContact
        '
        Me.cmbPrefContact.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPrefContact.Location = New System.Drawing.Point(178, 240)
        Me.cmbPrefContact.MaxLength = 50
        Me.cmbPrefContact.Name = "cmbPrefContact"
        Me.cmbPrefContact.Size = New System.Drawing.Size(200, 21)
        Me.cmbPrefContact.TabIndex = 16
        '
        'txtcName
        '
        Me.txtcName.Location = New System.Drawing.Point(98, 16)
        Me.txtcName.MaxLength = 50
        Me.txtcName.Name = "txtcName"
        Me.txtcName.Size = New System.Drawing.Size(278, 20)
        Me.txtcName.TabIndex = 0
        Me.txtcName.Text = ""
        '
        'txtemail1
        '
        Me.txtemail1.Location = New System.Drawing.Point(98, 176)
        Me.txtemail1.MaxLength = 255
        Me.txtemail1.Name = "txtemail1"
        Me.txtemail1.Size = New System.Drawing.Size(280, 20)
        Me.txtemail1.TabIndex = 7
        Me.txtemail1.Text = ""
        '
        'txtPager1
        '
        Me.txtPager1.Location = New System.Drawing.Point(498, 112)
        Me.txtPager1.MaxLength = 20
        Me.txtPager1.Name = "txtPager1"
        Me.txtPager1.TabIndex = 13
        Me.txtPager1.Text = ""
        '
        'txtMobile
        '
        Me.txtMobile.Location = New System.Drawing.Point(498, 80)
        Me.txtMobile.MaxLength = 20
        Me.txtMobile.Name = "txtMobile"
        Me.txtMobile.TabIndex = 12
        Me.txtMobile.Text = ""
        '
        'txtWPhone
        '
        Me.txtWPhone.Location = New System.Drawing.Point(498, 48)
        Me.txtWPhone.MaxLength = 20
        Me.txtWPhone.Name = "txtWPhone"
        Me.txtWPhone.TabIndex = 11
        Me.txtWPhone.Text = ""
        '
        'txtHPhone
        '
        Me.txtHPhone.Location = New System.Drawing.Point(498, 16)
        Me.txtHPhone.MaxLength = 20
        Me.txtHPhone.Name = "txtHPhone"
        Me.txtHPhone.TabIndex = 10
        Me.txtHPhone.Text = ""
        '
        'txtZip
        '
        Me.txtZip.Location = New System.Drawing.Point(338, 144)
        Me.txtZip.MaxLength = 10
        Me.txtZip.Name = "txtZip"
        Me.txtZip.Size = New System.Drawing.Size(64, 20)
        Me.txtZip.TabIndex = 6
        Me.txtZip.Text = ""
        '
        'txtState
        '
        Me.txtState.Location = New System.Drawing.Point(266, 144)
        Me.txtState.MaxLength = 2
        Me.txtState.Name = "txtState"
        Me.txtState.Size = New System.Drawing.Size(32, 20)
        Me.txtState.TabIndex = 5
        Me.txtState.Text = ""
        '
        'txtCity
        '
        Me.txtCity.Location = New System.Drawing.Point(98, 144)
        Me.txtCity.MaxLength = 50
        Me.txtCity.Name = "txtCity"
        Me.txtCity.TabIndex = 4
        Me.txtCity.Text = ""
        '
        'txtAddr2
        '
        Me.txtAddr2.Location = New System.Drawing.Point(98, 112)
        Me.txtAddr2.MaxLength = 50
        Me.txtAddr2.Name = "txtAddr2"
        Me.txtAddr2.Size = New System.Drawing.Size(280, 20)
        Me.txtAddr2.TabIndex = 3
        Me.txtAddr2.Text = ""
        '
        'txtAddr1
        '
        Me.txtAddr1.Location = New System.Drawing.Point(98, 80)
        Me.txtAddr1.MaxLength = 50
        Me.txtAddr1.Name = "txtAddr1"
        Me.txtAddr1.Size = New System.Drawing.Size(280, 20)
        Me.txtAddr1.TabIndex = 2
        Me.txtAddr1.Text = ""
        '
        'txtOrg
        '
        Me.txtOrg.Location = New System.Drawing.Point(98, 48)
        Me.txtOrg.MaxLength = 50
        Me.txtOrg.Name = "txtOrg"
        Me.txtOrg.Size = New System.Drawing.Size(280, 20)
        Me.txtOrg.TabIndex = 1
        Me.txtOrg.Text = ""
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(26, 144)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(64, 16)
        Me.Label9.TabIndex = 52
        Me.Label9.Text = "City:"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(218, 144)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(48, 16)
        Me.Label8.TabIndex = 51
        Me.Label8.Text = "State:"
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(26, 176)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(64, 16)
        Me.Label7.TabIndex = 49
        Me.Label7.Text = "Email 1:"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(26, 80)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(64, 16)
        Me.Label6.TabIndex = 46
        Me.Label6.Text = "Address 1:"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(314, 144)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(40, 16)
        Me.Label5.TabIndex = 44
        Me.Label5.Text = "Zip:"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(26, 240)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(144, 16)
        Me.Label4.TabIndex = 43
        Me.Label4.Text = "Preferred Contact Method:"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(26, 112)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(64, 16)
        Me.Label3.TabIndex = 40
        Me.Label3.Text = "Address 2:"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(26, 48)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(80, 16)
        Me.Label2.TabIndex = 39
        Me.Label2.Text = "Organization:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(26, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(64, 16)
        Me.Label1.TabIndex = 37
        Me.Label1.Text = "Name:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(552, 312)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.TabIndex = 18
        Me.cmdCancel.Text = "Cancel"
        '
        'cmdApply
        '
        Me.cmdApply.Location = New System.Drawing.Point(464, 312)
        Me.cmdApply.Name = "cmdApply"
        Me.cmdApply.TabIndex = 7
        Me.cmdApply.Text = "Apply"
        '
        'cmdSave
        '
        Me.cmdSave.Location = New System.Drawing.Point(376, 312)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.TabIndex = 1
        Me.cmdSave.Text = "Save"
        '
        'Aj_1041
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(642, 348)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.cmdCancel, Me.cmdApply, Me.cmdSave, Me.GroupBox1})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Aj_1041"
        Me.ShowInTaskbar = False
        Me.Tag = "Aj_1041"
        Me.Text = "Add/Modify Contact"
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
