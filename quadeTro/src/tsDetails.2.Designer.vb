Partial Class tsDetails
	Inherits System.Windows.Forms.Form

	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	
	'Required by the Windows Form Designer
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.lblName = New System.Windows.Forms.Label
		Me.lblContact = New System.Windows.Forms.Label
		Me.txtPolicy = New System.Windows.Forms.RichTextBox
		Me.Label3 = New System.Windows.Forms.Label
		Me.cmdClose = New System.Windows.Forms.Button
		Me.cmdNotify = New System.Windows.Forms.Button
		Me.Label1 = New System.Windows.Forms.Label
		Me.Label2 = New System.Windows.Forms.Label
		Me.Label4 = New System.Windows.Forms.Label
		Me.lblLocation = New System.Windows.Forms.Label
		Me.SuspendLayout()
		'
		'lblName
		'
		Me.lblName.Location = New System.Drawing.Point(80, 24)
		Me.lblName.Name = "lblName"
		Me.lblName.Size = New System.Drawing.Size(328, 16)
		Me.lblName.TabIndex = 0
		Me.lblName.Text = "Name"
		'
		'lblContact
		'
		Me.lblContact.Location = New System.Drawing.Point(80, 48)
		Me.lblContact.Name = "lblContact"
		Me.lblContact.Size = New System.Drawing.Size(328, 16)
		Me.lblContact.TabIndex = 1
		Me.lblContact.Text = "Contact"
		'
		'txtPolicy
		'
		Me.txtPolicy.Cursor = System.Windows.Forms.Cursors.Default
		Me.txtPolicy.Location = New System.Drawing.Point(80, 96)
		Me.txtPolicy.Name = "txtPolicy"
		Me.txtPolicy.ReadOnly = True
		Me.txtPolicy.Size = New System.Drawing.Size(328, 64)
		Me.txtPolicy.TabIndex = 2
		Me.txtPolicy.TabStop = False
		Me.txtPolicy.Text = "Policy"
		'
		'Label3
		'
		Me.Label3.Location = New System.Drawing.Point(16, 96)
		Me.Label3.Name = "Label3"
		Me.Label3.Size = New System.Drawing.Size(56, 16)
		Me.Label3.TabIndex = 3
		Me.Label3.Text = "Policies"
		'
		'cmdClose
		'
		Me.cmdClose.Location = New System.Drawing.Point(352, 168)
		Me.cmdClose.Name = "cmdClose"
		Me.cmdClose.Size = New System.Drawing.Size(56, 24)
		Me.cmdClose.TabIndex = 4
		Me.cmdClose.Text = "Close"
		'
		'cmdNotify
		'
		Me.cmdNotify.Location = New System.Drawing.Point(288, 168)
		Me.cmdNotify.Name = "cmdNotify"
		Me.cmdNotify.Size = New System.Drawing.Size(56, 24)
		Me.cmdNotify.TabIndex = 5
		Me.cmdNotify.Text = "Email"
		'
		'Label1
		'
		Me.Label1.Location = New System.Drawing.Point(16, 48)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(56, 16)
		Me.Label1.TabIndex = 6
		Me.Label1.Text = "Contact"
		'
		'Label2
		'
		Me.Label2.Location = New System.Drawing.Point(16, 24)
		Me.Label2.Name = "Label2"
		Me.Label2.Size = New System.Drawing.Size(56, 16)
		Me.Label2.TabIndex = 7
		Me.Label2.Text = "Name"
		'
		'Label4
		'
		Me.Label4.Location = New System.Drawing.Point(16, 72)
		Me.Label4.Name = "Label4"
		Me.Label4.Size = New System.Drawing.Size(56, 16)
		Me.Label4.TabIndex = 9
		Me.Label4.Text = "Location"
		'
		'lblLocation
		'
		Me.lblLocation.Location = New System.Drawing.Point(80, 72)
		Me.lblLocation.Name = "lblLocation"
		Me.lblLocation.Size = New System.Drawing.Size(328, 16)
		Me.lblLocation.TabIndex = 8
		Me.lblLocation.Text = "Location"
		'
		'tsDetails
		'
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.ClientSize = New System.Drawing.Size(426, 200)
		Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label4, Me.lblLocation, Me.Label2, Me.Label1, Me.cmdNotify, Me.cmdClose, Me.Label3, Me.txtPolicy, Me.lblContact, Me.lblName})
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "Aj_3094"
		Me.ShowInTaskbar = False
		Me.Tag = "Aj_3094"
		Me.Text = "Server Details"
		Me.ResumeLayout(False)

	End Sub
End Class
