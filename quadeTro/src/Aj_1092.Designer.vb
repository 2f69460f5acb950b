Partial Class Aj_1092
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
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
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents cmdLoadOpt As System.Windows.Forms.Button
    Friend WithEvents cmdSaveopt As System.Windows.Forms.Button
    Friend WithEvents radioComma As System.Windows.Forms.RadioButton
    Friend WithEvents radioFixed As System.Windows.Forms.RadioButton
    Friend WithEvents chkIncludeFieldNames As System.Windows.Forms.CheckBox
    Friend WithEvents txtExportFileName As System.Windows.Forms.TextBox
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
    Friend WithEvents clstFieldsToExport As System.Windows.Forms.CheckedListBox
    Friend WithEvents cmbDbName As System.Windows.Forms.ComboBox
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents lblServerIncExc As System.Windows.Forms.Label
    Friend WithEvents tabOptions As System.Windows.Forms.TabPage
    Friend WithEvents tabServers As System.Windows.Forms.TabPage
    Friend WithEvents tabDates As System.Windows.Forms.TabPage
    Friend WithEvents tabFields As System.Windows.Forms.TabPage
    Friend WithEvents clstDateRange As System.Windows.Forms.CheckedListBox
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents cmdExport As System.Windows.Forms.Button
    Friend WithEvents cmdFileLookup As System.Windows.Forms.Button

