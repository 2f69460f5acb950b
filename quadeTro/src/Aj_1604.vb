' Runs the main window of a monitoring program. At startup it gives way to any copy already
' running, checks the boot mode and network state, and builds the tree, detail list, log list and
' status bar. It then restores saved window settings and starts a 5-second timer that pulls new
' Log rows and refreshes the service status icon. Tree nodes and list items carry a Tag made of a
' type letter ("C", "R" or "A") followed by a numeric ID, and nearly every handler splits that Tag
' to decide what to open, delete, run or stop. The tree and the detail list share a global
' selected type, which decides which columns the detail list shows.
Option Strict Off
Option Explicit On 
Imports System.Data.OleDb
Imports System.ComponentModel

Public Class Aj_1604

    ''' <summary>
    ''' CurrLogID must be -1 before the first LoadLog call, because that value is what makes LoadLog
    ''' clear the log list and load the recent tail of the Log table instead of only reading newer
    ''' rows.
    ''' </summary>
    Public Sub New()    ' required for Windows Form Designer support.

        MyBase.New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        CurrLogID = -1      ' Init the LogID to -1 to indicate first read

    End Sub


#Region "Private Variables"
   ''' <summary>
   ''' DateAndTime.Timer gives the seconds since midnight at the moment the form object is created.
   ''' </summary>
   Private StartUpTime As Double = DateAndTime.Timer
Private ct As Aj_282
Private rt As Aj_597
Private rct As Aj_405
Private lLog As System.Windows.Forms.ListView
Private LogLoading As Boolean = False  '  Flag to indicate someone's accessing the log
''' <summary>
''' Highest LogID already shown in the log list. LoadLog reads only rows above it and advances it
''' row by row, so each timer tick picks up new entries only.
''' </summary>
Private CurrLogID As Long       ' Parm indicating last LogID previously read
''' <summary>
''' Set by TreeView1_AfterSelect to the numeric part of the selected node's Tag, or 0 for a root
''' node. Several handlers declare a local of the same name that hides this field.
''' </summary>
Private iSelectedID As Integer       ' ID Field of item actually selected
''' <summary>
''' lvC and lvL each keep a column index, an order of 1 or -1, and a cTypes list that holds one
''' entry per column, in column order. The column-click handlers and BuildDisplay keep these in step
''' with the list's Sorting property.
''' </summary>
Private lvC As Aj_1893 'Column Sorter for Listview1 
Private lvL As Aj_1893 'Column Sorter for Listview2
#End Region


#Region "Public Funtionality"
''' <summary>
''' One entry per report row read by Aj_1886. Each is added to fRpt as a boxed copy, so reusing a
''' single variable for every row is fine.
''' </summary>
Private Structure rptTabQ
  Dim rptName As String
  Dim rptShowOnMena As Boolean
End Structure
''' <summary>
''' panel1 shows messages and stretches to fill the bar, panel2 shows the date with the time as its
''' tooltip, and panel3 holds only the monitor status icon.
''' </summary>
Private panel1 As New StatusBarPanel
Private panel2 As New StatusBarPanel
Private panel3 As New StatusBarPanel
''' <summary>
''' amLastStat value seen on the previous status read. It stays at the default Date (year 1) until
''' the first non-null value is read, and SetMonitorStatus compares later reads against it.
''' </summary>
Private dateLastStat As Date


 Public WithEvents listView1 As New System.Windows.Forms.ListView
  ''' <summary>
  ''' OnMainTimer calls SetMonitorStatus only after this time has passed. SetMonitorStatus sets it
  ''' 90 seconds ahead, the service menu handlers 10 seconds ahead, and LoadLog to now.
  ''' </summary>
  Private NextStatCheckDate As Date ' Date to next actually check the status
  ''' <summary>
  ''' Timers.Timer with SynchronizingObject set to the form, so Elapsed runs on the UI thread and
  ''' can touch the controls directly.
  ''' </summary>
  Dim MainTimer As Timers.Timer
''' <summary>
''' Report entries gathered by Aj_1886 from the report table, one per row.
''' </summary>
Public fRpt As New Collection
  ''' <summary>
  ''' Windows Forms needs a single-threaded apartment on the UI thread, which STAThread gives this
  ''' entry point.
  ''' </summary>
  <STAThread()> Public Shared Sub Main()
        System.Windows.Forms.Application.Run(New Aj_1604())
    End Sub
