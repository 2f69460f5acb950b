Partial Class Aj_2871
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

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

    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents lstServers As System.Windows.Forms.ListBox
    Friend WithEvents cmdAddAll As System.Windows.Forms.Button
    Friend WithEvents cmdAdd As System.Windows.Forms.Button
    Friend WithEvents cmdRemove As System.Windows.Forms.Button
    Friend WithEvents cmdRemoveAll As System.Windows.Forms.Button
    Friend WithEvents lstIncludeServers As System.Windows.Forms.ListBox
    Friend WithEvents dtStartDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtEndDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents chkIncludeAll As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents radioInclude As System.Windows.Forms.RadioButton
    Friend WithEvents radioExclude As System.Windows.Forms.RadioButton
    Friend WithEvents lblServerIncExc As System.Windows.Forms.Label
    Friend WithEvents tabServers As System.Windows.Forms.TabPage
    Friend WithEvents tabDates As System.Windows.Forms.TabPage
    Friend WithEvents clstDateRange As System.Windows.Forms.CheckedListBox
    Friend WithEvents cmbRptName As System.Windows.Forms.ComboBox
    Friend WithEvents cmdBuild As System.Windows.Forms.Button
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtRptName As System.Windows.Forms.TextBox
    Friend WithEvents txtRptDesc As System.Windows.Forms.TextBox
    Friend WithEvents tabSelection As System.Windows.Forms.TabPage
    Friend WithEvents tabDescription As System.Windows.Forms.TabPage
    Friend WithEvents txtReportTitle As System.Windows.Forms.TextBox
    Friend WithEvents tabOptions As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents chkCreatePath As System.Windows.Forms.CheckBox
    Friend WithEvents txtReportPath As System.Windows.Forms.TextBox
    Friend WithEvents cmdTestSQL As System.Windows.Forms.Button
    Friend WithEvents chkViewReport As System.Windows.Forms.CheckBox
    Friend WithEvents chkPlaceOnMenu As System.Windows.Forms.CheckBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents cmbColumns As System.Windows.Forms.ComboBox
    Friend WithEvents txtWhereClause As System.Windows.Forms.RichTextBox
    Friend WithEvents cmdSave As System.Windows.Forms.Button
    Friend WithEvents cmdFileLookup As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.tabDescription = New System.Windows.Forms.TabPage
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.txtRptDesc = New System.Windows.Forms.TextBox
        Me.txtRptName = New System.Windows.Forms.TextBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.cmbRptName = New System.Windows.Forms.ComboBox
        Me.txtReportTitle = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.tabServers = New System.Windows.Forms.TabPage
        Me.GroupBox5 = New System.Windows.Forms.GroupBox
        Me.radioExclude = New System.Windows.Forms.RadioButton
        Me.radioInclude = New System.Windows.Forms.RadioButton
        Me.chkIncludeAll = New System.Windows.Forms.CheckBox
        Me.lblServerIncExc = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.lstIncludeServers = New System.Windows.Forms.ListBox
        Me.cmdRemoveAll = New System.Windows.Forms.Button
        Me.cmdRemove = New System.Windows.Forms.Button
        Me.cmdAdd = New System.Windows.Forms.Button
        Me.cmdAddAll = New System.Windows.Forms.Button
        Me.lstServers = New System.Windows.Forms.ListBox
        Me.tabDates = New System.Windows.Forms.TabPage
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.clstDateRange = New System.Windows.Forms.CheckedListBox
        Me.dtEndDate = New System.Windows.Forms.DateTimePicker
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.dtStartDate = New System.Windows.Forms.DateTimePicker
        Me.tabSelection = New System.Windows.Forms.TabPage
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.txtWhereClause = New System.Windows.Forms.RichTextBox
        Me.cmbColumns = New System.Windows.Forms.ComboBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.cmdTestSQL = New System.Windows.Forms.Button
        Me.tabOptions = New System.Windows.Forms.TabPage
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.chkCreatePath = New System.Windows.Forms.CheckBox
        Me.chkViewReport = New System.Windows.Forms.CheckBox
        Me.chkPlaceOnMenu = New System.Windows.Forms.CheckBox
        Me.cmdFileLookup = New System.Windows.Forms.Button
        Me.txtReportPath = New System.Windows.Forms.TextBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.cmdClose = New System.Windows.Forms.Button
        Me.cmdSave = New System.Windows.Forms.Button
        Me.cmdBuild = New System.Windows.Forms.Button
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog
        Me.TabControl1.SuspendLayout()
        Me.tabDescription.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.tabServers.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.tabDates.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.tabSelection.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.tabOptions.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.AddRange(New System.Windows.Forms.Control() {Me.tabDescription, Me.tabServers, Me.tabDates, Me.tabSelection, Me.tabOptions})
        Me.TabControl1.Location = New System.Drawing.Point(32, 16)
        Me.TabControl1.Name = "aj_1158"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(536, 232)
        Me.TabControl1.TabIndex = 0
        '
        'tabDescription
        '
        Me.tabDescription.Controls.AddRange(New System.Windows.Forms.Control() {Me.GroupBox1})
        Me.tabDescription.Location = New System.Drawing.Point(4, 22)
        Me.tabDescription.Name = "aj_2889"
        Me.tabDescription.Size = New System.Drawing.Size(528, 206)
        Me.tabDescription.TabIndex = 0
        Me.tabDescription.Text = "aj_603"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.AddRange(New System.Windows.Forms.Control() {Me.txtRptDesc, Me.txtRptName, Me.Label7, Me.Label4, Me.cmbRptName, Me.txtReportTitle, Me.Label2, Me.Label1})
        Me.GroupBox1.Location = New System.Drawing.Point(16, 16)
        Me.GroupBox1.Name = "aj_177"
        Me.GroupBox1.Size = New System.Drawing.Size(496, 176)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "aj_2890"
        '
        'txtRptDesc
        '
        Me.txtRptDesc.Location = New System.Drawing.Point(128, 88)
        Me.txtRptDesc.MaxLength = 255
        Me.txtRptDesc.Multiline = True
        Me.txtRptDesc.Name = "aj_2891"
        Me.txtRptDesc.Size = New System.Drawing.Size(352, 40)
        Me.txtRptDesc.TabIndex = 2
        Me.txtRptDesc.Text = "aj_46"
        '
        'txtRptName
        '
        Me.txtRptName.Location = New System.Drawing.Point(128, 24)
        Me.txtRptName.MaxLength = 50
        Me.txtRptName.Name = "aj_2892"
        Me.txtRptName.Size = New System.Drawing.Size(232, 20)
        Me.txtRptName.TabIndex = 0
        Me.txtRptName.Text = "aj_46"
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(16, 88)
        Me.Label7.Name = "aj_231"
        Me.Label7.Size = New System.Drawing.Size(96, 16)
        Me.Label7.TabIndex = 7
        Me.Label7.Text = "aj_2780"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(16, 24)
        Me.Label4.Name = "aj_28"
        Me.Label4.Size = New System.Drawing.Size(88, 16)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "aj_2893"
        '
        'cmbRptName
        '
        Me.cmbRptName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbRptName.Location = New System.Drawing.Point(128, 136)
        Me.cmbRptName.Name = "aj_2894"
        Me.cmbRptName.Size = New System.Drawing.Size(288, 21)
        Me.cmbRptName.TabIndex = 3
        '
        'txtReportTitle
        '
        Me.txtReportTitle.Location = New System.Drawing.Point(128, 56)
        Me.txtReportTitle.MaxLength = 50
        Me.txtReportTitle.Name = "aj_2895"
        Me.txtReportTitle.Size = New System.Drawing.Size(288, 20)
        Me.txtReportTitle.TabIndex = 1
        Me.txtReportTitle.Text = "aj_46"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(16, 56)
        Me.Label2.Name = "aj_81"
        Me.Label2.Size = New System.Drawing.Size(104, 16)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "aj_2896"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(16, 136)
        Me.Label1.Name = "aj_18"
        Me.Label1.Size = New System.Drawing.Size(104, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "aj_2897"
        '
        'tabServers
        '
        Me.tabServers.Controls.AddRange(New System.Windows.Forms.Control() {Me.GroupBox5, Me.chkIncludeAll, Me.lblServerIncExc, Me.Label3, Me.lstIncludeServers, Me.cmdRemoveAll, Me.cmdRemove, Me.cmdAdd, Me.cmdAddAll, Me.lstServers})
        Me.tabServers.Location = New System.Drawing.Point(4, 22)
        Me.tabServers.Name = "aj_1174"
        Me.tabServers.Size = New System.Drawing.Size(528, 206)
        Me.tabServers.TabIndex = 1
        Me.tabServers.Text = "aj_1175"
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.AddRange(New System.Windows.Forms.Control() {Me.radioExclude, Me.radioInclude})
        Me.GroupBox5.Location = New System.Drawing.Point(424, 96)
        Me.GroupBox5.Name = "aj_1176"
        Me.GroupBox5.Size = New System.Drawing.Size(96, 56)
        Me.GroupBox5.TabIndex = 9
        Me.GroupBox5.TabStop = False
        '
        'radioExclude
        '
        Me.radioExclude.Location = New System.Drawing.Point(8, 32)
        Me.radioExclude.Name = "aj_1177"
        Me.radioExclude.Size = New System.Drawing.Size(80, 16)
        Me.radioExclude.TabIndex = 1
        Me.radioExclude.TabStop = True
        Me.radioExclude.Text = "aj_1178"
        '
        'radioInclude
        '
        Me.radioInclude.Location = New System.Drawing.Point(8, 16)
        Me.radioInclude.Name = "aj_1179"
        Me.radioInclude.Size = New System.Drawing.Size(80, 16)
        Me.radioInclude.TabIndex = 0
        Me.radioInclude.TabStop = True
        Me.radioInclude.Text = "aj_1180"
        '
        'chkIncludeAll
        '
        Me.chkIncludeAll.Location = New System.Drawing.Point(432, 48)
        Me.chkIncludeAll.Name = "aj_1181"
        Me.chkIncludeAll.Size = New System.Drawing.Size(80, 16)
        Me.chkIncludeAll.TabIndex = 6
        Me.chkIncludeAll.Text = "aj_1182"
        '
        'lblServerIncExc
        '
        Me.lblServerIncExc.Location = New System.Drawing.Point(248, 16)
        Me.lblServerIncExc.Name = "aj_1183"
        Me.lblServerIncExc.Size = New System.Drawing.Size(136, 16)
        Me.lblServerIncExc.TabIndex = 7
        Me.lblServerIncExc.Text = "aj_1184"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(16, 16)
        Me.Label3.Name = "aj_27"
        Me.Label3.Size = New System.Drawing.Size(88, 16)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "aj_1185"
        '
        'lstIncludeServers
        '
        Me.lstIncludeServers.Location = New System.Drawing.Point(248, 40)
        Me.lstIncludeServers.Name = "aj_1186"
        Me.lstIncludeServers.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lstIncludeServers.Size = New System.Drawing.Size(168, 134)
        Me.lstIncludeServers.Sorted = True
        Me.lstIncludeServers.TabIndex = 5
        '
        'cmdRemoveAll
        '
        Me.cmdRemoveAll.Location = New System.Drawing.Point(200, 144)
        Me.cmdRemoveAll.Name = "aj_1187"
        Me.cmdRemoveAll.Size = New System.Drawing.Size(32, 20)
        Me.cmdRemoveAll.TabIndex = 4
        Me.cmdRemoveAll.Text = "aj_1188"
        '
        'cmdRemove
        '
        Me.cmdRemove.Location = New System.Drawing.Point(200, 112)
        Me.cmdRemove.Name = "aj_1189"
        Me.cmdRemove.Size = New System.Drawing.Size(32, 20)
        Me.cmdRemove.TabIndex = 3
        Me.cmdRemove.Text = "aj_1190"
        '
        'cmdAdd
        '
        Me.cmdAdd.Location = New System.Drawing.Point(200, 80)
        Me.cmdAdd.Name = "aj_1191"
        Me.cmdAdd.Size = New System.Drawing.Size(32, 20)
        Me.cmdAdd.TabIndex = 2
        Me.cmdAdd.Text = "aj_1192"
        '
        'cmdAddAll
        '
        Me.cmdAddAll.Location = New System.Drawing.Point(200, 48)
        Me.cmdAddAll.Name = "aj_1193"
        Me.cmdAddAll.Size = New System.Drawing.Size(32, 20)
        Me.cmdAddAll.TabIndex = 1
        Me.cmdAddAll.Text = "aj_1194"
        Me.cmdAddAll.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'lstServers
        '
        Me.lstServers.Location = New System.Drawing.Point(16, 40)
        Me.lstServers.Name = "aj_1195"
        Me.lstServers.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lstServers.Size = New System.Drawing.Size(168, 134)
        Me.lstServers.Sorted = True
        Me.lstServers.TabIndex = 0
        '
        'tabDates
        '
        Me.tabDates.Controls.AddRange(New System.Windows.Forms.Control() {Me.GroupBox3})
        Me.tabDates.Location = New System.Drawing.Point(4, 22)
        Me.tabDates.Name = "aj_1196"
        Me.tabDates.Size = New System.Drawing.Size(528, 206)
        Me.tabDates.TabIndex = 2
        Me.tabDates.Text = "aj_1197"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.AddRange(New System.Windows.Forms.Control() {Me.clstDateRange, Me.dtEndDate, Me.Label6, Me.Label5, Me.dtStartDate})
        Me.GroupBox3.Location = New System.Drawing.Point(16, 16)
        Me.GroupBox3.Name = "aj_1198"
        Me.GroupBox3.Size = New System.Drawing.Size(496, 176)
        Me.GroupBox3.TabIndex = 0
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "aj_1199"
        '
        'clstDateRange
        '
        Me.clstDateRange.CheckOnClick = True
        Me.clstDateRange.Location = New System.Drawing.Point(24, 24)
        Me.clstDateRange.Name = "aj_1200"
        Me.clstDateRange.Size = New System.Drawing.Size(184, 124)
        Me.clstDateRange.TabIndex = 0
        '
        'dtEndDate
        '
        Me.dtEndDate.Location = New System.Drawing.Point(264, 112)
        Me.dtEndDate.Name = "aj_1201"
        Me.dtEndDate.Size = New System.Drawing.Size(208, 20)
        Me.dtEndDate.TabIndex = 2
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(264, 96)
        Me.Label6.Name = "aj_194"
        Me.Label6.Size = New System.Drawing.Size(144, 16)
        Me.Label6.TabIndex = 3
        Me.Label6.Text = "aj_1202"
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(264, 32)
        Me.Label5.Name = "aj_196"
        Me.Label5.Size = New System.Drawing.Size(144, 16)
        Me.Label5.TabIndex = 2
        Me.Label5.Text = "aj_1203"
        '
        'dtStartDate
        '
        Me.dtStartDate.Location = New System.Drawing.Point(264, 48)
        Me.dtStartDate.Name = "aj_1204"
        Me.dtStartDate.Size = New System.Drawing.Size(208, 20)
        Me.dtStartDate.TabIndex = 1
        '
        'tabSelection
        '
        Me.tabSelection.Controls.AddRange(New System.Windows.Forms.Control() {Me.GroupBox4})
        Me.tabSelection.Location = New System.Drawing.Point(4, 22)
        Me.tabSelection.Name = "aj_2898"
        Me.tabSelection.Size = New System.Drawing.Size(528, 206)
        Me.tabSelection.TabIndex = 3
        Me.tabSelection.Text = "aj_2899"
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.AddRange(New System.Windows.Forms.Control() {Me.txtWhereClause, Me.cmbColumns, Me.Label8, Me.cmdTestSQL})
        Me.GroupBox4.Location = New System.Drawing.Point(16, 16)
        Me.GroupBox4.Name = "aj_1207"
        Me.GroupBox4.Size = New System.Drawing.Size(496, 176)
        Me.GroupBox4.TabIndex = 0
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "aj_2900"
        '
        'txtWhereClause
        '
        Me.txtWhereClause.Location = New System.Drawing.Point(16, 24)
        Me.txtWhereClause.Name = "aj_2901"
        Me.txtWhereClause.Size = New System.Drawing.Size(464, 112)
        Me.txtWhereClause.TabIndex = 3
        Me.txtWhereClause.Text = "aj_46"
        '
        'cmbColumns
        '
        Me.cmbColumns.Location = New System.Drawing.Point(88, 144)
        Me.cmbColumns.Name = "aj_2902"
        Me.cmbColumns.Size = New System.Drawing.Size(288, 21)
        Me.cmbColumns.Sorted = True
        Me.cmbColumns.TabIndex = 1
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(16, 144)
        Me.Label8.Name = "aj_228"
        Me.Label8.Size = New System.Drawing.Size(56, 16)
        Me.Label8.TabIndex = 2
        Me.Label8.Text = "aj_2903"
        '
        'cmdTestSQL
        '
        Me.cmdTestSQL.Location = New System.Drawing.Point(408, 144)
        Me.cmdTestSQL.Name = "aj_2904"
        Me.cmdTestSQL.Size = New System.Drawing.Size(72, 24)
        Me.cmdTestSQL.TabIndex = 2
        Me.cmdTestSQL.Text = "aj_2905"
        '
        'tabOptions
        '
        Me.tabOptions.Controls.AddRange(New System.Windows.Forms.Control() {Me.GroupBox2})
        Me.tabOptions.Location = New System.Drawing.Point(4, 22)
        Me.tabOptions.Name = "aj_1159"
        Me.tabOptions.Size = New System.Drawing.Size(528, 206)
        Me.tabOptions.TabIndex = 4
        Me.tabOptions.Text = "aj_1160"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.AddRange(New System.Windows.Forms.Control() {Me.chkCreatePath, Me.chkViewReport, Me.chkPlaceOnMenu, Me.cmdFileLookup, Me.txtReportPath, Me.Label10})
        Me.GroupBox2.Location = New System.Drawing.Point(16, 15)
        Me.GroupBox2.Name = "aj_75"
        Me.GroupBox2.Size = New System.Drawing.Size(496, 176)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "aj_2906"
        '
        'chkCreatePath
        '
        Me.chkCreatePath.Location = New System.Drawing.Point(24, 64)
        Me.chkCreatePath.Name = "aj_2907"
        Me.chkCreatePath.Size = New System.Drawing.Size(168, 16)
        Me.chkCreatePath.TabIndex = 2
        Me.chkCreatePath.Text = "aj_2908"
        '
        'chkViewReport
        '
        Me.chkViewReport.Location = New System.Drawing.Point(24, 112)
        Me.chkViewReport.Name = "aj_2909"
        Me.chkViewReport.Size = New System.Drawing.Size(168, 16)
        Me.chkViewReport.TabIndex = 4
        Me.chkViewReport.Text = "aj_2910"
        '
        'chkPlaceOnMenu
        '
        Me.chkPlaceOnMenu.Location = New System.Drawing.Point(24, 88)
        Me.chkPlaceOnMenu.Name = "aj_2911"
        Me.chkPlaceOnMenu.Size = New System.Drawing.Size(144, 16)
        Me.chkPlaceOnMenu.TabIndex = 3
        Me.chkPlaceOnMenu.Text = "aj_2912"
        '
        'cmdFileLookup
        '
        Me.cmdFileLookup.Location = New System.Drawing.Point(448, 32)
        Me.cmdFileLookup.Name = "aj_71"
        Me.cmdFileLookup.Size = New System.Drawing.Size(32, 22)
        Me.cmdFileLookup.TabIndex = 1
        Me.cmdFileLookup.Text = "aj_1163"
        '
        'txtReportPath
        '
        Me.txtReportPath.Location = New System.Drawing.Point(128, 32)
        Me.txtReportPath.MaxLength = 128
        Me.txtReportPath.Name = "aj_2913"
        Me.txtReportPath.Size = New System.Drawing.Size(312, 20)
        Me.txtReportPath.TabIndex = 0
        Me.txtReportPath.Text = "aj_46"
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(16, 32)
        Me.Label10.Name = "aj_237"
        Me.Label10.Size = New System.Drawing.Size(104, 16)
        Me.Label10.TabIndex = 1
        Me.Label10.Text = "aj_2914"
        '
        'cmdClose
        '
        Me.cmdClose.Location = New System.Drawing.Point(496, 264)
        Me.cmdClose.Name = "aj_65"
        Me.cmdClose.Size = New System.Drawing.Size(64, 24)
        Me.cmdClose.TabIndex = 4
        Me.cmdClose.Text = "aj_67"
        '
        'cmdSave
        '
        Me.cmdSave.Location = New System.Drawing.Point(328, 264)
        Me.cmdSave.Name = "aj_1077"
        Me.cmdSave.Size = New System.Drawing.Size(64, 24)
        Me.cmdSave.TabIndex = 2
        Me.cmdSave.Text = "aj_2269"
        '
        'cmdBuild
        '
        Me.cmdBuild.Location = New System.Drawing.Point(416, 264)
        Me.cmdBuild.Name = "aj_2915"
        Me.cmdBuild.Size = New System.Drawing.Size(64, 24)
        Me.cmdBuild.TabIndex = 3
        Me.cmdBuild.Text = "aj_2474"
        '
        'SaveFileDialog1
        '
        Me.SaveFileDialog1.FileName = "aj_70"
        '
        'RptOptions
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(600, 302)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.cmdBuild, Me.cmdSave, Me.cmdClose, Me.TabControl1})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "aj_2916"
        Me.ShowInTaskbar = False
        Me.Tag = "aj_2916"
        Me.Text = "aj_2917"
        Me.TabControl1.ResumeLayout(False)
        Me.tabDescription.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.tabServers.ResumeLayout(False)
        Me.GroupBox5.ResumeLayout(False)
        Me.tabDates.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.tabSelection.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.tabOptions.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
