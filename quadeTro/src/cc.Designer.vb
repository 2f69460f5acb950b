Partial Class cc
#Region "Windows Form Designer generated code "
	'Form overrides dispose to clean up the component list.
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub

	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents txtAddr1 As System.Windows.Forms.TextBox
    Friend WithEvents txtAddr2 As System.Windows.Forms.TextBox
    Friend WithEvents txtCity As System.Windows.Forms.TextBox
    Friend WithEvents txtCountry As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents radioMC As System.Windows.Forms.RadioButton
    Friend WithEvents radioVISA As System.Windows.Forms.RadioButton
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents cmbMonth As System.Windows.Forms.ComboBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents txtCopies As System.Windows.Forms.TextBox
    Friend WithEvents lblSub As System.Windows.Forms.Label
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents txtSt As System.Windows.Forms.TextBox
    Friend WithEvents txtZip As System.Windows.Forms.TextBox
    Friend WithEvents txtcc As System.Windows.Forms.TextBox
    Friend WithEvents cmbYear As System.Windows.Forms.ComboBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents txtPhone As System.Windows.Forms.TextBox

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.txtPhone = New System.Windows.Forms.TextBox
        Me.Label14 = New System.Windows.Forms.Label
        Me.txtCountry = New System.Windows.Forms.TextBox
        Me.txtZip = New System.Windows.Forms.TextBox
        Me.txtSt = New System.Windows.Forms.TextBox
        Me.Label13 = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.txtCity = New System.Windows.Forms.TextBox
        Me.txtAddr2 = New System.Windows.Forms.TextBox
        Me.txtAddr1 = New System.Windows.Forms.TextBox
        Me.txtName = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.cmbYear = New System.Windows.Forms.ComboBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.cmbMonth = New System.Windows.Forms.ComboBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.txtcc = New System.Windows.Forms.TextBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.radioVISA = New System.Windows.Forms.RadioButton
        Me.radioMC = New System.Windows.Forms.RadioButton
        Me.Label10 = New System.Windows.Forms.Label
        Me.txtCopies = New System.Windows.Forms.TextBox
        Me.lblSub = New System.Windows.Forms.Label
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.Label11 = New System.Windows.Forms.Label
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.AddRange(New System.Windows.Forms.Control() {Me.txtPhone, Me.Label14, Me.txtCountry, Me.txtZip, Me.txtSt, Me.Label13, Me.Label12, Me.txtCity, Me.txtAddr2, Me.txtAddr1, Me.txtName, Me.Label6, Me.Label5, Me.Label4, Me.Label3, Me.Label2})
        Me.GroupBox1.Location = New System.Drawing.Point(16, 40)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(336, 144)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Billing Address"
        '
        'txtPhone
        '
        Me.txtPhone.Location = New System.Drawing.Point(112, 116)
        Me.txtPhone.MaxLength = 20
        Me.txtPhone.Name = "txtPhone"
        Me.txtPhone.Size = New System.Drawing.Size(144, 20)
        Me.txtPhone.TabIndex = 13
        Me.txtPhone.Text = ""
        '
        'Label14
        '
        Me.Label14.Location = New System.Drawing.Point(16, 116)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(72, 16)
        Me.Label14.TabIndex = 12
        Me.Label14.Text = "Phone #"
        '
        'txtCountry
        '
        Me.txtCountry.Location = New System.Drawing.Point(264, 96)
        Me.txtCountry.MaxLength = 255
        Me.txtCountry.Name = "txtCountry"
        Me.txtCountry.Size = New System.Drawing.Size(56, 20)
        Me.txtCountry.TabIndex = 11
        Me.txtCountry.Text = "USA"
        '
        'txtZip
        '
        Me.txtZip.Location = New System.Drawing.Point(160, 96)
        Me.txtZip.MaxLength = 10
        Me.txtZip.Name = "txtZip"
        Me.txtZip.Size = New System.Drawing.Size(48, 20)
        Me.txtZip.TabIndex = 10
        Me.txtZip.Text = ""
        '
        'txtSt
        '
        Me.txtSt.Location = New System.Drawing.Point(112, 96)
        Me.txtSt.MaxLength = 2
        Me.txtSt.Name = "txtSt"
        Me.txtSt.Size = New System.Drawing.Size(24, 20)
        Me.txtSt.TabIndex = 9
        Me.txtSt.Text = ""
        '
        'Label13
        '
        Me.Label13.Location = New System.Drawing.Point(136, 96)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(32, 16)
        Me.Label13.TabIndex = 11
        Me.Label13.Text = "Zip"
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(16, 96)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(88, 16)
        Me.Label12.TabIndex = 10
        Me.Label12.Text = "City, St, Country"
        '
        'txtCity
        '
        Me.txtCity.Location = New System.Drawing.Point(112, 76)
        Me.txtCity.MaxLength = 50
        Me.txtCity.Name = "txtCity"
        Me.txtCity.Size = New System.Drawing.Size(208, 20)
        Me.txtCity.TabIndex = 8
        Me.txtCity.Text = ""
        '
        'txtAddr2
        '
        Me.txtAddr2.Location = New System.Drawing.Point(112, 56)
        Me.txtAddr2.MaxLength = 255
        Me.txtAddr2.Name = "txtAddr2"
        Me.txtAddr2.Size = New System.Drawing.Size(208, 20)
        Me.txtAddr2.TabIndex = 7
        Me.txtAddr2.Text = ""
        '
        'txtAddr1
        '
        Me.txtAddr1.Location = New System.Drawing.Point(112, 36)
        Me.txtAddr1.MaxLength = 255
        Me.txtAddr1.Name = "txtAddr1"
        Me.txtAddr1.Size = New System.Drawing.Size(208, 20)
        Me.txtAddr1.TabIndex = 6
        Me.txtAddr1.Text = ""
        '
        'txtName
        '
        Me.txtName.Location = New System.Drawing.Point(112, 16)
        Me.txtName.MaxLength = 255
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(208, 20)
        Me.txtName.TabIndex = 5
        Me.txtName.Text = ""
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(216, 96)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(48, 16)
        Me.Label6.TabIndex = 4
        Me.Label6.Text = "Country"
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(16, 76)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(80, 16)
        Me.Label5.TabIndex = 3
        Me.Label5.Text = "City, State"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(16, 56)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(80, 16)
        Me.Label4.TabIndex = 2
        Me.Label4.Text = "Address 2"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(16, 36)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(80, 16)
        Me.Label3.TabIndex = 1
        Me.Label3.Text = "Address 1"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(16, 16)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(80, 16)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Name"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(16, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(584, 16)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Please fill in the Credit Card and Billing Information."
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.AddRange(New System.Windows.Forms.Control() {Me.cmbYear, Me.Label9, Me.cmbMonth, Me.Label8, Me.txtcc, Me.Label7, Me.radioVISA, Me.radioMC})
        Me.GroupBox2.Location = New System.Drawing.Point(368, 40)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(240, 144)
        Me.GroupBox2.TabIndex = 2
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Card Information"
        '
        'cmbYear
        '
        Me.cmbYear.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbYear.Items.AddRange(New Object() {"01", "02", "03", "04", "05", "06", "07", "08"})
        Me.cmbYear.Location = New System.Drawing.Point(112, 112)
        Me.cmbYear.Name = "cmbYear"
        Me.cmbYear.Size = New System.Drawing.Size(64, 21)
        Me.cmbYear.Sorted = True
        Me.cmbYear.TabIndex = 14
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(8, 116)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(96, 16)
        Me.Label9.TabIndex = 13
        Me.Label9.Text = "Expiration Year"
        '
        'cmbMonth
        '
        Me.cmbMonth.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbMonth.Items.AddRange(New Object() {"01", "02", "03", "04", "05", "06", "07", "08", "09", "10", "11", "12"})
        Me.cmbMonth.Location = New System.Drawing.Point(112, 88)
        Me.cmbMonth.Name = "cmbMonth"
        Me.cmbMonth.Size = New System.Drawing.Size(64, 21)
        Me.cmbMonth.Sorted = True
        Me.cmbMonth.TabIndex = 12
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(8, 92)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(96, 16)
        Me.Label8.TabIndex = 11
        Me.Label8.Text = "Expiration Month"
        '
        'txtcc
        '
        Me.txtcc.Location = New System.Drawing.Point(64, 56)
        Me.txtcc.MaxLength = 20
        Me.txtcc.Name = "txtcc"
        Me.txtcc.Size = New System.Drawing.Size(168, 20)
        Me.txtcc.TabIndex = 10
        Me.txtcc.Text = ""
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(8, 60)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(56, 16)
        Me.Label7.TabIndex = 2
        Me.Label7.Text = "Number"
        '
        'radioVISA
        '
        Me.radioVISA.Location = New System.Drawing.Point(64, 16)
        Me.radioVISA.Name = "radioVISA"
        Me.radioVISA.TabIndex = 1
        Me.radioVISA.Text = "VISA"
        '
        'radioMC
        '
        Me.radioMC.Checked = True
        Me.radioMC.Location = New System.Drawing.Point(8, 16)
        Me.radioMC.Name = "radioMC"
        Me.radioMC.TabIndex = 0
        Me.radioMC.TabStop = True
        Me.radioMC.Text = "Master Card"
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(24, 200)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(40, 16)
        Me.Label10.TabIndex = 3
        Me.Label10.Text = "Copies"
        '
        'txtCopies
        '
        Me.txtCopies.Location = New System.Drawing.Point(80, 192)
        Me.txtCopies.MaxLength = 4
        Me.txtCopies.Name = "txtCopies"
        Me.txtCopies.Size = New System.Drawing.Size(40, 20)
        Me.txtCopies.TabIndex = 4
        Me.txtCopies.Text = "1"
        Me.txtCopies.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblSub
        '
        Me.lblSub.Location = New System.Drawing.Point(120, 200)
        Me.lblSub.Name = "lblSub"
        Me.lblSub.Size = New System.Drawing.Size(488, 16)
        Me.lblSub.TabIndex = 5
        Me.lblSub.Text = "Sub Total  x  .  Total . "
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(464, 216)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(64, 24)
        Me.cmdOK.TabIndex = 11
        Me.cmdOK.Text = "OK"
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(544, 216)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(64, 24)
        Me.cmdCancel.TabIndex = 12
        Me.cmdCancel.Text = "Cancel"
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(24, 232)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(408, 16)
        Me.Label11.TabIndex = 13
        Me.Label11.Text = "DISCLAIMER: Price is subject to change; you will be Emailed on final price & ava" & _
        "ilability."
        '
        'cc
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(624, 256)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label11, Me.cmdCancel, Me.cmdOK, Me.lblSub, Me.txtCopies, Me.Label10, Me.GroupBox2, Me.Label1, Me.GroupBox1})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "cc"
        Me.ShowInTaskbar = False
        Me.Tag = "cc"
        Me.Text = "Credit Card & Order Info"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
#End Region
End Class
