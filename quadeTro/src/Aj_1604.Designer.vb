Partial Class Aj_1604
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

  Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
  Friend WithEvents StatusBar1 As System.Windows.Forms.StatusBar
  Friend WithEvents TreeView1 As System.Windows.Forms.TreeView
  Friend WithEvents mnuFile As System.Windows.Forms.MenuItem
  Friend WithEvents mnuEdit As System.Windows.Forms.MenuItem
  Friend WithEvents mnuView As System.Windows.Forms.MenuItem
  Friend WithEvents mnuView_Contacts As System.Windows.Forms.MenuItem
  Friend WithEvents mnuView_StatusBar As System.Windows.Forms.MenuItem
  Friend WithEvents mnuView_ToolBar As System.Windows.Forms.MenuItem
  Friend WithEvents mnuTools As System.Windows.Forms.MenuItem
  Friend WithEvents mnuHelp As System.Windows.Forms.MenuItem
  Friend WithEvents mnuFile_New As System.Windows.Forms.MenuItem
  Friend WithEvents mnuFile_NewContact As System.Windows.Forms.MenuItem
  Friend WithEvents mnuFile_Open As System.Windows.Forms.MenuItem
  Friend WithEvents mnuTools_Options As System.Windows.Forms.MenuItem
  Friend WithEvents mnuFile_NewResource As System.Windows.Forms.MenuItem
  Friend WithEvents Tree_ContextMenu As System.Windows.Forms.ContextMenu
  Friend WithEvents mnuTreePopup_New As System.Windows.Forms.MenuItem
  Friend WithEvents mnuTreePopup_Change As System.Windows.Forms.MenuItem
  Friend WithEvents mnuTreePopup_Delete As System.Windows.Forms.MenuItem
  Friend WithEvents mnuTreePopup_NewContact As System.Windows.Forms.MenuItem
  Friend WithEvents mnuTreePopup_NewResource As System.Windows.Forms.MenuItem
  Friend WithEvents mnuFile_NewResCheck As System.Windows.Forms.MenuItem
  Friend WithEvents mnuTreePopup_NewResCheck As System.Windows.Forms.MenuItem
  Friend WithEvents ListViewLog As System.Windows.Forms.ListView
  Friend WithEvents mnuTools_ScheduleBuilder As System.Windows.Forms.MenuItem
  Friend WithEvents mnuTools_Holidays As System.Windows.Forms.MenuItem
  Friend WithEvents ToolNew_ContextMenu As System.Windows.Forms.ContextMenu
  Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
  Friend WithEvents ToolBar1 As System.Windows.Forms.ToolBar
  Friend WithEvents tb_New As System.Windows.Forms.ToolBarButton
  Friend WithEvents tb_SortAsc As System.Windows.Forms.ToolBarButton
  Friend WithEvents tb_SortDesc As System.Windows.Forms.ToolBarButton
  Friend WithEvents tb_Sep1 As System.Windows.Forms.ToolBarButton
  Friend WithEvents tb_Open As System.Windows.Forms.ToolBarButton
  Friend WithEvents toolmnu_NewContact As System.Windows.Forms.MenuItem
  Friend WithEvents toolmnu_NewResource As System.Windows.Forms.MenuItem
  Friend WithEvents toolmnu_NewResTest As System.Windows.Forms.MenuItem
  Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
  Friend WithEvents mnuFile_Exit As System.Windows.Forms.MenuItem
  Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
  Friend WithEvents mnuFile_Export As System.Windows.Forms.MenuItem
  Friend WithEvents MenuItem4 As System.Windows.Forms.MenuItem
  Friend WithEvents MenuItem5 As System.Windows.Forms.MenuItem
  Friend WithEvents mnuEdit_Cut As System.Windows.Forms.MenuItem
  Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
  Friend WithEvents MenuItem6 As System.Windows.Forms.MenuItem
  Friend WithEvents mnuHelp_Register As System.Windows.Forms.MenuItem
  Friend WithEvents mnuHelp_Search As System.Windows.Forms.MenuItem
  Friend WithEvents mnuHelp_Contents As System.Windows.Forms.MenuItem
  Friend WithEvents mnuHelp_Support As System.Windows.Forms.MenuItem
  Friend WithEvents mnuTools_Restart As System.Windows.Forms.MenuItem
  Friend WithEvents mnuTools_Halt As System.Windows.Forms.MenuItem
  Friend WithEvents mnuTreePopup_StopExec As System.Windows.Forms.MenuItem
  Friend WithEvents mnuTreePopup_ViewLog As System.Windows.Forms.MenuItem
  Friend WithEvents mnuTreePopup_execNow As System.Windows.Forms.MenuItem
  Friend WithEvents Log_ContextMenu As System.Windows.Forms.ContextMenu
  Friend WithEvents MenuItem14 As System.Windows.Forms.MenuItem
  Friend WithEvents mnuLogPopup_Details As System.Windows.Forms.MenuItem
  Friend WithEvents mnuLogPopup_History As System.Windows.Forms.MenuItem
  Friend WithEvents mnuLogPopup_Delete As System.Windows.Forms.MenuItem
  Friend WithEvents mnuLogPopup_ClearLog As System.Windows.Forms.MenuItem
  Friend WithEvents mnuLogPopup_Refresh As System.Windows.Forms.MenuItem
  Friend WithEvents MnuView_Log As System.Windows.Forms.MenuItem
  Friend WithEvents mnuView_SysLog As System.Windows.Forms.MenuItem
  Friend WithEvents tb_Stop As System.Windows.Forms.ToolBarButton
  Friend WithEvents tb_Start As System.Windows.Forms.ToolBarButton
  Friend WithEvents tb_Help As System.Windows.Forms.ToolBarButton
  Friend WithEvents tb_History As System.Windows.Forms.ToolBarButton
  Friend WithEvents tb_Sep2 As System.Windows.Forms.ToolBarButton
  Friend WithEvents tb_Sep3 As System.Windows.Forms.ToolBarButton
  Friend WithEvents tb_Support As System.Windows.Forms.ToolBarButton
  Friend WithEvents tb_Sep4 As System.Windows.Forms.ToolBarButton
  Friend WithEvents tb_Sep5 As System.Windows.Forms.ToolBarButton
  Friend WithEvents mnuView_Captions As System.Windows.Forms.MenuItem
  Friend WithEvents mnuData_Utilities As System.Windows.Forms.MenuItem
  Friend WithEvents mnuData_Utilities_Compact As System.Windows.Forms.MenuItem
  Friend WithEvents mnuDate_Utilities_Archive As System.Windows.Forms.MenuItem
  Friend WithEvents mnuReports As System.Windows.Forms.MenuItem
    Friend WithEvents mnuView_ServerTests As System.Windows.Forms.MenuItem
    Friend WithEvents mnuView_Servers As System.Windows.Forms.MenuItem
    Friend WithEvents tb_Reports As System.Windows.Forms.ToolBarButton
    Friend WithEvents mnuFile_Archive As System.Windows.Forms.MenuItem
    Friend WithEvents tb_Export As System.Windows.Forms.ToolBarButton
    Friend WithEvents mnuHelp_About As System.Windows.Forms.MenuItem
    Friend WithEvents MnuHelp_BugReport As System.Windows.Forms.MenuItem

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(Aj_1604))
        Me.MainMenu1 = New System.Windows.Forms.MainMenu
        Me.mnuFile = New System.Windows.Forms.MenuItem
        Me.mnuFile_New = New System.Windows.Forms.MenuItem
        Me.mnuFile_NewContact = New System.Windows.Forms.MenuItem
        Me.mnuFile_NewResource = New System.Windows.Forms.MenuItem
        Me.mnuFile_NewResCheck = New System.Windows.Forms.MenuItem
        Me.mnuFile_Open = New System.Windows.Forms.MenuItem
        Me.MenuItem2 = New System.Windows.Forms.MenuItem
        Me.MenuItem4 = New System.Windows.Forms.MenuItem
        Me.mnuFile_Export = New System.Windows.Forms.MenuItem
        Me.mnuFile_Archive = New System.Windows.Forms.MenuItem
        Me.MenuItem5 = New System.Windows.Forms.MenuItem
        Me.mnuFile_Exit = New System.Windows.Forms.MenuItem
        Me.mnuEdit = New System.Windows.Forms.MenuItem
        Me.mnuEdit_Cut = New System.Windows.Forms.MenuItem
        Me.MenuItem3 = New System.Windows.Forms.MenuItem
        Me.MenuItem6 = New System.Windows.Forms.MenuItem
        Me.mnuView = New System.Windows.Forms.MenuItem
        Me.mnuView_Contacts = New System.Windows.Forms.MenuItem
        Me.mnuView_Servers = New System.Windows.Forms.MenuItem
        Me.mnuView_ServerTests = New System.Windows.Forms.MenuItem
        Me.mnuView_StatusBar = New System.Windows.Forms.MenuItem
        Me.mnuView_ToolBar = New System.Windows.Forms.MenuItem
        Me.mnuView_Captions = New System.Windows.Forms.MenuItem
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.MnuView_Log = New System.Windows.Forms.MenuItem
        Me.mnuView_SysLog = New System.Windows.Forms.MenuItem
        Me.mnuReports = New System.Windows.Forms.MenuItem
        Me.mnuTools = New System.Windows.Forms.MenuItem
        Me.mnuTools_Restart = New System.Windows.Forms.MenuItem
        Me.mnuTools_Halt = New System.Windows.Forms.MenuItem
        Me.mnuTools_ScheduleBuilder = New System.Windows.Forms.MenuItem
        Me.mnuTools_Holidays = New System.Windows.Forms.MenuItem
        Me.mnuData_Utilities = New System.Windows.Forms.MenuItem
        Me.mnuDate_Utilities_Archive = New System.Windows.Forms.MenuItem
        Me.mnuData_Utilities_Compact = New System.Windows.Forms.MenuItem
        Me.mnuTools_Options = New System.Windows.Forms.MenuItem
        Me.mnuHelp = New System.Windows.Forms.MenuItem
        Me.mnuHelp_Contents = New System.Windows.Forms.MenuItem
        Me.mnuHelp_Search = New System.Windows.Forms.MenuItem
        Me.mnuHelp_Register = New System.Windows.Forms.MenuItem
        Me.mnuHelp_Support = New System.Windows.Forms.MenuItem
        Me.StatusBar1 = New System.Windows.Forms.StatusBar
        Me.ToolNew_ContextMenu = New System.Windows.Forms.ContextMenu
        Me.toolmnu_NewContact = New System.Windows.Forms.MenuItem
        Me.toolmnu_NewResource = New System.Windows.Forms.MenuItem
        Me.toolmnu_NewResTest = New System.Windows.Forms.MenuItem
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.TreeView1 = New System.Windows.Forms.TreeView
        Me.Tree_ContextMenu = New System.Windows.Forms.ContextMenu
        Me.mnuTreePopup_New = New System.Windows.Forms.MenuItem
        Me.mnuTreePopup_NewContact = New System.Windows.Forms.MenuItem
        Me.mnuTreePopup_NewResource = New System.Windows.Forms.MenuItem
        Me.mnuTreePopup_NewResCheck = New System.Windows.Forms.MenuItem
        Me.mnuTreePopup_Change = New System.Windows.Forms.MenuItem
        Me.mnuTreePopup_Delete = New System.Windows.Forms.MenuItem
        Me.mnuTreePopup_ViewLog = New System.Windows.Forms.MenuItem
        Me.mnuTreePopup_StopExec = New System.Windows.Forms.MenuItem
        Me.mnuTreePopup_execNow = New System.Windows.Forms.MenuItem
        Me.ListViewLog = New System.Windows.Forms.ListView
        Me.Log_ContextMenu = New System.Windows.Forms.ContextMenu
        Me.mnuLogPopup_Details = New System.Windows.Forms.MenuItem
        Me.mnuLogPopup_History = New System.Windows.Forms.MenuItem
        Me.mnuLogPopup_Delete = New System.Windows.Forms.MenuItem
        Me.MenuItem14 = New System.Windows.Forms.MenuItem
        Me.mnuLogPopup_ClearLog = New System.Windows.Forms.MenuItem
        Me.mnuLogPopup_Refresh = New System.Windows.Forms.MenuItem
        Me.tb_New = New System.Windows.Forms.ToolBarButton
        Me.ToolBar1 = New System.Windows.Forms.ToolBar
        Me.tb_Open = New System.Windows.Forms.ToolBarButton
        Me.tb_History = New System.Windows.Forms.ToolBarButton
        Me.tb_Sep1 = New System.Windows.Forms.ToolBarButton
        Me.tb_Reports = New System.Windows.Forms.ToolBarButton
        Me.tb_Export = New System.Windows.Forms.ToolBarButton
        Me.tb_Help = New System.Windows.Forms.ToolBarButton
        Me.tb_Sep2 = New System.Windows.Forms.ToolBarButton
        Me.tb_Start = New System.Windows.Forms.ToolBarButton
        Me.tb_Stop = New System.Windows.Forms.ToolBarButton
        Me.tb_Sep3 = New System.Windows.Forms.ToolBarButton
        Me.tb_SortDesc = New System.Windows.Forms.ToolBarButton
        Me.tb_SortAsc = New System.Windows.Forms.ToolBarButton
        Me.tb_Sep4 = New System.Windows.Forms.ToolBarButton
        Me.tb_Sep5 = New System.Windows.Forms.ToolBarButton
        Me.tb_Support = New System.Windows.Forms.ToolBarButton
        Me.mnuHelp_About = New System.Windows.Forms.MenuItem
        Me.MnuHelp_BugReport = New System.Windows.Forms.MenuItem
        Me.SuspendLayout()
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuFile, Me.mnuEdit, Me.mnuView, Me.mnuReports, Me.mnuTools, Me.mnuHelp})
        '
        'mnuFile
        '
        Me.mnuFile.Index = 0
        Me.mnuFile.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuFile_New, Me.mnuFile_Open, Me.MenuItem2, Me.MenuItem4, Me.mnuFile_Export, Me.mnuFile_Archive, Me.MenuItem5, Me.mnuFile_Exit})
        Me.mnuFile.Text = "&File"
        '
        'mnuFile_New
        '
        Me.mnuFile_New.Index = 0
        Me.mnuFile_New.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuFile_NewContact, Me.mnuFile_NewResource, Me.mnuFile_NewResCheck})
        Me.mnuFile_New.Shortcut = System.Windows.Forms.Shortcut.CtrlN
        Me.mnuFile_New.Text = "&New"
        '
        'mnuFile_NewContact
        '
        Me.mnuFile_NewContact.Index = 0
        Me.mnuFile_NewContact.Text = "Contact"
        '
        'mnuFile_NewResource
        '
        Me.mnuFile_NewResource.Index = 1
        Me.mnuFile_NewResource.Text = "Resource"
        '
        'mnuFile_NewResCheck
        '
        Me.mnuFile_NewResCheck.Index = 2
        Me.mnuFile_NewResCheck.Text = "Resource Check"
        '
        'mnuFile_Open
        '
        Me.mnuFile_Open.Index = 1
        Me.mnuFile_Open.Shortcut = System.Windows.Forms.Shortcut.CtrlO
        Me.mnuFile_Open.Text = "&Open"
        '
        'MenuItem2
        '
        Me.MenuItem2.Index = 2
        Me.MenuItem2.Text = "Close"
        Me.MenuItem2.Visible = False
        '
        'MenuItem4
        '
        Me.MenuItem4.Index = 3
        Me.MenuItem4.Text = "-"
        '
        'mnuFile_Export
        '
        Me.mnuFile_Export.Index = 4
        Me.mnuFile_Export.Text = "&Export..."
        '
        'mnuFile_Archive
        '
        Me.mnuFile_Archive.Index = 5
        Me.mnuFile_Archive.Text = "&Archive Log..."
        Me.mnuFile_Archive.Visible = False
        '
        'MenuItem5
        '
        Me.MenuItem5.Index = 6
        Me.MenuItem5.Text = "-"
        '
        'mnuFile_Exit
        '
        Me.mnuFile_Exit.Index = 7
        Me.mnuFile_Exit.Text = "E&xit"
        '
        'mnuEdit
        '
        Me.mnuEdit.Index = 1
        Me.mnuEdit.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuEdit_Cut, Me.MenuItem3, Me.MenuItem6})
        Me.mnuEdit.Text = "&Edit"
        Me.mnuEdit.Visible = False
        '
        'mnuEdit_Cut
        '
        Me.mnuEdit_Cut.Index = 0
        Me.mnuEdit_Cut.Shortcut = System.Windows.Forms.Shortcut.CtrlX
        Me.mnuEdit_Cut.Text = "Cu&t"
        '
        'MenuItem3
        '
        Me.MenuItem3.Index = 1
        Me.MenuItem3.Shortcut = System.Windows.Forms.Shortcut.CtrlC
        Me.MenuItem3.Text = "&Copy"
        '
        'MenuItem6
        '
        Me.MenuItem6.Index = 2
        Me.MenuItem6.Shortcut = System.Windows.Forms.Shortcut.CtrlV
        Me.MenuItem6.Text = "&Paste"
        '
        'mnuView
        '
        Me.mnuView.Index = 2
        Me.mnuView.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuView_Contacts, Me.mnuView_Servers, Me.mnuView_ServerTests, Me.mnuView_StatusBar, Me.mnuView_ToolBar, Me.mnuView_Captions, Me.MenuItem1, Me.MnuView_Log, Me.mnuView_SysLog})
        Me.mnuView.Text = "&View"
        '
        'mnuView_Contacts
        '
        Me.mnuView_Contacts.Index = 0
        Me.mnuView_Contacts.Text = "Contacts"
        Me.mnuView_Contacts.Visible = False
        '
        'mnuView_Servers
        '
        Me.mnuView_Servers.Index = 1
        Me.mnuView_Servers.Text = "Resources"
        Me.mnuView_Servers.Visible = False
        '
        'mnuView_ServerTests
        '
        Me.mnuView_ServerTests.Index = 2
        Me.mnuView_ServerTests.Text = "Activities"
        Me.mnuView_ServerTests.Visible = False
        '
        'mnuView_StatusBar
        '
        Me.mnuView_StatusBar.Checked = True
        Me.mnuView_StatusBar.Index = 3
        Me.mnuView_StatusBar.Text = "&Status Bar"
        '
        'mnuView_ToolBar
        '
        Me.mnuView_ToolBar.Checked = True
        Me.mnuView_ToolBar.Index = 4
        Me.mnuView_ToolBar.Text = "&Toolbar"
        '
        'mnuView_Captions
        '
        Me.mnuView_Captions.Index = 5
        Me.mnuView_Captions.Text = "Captions"
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 6
        Me.MenuItem1.Text = "-"
        '
        'MnuView_Log
        '
        Me.MnuView_Log.Index = 7
        Me.MnuView_Log.Text = "Activity &Log"
        '
        'mnuView_SysLog
        '
        Me.mnuView_SysLog.Index = 8
        Me.mnuView_SysLog.Text = "&System Log"
        '
        'mnuReports
        '
        Me.mnuReports.Index = 3
        Me.mnuReports.Text = "&Reports"
        '
        'mnuTools
        '
        Me.mnuTools.Index = 4
        Me.mnuTools.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuTools_Restart, Me.mnuTools_Halt, Me.mnuTools_ScheduleBuilder, Me.mnuTools_Holidays, Me.mnuData_Utilities, Me.mnuTools_Options})
        Me.mnuTools.Text = "&Tools"
        '
        'mnuTools_Restart
        '
        Me.mnuTools_Restart.Index = 0
        Me.mnuTools_Restart.Text = "&Start Monitor"
        '
        'mnuTools_Halt
        '
        Me.mnuTools_Halt.Index = 1
        Me.mnuTools_Halt.Text = "S&top Monitor"
        '
        'mnuTools_ScheduleBuilder
        '
        Me.mnuTools_ScheduleBuilder.Index = 2
        Me.mnuTools_ScheduleBuilder.Text = "Schedule &Builder"
        '
        'mnuTools_Holidays
        '
        Me.mnuTools_Holidays.Index = 3
        Me.mnuTools_Holidays.Text = "&Holidays"
        '
        'mnuData_Utilities
        '
        Me.mnuData_Utilities.Index = 4
        Me.mnuData_Utilities.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuDate_Utilities_Archive, Me.mnuData_Utilities_Compact})
        Me.mnuData_Utilities.Text = "&Data Utilities"
        '
        'mnuDate_Utilities_Archive
        '
        Me.mnuDate_Utilities_Archive.Index = 0
        Me.mnuDate_Utilities_Archive.Text = "&Archive"
        '
        'mnuData_Utilities_Compact
        '
        Me.mnuData_Utilities_Compact.Index = 1
        Me.mnuData_Utilities_Compact.Text = "&Compact"
        '
        'mnuTools_Options
        '
        Me.mnuTools_Options.Index = 5
        Me.mnuTools_Options.Text = "&Options..."
        '
        'mnuHelp
        '
        Me.mnuHelp.Index = 5
        Me.mnuHelp.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuHelp_Contents, Me.mnuHelp_Search, Me.mnuHelp_Register, Me.mnuHelp_Support, Me.MnuHelp_BugReport, Me.mnuHelp_About})
        Me.mnuHelp.Text = "&Help"
        '
        'mnuHelp_Contents
        '
        Me.mnuHelp_Contents.Index = 0
        Me.mnuHelp_Contents.Text = "&Contents"
        '
        'mnuHelp_Search
        '
        Me.mnuHelp_Search.Index = 1
        Me.mnuHelp_Search.Text = "&Search"
        '
        'mnuHelp_Register
        '
        Me.mnuHelp_Register.Index = 2
        Me.mnuHelp_Register.Text = "&Register"
        '
        'mnuHelp_Support
        '
        Me.mnuHelp_Support.Index = 3
        Me.mnuHelp_Support.Text = "S&upport"
        '
        'StatusBar1
        '
        Me.StatusBar1.Location = New System.Drawing.Point(0, 288)
        Me.StatusBar1.Name = "StatusBar1"
        Me.StatusBar1.Size = New System.Drawing.Size(600, 22)
        Me.StatusBar1.TabIndex = 0
        Me.StatusBar1.Text = "StatusBar1"
        '
        'ToolNew_ContextMenu
        '
        Me.ToolNew_ContextMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.toolmnu_NewContact, Me.toolmnu_NewResource, Me.toolmnu_NewResTest})
        '
        'toolmnu_NewContact
        '
        Me.toolmnu_NewContact.Index = 0
        Me.toolmnu_NewContact.Text = "Contact"
        '
        'toolmnu_NewResource
        '
        Me.toolmnu_NewResource.Index = 1
        Me.toolmnu_NewResource.Text = "Resource"
        '
        'toolmnu_NewResTest
        '
        Me.toolmnu_NewResTest.Index = 2
        Me.toolmnu_NewResTest.Text = "Resource Check"
        '
        'ImageList1
        '
        Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        '
        'TreeView1
        '
        Me.TreeView1.ContextMenu = Me.Tree_ContextMenu
        Me.TreeView1.HideSelection = False
        Me.TreeView1.ImageIndex = -1
        Me.TreeView1.Location = New System.Drawing.Point(0, 48)
        Me.TreeView1.Name = "TreeView1"
        Me.TreeView1.SelectedImageIndex = -1
        Me.TreeView1.Sorted = True
        Me.TreeView1.TabIndex = 2
        '
        'Tree_ContextMenu
        '
        Me.Tree_ContextMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuTreePopup_New, Me.mnuTreePopup_Change, Me.mnuTreePopup_Delete, Me.mnuTreePopup_ViewLog, Me.mnuTreePopup_StopExec, Me.mnuTreePopup_execNow})
        '
        'mnuTreePopup_New
        '
        Me.mnuTreePopup_New.Index = 0
        Me.mnuTreePopup_New.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuTreePopup_NewContact, Me.mnuTreePopup_NewResource, Me.mnuTreePopup_NewResCheck})
        Me.mnuTreePopup_New.Text = "Add"
        '
        'mnuTreePopup_NewContact
        '
        Me.mnuTreePopup_NewContact.Index = 0
        Me.mnuTreePopup_NewContact.Text = "Contact"
        '
        'mnuTreePopup_NewResource
        '
        Me.mnuTreePopup_NewResource.Index = 1
        Me.mnuTreePopup_NewResource.Text = "Resource"
        '
        'mnuTreePopup_NewResCheck
        '
        Me.mnuTreePopup_NewResCheck.Index = 2
        Me.mnuTreePopup_NewResCheck.Text = "Resource Check"
        '
        'mnuTreePopup_Change
        '
        Me.mnuTreePopup_Change.Index = 1
        Me.mnuTreePopup_Change.Text = "&Change"
        '
        'mnuTreePopup_Delete
        '
        Me.mnuTreePopup_Delete.Index = 2
        Me.mnuTreePopup_Delete.Text = "&Delete"
        '
        'mnuTreePopup_ViewLog
        '
        Me.mnuTreePopup_ViewLog.Index = 3
        Me.mnuTreePopup_ViewLog.Text = "View &Log"
        '
        'mnuTreePopup_StopExec
        '
        Me.mnuTreePopup_StopExec.Index = 4
        Me.mnuTreePopup_StopExec.Text = "Sto&p"
        '
        'mnuTreePopup_execNow
        '
        Me.mnuTreePopup_execNow.Index = 5
        Me.mnuTreePopup_execNow.Text = "E&xecute Now"
        '
        'ListViewLog
        '
        Me.ListViewLog.ContextMenu = Me.Log_ContextMenu
        Me.ListViewLog.FullRowSelect = True
        Me.ListViewLog.HideSelection = False
        Me.ListViewLog.Location = New System.Drawing.Point(216, 128)
        Me.ListViewLog.MultiSelect = False
        Me.ListViewLog.Name = "ListViewLog"
        Me.ListViewLog.Size = New System.Drawing.Size(80, 80)
        Me.ListViewLog.TabIndex = 3
        Me.ListViewLog.View = System.Windows.Forms.View.Details
        '
        'Log_ContextMenu
        '
        Me.Log_ContextMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuLogPopup_Details, Me.mnuLogPopup_History, Me.mnuLogPopup_Delete, Me.MenuItem14, Me.mnuLogPopup_ClearLog, Me.mnuLogPopup_Refresh})
        '
        'mnuLogPopup_Details
        '
        Me.mnuLogPopup_Details.Index = 0
        Me.mnuLogPopup_Details.Text = "Log"
        '
        'mnuLogPopup_History
        '
        Me.mnuLogPopup_History.Index = 1
        Me.mnuLogPopup_History.Text = "&History"
        '
        'mnuLogPopup_Delete
        '
        Me.mnuLogPopup_Delete.Index = 2
        Me.mnuLogPopup_Delete.Text = "&Delete"
        '
        'MenuItem14
        '
        Me.MenuItem14.Index = 3
        Me.MenuItem14.Text = "-"
        '
        'mnuLogPopup_ClearLog
        '
        Me.mnuLogPopup_ClearLog.Index = 4
        Me.mnuLogPopup_ClearLog.Text = "C&lear Log"
        '
        'mnuLogPopup_Refresh
        '
        Me.mnuLogPopup_Refresh.Index = 5
        Me.mnuLogPopup_Refresh.Text = "&Refresh"
        '
        'tb_New
        '
        Me.tb_New.DropDownMenu = Me.ToolNew_ContextMenu
        Me.tb_New.ImageIndex = 0
        Me.tb_New.Style = System.Windows.Forms.ToolBarButtonStyle.DropDownButton
        Me.tb_New.Tag = "Add"
        Me.tb_New.ToolTipText = "New"
        '
        'ToolBar1
        '
        Me.ToolBar1.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.tb_New, Me.tb_Open, Me.tb_History, Me.tb_Sep1, Me.tb_Reports, Me.tb_Export, Me.tb_Help, Me.tb_Sep2, Me.tb_Start, Me.tb_Stop, Me.tb_Sep3, Me.tb_SortDesc, Me.tb_SortAsc, Me.tb_Sep4, Me.tb_Sep5, Me.tb_Support})
        Me.ToolBar1.DropDownArrows = True
        Me.ToolBar1.ImageList = Me.ImageList1
        Me.ToolBar1.Location = New System.Drawing.Point(0, 0)
        Me.ToolBar1.Name = "ToolBar1"
        Me.ToolBar1.ShowToolTips = True
        Me.ToolBar1.Size = New System.Drawing.Size(600, 28)
        Me.ToolBar1.TabIndex = 1
        '
        'tb_Open
        '
        Me.tb_Open.ImageIndex = 8
        Me.tb_Open.Tag = "AddNew"
        Me.tb_Open.ToolTipText = "Open"
        '
        'tb_History
        '
        Me.tb_History.ImageIndex = 15
        Me.tb_History.Tag = "Log"
        Me.tb_History.ToolTipText = "Activity Log"
        '
        'tb_Sep1
        '
        Me.tb_Sep1.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'tb_Reports
        '
        Me.tb_Reports.ImageIndex = 18
        Me.tb_Reports.Tag = "rpt"
        Me.tb_Reports.ToolTipText = "Reports"
        '
        'tb_Export
        '
        Me.tb_Export.ImageIndex = 13
        Me.tb_Export.Tag = "Export"
        Me.tb_Export.ToolTipText = "Export"
        '
        'tb_Help
        '
        Me.tb_Help.ImageIndex = 11
        Me.tb_Help.Tag = "Help"
        Me.tb_Help.ToolTipText = "Help"
        '
        'tb_Sep2
        '
        Me.tb_Sep2.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'tb_Start
        '
        Me.tb_Start.ImageIndex = 17
        Me.tb_Start.Tag = "StartSvc"
        Me.tb_Start.ToolTipText = "Start Monitor"
        '
        'tb_Stop
        '
        Me.tb_Stop.ImageIndex = 16
        Me.tb_Stop.Tag = "StopSvc"
        Me.tb_Stop.ToolTipText = "Stop Monitor"
        '
        'tb_Sep3
        '
        Me.tb_Sep3.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'tb_SortDesc
        '
        Me.tb_SortDesc.ImageIndex = 10
        Me.tb_SortDesc.Tag = "SortDesc"
        Me.tb_SortDesc.ToolTipText = "Sort Descending"
        Me.tb_SortDesc.Visible = False
        '
        'tb_SortAsc
        '
        Me.tb_SortAsc.ImageIndex = 9
        Me.tb_SortAsc.Tag = "SortAsc"
        Me.tb_SortAsc.ToolTipText = "Sort Ascending"
        Me.tb_SortAsc.Visible = False
        '
        'tb_Sep4
        '
        Me.tb_Sep4.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        Me.tb_Sep4.Visible = False
        '
        'tb_Sep5
        '
        Me.tb_Sep5.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'tb_Support
        '
        Me.tb_Support.ImageIndex = 14
        Me.tb_Support.Tag = "Support"
        Me.tb_Support.ToolTipText = "Support"
        '
        'mnuHelp_About
        '
        Me.mnuHelp_About.Index = 5
        Me.mnuHelp_About.Text = "&About"
        '
        'MnuHelp_BugReport
        '
        Me.MnuHelp_BugReport.Index = 4
        Me.MnuHelp_BugReport.Text = "&Bug Report"
        '
        'Aj_1604
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(600, 310)
        Me.Controls.Add(Me.ListViewLog)
        Me.Controls.Add(Me.TreeView1)
        Me.Controls.Add(Me.ToolBar1)
        Me.Controls.Add(Me.StatusBar1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Menu = Me.MainMenu1
        Me.Name = "obnetoMain"
        Me.Tag = "obnetoMain"
        Me.Text = "quadeTro"
        Me.ResumeLayout(False)

    End Sub
End Class