#End Region
#Region "Private Methods"
    ''' <summary>
    ''' Startup order matters here. The duplicate-instance check and the safe-mode check run before
    ''' anything is built. Tree roots and sorters must exist before LoadLog and MyPrologue run.
    ''' Registration and database checks come before the timer starts, so the timer never fires
    ''' during the dialogs.
    ''' </summary>
    Private Sub obnetoMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' PUT THIS INTO Sub Main!
        ' ABSOLUTELY ONLY 1 INSTANCE!
        '
        Dim myProcess() As Process = Process.GetProcessesByName(Diagnostics.Process.GetCurrentProcess.ProcessName)
        Dim prc As Process
        Dim hWnd As IntPtr
        ' A second process with the same name means a copy is already running. The first two
        ' entries are examined to find the one that is not this process, and that one is brought
        ' forward. After that, End stops this process at once.
        If myProcess.Length > 1 Then
            ' there is already one running!
            ' get handle of main window.

            prc = myProcess(0)
            ' If the first entry is this process, the other window handle is taken from the second
            ' entry. For example, with IDs [this, other], hWnd comes from the other one.
            If prc.Id = Diagnostics.Process.GetCurrentProcess.Id Then
                hWnd = myProcess(1).MainWindowHandle
            Else    ' found the first one!
                hWnd = prc.MainWindowHandle
            End If

            ' A minimized window is restored first, because SetForegroundWindow alone does not
            ' un-minimize it.
            If Aj_813.IsIconic(hWnd) Then
                Aj_813.ShowWindow(hWnd, SW_RESTORE)
            End If

            ' bring it to the top.
            Aj_813.SetForegroundWindow(hWnd)

            ' now get outta here
            End
        End If

        ' Display Warning If Booted into Safe Mode
        If SystemInformation.BootMode <> 0 Then
            ' BootMode is 0 for a normal boot. Any other mode shows an error and closes the form
            ' before any control or timer is set up.
            gblPutMsg(gblc_ScoutName & vbCrLf & Constbooting, PutMsgTypes.gblError, 0)
            Me.Close()
            Exit Sub
        End If

        ' Display Warning Widows is Offline
        If Not SystemInformation.Network Then
            ' Without a network the program still starts; the message is only informational.
            gblPutMsg(gblc_OfflineName & vbCrLf & gblChkScreenResolution, PutMsgTypes.gblInfo, 0)
        End If
        Me.Cursor = Cursors.AppStarting
        Aj_1905.Main(True)
        ' A default name in the configuration marks a first run. That triggers the registration
        ' dialogs further down and suppresses the trial warning at the end.
        If g.C_Info.Name = gblcDefVersionInfoName Then bFirstTimeIn = True
        obnetoMainref = Me
        Prologue(Me)

        ' The four status icons are loaded once here. LoadLog later compares panel3.Icon by
        ' reference against icoGreen, so these objects must not be replaced elsewhere.
        Dim rm As System.Resources.ResourceManager = New System.Resources.ResourceManager("quadeTro.images", GetType(Aj_1604).Assembly)

        icoGreen = CType(rm.GetObject("obneto25"), System.Drawing.Icon)
        icoYellow = CType(rm.GetObject("obnetoYellow"), System.Drawing.Icon)
        icoRed = CType(rm.GetObject("obnetoRed"), System.Drawing.Icon)
        icoMaroon = CType(rm.GetObject("obnetoMaroon"), System.Drawing.Icon)

        panel1.BorderStyle = StatusBarPanelBorderStyle.Sunken
        panel1.Text = constPrepareToStart
        panel1.AutoSize = StatusBarPanelAutoSize.Spring


        panel2.BorderStyle = StatusBarPanelBorderStyle.Sunken
        ' panel2 gets its first date and time here. OnMainTimer refreshes both on every tick.
        panel2.ToolTipText = System.DateTime.Now.ToShortTimeString
        panel2.Text = System.DateTime.Now.ToLongDateString
        panel2.AutoSize = StatusBarPanelAutoSize.Contents
        panel3.BorderStyle = StatusBarPanelBorderStyle.Sunken
        panel3.AutoSize = StatusBarPanelAutoSize.None
        panel3.Width = 24
        ' The status icon is set once before the first timer tick. This also primes dateLastStat
        ' and NextStatCheckDate.
        SetMonitorStatus(panel3)


        StatusBar1.Panels.Add(panel1)
        StatusBar1.Panels.Add(panel2)
        StatusBar1.Panels.Add(panel3)
        StatusBar1.ShowPanels = True

        listView1.FullRowSelect = True
        listView1.HideSelection = False
        listView1.Sorting = SortOrder.Ascending
        ' listView1 is the detail list, and its right-click menu is the same tree popup menu.
        ' PopupMenuSetup adjusts that menu for whichever item or node was clicked.
        listView1.ContextMenu = Tree_ContextMenu

        ' lvC starts with no column types. BuildDisplay fills them when a tree type is selected.
        lvC = New Aj_1893
        listView1.ListViewItemSorter = lvC
        listView1.Sorting = System.Windows.Forms.SortOrder.Ascending

        Dim TreeSplit As Splitter
        Dim LogSplit As Splitter
        TreeSplit = New Splitter
        LogSplit = New Splitter
        ' lLog and ListViewLog are the same control. Later code uses both names.
        lLog = ListViewLog
        ' Docked controls are laid out starting from the end of the Controls collection. The
        ' AddRange below therefore lists listView1 first, so its Fill dock takes whatever space
        ' the toolbar, status bar, tree, splitters and log list leave.
        TreeView1.Dock = DockStyle.Left
        TreeSplit.Dock = DockStyle.Left
        TreeSplit.MinExtra = 100
        TreeSplit.MinSize = 75
        listView1.Dock = DockStyle.Fill
        LogSplit.Dock = DockStyle.Bottom
        LogSplit.MinExtra = 100
        LogSplit.MinSize = 75
        '   Set up the Log List
        lvL = New Aj_1893
        ' Each log column is added together with its sort type in lvL.cTypes, so the column index
        ' and the type index match: date, number, then four text columns.
        ListViewLog.Dock = DockStyle.Bottom
        ListViewLog.Columns.Add(constListColumnDate, 120, HorizontalAlignment.Left)
        lvL.cTypes.Add(Aj_1893.ColTypeEnum.coltypedate)
        ListViewLog.Columns.Add(constListColumnID, 40, HorizontalAlignment.Left)
        lvL.cTypes.Add(Aj_1893.ColTypeEnum.coltypenum)
        ListViewLog.Columns.Add(constListColumnName, 120, HorizontalAlignment.Left)
        lvL.cTypes.Add(Aj_1893.ColTypeEnum.coltypetext)
        ListViewLog.Columns.Add(constListColumnResultType, 60, HorizontalAlignment.Left)
        lvL.cTypes.Add(Aj_1893.ColTypeEnum.coltypetext)
        ListViewLog.Columns.Add(constListColumnStatusCode, 40, HorizontalAlignment.Left)
        lvL.cTypes.Add(Aj_1893.ColTypeEnum.coltypetext)
        ListViewLog.Columns.Add(constListColumnDescription, 380, HorizontalAlignment.Left)
        lvL.cTypes.Add(Aj_1893.ColTypeEnum.coltypetext)


    ' The three roots carry a bare type letter as Tag, with no ID. Val of the empty remainder
    ' gives 0, which the handlers treat as "no item", so roots cannot be edited or deleted.
    Dim MyNode As TreeNode
        MyNode = TreeView1.Nodes.Add(constListColumnActivities)
        MyNode.Tag = "A"
        rct = New Aj_405(MyNode)
        MyNode = TreeView1.Nodes.Add(constListColumnResources)
        MyNode.Tag = "R"
        rt = New Aj_597(MyNode)
        MyNode = TreeView1.Nodes.Add(constListColumnContacts)
        MyNode.Tag = "C"
    ct = New Aj_282(MyNode)
        ' gblTree and gbllDisplay expose these controls to code outside this form. BuildDisplay
        ' and the delete and exec handlers work through gbllDisplay.
        gblTree = TreeView1
        listView1.View = View.Details
        gbllDisplay = listView1

        ' Add the display panel
        Me.Controls.AddRange(New System.Windows.Forms.Control() {listView1, LogSplit, Me.ListViewLog, TreeSplit, Me.TreeView1, Me.StatusBar1, Me.ToolBar1})


        ' CurrLogID is still -1 here, so this first call does a full load. The log sorter is
        ' attached only afterwards, so the bulk insert is not re-sorted row by row.
        LoadLog()

        '    Set up the Log List
        ListViewLog.ListViewItemSorter = lvL

        listView1.Tag = constlistview
        lLog.Tag = constLog
        TreeView1.Tag = constTree
        ' Builds the Reports menu from the database, before MyPrologue restores the saved caption
        ' and node settings.
        Aj_1886()
        ' Also selects the last-used tree root. That fires AfterSelect, which sets
        ' gblcSelectedType and builds the detail columns.
        MyPrologue() ' get MRU
        ' initialize the treeview
        gblUpdateTree()
   Me.Cursor = Cursors.Default


  ' On a first run the registration dialog and the welcome help page are shown before the database
  ' events check below.
  If bFirstTimeIn Then
   ' Start Up Registration Dialog
   Dim frm As New Aj_3223
    frm.ShowDialog(Me)
   frm.Dispose()
   Help.ShowHelp(Me, gblGetAppDirectory(g.AppPath) & constHelpPath, HelpNavigator.Topic, constWelcomeHTM)
  End If

        If bFirstTimeIn Then
            Dim frm As Aj_2218
            frm = New Aj_2218
            frm.ShowDialog(Me)
            ' bDBVersionID is refreshed only on a first run. Otherwise it keeps whatever value it
            ' had before this form loaded, and the check just below uses that value.
            bDBVersionID = gblDBSystemEventsCheck("")
            frm.Dispose()
        End If
        ' A failed events check offers re-registration. Cancel switches to trial mode. OK opens
        ' the registration dialog again, and if the flag is still False the process ends.
        If Not bDBVersionID Then
            ' Invalid System Events
            ' Either a database corruption or intentional tampering
            ' Switch to Trial Version; editing and running functions disabled
            Dim frm As Aj_2218
            Dim response As Integer
            ' gblPutMsg returns the button pressed. Only MsgBoxResult.Ok leads to the registration
            ' dialog.
            response = gblPutMsg(constMsgInvalidDB & vbCrLf & constMsgReRegister, PutMsgTypes.gblCancelOk, 0)
            If response <> MsgBoxResult.Ok Then
                gblSwitchtoTrial(True)   ' Switch to trial version
            Else
                frm = New Aj_2218
                frm.ShowDialog(Me)
                If bDBVersionID = False Then
                    ' still no go.
                    gblPutMsg(constMsgReRegister, PutMsgTypes.gblInfo, 0)
                    End
                End If
            End If
        End If


        ' iVersionKey is copied once here and used twice: for the backup condition and as the
        ' number printed in the trial warning.
        Dim iData As Long = iVersionKey
        ' The database is backed up at startup only when RegUpdate is 0 and the key is 27 or less.
        ' For example, a key of 27 backs up and 28 does not.
        If g.C_Info.RegUpdate = 0 And iData <= 27 Then
            gblBackupDatabase()
        End If


