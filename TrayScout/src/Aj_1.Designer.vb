Partial Public Class Aj_1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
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
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtLicense As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents WebLink As System.Windows.Forms.LinkLabel
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtVersion As System.Windows.Forms.Label
    Friend WithEvents lblBuild As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(Aj_1))
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtLicense = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.WebLink = New System.Windows.Forms.LinkLabel
        Me.Label3 = New System.Windows.Forms.Label
        Me.txtVersion = New System.Windows.Forms.Label
        Me.lblBuild = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font(aj_44.aj_227("aj_15"), 14.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(176, 8)
        Me.Label1.Name = aj_44.aj_227("aj_16")
        Me.Label1.Size = New System.Drawing.Size(104, 24)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = aj_44.aj_227("aj_18")
        '
        'txtLicense
        '
        Me.txtLicense.Font = New System.Drawing.Font(aj_44.aj_227("aj_15"), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLicense.Location = New System.Drawing.Point(224, 56)
        Me.txtLicense.Name = aj_44.aj_227("aj_19")
        Me.txtLicense.Size = New System.Drawing.Size(224, 80)
        Me.txtLicense.TabIndex = 12
        Me.txtLicense.Text = aj_44.aj_227("aj_20")
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font(aj_44.aj_227("aj_15"), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(184, 40)
        Me.Label4.Name = aj_44.aj_227("aj_21")
        Me.Label4.Size = New System.Drawing.Size(72, 16)
        Me.Label4.TabIndex = 11
        Me.Label4.Text = aj_44.aj_227("aj_22")
        '
        'TextBox1
        '
        Me.TextBox1.BackColor = System.Drawing.Color.White
        Me.TextBox1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBox1.Cursor = System.Windows.Forms.Cursors.Default
        Me.TextBox1.Font = New System.Drawing.Font(aj_44.aj_227("aj_15"), 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBox1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.TextBox1.Location = New System.Drawing.Point(192, 152)
        Me.TextBox1.Multiline = True
        Me.TextBox1.Name = aj_44.aj_227("aj_23")
        Me.TextBox1.Size = New System.Drawing.Size(256, 96)
        Me.TextBox1.TabIndex = 10
        Me.TextBox1.TabStop = False
        Me.TextBox1.Text = aj_44.aj_227("aj_24")
        '
        'WebLink
        '
        Me.WebLink.Font = New System.Drawing.Font(aj_44.aj_227("aj_25"), 8.0!)
        Me.WebLink.Location = New System.Drawing.Point(192, 136)
        Me.WebLink.Name = aj_44.aj_227("aj_26")
        Me.WebLink.Size = New System.Drawing.Size(152, 16)
        Me.WebLink.TabIndex = 9
        Me.WebLink.TabStop = True
        Me.WebLink.Text = aj_44.aj_227("aj_27")
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Black
        Me.Label3.Location = New System.Drawing.Point(176, 40)
        Me.Label3.Name = aj_44.aj_227("aj_28")
        Me.Label3.Size = New System.Drawing.Size(272, 4)
        Me.Label3.TabIndex = 13
        '
        'txtVersion
        '
        Me.txtVersion.Font = New System.Drawing.Font(aj_44.aj_227("aj_15"), 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtVersion.Location = New System.Drawing.Point(384, 8)
        Me.txtVersion.Name = aj_44.aj_227("aj_30")
        Me.txtVersion.Size = New System.Drawing.Size(64, 16)
        Me.txtVersion.TabIndex = 14
        Me.txtVersion.Text = aj_44.aj_227("aj_31")
        '
        'lblBuild
        '
        Me.lblBuild.Font = New System.Drawing.Font(aj_44.aj_227("aj_25"), 6.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBuild.Location = New System.Drawing.Point(328, 24)
        Me.lblBuild.Name = aj_44.aj_227("aj_32")
        Me.lblBuild.Size = New System.Drawing.Size(120, 16)
        Me.lblBuild.TabIndex = 15
        Me.lblBuild.Text = aj_44.aj_227("aj_33")
        Me.lblBuild.TextAlign = System.Drawing.ContentAlignment.BottomRight
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font(aj_44.aj_227("aj_25"), 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(272, 8)
        Me.Label2.Name = aj_44.aj_227("aj_34")
        Me.Label2.Size = New System.Drawing.Size(72, 16)
        Me.Label2.TabIndex = 16
        Me.Label2.Text = aj_44.aj_227("aj_35")
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.White
        Me.PictureBox1.Image = CType(resources.GetObject(aj_44.aj_227("aj_36")), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(8, 8)
        Me.PictureBox1.Name = aj_44.aj_227("aj_37")
        Me.PictureBox1.Size = New System.Drawing.Size(160, 240)
        Me.PictureBox1.TabIndex = 17
        Me.PictureBox1.TabStop = False
        '
        'Aj_1
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(462, 254)
        Me.ControlBox = False
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.lblBuild)
        Me.Controls.Add(Me.txtVersion)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtLicense)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.WebLink)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = aj_44.aj_227("aj_38")
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.ResumeLayout(False)

    End Sub

End Class