#Region " Windows Form Designer generated code "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.tabOptions = New System.Windows.Forms.TabPage
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.cmbDbName = New System.Windows.Forms.ComboBox
        Me.cmdFileLookup = New System.Windows.Forms.Button
        Me.txtExportFileName = New System.Windows.Forms.TextBox
        Me.chkIncludeFieldNames = New System.Windows.Forms.CheckBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.radioFixed = New System.Windows.Forms.RadioButton
        Me.radioComma = New System.Windows.Forms.RadioButton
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
        Me.tabFields = New System.Windows.Forms.TabPage
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.clstFieldsToExport = New System.Windows.Forms.CheckedListBox
        Me.cmdClose = New System.Windows.Forms.Button
        Me.cmdLoadOpt = New System.Windows.Forms.Button
        Me.cmdSaveopt = New System.Windows.Forms.Button
        Me.cmdExport = New System.Windows.Forms.Button
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.TabControl1.SuspendLayout()
        Me.tabOptions.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.tabServers.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.tabDates.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.tabFields.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.AddRange(New System.Windows.Forms.Control() {Me.tabOptions, Me.tabServers, Me.tabDates, Me.tabFields})
        Me.TabControl1.Location = New System.Drawing.Point(32, 16)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(536, 232)
        Me.TabControl1.TabIndex = 0
        '
        'tabOptions
        '
        Me.tabOptions.Controls.AddRange(New System.Windows.Forms.Control() {Me.GroupBox1})
        Me.tabOptions.Location = New System.Drawing.Point(4, 22)
        Me.tabOptions.Name = "tabOptions"
        Me.tabOptions.Size = New System.Drawing.Size(528, 206)
        Me.tabOptions.TabIndex = 0
        Me.tabOptions.Text = "Options"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.AddRange(New System.Windows.Forms.Control() {Me.cmbDbName, Me.cmdFileLookup, Me.txtExportFileName, Me.chkIncludeFieldNames, Me.GroupBox2, Me.Label2, Me.Label1})
        Me.GroupBox1.Location = New System.Drawing.Point(16, 16)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(496, 176)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "File Options"
        '
        'cmbDbName
        '
        Me.cmbDbName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDbName.Location = New System.Drawing.Point(128, 24)
        Me.cmbDbName.Name = "cmbDbName"
        Me.cmbDbName.Size = New System.Drawing.Size(288, 21)
        Me.cmbDbName.TabIndex = 5
        '
        'cmdFileLookup
        '
        Me.cmdFileLookup.Location = New System.Drawing.Point(416, 56)
        Me.cmdFileLookup.Name = "cmdFileLookup"
        Me.cmdFileLookup.Size = New System.Drawing.Size(32, 22)
        Me.cmdFileLookup.TabIndex = 2
        Me.cmdFileLookup.Text = "..."
        '
        'txtExportFileName
        '
        Me.txtExportFileName.Location = New System.Drawing.Point(128, 56)
        Me.txtExportFileName.Name = "txtExportFileName"
        Me.txtExportFileName.Size = New System.Drawing.Size(280, 20)
        Me.txtExportFileName.TabIndex = 1
        Me.txtExportFileName.Text = ""
        '
        'chkIncludeFieldNames
        '
        Me.chkIncludeFieldNames.Location = New System.Drawing.Point(232, 96)
        Me.chkIncludeFieldNames.Name = "chkIncludeFieldNames"
        Me.chkIncludeFieldNames.Size = New System.Drawing.Size(192, 16)
        Me.chkIncludeFieldNames.TabIndex = 4
        Me.chkIncludeFieldNames.Text = "Include Field Names as Headers"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.AddRange(New System.Windows.Forms.Control() {Me.radioFixed, Me.radioComma})
        Me.GroupBox2.Location = New System.Drawing.Point(24, 88)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(160, 72)
        Me.GroupBox2.TabIndex = 3
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Export Format"
        '
        'radioFixed
        '
        Me.radioFixed.Location = New System.Drawing.Point(16, 40)
        Me.radioFixed.Name = "radioFixed"
        Me.radioFixed.Size = New System.Drawing.Size(128, 16)
        Me.radioFixed.TabIndex = 1
        Me.radioFixed.TabStop = True
        Me.radioFixed.Text = "Fixed, Space Padded"
        '
        'radioComma
        '
        Me.radioComma.Location = New System.Drawing.Point(16, 16)
        Me.radioComma.Name = "radioComma"
        Me.radioComma.Size = New System.Drawing.Size(120, 24)
        Me.radioComma.TabIndex = 0
        Me.radioComma.TabStop = True
        Me.radioComma.Text = "Comma Delimited"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(16, 60)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(104, 16)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Filename to save as"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(16, 28)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(104, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Select Table to Use"
        '
        'tabServers
        '
        Me.tabServers.Controls.AddRange(New System.Windows.Forms.Control() {Me.GroupBox5, Me.chkIncludeAll, Me.lblServerIncExc, Me.Label3, Me.lstIncludeServers, Me.cmdRemoveAll, Me.cmdRemove, Me.cmdAdd, Me.cmdAddAll, Me.lstServers})
        Me.tabServers.Location = New System.Drawing.Point(4, 22)
        Me.tabServers.Name = "tabServers"
        Me.tabServers.Size = New System.Drawing.Size(528, 206)
        Me.tabServers.TabIndex = 1
        Me.tabServers.Text = "Servers"
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.AddRange(New System.Windows.Forms.Control() {Me.radioExclude, Me.radioInclude})
        Me.GroupBox5.Location = New System.Drawing.Point(424, 96)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(96, 56)
        Me.GroupBox5.TabIndex = 9
        Me.GroupBox5.TabStop = False
        '
        'radioExclude
        '
        Me.radioExclude.Location = New System.Drawing.Point(8, 32)
        Me.radioExclude.Name = "radioExclude"
        Me.radioExclude.Size = New System.Drawing.Size(80, 16)
        Me.radioExclude.TabIndex = 1
        Me.radioExclude.TabStop = True
        Me.radioExclude.Text = "Exclude"
        '
        'radioInclude
        '
        Me.radioInclude.Location = New System.Drawing.Point(8, 16)
        Me.radioInclude.Name = "radioInclude"
        Me.radioInclude.Size = New System.Drawing.Size(80, 16)
        Me.radioInclude.TabIndex = 0
        Me.radioInclude.TabStop = True
        Me.radioInclude.Text = "Include"
        '
        'chkIncludeAll
        '
        Me.chkIncludeAll.Location = New System.Drawing.Point(432, 48)
        Me.chkIncludeAll.Name = "chkIncludeAll"
        Me.chkIncludeAll.Size = New System.Drawing.Size(80, 16)
        Me.chkIncludeAll.TabIndex = 6
        Me.chkIncludeAll.Text = "Include All"
        '
        'lblServerIncExc
        '
        Me.lblServerIncExc.Location = New System.Drawing.Point(248, 16)
        Me.lblServerIncExc.Name = "lblServerIncExc"
        Me.lblServerIncExc.Size = New System.Drawing.Size(136, 16)
        Me.lblServerIncExc.TabIndex = 7
        Me.lblServerIncExc.Text = "Servers Must Include"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(16, 16)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(88, 16)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "Available Servers"
        '
        'lstIncludeServers
        '
        Me.lstIncludeServers.Location = New System.Drawing.Point(248, 40)
        Me.lstIncludeServers.Name = "lstIncludeServers"
        Me.lstIncludeServers.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lstIncludeServers.Size = New System.Drawing.Size(168, 134)
        Me.lstIncludeServers.Sorted = True
        Me.lstIncludeServers.TabIndex = 5
        '
        'cmdRemoveAll
        '
        Me.cmdRemoveAll.Location = New System.Drawing.Point(200, 144)
        Me.cmdRemoveAll.Name = "cmdRemoveAll"
        Me.cmdRemoveAll.Size = New System.Drawing.Size(32, 20)
        Me.cmdRemoveAll.TabIndex = 4
        Me.cmdRemoveAll.Text = "<<"
        '
        'cmdRemove
        '
        Me.cmdRemove.Location = New System.Drawing.Point(200, 112)
        Me.cmdRemove.Name = "cmdRemove"
        Me.cmdRemove.Size = New System.Drawing.Size(32, 20)
        Me.cmdRemove.TabIndex = 3
        Me.cmdRemove.Text = "<"
        '
        'cmdAdd
        '
        Me.cmdAdd.Location = New System.Drawing.Point(200, 80)
        Me.cmdAdd.Name = "cmdAdd"
        Me.cmdAdd.Size = New System.Drawing.Size(32, 20)
        Me.cmdAdd.TabIndex = 2
        Me.cmdAdd.Text = ">"
        '
        'cmdAddAll
        '
        Me.cmdAddAll.Location = New System.Drawing.Point(200, 48)
        Me.cmdAddAll.Name = "cmdAddAll"
        Me.cmdAddAll.Size = New System.Drawing.Size(32, 20)
        Me.cmdAddAll.TabIndex = 1
        Me.cmdAddAll.Text = ">>"
        Me.cmdAddAll.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'lstServers
        '
        Me.lstServers.Location = New System.Drawing.Point(16, 40)
        Me.lstServers.Name = "lstServers"
        Me.lstServers.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lstServers.Size = New System.Drawing.Size(168, 134)
        Me.lstServers.Sorted = True
        Me.lstServers.TabIndex = 0
        '
        'tabDates
        '
        Me.tabDates.Controls.AddRange(New System.Windows.Forms.Control() {Me.GroupBox3})
        Me.tabDates.Location = New System.Drawing.Point(4, 22)
        Me.tabDates.Name = "tabDates"
        Me.tabDates.Size = New System.Drawing.Size(528, 206)
        Me.tabDates.TabIndex = 2
        Me.tabDates.Text = "Date Range"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.AddRange(New System.Windows.Forms.Control() {Me.clstDateRange, Me.dtEndDate, Me.Label6, Me.Label5, Me.dtStartDate})
        Me.GroupBox3.Location = New System.Drawing.Point(16, 16)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(496, 176)
        Me.GroupBox3.TabIndex = 0
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Date Restrictions"
        '
        'clstDateRange
        '
        Me.clstDateRange.CheckOnClick = True
        Me.clstDateRange.Location = New System.Drawing.Point(24, 24)
        Me.clstDateRange.Name = "clstDateRange"
        Me.clstDateRange.Size = New System.Drawing.Size(184, 124)
        Me.clstDateRange.TabIndex = 0
        '
        'dtEndDate
        '
        Me.dtEndDate.Location = New System.Drawing.Point(264, 112)
        Me.dtEndDate.Name = "dtEndDate"
        Me.dtEndDate.Size = New System.Drawing.Size(208, 20)
        Me.dtEndDate.TabIndex = 2
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(264, 96)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(144, 16)
        Me.Label6.TabIndex = 3
        Me.Label6.Text = "End Date"
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(264, 32)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(144, 16)
        Me.Label5.TabIndex = 2
        Me.Label5.Text = "Start Date"
        '
        'dtStartDate
        '
        Me.dtStartDate.Location = New System.Drawing.Point(264, 48)
        Me.dtStartDate.Name = "dtStartDate"
        Me.dtStartDate.Size = New System.Drawing.Size(208, 20)
        Me.dtStartDate.TabIndex = 1
        '
        'tabFields
        '
        Me.tabFields.Controls.AddRange(New System.Windows.Forms.Control() {Me.GroupBox4})
        Me.tabFields.Location = New System.Drawing.Point(4, 22)
        Me.tabFields.Name = "tabFields"
        Me.tabFields.Size = New System.Drawing.Size(528, 206)
        Me.tabFields.TabIndex = 3
        Me.tabFields.Text = "Fields"
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.AddRange(New System.Windows.Forms.Control() {Me.clstFieldsToExport})
        Me.GroupBox4.Location = New System.Drawing.Point(16, 16)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(496, 176)
        Me.GroupBox4.TabIndex = 0
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Choose Fields to Export"
        '
        'clstFieldsToExport
        '
        Me.clstFieldsToExport.CheckOnClick = True
        Me.clstFieldsToExport.Location = New System.Drawing.Point(24, 24)
        Me.clstFieldsToExport.Name = "clstFieldsToExport"
        Me.clstFieldsToExport.Size = New System.Drawing.Size(448, 139)
        Me.clstFieldsToExport.TabIndex = 0
        '
        'cmdClose
        '
        Me.cmdClose.Location = New System.Drawing.Point(496, 264)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(64, 24)
        Me.cmdClose.TabIndex = 4
        Me.cmdClose.Text = "Close"
        '
        'cmdLoadOpt
        '
        Me.cmdLoadOpt.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdLoadOpt.Location = New System.Drawing.Point(168, 264)
        Me.cmdLoadOpt.Name = "cmdLoadOpt"
        Me.cmdLoadOpt.Size = New System.Drawing.Size(104, 24)
        Me.cmdLoadOpt.TabIndex = 1
        Me.cmdLoadOpt.Text = "Load Option File"
        '
        'cmdSaveopt
        '
        Me.cmdSaveopt.Location = New System.Drawing.Point(288, 264)
        Me.cmdSaveopt.Name = "cmdSaveopt"
        Me.cmdSaveopt.Size = New System.Drawing.Size(104, 24)
        Me.cmdSaveopt.TabIndex = 2
        Me.cmdSaveopt.Text = "Save Option File"
        '
        'cmdExport
        '
        Me.cmdExport.Location = New System.Drawing.Point(416, 264)
        Me.cmdExport.Name = "cmdExport"
        Me.cmdExport.Size = New System.Drawing.Size(64, 24)
        Me.cmdExport.TabIndex = 3
        Me.cmdExport.Text = "Export"
        '
        'SaveFileDialog1
        '
        Me.SaveFileDialog1.FileName = "doc1"
        '
        'Aj_1092
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(600, 302)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.cmdExport, Me.cmdSaveopt, Me.cmdLoadOpt, Me.cmdClose, Me.TabControl1})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Export"
        Me.ShowInTaskbar = False
        Me.Tag = "Export"
        Me.Text = "Batch Export"
        Me.TabControl1.ResumeLayout(False)
        Me.tabOptions.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.tabServers.ResumeLayout(False)
        Me.GroupBox5.ResumeLayout(False)
        Me.tabDates.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.tabFields.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