'    Start the main timer
        MainTimer = New Timers.Timer
        ' The timer starts only after every startup dialog has closed, so OnMainTimer cannot run
        ' over a half-built form.
        AddHandler MainTimer.Elapsed, AddressOf OnMainTimer
        MainTimer.SynchronizingObject = Me
        ' 5000 ms gives one tick every 5 seconds. OnMainTimer's events-check interval of 4822
        ' ticks is counted in these units.
        MainTimer.Interval = 5000
        MainTimer.AutoReset = True
        MainTimer.Start()
  ' Aj_1905.Main is called with True at the start of loading and with False here, bracketing the
  ' load work.
  Aj_1905.Main(False)
  ' The trial warning is five pieces joined with no separator: two message parts around a line
  ' break, then the version key, then a closing part.
  If bTrialVersion And Not bFirstTimeIn Then
   Dim myMsg(4) As String
   myMsg(0) = constMsgTrialWarning1
   myMsg(1) = vbCrLf
   myMsg(2) = constMsgTrialWarning2
   myMsg(3) = CStr(iData)
   myMsg(4) = constMsgTrialWarning3

   gblPutMsg(Join(myMsg, ""), PutMsgTypes.gblInfo, 0)
  End If
  ' Cleared so that later code sees a normal run, even after a first-run start.
  bFirstTimeIn = False
 End Sub
 ''' <summary>
 ''' The menu check mark and the status bar's visibility are flipped together, so they stay in
 ''' agreement.
 ''' </summary>
 Private Sub mnuView_StatusBar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuView_StatusBar.Click
  mnuView_StatusBar.Checked = Not mnuView_StatusBar.Checked
  StatusBar1.Visible = Not StatusBar1.Visible
 End Sub

 Private Sub mnuView_ToolBar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuView_ToolBar.Click
  mnuView_ToolBar.Checked = Not mnuView_ToolBar.Checked
  ToolBar1.Visible = Not ToolBar1.Visible
 End Sub

 ''' <summary>
 ''' The selected node's Tag splits into type and ID. For example, "R15" gives type "R" and ID 15,
 ''' while a root "R" gives ID 0 and UpdateNode opens nothing. A node must be selected, because
 ''' SelectedNode is read without a check.
 ''' </summary>
 Private Sub TreeView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TreeView1.DoubleClick
  Dim iSelectedID As Integer
  Dim strSelectedType As String

  Dim myNode As TreeNode
  myNode = TreeView1.SelectedNode
  strSelectedType = Mid(myNode.Tag.ToString, 1, 1)
  iSelectedID = Val(Mid(myNode.Tag.ToString, 2))
  UpdateNode(strSelectedType, iSelectedID)
 End Sub

 ''' <summary>
 ''' The first selected item is used. This expects at least one item to be selected, because Item(0)
 ''' is read without a check.
 ''' </summary>
 Private Sub ListView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles listView1.DoubleClick
  Dim iSelectedID As Integer
  Dim strSelectedType As String
  Dim item As ListViewItem
  item = listView1.SelectedItems.Item(0)
  strSelectedType = Mid(item.Tag.ToString, 1, 1)
  iSelectedID = Val(Mid(item.Tag.ToString, 2))
  UpdateNode(strSelectedType, iSelectedID)
 End Sub

 ''' <summary>
 ''' A second argument of 0 opens the contact form for a new record. UpdateNode passes a real ID to
 ''' the same form to edit one.
 ''' </summary>
 Private Sub mnuFile_NewContact_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFile_NewContact.Click
  Cursor.Current = Cursors.WaitCursor
  Dim cForm As Aj_1025
  cForm = New Aj_1025(ct, 0)
  cForm.ShowDialog(Me)
 End Sub
 Private Sub mnuFile_NewResource_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFile_NewResource.Click
  Cursor.Current = Cursors.WaitCursor
  Dim rForm As New Aj_2755(rt, 0)
  rForm.ShowDialog(Me)
 End Sub
 ''' <summary>
 ''' The activity form receives all three tree-backed objects; ID 0 means a new activity.
 ''' </summary>
 Private Sub mnuFile_NewResCheck_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFile_NewResCheck.Click
  Cursor.Current = Cursors.WaitCursor
  Dim lForm As New Aj_2524(rct, ct, rt, 0)
  lForm.ShowDialog(Me)
 End Sub
    ''' <summary>
    ''' Chooses what to show by the Tag of the focused control. An activity node or list item opens
    ''' the activity log form, and a log row opens the record form for that log entry. bFound starts
    ''' as True and is cleared when a dialog opens, so the info message appears only when nothing
    ''' was shown.
    ''' </summary>
    Private Sub MnuView_Log_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuView_Log.Click
        ' Display active popup menu selection

        Dim iSelectedID As Integer
        Dim bFound As Boolean = True

        ' Set up a nonspecific tabopen object to satisfy VB calling requirements

        Dim ld As Object
        Dim rec As Object

        Dim ctl As System.Windows.Forms.Control
        ctl = Me.ActiveControl
        ' The "tvw" and "lst" cases compare against literal tags, while the log case compares
        ' against constLog, the value LoadForm assigned to lLog.Tag.
        Select Case CStr(ctl.Tag)
            Case "tvw"
                ' Case we are in a tree node
                Dim item As TreeNode
                Dim strSelectedType As String
                item = TreeView1.SelectedNode
                strSelectedType = Mid(item.Tag.ToString, 1, 1)
                Select Case strSelectedType
                    Case "A"
                        ' If activity, show the log
                        iSelectedID = Val(Mid(item.Tag.ToString, 2))
                        ' A nonzero ID counts as True, so an activity root (ID 0) falls through to
                        ' the info message.
                        If iSelectedID Then      ' Don't pop unless there's an ID to display
                            Cursor.Current = Cursors.WaitCursor
                            ld = New Aj_3171(iSelectedID)
                            ld.showdialog(Me)
                            bFound = False
                        End If
                End Select      ' furgure case type
            Case constLog
                ' A nonzero count counts as True. With several rows selected, only the first is
                ' used.
                If lLog.SelectedItems.Count Then   ' Must be at least one selected
                    ' if more than one selected, use the first
                    Dim lItem As New ListViewItem
                    lItem = CType(lLog.SelectedItems(0), ListViewItem)
                    iSelectedID = Val(lItem.SubItems(1).Text.ToString)
                    ' The ID passed on is the item's Tag, which LoadLog set to the row's log ID.
                    ' It takes the place of the AppID value read from column 1 just above.
                    iSelectedID = lItem.Tag ' the ls item ID
                    bFound = False
                    Cursor.Current = Cursors.WaitCursor
                    rec = New Aj_3122(iSelectedID)
                    rec.showdialog(Me)
                End If
            Case "lst"
                ' Case only activity is assigned
                If listView1.SelectedItems.Count Then   ' Must be at least one selected
                    ' if more than one selected, use the first
                    Dim lItem As New ListViewItem
                    lItem = listView1.SelectedItems.Item(0)
                    Dim strItemType As String = Mid(CStr(lItem.Tag), 1, 1)
                    Select Case strItemType
                        Case "A"
                            iSelectedID = Val(Mid(CStr(lItem.Tag), 2))
                            bFound = False
                            Cursor.Current = Cursors.WaitCursor
                            ld = New Aj_3171(iSelectedID)
                            ld.showdialog(Me)

                    End Select
                End If

        End Select
        ' Reached with bFound still True when the focus was elsewhere, when nothing was selected,
        ' or when the item was not an activity with an ID.
        If bFound Then gblPutMsg(constMsgAcitivityLogOnly, PutMsgTypes.gblInfo, 0)
    End Sub

 Private Sub mnuTools_Options_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTools_Options.Click
  Cursor.Current = Cursors.WaitCursor
  Dim oForm As New Aj_1991
  oForm.ShowDialog(Me)
 End Sub

 ''' <summary>
 ''' Popup and toolbar "new" items reuse the File menu handlers, so each kind of record is created
 ''' in one place.
 ''' </summary>
 Private Sub mnuTreePopup_NewContact_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTreePopup_NewContact.Click
  mnuFile_NewContact_Click(sender, e)
 End Sub
 Private Sub mnuTreePopup_NewResource_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTreePopup_NewResource.Click
  mnuFile_NewResource_Click(sender, e)
 End Sub
 Private Sub mnuTreePopup_NewResCheck_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTreePopup_NewResCheck.Click
  mnuFile_NewResCheck_Click(sender, e)
 End Sub


 ''' <summary>
 ''' Works from the Tag of whichever control has focus. A detail-list item or tree node is split
 ''' into type and ID and passed with its display text to DeleteNode, which asks for confirmation.
 ''' The log list case does nothing.
 ''' </summary>
 Private Sub mnuTreePopup_Delete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTreePopup_Delete.Click
  Dim iSelectedID As Integer
  Dim strSelectedType As String
  Dim ctl
  ctl = Me.ActiveControl

  Select Case CStr(ctl.tag)
   Case constLog
    ' Deleting a log entry is not a menu item.
   Case constlistview
    Dim item As ListViewItem
    ' Reads through gbllDisplay, which is listView1. An item must be selected.
    item = gbllDisplay.SelectedItems.Item(0)
    strSelectedType = Mid(item.Tag.ToString, 1, 1)
    iSelectedID = Val(Mid(item.Tag.ToString, 2))
    DeleteNode(strSelectedType, iSelectedID, item.Text.ToString)
   Case constTree
    Dim myNode As TreeNode
    myNode = TreeView1.SelectedNode
    strSelectedType = Mid(myNode.Tag.ToString, 1, 1)
    iSelectedID = Val(Mid(myNode.Tag.ToString, 2))
    DeleteNode(strSelectedType, iSelectedID, myNode.Text.ToString)
  End Select
 End Sub

 ''' <summary>
 ''' Edit is routed to the matching double-click handler, so editing behaves the same from the menu,
 ''' the mouse and the Enter key.
 ''' </summary>
 Private Sub mnuTreePopup_Change_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTreePopup_Change.Click
  Dim ctl
  ctl = Me.ActiveControl
  Select Case CStr(ctl.tag)
   Case constLog

   Case constlistview

    ListView1_DoubleClick(sender, e)

   Case constTree
    TreeView1_DoubleClick(sender, e)

  End Select
 End Sub

 ''' <summary>
 ''' The ID comes from the focused detail-list item or tree node; the type letter is read but not
 ''' used. If the focused control's Tag matches none of the cases, iSelectedID stays 0 and 0 is
 ''' still passed on.
 ''' </summary>
 Private Sub mnuTreePopup_execNow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTreePopup_execNow.Click
  Dim iSelectedID As Integer
  Dim strSelectedType As String
  Dim ctl
  ctl = Me.ActiveControl

  Select Case CStr(ctl.tag)
   Case "log"
    Exit Sub
   Case "lst"
    Dim item As ListViewItem
    item = gbllDisplay.SelectedItems.Item(0)
    strSelectedType = Mid(item.Tag.ToString, 1, 1)
    iSelectedID = Val(Mid(item.Tag.ToString, 2))

   Case "tvw"
    Dim myNode As TreeNode
    myNode = TreeView1.SelectedNode
    strSelectedType = Mid(myNode.Tag.ToString, 1, 1)
    iSelectedID = Val(Mid(myNode.Tag.ToString, 2))
  End Select
  ' PopupMenuSetup shows this menu item only for activities with a nonzero ID, so a normal call
  ' passes an activity ID. The status text is set without checking any result.
  rct.Aj_524(iSelectedID)
  StatusBar1.Panels(0).Text = "Activity Started"
 End Sub

 ''' <summary>
 ''' Mirrors the exec handler but calls rct.Aj_525 and reports that the activity stopped.
 ''' </summary>
 Private Sub mnuTreePopup_StopExec_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTreePopup_StopExec.Click
  Dim iSelectedID As Integer
  Dim strSelectedType As String
  Dim ctl
  ctl = Me.ActiveControl

  Select Case CStr(ctl.tag)
   Case "log"
    Exit Sub
   Case "lst"
    Dim item As ListViewItem
    item = gbllDisplay.SelectedItems.Item(0)
    strSelectedType = Mid(item.Tag.ToString, 1, 1)
    iSelectedID = Val(Mid(item.Tag.ToString, 2))

   Case "tvw"
    Dim myNode As TreeNode
    myNode = TreeView1.SelectedNode
    strSelectedType = Mid(myNode.Tag.ToString, 1, 1)
    iSelectedID = Val(Mid(myNode.Tag.ToString, 2))
  End Select
  rct.Aj_525(iSelectedID)
  StatusBar1.Panels(0).Text = "Activity Stopped"
 End Sub

 Private Sub mnuTreePopup_ViewLog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTreePopup_ViewLog.Click
  MnuView_Log_Click(sender, e)
 End Sub

 Private Sub toolmnu_NewContact_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles toolmnu_NewContact.Click
  mnuFile_NewContact_Click(sender, e)
 End Sub

 Private Sub toolmnu_NewResource_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles toolmnu_NewResource.Click
  mnuFile_NewResource_Click(sender, e)
 End Sub

 Private Sub toolmnu_NewResTest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles toolmnu_NewResTest.Click
  mnuFile_NewResCheck_Click(sender, e)
 End Sub

 Private Sub mnuTools_ScheduleBuilder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTools_ScheduleBuilder.Click
  Cursor.Current = Cursors.WaitCursor
  Dim oForm As New Aj_2967
  oForm.ShowDialog(Me)
 End Sub
 Private Sub mnuTools_Holidays_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTools_Holidays.Click

  Dim oForm As New Aj_1459
  oForm.ShowDialog(Me)
 End Sub

 Private Sub mnuHelp_About_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelp_About.Click
  Dim oForm As New Aj_1
  oForm.ShowDialog(Me)
 End Sub

 ''' <summary>
 ''' Enter edits, Delete deletes, and Insert creates a new record of the selected node's type. Other
 ''' keys are left to the control. A node must be selected, because its Tag is read before the key
 ''' is checked.
 ''' </summary>
 Private Sub TreeView1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TreeView1.KeyDown
  Dim strSelectedType As String
  Dim myNode As TreeNode
  myNode = TreeView1.SelectedNode
  strSelectedType = Mid(myNode.Tag.ToString, 1, 1)
  Select Case e.KeyValue
   Case Keys.Enter
    TreeView1_DoubleClick(sender, e)
    e.Handled = True
   Case Keys.Delete
    mnuTreePopup_Delete_Click(sender, e)
    e.Handled = True
   ' Insert works from any node, including a root, because only the type letter is checked.
   Case Keys.Insert
    Select Case strSelectedType
     Case "C"
      mnuFile_NewContact_Click(sender, e)
     Case "R"
      mnuFile_NewResource_Click(sender, e)
     Case "A"
      mnuFile_NewResCheck_Click(sender, e)
    End Select
    e.Handled = True
  End Select
 End Sub

 ''' <summary>
 ''' A right click first selects the node under the pointer, so the menu commands act on that node
 ''' rather than on the previous selection.
 ''' </summary>
 Private Sub TreeView1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TreeView1.MouseDown
  If e.Button = MouseButtons.Right Then
   Dim myNode As TreeNode
   myNode = TreeView1.GetNodeAt(e.X, e.Y)
   If myNode Is Nothing = False Then TreeView1.SelectedNode = myNode
   ' Called even when no node is under the pointer; passing Nothing hides every item-specific
   ' command.
   PopupMenuSetup(myNode)
  End If
 End Sub

 ''' <summary>
 ''' Clears the other selections so the menu commands, which read the first selected item, act on
 ''' the clicked row.
 ''' </summary>
 Private Sub listView1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles listView1.MouseDown
  If e.Button = MouseButtons.Right Then
   Dim myItem As ListViewItem
   myItem = listView1.GetItemAt(e.X, e.Y)
   If myItem Is Nothing = False Then
    listView1.SelectedItems.Clear()
    myItem.Selected = True
   End If
   PopupMenuSetup(myItem)
  End If
 End Sub

 ''' <summary>
 ''' Returns early with nothing selected, so the Tag read and the Item(0) calls below always have an
 ''' item to work on.
 ''' </summary>
 Private Sub listView1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles listView1.KeyDown
  If listView1.SelectedItems.Count = 0 Then Exit Sub
  Dim item As ListViewItem
  item = listView1.SelectedItems.Item(0)
  Dim strSelectedType As String = Mid(item.Tag.ToString, 1, 1)
  Select Case e.KeyValue
   Case Keys.Enter
    ListView1_DoubleClick(sender, e)
    e.Handled = True
   Case Keys.Delete
    mnuTreePopup_Delete_Click(sender, e)
    e.Handled = True
   Case Keys.Insert
    Select Case strSelectedType
     Case "C"
      mnuFile_NewContact_Click(sender, e)
     Case "R"
      mnuFile_NewResource_Click(sender, e)
     Case "A"
      mnuFile_NewResCheck_Click(sender, e)
    End Select
    e.Handled = True
  End Select
 End Sub
 ''' <summary>
 ''' Sets which popup commands are visible from a node's or item's Tag. The type letter shows the
 ''' log and run commands for activities only, and a zero ID then hides everything item-specific.
 ''' For example, "A3" shows all five commands, "A" hides all five, and "C9" shows Change and Delete
 ''' only.
 ''' </summary>
 Public Sub PopupMenuSetup(ByVal o As Object)
  If o Is Nothing Then
   mnuTreePopup_Change.Visible = False
   mnuTreePopup_Delete.Visible = False
   mnuTreePopup_ViewLog.Visible = False
   mnuTreePopup_StopExec.Visible = False
   mnuTreePopup_execNow.Visible = False
   Exit Sub
  End If
  Dim strItemType As Char
  Dim iItemID As Integer
  ' Mid from position 1 returns the whole Tag, and CChar keeps only its first character, which is
  ' the type letter.
  strItemType = CChar(Mid(o.tag.ToString, 1))
  iItemID = Val(Mid(o.tag.ToString, 2))
  Select Case strItemType
   Case "C"c
    mnuTreePopup_ViewLog.Visible = False
    mnuTreePopup_StopExec.Visible = False
    mnuTreePopup_execNow.Visible = False

   Case "R"c
    mnuTreePopup_ViewLog.Visible = False
    mnuTreePopup_StopExec.Visible = False
    mnuTreePopup_execNow.Visible = False

   Case "A"c
    mnuTreePopup_ViewLog.Visible = True
    mnuTreePopup_StopExec.Visible = True
    mnuTreePopup_execNow.Visible = True

  End Select

  ' A root Tag has no digits, so Val gives 0 and this case overrides the type-based settings
  ' above.
  Select Case iItemID
   Case 0
    mnuTreePopup_Change.Visible = False
    mnuTreePopup_Delete.Visible = False
    mnuTreePopup_ViewLog.Visible = False
    mnuTreePopup_StopExec.Visible = False
    mnuTreePopup_execNow.Visible = False

   Case Else
    mnuTreePopup_Change.Visible = True
    mnuTreePopup_Delete.Visible = True

  End Select
 End Sub
 ''' <summary>
 ''' Elapsed is raised on the UI thread because the form is set as MainTimer's SynchronizingObject.
 ''' Runs every 5 seconds while the form is open.
 ''' </summary>
 Private Sub OnMainTimer(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs)
  ' The MainTimer checks for new log entries every 5 seconds
  ' Watch for Carts configured to notifiy upon Completion
  ' Watch for Carts in active Alert Condition
  ' Update Status Panel
  ' Just in case you cant figure this out: It's THE Main Monitor Timer!!!
  Static tickCount As Integer = 1
  ' Skips the tick while another part of the program holds the database. The timer stays enabled,
  ' so the next tick tries again.
  If gblDBBusy Then Exit Sub
  ' The timer is disabled during the work, so a slow database read cannot let another Elapsed
  ' queue up behind this one.
  MainTimer.Enabled = False
  LoadLog()   ' see if anything new has been added to the log.
  panel2.Text = System.DateTime.Now.ToLongDateString
  panel2.ToolTipText = System.DateTime.Now.ToShortTimeString
  ' SetMonitorStatus normally sets the next check 90 seconds ahead. That works out to about one
  ' status read every 18 ticks, unless LoadLog or a service command brings the date forward.
  If DateTime.Now > NextStatCheckDate Then
   SetMonitorStatus(panel3)
  End If
  tickCount = tickCount + 1
  ' tickCount wraps before it can overflow. Reset to 1, it counts up again, so multiples of 4822
  ' keep coming.
  If tickCount > 4000000 Then tickCount = 1
  ' 4822 ticks of 5 seconds is 24110 seconds, about 6 hours 42 minutes between database events
  ' checks.
  If tickCount Mod 4822 = 0 Then  ' Check the System Events table every 4822 timer ticks
   bDBVersionID = gblDBSystemEventsCheck("")
  End If
  ' The trial switch runs on every tick while the flag is False, not only on the ticks that
  ' refresh it.
  If Not bDBVersionID Then gblSwitchtoTrial(True)
  ' Re-enabled last. A LoadLog failure is caught inside LoadLog, so this line still runs.
  MainTimer.Enabled = True
 End Sub
 Private Sub mnuLogPopup_Details_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuLogPopup_Details.Click
  MnuView_Log_Click(sender, e)
 End Sub

 ''' <summary>
 ''' Clears only the displayed rows. Nothing is deleted from the Log table, and CurrLogID keeps its
 ''' value, so cleared rows are not read back until a full refresh.
 ''' </summary>
 Private Sub mnuLogPopup_ClearLog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuLogPopup_ClearLog.Click
  ListViewLog.Items.Clear()
 End Sub

 ' ---------------------------------------------------------------------------------
 '   Procedure : LoadLog
 '   DateTime  : 2010-09-04 15:12
 '   Purpose   : get log entries since last update (default) or load the entire
 '               log view (if bRefresh = True)
 ' ---------------------------------------------------------------------------------
 Public Sub LoadLog(Optional ByVal bLogRefresh As Boolean = False)
  ' addNew records whether any row was read. After the loop it decides whether to move the next
  ' status check forward.
  Dim conn As New OleDbConnection()
  Dim addNew As Boolean = False
  Dim comm As New OleDbCommand()
  Dim reader As OleDbDataReader
  Dim newLogitem As ListViewItem

  ' Both the lookup and the incremental read run under a lock on lLog.Name, the same object
  ' listViewLog_ColumnClick locks, so sorting and loading of the log list do not overlap.
  Try
   SyncLock lLog.Name
    If gblOpenConnection(conn) Then
     comm.Connection = conn
     ' A full load starts LogLength rows before the current maximum. For example, with a maximum
     ' LogID of 500 and g.LogLength of 100, CurrLogID becomes 400 and rows 401 to 500 are read. A
     ' maximum of 100 or less starts at 0.
     If CurrLogID = -1 Or bLogRefresh = True Then
      lLog.Items.Clear()
      comm.CommandText = "SELECT Max(LogID) From Log"
      Try
       ' An empty Log table gives a null maximum that cannot be stored in a Long. The exception is
       ' caught and the read starts from 0.
       CurrLogID = comm.ExecuteScalar
      Catch ex As Exception
       CurrLogID = 0
      End Try

      If CurrLogID > g.LogLength Then
       CurrLogID = CurrLogID - g.LogLength
      Else
       CurrLogID = 0
      End If

     End If
     ' The query is built by concatenating the numeric CurrLogID. Rows come back in ascending
     ' order, so CurrLogID ends at the highest ID read.
     comm.CommandText = "SELECT * from Log WHERE LogID > " & CurrLogID & " ORDER BY LogID ASC"

     reader = comm.ExecuteReader()
     ' BeginUpdate and EndUpdate are paired only for full refreshes. The small incremental reads
     ' repaint as they go.
     If bLogRefresh Then lLog.BeginUpdate()
     Do While reader.Read = True
      addNew = True

      ' Before each insert, once the list holds more than g.MaxLogLength items, one entry is
      ' dropped through DropOldestLogEntry.
      If lLog.Items.Count > g.MaxLogLength Then DropOldestLogEntry() ' Delete oldest entry to maintain log at Maxlogitems
      ' Inserting at position 0 puts the newest row first when the list is unsorted. Sub-items
      ' follow the column order set up in the Load handler.
      newLogitem = lLog.Items.Insert(0, reader.Item("AppDate").ToString)
      newLogitem.SubItems.Add(reader.Item("AppID").ToString)
      newLogitem.SubItems.Add(reader.Item("AppName").ToString)
      newLogitem.SubItems.Add(reader.Item("resultCode").ToString)
      newLogitem.SubItems.Add(reader.Item("statusCode").ToString)
      newLogitem.SubItems.Add(gblRtnStatusText(reader.Item("statusCode").ToString))
      ' A status code of "F" is shown in red and every other code in green. The description column
      ' comes from gblRtnStatusText for the same code.
      If reader.Item("statusCode").ToString = "F" Then
       newLogitem.ForeColor = System.Drawing.Color.Red
      Else
       newLogitem.ForeColor = System.Drawing.Color.Green
      End If
      ' The Tag holds the row's log ID. mnuLogPopup_Delete_Click and MnuView_Log_Click read it
      ' back to find the database row.
      newLogitem.Tag = reader.Item(constListColumnID)
      ' Advanced per row, so if the read fails partway, the next call resumes after the last row
      ' actually shown.
      CurrLogID = reader.Item(constListColumnID)
      ' When the activity view is showing, rct.Aj_594 is called with each new row's AppID under
      ' the detail list's lock. Full refreshes skip this step.
      If gblcSelectedType = "A" And bLogRefresh = False Then
       SyncLock listView1.Name
        rct.Aj_594(reader.Item("AppID"))
       End SyncLock
      End If

     Loop
     If bLogRefresh Then lLog.EndUpdate()
     reader.Close()
    End If
   End SyncLock

   gblClosetheConnection(conn)

   ' When new rows arrived and the status icon is not green, the next timer tick re-reads the
   ' status instead of waiting out the 90 seconds.
   If addNew And panel3.Icon IsNot icoGreen Then NextStatCheckDate = Now()
  Catch ex As Exception
   ' On failure the reader is closed if one was opened, the connection is released, and the error
   ' is shown. CurrLogID keeps the last row successfully read.
   If reader IsNot Nothing Then reader.Close()
   gblClosetheConnection(conn)
   gblPutMsg(constDebugTXTNoLog & ex.Message, PutMsgTypes.gblError, 0)
  End Try
 End Sub

 ' ---------------------------------------------------------------------------------
 '   Procedure : DropOldestLogEntry
 '   DateTime  : 2010-12-24 11:12
 '   Purpose   : Tries to maintain the log at the default length by deleting the
 '               oldest log entries
 ' ---------------------------------------------------------------------------------
 Private Sub DropOldestLogEntry()
  ' Finds the entry with the earliest date in column 0 and removes it. dtOldDate starts at now, so
  ' any earlier date takes its place.
  Dim xItem As ListViewItem
  Dim dtOldDate As Date = Now()
  Dim dateString As String

  Dim OldItemIndex As Short
  For Each xItem In lLog.Items
   dateString = xItem.SubItems(0).Text.ToString()
   ' Text that does not parse as a date marks that row as the one to drop and resets the
   ' comparison date to an early fixed value. Only rows dated before that value can replace it
   ' later in the scan.
   If IsDate(dateString) Then
    If dtOldDate > CDate(dateString) Then
     dtOldDate = CDate(dateString)
     OldItemIndex = xItem.Index
    End If
   Else
    dtOldDate = "12/31/1969"
    OldItemIndex = xItem.Index
   End If
  Next

   ' Removal happens only when the chosen index is above 0.
   If OldItemIndex > 0 Then lLog.Items.RemoveAt(OldItemIndex)
 End Sub

  ''' <summary>
  ''' Records the selected node's type and ID for the rest of the program, then rebuilds the detail
  ''' list only when the type letter changed. Moving between two contacts, for example, keeps the
  ''' current columns.
  ''' </summary>
  Private Sub TreeView1_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterSelect
        Dim bChanged As Boolean = False
        Dim myNode As TreeNode
        myNode = e.Node

        ' Update gblSelectedType and gblSelectedID.

        If gblcSelectedType <> Mid(myNode.Tag.ToString, 1, 1) Then bChanged = True
        ' gblcSelectedType is also read by LoadLog, to decide on Aj_594 calls, and by MyEpilogue,
        ' which saves it as the last-used node.
        gblcSelectedType = Mid(myNode.Tag.ToString, 1, 1)
        ' A Tag that is just the type letter is a root and gets ID 0. Anything else carries digits
        ' after the letter, read with CInt.
        If myNode.Tag.ToString = gblcSelectedType Then
            iSelectedID = 0
        Else
            iSelectedID = CInt(Mid(myNode.Tag.ToString, 2))
        End If

        ' Now redefine the Display headings

        If bChanged = False Then Exit Sub
    BuildDisplay()
End Sub
   ''' <summary>
   ''' Rebuilds the detail list for the current type under the detail list's lock. It clears the
   ''' items and columns, empties lvC.cTypes, adds columns with matching sort types, fills the rows
   ''' through the type's Aj_372, and sorts by the first column ascending. The return value is False
   ''' on every path.
   ''' </summary>
   Private Function BuildDisplay() As Boolean
    SyncLock listView1.Name
   gbllDisplay.BeginUpdate()
   gbllDisplay.Clear()
      ' lvC.cTypes is emptied by removing its first entry until the count reaches 0, so the new
      ' column types start again at column 0.
      While lvC.cTypes.Count > 0
            lvC.cTypes.Remove(1)
        End While

   ' Each Columns.Add is followed by a cTypes.Add, keeping one type per column in the same order.
   ' A column added without its type would make the sorter read the wrong type for every later
   ' column.
   Select Case gblcSelectedType
    Case "C"
     gbllDisplay.Columns.Add(constColLbl_Concatenated, 120, HorizontalAlignment.Left)
     lvC.cTypes.Add(Aj_1893.ColTypeEnum.coltypetext)
     gbllDisplay.Columns.Add(constColLbl_E164Phone, 100, HorizontalAlignment.Left)
     lvC.cTypes.Add(Aj_1893.ColTypeEnum.coltypetext)
     gbllDisplay.Columns.Add(constColLbl_ContactMobileProvider, 100, HorizontalAlignment.Left)
     lvC.cTypes.Add(Aj_1893.ColTypeEnum.coltypetext)
     gbllDisplay.Columns.Add(constColLbl_ContactMobileCity, 100, HorizontalAlignment.Left)
     lvC.cTypes.Add(Aj_1893.ColTypeEnum.coltypetext)
     gbllDisplay.Columns.Add(constColLbl_ContactEmail, 200, HorizontalAlignment.Left)
     lvC.cTypes.Add(Aj_1893.ColTypeEnum.coltypetext)
        gbllDisplay.Columns.Add(constColLBL_ContactCOrder, 200, HorizontalAlignment.Left)
        lvC.cTypes.Add(Aj_1893.ColTypeEnum.coltypetext)
        ' Rows are filled after the columns exist, because Aj_372 receives the list with its
        ' columns already set.
        ct.Aj_372(gbllDisplay)
    Case "R"
     gbllDisplay.Columns.Add(constColLbl_appName, 120, HorizontalAlignment.Left)
     lvC.cTypes.Add(Aj_1893.ColTypeEnum.coltypetext)
     gbllDisplay.Columns.Add(constColLbl_appURL, 120, HorizontalAlignment.Left)
     lvC.cTypes.Add(Aj_1893.ColTypeEnum.coltypetext)
     gbllDisplay.Columns.Add(constColLbl_appDescription, 600, HorizontalAlignment.Left)
     lvC.cTypes.Add(Aj_1893.ColTypeEnum.coltypetext)
        rt.Aj_372(gbllDisplay)
    Case "A"
     gbllDisplay.Columns.Add(constColLbl_ActivityName, 120, HorizontalAlignment.Left)
     lvC.cTypes.Add(Aj_1893.ColTypeEnum.coltypetext)
     gbllDisplay.Columns.Add(constColLbl_appName, 120, HorizontalAlignment.Left)
     lvC.cTypes.Add(Aj_1893.ColTypeEnum.coltypetext)
     gbllDisplay.Columns.Add(constColLBL_AppMethod, 60, HorizontalAlignment.Left)
     lvC.cTypes.Add(Aj_1893.ColTypeEnum.coltypetext)
     gbllDisplay.Columns.Add(constColLbl_AppPort, 60, HorizontalAlignment.Left)
        lvC.cTypes.Add(Aj_1893.ColTypeEnum.coltypetext)
     gbllDisplay.Columns.Add(constColLbl_AppStatus, 80, HorizontalAlignment.Left)
     lvC.cTypes.Add(Aj_1893.ColTypeEnum.coltypetext)
     gbllDisplay.Columns.Add(constColLBL_appLastTest, 120, HorizontalAlignment.Left)
     lvC.cTypes.Add(Aj_1893.ColTypeEnum.coltypedate)
     gbllDisplay.Columns.Add(constColLBL_appLastFail, 120, HorizontalAlignment.Left)
     lvC.cTypes.Add(Aj_1893.ColTypeEnum.coltypedate)
     gbllDisplay.Columns.Add(constColLBL_AppAlertSent, 80, HorizontalAlignment.Left)
     lvC.cTypes.Add(Aj_1893.ColTypeEnum.coltypenum)
     gbllDisplay.Columns.Add(constColLbl_appuptimePercent, 60, HorizontalAlignment.Left)
     lvC.cTypes.Add(Aj_1893.ColTypeEnum.coltypenum)
     gbllDisplay.Columns.Add(constColLBL_AppAverageTempo, 60, HorizontalAlignment.Left)
        lvC.cTypes.Add(Aj_1893.ColTypeEnum.coltypenum)
        rct.Aj_372(gbllDisplay)
  End Select
        ' Resetting the sorter to column 0 and order 1 keeps it in agreement with the Ascending
        ' setting on the next line, so the next column click toggles from a known state.
        lvC.column = 0
        lvC.order = 1
        listView1.Sorting = System.Windows.Forms.SortOrder.Ascending
        gbllDisplay.Sort()
        gbllDisplay.EndUpdate()
        End SyncLock
  Return False
 End Function

 ''' <summary>
 ''' Deletes a contact, resource or activity after an OK/Cancel confirmation that names the item.
 ''' IDs of 0 or less, such as roots, are ignored.
 ''' </summary>
 Private Function DeleteNode(ByVal strItemType As String, ByVal intItemID As Integer, ByVal szName As String) As Boolean
  Me.Cursor = Cursors.WaitCursor
  Dim response As MsgBoxResult
  Select Case strItemType
   Case "C"
    If intItemID > 0 Then
     response = MsgBox(constMsgBoxPlease & szName & constMsgBoxMayBeErased & vbCrLf & constMsgWillReplaceContact, MsgBoxStyle.OkCancel, "quadeTro Network Monitor")
     If response = MsgBoxResult.Ok Then ' reset right away. Doesnt work when called from another module
      ct.Aj_360(intItemID)
     End If
    End If

   Case "R"
    If intItemID > 0 Then
     response = MsgBox(constMsgBoxPlease & szName & constMsgBoxMayBeErased & vbCrLf & constMsgBoxAllRelatedActivities, MsgBoxStyle.OkCancel, "quadeTro Network Monitor")
     If response = MsgBoxResult.Ok Then ' reset right away. Doesnt work when called from another module
      rt.Aj_360(intItemID)
      ' Resource and activity deletes are followed by a full log reload, which clears the list and
      ' reads the recent tail again. Contact deletes leave the log as it is.
      LoadLog(True)
     End If
    End If

   Case "A"
    If intItemID > 0 Then
     response = MsgBox(constMsgBoxPlease & szName & constMsgBoxMayBeErased & vbCrLf & constActivityWillerased, MsgBoxStyle.OkCancel, "quadeTro Network Monitor")
     If response = MsgBoxResult.Ok Then ' reset right away. Doesnt work when called from another module
      rct.Aj_360(intItemID)
      LoadLog(True)
     End If
    End If
  End Select
  Me.Cursor = Cursors.Default
 End Function
 ''' <summary>
 ''' Opens the edit form for the given type and ID. An ID of 0 or less opens nothing, and the result
 ''' is True on every path.
 ''' </summary>
 Private Function UpdateNode(ByVal strItemType As String, ByVal intItemID As Integer) As Boolean
  Dim bSuccess As Boolean = True
  Select Case strItemType
   Case "C"
    If intItemID > 0 Then
     ' Set up for long wait 

     Cursor.Current = Cursors.WaitCursor

     Dim cForm As Aj_1025
     cForm = New Aj_1025(ct, intItemID)
     cForm.ShowDialog(Me)

    End If
   Case "R"
    If intItemID > 0 Then
     ' Set up for long wait

     Cursor.Current = Cursors.WaitCursor

     Dim cForm As Aj_2755
     cForm = New Aj_2755(rt, intItemID)
     cForm.ShowDialog(Me)

    End If
   Case "A"
    If intItemID > 0 Then
     ' Set up for long wait

     Cursor.Current = Cursors.WaitCursor

     Dim Lform As Aj_2524
     Lform = New Aj_2524(rct, ct, rt, intItemID)

     Lform.ShowDialog(Me)

    End If
  End Select
  Return bSuccess
 End Function

 ''' <summary>
 ''' Clicking the sorted column again flips the order; clicking another column sorts it ascending.
 ''' For example, clicking column 2 twice gives column 2 ascending (order 1), then descending (order
 ''' -1). The lock on listView1.Name is the same one BuildDisplay holds.
 ''' </summary>
 Private Sub listView1_ColumnClick(ByVal sender As Object, ByVal e As ColumnClickEventArgs) Handles listView1.ColumnClick
 SyncLock listView1.Name
   ' lvC.order mirrors the Sorting property, 1 for ascending and -1 for descending. Both are
   ' changed together in every branch.
   If lvC.column = e.Column Then
    If listView1.Sorting = Windows.Forms.SortOrder.Ascending Then
     listView1.Sorting = Windows.Forms.SortOrder.Descending
     lvC.order = -1
    Else
     listView1.Sorting = Windows.Forms.SortOrder.Ascending
     lvC.order = 1
    End If
   Else
    lvC.column = e.Column
    listView1.Sorting = Windows.Forms.SortOrder.Ascending
    lvC.order = 1
   End If

   listView1.BeginUpdate()
   listView1.Sort()
   listView1.EndUpdate()
  End SyncLock

 End Sub
 ''' <summary>
 ''' Same toggle logic as the detail list, applied to lvL and the log list under the lock LoadLog
 ''' also uses.
 ''' </summary>
 Private Sub listViewLog_ColumnClick(ByVal sender As Object, ByVal e As ColumnClickEventArgs) Handles ListViewLog.ColumnClick
  SyncLock lLog.Name
   If lvL.column = e.Column Then
    If ListViewLog.Sorting = System.Windows.Forms.SortOrder.Ascending Then
     ListViewLog.Sorting = System.Windows.Forms.SortOrder.Descending
     lvL.order = -1
    Else
     ListViewLog.Sorting = System.Windows.Forms.SortOrder.Ascending
     lvL.order = 1
    End If
   Else
    lvL.column = e.Column
    ListViewLog.Sorting = System.Windows.Forms.SortOrder.Ascending
    lvL.order = 1
   End If

   ListViewLog.BeginUpdate()
   ListViewLog.Sort()
   ListViewLog.EndUpdate()
  End SyncLock
 End Sub


 ''' <summary>
 ''' Dispatches on the clicked button's Tag. Most buttons reuse a menu handler. "SortAsc" and
 ''' "SortDesc" have no action.
 ''' </summary>
 Private Sub ToolBar1_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles ToolBar1.ButtonClick
  ' This local ct hides the field of the same name inside this method only.
  Dim ct As System.Windows.Forms.Control
  ct = Me.ActiveControl
  Dim strTag As String = CStr(ct.Tag)
  Dim ea As System.EventArgs

    Select Case e.Button.Tag
     Case "Add"
      Dim nPos As New Point
      nPos.X = 20
      nPos.Y = 0
      ' "Add" shows the first button's drop-down menu as a context menu placed 20 pixels right of
      ' the toolbar's left edge.
      ToolBar1.ContextMenu = ToolBar1.Buttons(0).DropDownMenu.GetContextMenu
      ToolBar1.ContextMenu.Show(ToolBar1, nPos)

     Case "AddNew"
      ' ea is never assigned, so mnuFile_Open_Click receives Nothing for its event arguments. That
      ' handler does not read them itself.
      mnuFile_Open_Click(ct, ea)

     Case "Export"
      mnuFile_Export_Click(sender, e)

     Case "Help"
      mnuHelp_Contents_Click(sender, e)

     Case "Support"
      mnuHelp_Support_Click(sender, e)

     Case "StartSvc"
      mnuTools_Restart_Click(sender, e)

     Case "StopSvc"

      mnuTools_Halt_Click(sender, e)


     Case "SortAsc", "SortDesc"
     Case "rpt"
            ' The browse report form is stored in gblRptForm before it is shown, as
            ' mnuReportsItemClick also does.
            Dim rptform As New Aj_2418
            gblRptForm = rptform
        rptform.ShowDialog(Me)

    Case "Log"
      MnuView_Log_Click(sender, e)

    End Select

 End Sub

 ''' <summary>
 ''' A double click on a log row goes through MnuView_Log_Click, which opens the record form for
 ''' that log ID when the log list has focus.
 ''' </summary>
 Private Sub ListViewLog_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListViewLog.DoubleClick
  MnuView_Log_Click(sender, e)
 End Sub

 Private Sub ListViewLog_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ListViewLog.KeyDown
  Select Case e.KeyValue
   Case Keys.Enter
    ListViewLog_DoubleClick(sender, e)
    e.Handled = True
   Case Keys.Delete
    ' Delete on a log row goes through the confirmation and database delete in
    ' mnuLogPopup_Delete_Click.
    mnuLogPopup_Delete_Click(sender, e)
    e.Handled = True
  End Select

 End Sub

 ''' <summary>
 ''' Window settings are saved before Epilogue runs, while the form's controls are still there to
 ''' read.
 ''' </summary>
 Private Sub obnetoMain_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
  MyEpilogue()
  Epilogue(Me)
 End Sub

 ''' <summary>
 ''' Opens the support web page through RunShellExecute with the "open" verb and a normal window.
 ''' </summary>
 Private Sub mnuHelp_Support_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelp_Support.Click
  Dim hWndDesk As Long = Aj_813.GetDesktopWindow()
  Dim sDir As Object
  Dim sURL As String
  Dim sParams As Object
  Dim sOperation As String = "open"
  sURL = "http://www.monitor-support.example/Support/tabid/54/Default.aspx"
  sParams = 0
  sDir = 0
  RunShellExecute(sOperation, sURL, sParams, sDir, SW_NORMAL)
 End Sub

 ''' <summary>
 ''' Tries to get the monitor service running. If no process with the service's name exists, the
 ''' executable is started directly, then gblStartService is called. On success the status icon is
 ''' re-read 10 seconds later.
 ''' </summary>
 Private Sub mnuTools_Restart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTools_Restart.Click
  Cursor.Current = Cursors.WaitCursor
  Try
   ' A failed directory change is ignored; the start attempt goes on from the current directory.
   ChDir(g.AppPath)
  Catch ex As Exception
  End Try
  Try
   Dim bServiceStart As Boolean            ' test if service is running
   bServiceStart = Process.GetProcessesByName("quadeTroSvc").Length > 0
   If bServiceStart = False Then
   ' there is an intermittent problem with the quadetrosvc.exe
   ' failing to start, so try starting it manually
    Dim Fil As String = gblGetAppDirectory(g.AppPath) & Constcscoutsvcfile
       ServiceStart(Fil)
   End If

   If gblStartService() Then
    ' It's been restarted.
    NextStatCheckDate = DateAdd(DateInterval.Second, 10, DateTime.Now)
    gblPutMsg(constConfirmServiceStart, PutMsgTypes.gblInfo, 0)
   Else
    gblPutMsg(constMsgServiceStartBad, PutMsgTypes.gblInfo, 0)
   End If
  Finally
   ' The cursor is reset in Finally, so an exception from the start calls still leaves the normal
   ' cursor.
   System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
  End Try
 End Sub

 ''' <summary>
 ''' Asks gblStopService to stop the service and reports the result. On success the status is
 ''' re-read 10 seconds later instead of at the normal 90-second interval.
 ''' </summary>
 Private Sub mnuTools_Halt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTools_Halt.Click
  If gblStopService() Then
   ' It's been stopped.
   NextStatCheckDate = DateAdd(DateInterval.Second, 10, DateTime.Now)
   gblPutMsg(constMsgConfirmServiceStop, PutMsgTypes.gblInfo, 0)
  Else
   gblPutMsg(constMsgServiceStopBad, PutMsgTypes.gblInfo, 0)
  End If
 End Sub

 ''' <summary>
 ''' Reads the single AmState row with AmID 1 and sets the status icon and tooltip from its mode. N
 ''' gives maroon, H gives yellow, R gives green, and anything else, including a null mode, gives
 ''' maroon with the starting-up text. It also flags a possible stall when a non-N mode reports the
 ''' same amLastStat twice in a row.
 ''' </summary>
 Private Sub SetMonitorStatus(ByVal p As StatusBarPanel)
  Dim conn As New OleDbConnection()
  Dim reader As OleDbDataReader
  Dim comm As New OleDbCommand()
  Dim key As Char
  Try
   Call gblOpenConnection(conn)
   comm.CommandText = "SELECT amMode,amReason,amLastStat FROM AmState WHERE AmID = 1"
   comm.Connection = conn
   reader = comm.ExecuteReader()

   ' No AmState row counts as starting up. The icon is set to maroon and the next check is
   ' scheduled in 90 seconds.
   If reader.Read Then
    ' A null mode is mapped to constMonitorNothing, so it falls into the Case Else branch below
    ' unless that constant's first character is N, H or R.
    If IsDBNull(reader.Item("amMode")) Then
     key = constMonitorNothing
    Else
     key = CChar(reader.Item("amMode"))
    End If
   Else
    p.Icon = icoMaroon
    p.ToolTipText = ConstStartingUp
    NextStatCheckDate = DateAdd(DateInterval.Second, 90, DateTime.Now)
    gblClosetheConnection(conn)
    Exit Sub
   End If
   ' THBought maybe the connection should be closed at this point
  Catch ex As Exception
   ' On a database error the icon, tooltip and NextStatCheckDate are left unchanged. Because the
   ' date is not moved, the next timer tick tries again.
   gblClosetheConnection(conn)
   Exit Sub
  End Try
  Select Case (key)
   Case "N"c
    p.Icon = icoMaroon
    p.ToolTipText = ConstInitiatedScout & reader.Item("amReason").ToString
   Case "H"c
    p.Icon = icoYellow
    p.ToolTipText = ConstExecutingActivities & reader.Item("amLastStat").ToString
   Case "R"c
    p.Icon = icoGreen
    p.ToolTipText = ConstRunning & reader.Item("amReason").ToString
   Case Else
    p.Icon = icoMaroon
    p.ToolTipText = ConstStartingUp
  End Select

  ' the following code sets up only if Restarted
  If dateLastStat.Year = 1 Then
   ' On the first read with a non-null amLastStat, the timestamp is only recorded. A stall can be
   ' flagged only from the second read on.
   If Not IsDBNull(reader.Item("amLastStat")) Then dateLastStat = reader.Item("amLastStat")
  Else
   If Not IsDBNull(reader.Item("amMode")) Then ' If the mode field is Null we are waiting for monitor to start
    ' Reads arrive about 90 seconds apart, so an unchanged amLastStat across two reads while the
    ' mode is not N is shown in red. For example, two reads both showing the same time turn the
    ' icon red, and a newer time is stored and keeps the icon from the mode.
    If reader.Item("amMode") <> "N"c And reader.Item("amLastStat") = dateLastStat Then
     p.Icon = icoRed
     p.ToolTipText = ConstPotentialstall & reader.Item("amLastStat").ToString
    Else
     dateLastStat = reader.Item("amLastStat")
    End If
   End If
  End If
  ' The normal interval is 90 seconds. OnMainTimer reads the status again once this time has
  ' passed.
  NextStatCheckDate = DateAdd(DateInterval.Second, 90, DateTime.Now)
  gblClosetheConnection(conn)
 End Sub

 ''' <summary>
 ''' Restores the window's position, size, captions setting, list sizes and last-used tree root from
 ''' the registry under LocalMachine, then loads the cart configuration. Each GetValue falls back to
 ''' the current value when the key is missing. It returns True on every path.
 ''' </summary>
 Private Function MyPrologue() As Boolean
  ' This routine is to route the window to the last position and size the user used it.
  Dim ct As System.Windows.Forms.Control
  Dim myKey As Microsoft.Win32.RegistryKey
  myKey = Microsoft.Win32.Registry.LocalMachine
  ' With On Error Resume Next, a failure such as a denied registry write skips to the next
  ' statement. The window then keeps its designer values.
  On Error Resume Next

  myKey = myKey.CreateSubKey(constMRURegyAll & Me.Name)
  Me.Top = myKey.GetValue(constMRURegytop, Me.Top)
  Me.Left = myKey.GetValue(constMRURegyLeft, Me.Left)
  Me.Height = myKey.GetValue(constMRURegyHgt, Me.Height)
  Me.Width = myKey.GetValue(constMRURegyW, Me.Width)
  ' A saved position off the primary screen, or negative, is reset to 0. For example, Top of 1200
  ' on a 1080-pixel-high screen becomes 0.
  If (Me.Top > Screen.PrimaryScreen.Bounds.Height) Or (Me.Top < 0) Then Me.Top = 0
  If (Me.Left > Screen.PrimaryScreen.Bounds.Width) Or (Me.Left < 0) Then Me.Left = 0
  mnuView_Captions.Checked = myKey.GetValue(constMRURegyCaptions, mnuView_Captions.Checked)
  ' The click handler flips the check mark itself, so it is cleared first. Calling the handler
  ' then turns it back on and applies the larger buttons with captions.
  If mnuView_Captions.Checked Then
   mnuView_Captions.Checked = False
   mnuView_Captions_Click(New System.Object, New System.EventArgs)
  End If

  ' Set up for live Details
  For Each ct In Me.Controls
   ' Only the two named controls have sizes restored: a saved height for one and a saved width for
   ' the other, matching what MyEpilogue writes.
   Select Case ct.Name
    Case constListview2
     ct.Height = myKey.GetValue(constMRURegyHgt2, ct.Height)
    Case constListview1
     ct.Width = myKey.GetValue(constMRURegyW2, ct.Width)

   End Select
  Next
  Dim strKeyVal As String
  ' Open the tree view on the last used node
  strKeyVal = myKey.GetValue(gblRegyLastuseNode, "A")
  ' The key is closed before the node search. Selecting a node fires AfterSelect, which builds the
  ' detail list for that type.
  myKey.Close()
  Dim myNode As TreeNode
  ' The stored value is a single type letter, "A" when none was saved. Each root is compared by
  ' the upper-cased first letter of its Tag, and the first match is selected.
  For Each myNode In TreeView1.Nodes
   If UCase(Mid(myNode.Tag.ToString, 1, 1)) = strKeyVal Then
    TreeView1.SelectedNode = myNode
       Exit For
   End If
     Next
        Call gblLoadCartConfig()
        Return True
    End Function

    ''' <summary>
    ''' Saves the same registry values MyPrologue reads. The last-used node is stored as the current
    ''' gblcSelectedType letter. Errors are skipped, and the result is True on every path.
    ''' </summary>
    Private Function MyEpilogue() As Boolean
        Dim ctl As Control
        Dim myKey As Microsoft.Win32.RegistryKey
        myKey = Microsoft.Win32.Registry.LocalMachine
        On Error Resume Next
        myKey = myKey.CreateSubKey(constMRURegyAll & Me.Name)
        myKey.SetValue(constMRURegytop, Me.Top)
        myKey.SetValue(constMRURegyLeft, Me.Left)
        myKey.SetValue(constMRURegyHgt, Me.Height)
        myKey.SetValue(constMRURegyW, Me.Width)

        myKey.SetValue(constMRURegyCaptions, mnuView_Captions.Checked)

        ' Store the liste view heights.
        For Each ctl In Me.Controls
            Select Case ctl.Name
                Case constListview2
                    myKey.SetValue(constMRURegyHgt2, ctl.Height)
                Case constListview1
                    myKey.SetValue(constMRURegyW2, ctl.Width)

            End Select
        Next
        myKey.SetValue(gblRegyLastuseNode, gblcSelectedType)
        myKey.Close()
        Return True
    End Function

    Private Sub mnuFile_Archive_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFile_Archive.Click
        ' Call the log archiving routine. This menu item will eventually be deleted in favor of a new 
        ' option in the Tools menu to include a scheduler for this routine.
        ' But until we write it, we'll need to offer something

        Dim obj As New Aj_48
        obj.ShowDialog(Me)

    End Sub

    ''' <summary>
    ''' Forces a full reload: the log list is cleared and the last g.LogLength entries are read
    ''' again.
    ''' </summary>
    Private Sub mnuLogPopup_Refresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuLogPopup_Refresh.Click
        Me.Cursor = Cursors.WaitCursor
        LoadLog(True)
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Opens the activity log form for the row's AppID, read from column 1. The log entry's own ID
    ''' in the Tag is not used here.
    ''' </summary>
    Private Sub mnuLogPopup_History_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuLogPopup_History.Click

        If lLog.SelectedItems.Count = 0 Then Exit Sub

        Dim rec As Object
        Dim hItem As New ListViewItem
        hItem = CType(lLog.SelectedItems(0), ListViewItem)
        Dim iSelectedID As Integer
        ' Val stops at the first non-numeric character, so text that is not a number gives 0
        ' rather than an error.
        iSelectedID = CInt(Val(hItem.SubItems(1).Text.ToString))

        rec = New Aj_3171(iSelectedID)
        rec.showdialog(Me)

    End Sub

    ''' <summary>
    ''' Deletes one log row after confirmation. The row is found by the log ID in the item's Tag and
    ''' is removed from both the Log table and the list. With several rows selected, only the first
    ''' is deleted.
    ''' </summary>
    Private Sub mnuLogPopup_Delete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuLogPopup_Delete.Click
        If lLog.SelectedItems.Count = 0 Then Exit Sub

        Dim hItem As New ListViewItem
        Dim conn As New OleDbConnection
        Dim rc As Long
        Dim iSelectedID As Integer
        Dim comm As New OleDbCommand

        If gblPutMsg("Are you sure you want to delete this item?", PutMsgTypes.gblCancelOk, 0) <> MsgBoxResult.Ok Then Exit Sub
        hItem = CType(lLog.SelectedItems(0), ListViewItem)
        ' The Tag holds the LogID that LoadLog stored. It is concatenated into the DELETE
        ' statement as a number.
        iSelectedID = Val(hItem.Tag)
        Try
            gblOpenConnection(conn)
            comm.Connection = conn
            Dim thisdel As String = "DELETE From log WHERE LogID = " & iSelectedID
            comm.CommandText = thisdel
            rc = comm.ExecuteNonQuery()
            lLog.Items.Remove(hItem)
            lLog.SelectedItems.Clear()
            StatusBar1.Panels(0).Text = constMsgLogEntryOneDeleted
            ' Exit Sub inside Try still runs the Finally block, so the connection is closed on
            ' success as well as on failure.
            Exit Sub
        Catch ex As Exception
            gblPutMsg(constdebugTxtLogdelfail & ex.Message, PutMsgTypes.gblError, 0)
        Finally
            gblClosetheConnection(conn)
        End Try
    End Sub

    Private Sub mnuView_SysLog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuView_SysLog.Click
        Dim obj As New Aj_3208
        obj.ShowDialog(Me)

    End Sub

    ''' <summary>
    ''' Toggles button captions. With captions on, each button's text comes from its Tag and the
    ''' buttons grow to 44x36. With captions off, the text is cleared and the buttons shrink to
    ''' 24x22.
    ''' </summary>
    Private Sub mnuView_Captions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuView_Captions.Click
        mnuView_Captions.Checked = Not mnuView_Captions.Checked
        Dim tbButton As ToolBarButton
        Dim iSize As New System.Drawing.Size

        If mnuView_Captions.Checked = True Then
            'Show captions for each button
            iSize.Height = 36
            iSize.Width = 44
            For Each tbButton In ToolBar1.Buttons
                tbButton.Text = CStr(tbButton.Tag)

            Next
        Else
            'Captions should not be shown for each button
            iSize.Height = 22
            iSize.Width = 24
            For Each tbButton In ToolBar1.Buttons
                tbButton.Text = vbNullString
            Next
        End If

        ToolBar1.ButtonSize = iSize
    End Sub

    Private Sub mnuFile_Exit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFile_Exit.Click
        Me.Close()
    End Sub

    Private Sub mnuDate_Utilities_Archive_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDate_Utilities_Archive.Click
        Dim obj As New Aj_48
        obj.ShowDialog(Me)
    End Sub

    Private Sub mnuData_Utilities_Compact_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuData_Utilities_Compact.Click
     gblDBCompact()
    End Sub

    Private Sub mnuFile_Export_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFile_Export.Click
        ' The Export File Feature First appears in V 1.2.1.158
        ' It gets integrated into the main program - dont forget FBOs and Ads for optional
        ' monthly upgrade

        Cursor.Current = Cursors.WaitCursor
        Dim obj As New Aj_1092
        obj.ShowDialog(Me)
    End Sub

    ''' <summary>
    ''' Rebuilds the Reports menu. The menu is cleared, each report name from the query is added to
    ''' fRpt and as a menu item, and a fixed browse entry is appended. All items are then wired to
    ''' mnuReportsItemClick. If the connection does not open, the menu stays empty.
    ''' </summary>
    Public Function Aj_1886()
        ' Reports Menu Initialization and Validation Routine

        Dim conn As New OleDbConnection
        Dim reader As OleDbDataReader
        Dim comm As New OleDbCommand
        Dim newRpt As New rptTabQ


        '   Clear the current report menu
        '
        mnuReports.MenuItems.Clear()

        '   scan the report table and add each report name as a new menu item.
        '   clean up to a separate module if menu gets big.
        If gblOpenConnection(conn) Then

            Try

                ' Populate Reports Array
                comm.CommandText = cnsRptGetAll
                comm.Connection = conn
                reader = CType(comm.ExecuteReader(), OleDbDataReader)

                Do While reader.Read = True
                    newRpt.rptName = CType(reader.Item(constRptCatagoryNameMD), String)
                    ' newRpt is a structure, so each Add stores a boxed copy. Changing rptName on
                    ' the next row does not alter entries already added.
                    fRpt.Add(newRpt)
                    mnuReports.MenuItems.Add(reader.Item(constRptCatagoryNameMD))

                Loop
                reader.Close()


            Catch ex As Exception
                ' A read error is reported, but the Finally block still adds the browse entry and
                ' wires the handlers for whatever names were added before the error.
                gblPutMsgsimple(ex, Me.Name.ToString, False)
            Finally
                gblClosetheConnection(conn)
                'initialize the report menu

                mnuReports.MenuItems.Add(cnsRptbrowse)

                Dim i As Integer
                ' The handler is attached after all items exist, the browse entry included. Clear
                ' at the top removed the old items, so each rebuild wires fresh items once.
                For i = 0 To mnuReports.MenuItems.Count - 1
                    AddHandler mnuReports.MenuItems(i).Click, AddressOf mnuReportsItemClick
                Next

            End Try
        End If
    End Function

    ''' <summary>
    ''' Uses the clicked item's text to choose a form. The browse entry opens the report browser;
    ''' any other text is treated as a report name.
    ''' </summary>
    Private Sub mnuReportsItemClick(ByVal sender As Object, ByVal e As System.EventArgs)
        Cursor.Current = Cursors.WaitCursor
        Dim cn As String
        cn = sender.text
        Select Case cn
            Case cnsRptbrowse
                Dim rptform As New Aj_2418
                gblRptForm = rptform
                rptform.ShowDialog(Me)
            Case Else
                Dim rptForm As New Aj_2851
                rptForm.ReportName = cn
                rptForm.ShowDialog(Me)
        End Select


    End Sub

    Private Sub mnuView_Contacts_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuView_Contacts.Click
    End Sub

    Private Sub mnuView_Servers_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuView_Servers.Click
    End Sub

    Private Sub mnuView_ServerTests_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuView_ServerTests.Click
    End Sub

    ''' <summary>
    ''' Routes Open to the double-click handler of the focused control, chosen by its Tag. Any other
    ''' focus does nothing.
    ''' </summary>
    Private Sub mnuFile_Open_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFile_Open.Click
        Dim ctl
        ctl = Me.ActiveControl

        Select Case CStr(ctl.Tag)
            Case "lst"
                ListView1_DoubleClick(ctl, e)
            Case "tvw"
                TreeView1_DoubleClick(ctl, e)
            Case "log"
                ListViewLog_DoubleClick(ctl, e)
        End Select
    End Sub
    Private Sub mnuHelp_Register_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelp_Register.Click
        Dim rForm As New Aj_2218
        rForm.ShowDialog(Me)
    End Sub

    ''' <summary>
    ''' Contents and Search both open the same help file from the application directory, one at the
    ''' table of contents and one at the search page.
    ''' </summary>
    Private Sub mnuHelp_Contents_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelp_Contents.Click
        Dim strPath As Object
        strPath = gblGetAppDirectory(g.AppPath) & constHelpPath
        Help.ShowHelp(Me, CStr(strPath), HelpNavigator.TableOfContents)
    End Sub

    Private Sub mnuHelp_Search_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelp_Search.Click
        Dim strPath As Object
        strPath = gblGetAppDirectory(g.AppPath) & constHelpPath
        Help.ShowHelp(Me, CStr(strPath), HelpNavigator.Find, "")

    End Sub

    ''' <summary>
    ''' Opens the bug report web page in the same way as the support menu item.
    ''' </summary>
    Private Sub MnuHelp_BugReport_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MnuHelp_BugReport.Click
        Dim hWndDesk As Long = Aj_813.GetDesktopWindow()
        Dim sDir As Object
        Dim sURL As String
        Dim sParams As Object
        Dim sOperation As String = "open"
        sURL = "http://www.monitor-support.example/Support/BugReports/tabid/55/Default.aspx"
        sParams = 0
        sDir = 0
        RunShellExecute(sOperation, sURL, sParams, sDir, SW_NORMAL)
    End Sub
#End Region
End Class
