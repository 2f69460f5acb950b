Imports System.Data.Oledb
Imports System.Timers
Imports System.Threading
Imports ADODB

''' <summary>
''' Main window of the console: a tree of three root categories on the left, a list of the selected
''' category's rows, a live log list along the bottom, and a status bar whose right panel shows the
''' monitoring service state. A five-second System.Timers.Timer polls the Log and Status tables.
''' Menu, toolbar, context-menu and key handlers dispatch on two things: the Tag of the focused
''' control, and the type letter and numeric ID packed into each node or item Tag.
''' </summary>
Public Class Aj_1620
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' Starting CurrLogID at -1 tells the first LoadLog call to load the log from scratch instead
    ''' of reading only rows newer than a known LogID.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        CurrLogID = -1

    End Sub

#End Region

    ''' <summary>
    ''' Seconds since midnight at construction, as returned by DateAndTime.Timer.
    ''' </summary>
    Private StartUpTime As Double = DateAndTime.Timer

    Private ct As quadeTro.Aj_282
    Private rt As quadeTro.Aj_597
    ''' <summary>
    ''' Created in the Load handler from the root node tagged "A". Run-now, cancel and the per-row
    ''' completion callback in LoadLog all go through this instance.
    ''' </summary>
    Private rct As quadeTro.clsTests_Active

    ''' <summary>
    ''' Alias of the designer's ListViewLog, used by LoadLog, DropOldestLogEntry and the log
    ''' handlers; its Name string is also the SyncLock object for the log list.
    ''' </summary>
    Private lLog As System.Windows.Forms.ListView
    Private LogLoading As Boolean = False
    ''' <summary>
    ''' Threshold for the log poll: LoadLog fetches only rows whose LogID is greater than this, then
    ''' sets it to the highest LogID read. A value of -1 forces a full reload.
    ''' </summary>
    Private CurrLogID As Long
    ''' <summary>
    ''' Set by TreeView1_AfterSelect to the ID part of the selected node's Tag, or 0 for a root
    ''' node; most handlers declare a local of the same name that hides this field.
    ''' </summary>
    Private iSelectedID As Integer
    ''' <summary>
    ''' Sorter for the main list. BuildDisplay refills its column-type list whenever the category
    ''' changes, and listView1_ColumnClick sets its column and order.
    ''' </summary>
    Private lvC As Aj_1909
    ''' <summary>
    ''' Sorter for the log list; its column types are filled once in the Load handler, one per log
    ''' column in the same order.
    ''' </summary>
    Private lvL As Aj_1909
    ''' <summary>
    ''' Left status panel. It springs to fill the bar and is Panels(0), where handlers write short
    ''' notices such as the queued-check message.
    ''' </summary>
    Private panel1 As StatusBarPanel = New StatusBarPanel
    Private panel2 As StatusBarPanel = New StatusBarPanel
    ''' <summary>
    ''' Fixed 24-pixel panel whose icon and tooltip SetMonitorStatus sets from the Status table.
    ''' </summary>
    Private panel3 As StatusBarPanel = New StatusBarPanel
    ''' <summary>
    ''' CreatedAt of the status row seen at the previous SetMonitorStatus check. While it still
    ''' holds its default value its Year is 1, which marks that no row has been seen yet.
    ''' </summary>
    Private dateLastStat As Date
    ''' <summary>
    ''' Earliest time OnMainTimer may call SetMonitorStatus again. It moves 90 seconds ahead after
    ''' each check and is pulled in to now, or to 10 seconds ahead, when something suggests the
    ''' status changed.
    ''' </summary>
    Private NextStatCheckDate As Date
    ''' <summary>
    ''' Elapsed fires every 5000 ms and is raised on the form's thread through SynchronizingObject.
    ''' The SyncLock blocks in LoadLog, BuildDisplay and the column-click handlers
    ''' lock on the list Name strings.
    ''' </summary>
    Private MainTimer As System.Timers.Timer

    ''' <summary>
    ''' One rptInfoStruct per report row read by BuildReportItems. Being a Structure, each Add
    ''' stores a boxed copy, so later changes to the rptInfo variable do not alter entries already
    ''' added.
    ''' </summary>
    Public fRpt As New Collection

#Region " menus and window initilization "
    ''' <summary>
    ''' Entry point. STAThread gives Windows Forms the single-threaded apartment it needs, and
    ''' Application.Run shows the form and pumps messages until it closes.
    ''' </summary>
    <STAThread()> Shared Sub Main()
        Dim d As New Aj_1620
        Application.Run(d)
    End Sub

    ''' <summary>
    ''' Startup runs in a fixed order: single-instance and boot checks, shared setup through
    ''' Aj_1921, status bar, list and tree layout, the first log load, saved layout, registration
    ''' and database checks, and only then the polling timer. The timer comes last because its ticks
    ''' read the log list, the status panel and the database flag prepared here.
    ''' </summary>
    Private Sub obnetoMain_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim splitter4 As New System.Windows.Forms.Splitter
        Dim splitter1 As New System.Windows.Forms.Splitter

        Dim Processes() As Process
        Dim hWnd As IntPtr

        ' A second running copy is found by process name. With more than one match, the window
        ' handle comes from whichever of the first two entries is not this process and is passed
        ' to the Aj_816 calls. This copy then ends with End, so no later startup step runs.
        Processes = Process.GetProcessesByName(Process.GetCurrentProcess.ProcessName)
        If Processes.Length > 1 Then
            If Processes(0).Id = Process.GetCurrentProcess.Id Then
                hWnd = Processes(1).MainWindowHandle
            Else
                hWnd = Processes(0).MainWindowHandle
            End If
            If NativeMethods.IsIconic(hWnd) Then
                NativeMethods.ShowWindowAsync(hWnd, 9)
            End If
            'Send this instances window to the top of the z-order
            NativeMethods.SetForegroundWindow(hWnd)
            'terminate the application
            End
        End If

        'check if this computer has network access
        If SystemInformation.BootMode Then
            ' SystemInformation.BootMode is an enumeration whose Normal value is 0, so this
            ' implicit Boolean test is true for either fail-safe mode, and startup stops by
            ' closing the form.
            Aj_1921.Aj_1953("This computer is running in 'SSM (Single User Mode)'. This application is unable to run in this mode." & vbCrLf & "Program Aborted.", PutMsgTypes.gblError, 0)
            Me.Close()
            Exit Sub
        End If
        ' Without a network the message is only informational and startup continues.
        If Not SystemInformation.Network Then
            Aj_1921.Aj_1953("This computer is not connected to any network." & vbCrLf & "Running in 'Local Server Only Mode'.", PutMsgTypes.gblInfo, 0)
        End If


        Me.Cursor = Cursors.AppStarting

        ' Aj_1921.Main is called with True here and with False after the timer starts, bracketing
        ' the startup work between the two calls.
        Aj_1921.Main(True)

        If g.C_Info.Name = "aj_46" Then
            bFirstTimeIn = True
        End If
        ' The shared references set here and below (this form, the tree and the main list) let
        ' code outside this form reach these controls through Aj_1921.
        Aj_1921.obnetoMainref = Me
        Aj_1921.Prologue(Me)

        Dim resources As New Resources.ResourceManager("quadeTro", GetType(Aj_1620).Assembly)
        ' The four status icons are loaded once into shared fields, so SetMonitorStatus assigns
        ' them by reference. LoadLog's IsNot test against icoGreen depends on the panel holding
        ' this same object.
        Aj_1921.icoGreen = CType(resources.GetObject("Icon2"), Icon)
        Aj_1921.icoYellow = CType(resources.GetObject("Icon1"), Icon)
        Aj_1921.icoRed = CType(resources.GetObject("Icon3"), Icon)
        Aj_1921.icoMaroon = CType(resources.GetObject("Icon4"), Icon)

        ' panel1 springs to take all space the other two leave, so it stays the wide message area
        ' at Panels(0).
        With panel1
            .BorderStyle = StatusBarPanelBorderStyle.Sunken
            .Text = ""
            .AutoSize = StatusBarPanelAutoSize.Spring
        End With

        With panel2
            .BorderStyle = StatusBarPanelBorderStyle.Sunken
            ' The date is shown as text with the time in the tooltip; OnMainTimer refreshes both
            ' on every tick.
            .ToolTipText = Date.Now.ToShortTimeString
            .Text = Date.Now.ToLongDateString
            .AutoSize = StatusBarPanelAutoSize.Contents
        End With

        With panel3
            .BorderStyle = StatusBarPanelBorderStyle.Sunken
            .AutoSize = StatusBarPanelAutoSize.None
            .Width = 24
        End With
        ' The first status check runs before the panels are added to the bar. It only sets
        ' panel3's icon and tooltip and schedules the next check 90 seconds ahead.
        SetMonitorStatus(panel3)

        StatusBar1.Panels.Add(panel1)
        StatusBar1.Panels.Add(panel2)
        StatusBar1.Panels.Add(panel3)
        StatusBar1.ShowPanels = True

        With listView1
            .FullRowSelect = True
            .HideSelection = False
            .Sorting = SortOrder.Ascending
            ' The main list shares the tree's context menu, so both MouseDown handlers call
            ' PopupMenuSetup to fit that menu to whichever object was clicked.
            .ContextMenu = Tree_ContextMenu
        End With
        ' Assigning ListViewItemSorter makes every later Sort on the main list go through lvC,
        ' whose column and order BuildDisplay and listView1_ColumnClick set.
        lvC = New Aj_1909
        listView1.ListViewItemSorter = lvC
        listView1.Sorting = SortOrder.Ascending

        lLog = Me.ListViewLog
        With TreeView1
            .Dock = DockStyle.Left
        End With
        With splitter4
            .Dock = DockStyle.Left
            .MinExtra = 100
            .MinSize = 75
        End With
        With listView1
            .Dock = DockStyle.Fill
        End With
        With splitter1
            .Dock = DockStyle.Bottom
            .MinExtra = 100
            .MinSize = 75
        End With

        lvL = New Aj_1909
        ' The log columns are added in the same order as the subitems LoadLog writes, and each is
        ' followed by one cTypes entry so lvL's types stay in step with the columns.
        With ListViewLog
            .Dock = DockStyle.Bottom
            .Columns.Add("aj_1314", 120, HorizontalAlignment.Left)
            lvL.cTypes.Add(Aj_1909.ColTypeEnum.coltypedate)
            .Columns.Add("aj_308", 40, HorizontalAlignment.Left)
            lvL.cTypes.Add(Aj_1909.ColTypeEnum.coltypenum)
            .Columns.Add("aj_514", 120, HorizontalAlignment.Left)
            lvL.cTypes.Add(Aj_1909.ColTypeEnum.coltypetext)
            .Columns.Add("aj_467", 60, HorizontalAlignment.Left)
            lvL.cTypes.Add(Aj_1909.ColTypeEnum.coltypetext)
            .Columns.Add("aj_1807", 40, HorizontalAlignment.Left)
            lvL.cTypes.Add(Aj_1909.ColTypeEnum.coltypetext)
            .Columns.Add("aj_1808", 380, HorizontalAlignment.Left)
            lvL.cTypes.Add(Aj_1909.ColTypeEnum.coltypetext)
        End With

        Dim nwNode As TreeNode

        ' Each root node's Tag is just its type letter, so handlers that split a Tag into a letter
        ' and a number get ID 0 for a root. Each root is handed to the object created right after
        ' it.
        nwNode = TreeView1.Nodes.Add("aj_1738")
        nwNode.Tag = "A"
        rct = New quadeTro.clsTests_Active(nwNode)
        nwNode = TreeView1.Nodes.Add("aj_1175")
        nwNode.Tag = "R"
        rt = New quadeTro.Aj_597(nwNode)
        nwNode = TreeView1.Nodes.Add("aj_1079")
        nwNode.Tag = "C"
        ct = New quadeTro.Aj_282(nwNode)

        Aj_1921.gblTree = Me.TreeView1

        With listView1
            .View = View.Details
        End With

        Aj_1921.gbllDisplay = listView1

        ' The docking order depends on this list. Windows Forms lays out docked controls starting
        ' from the end of the collection, so the toolbar, status bar, left tree and bottom log
        ' claim their edges first. The splitters are docked next to the controls they resize, and
        ' listView1, docked Fill, receives the remaining space.
        Me.Controls.AddRange(New System.Windows.Forms.Control() {listView1, _
                    splitter1, _
                    ListViewLog, _
                    splitter4, _
                    TreeView1, _
                                                             StatusBar1, ToolBar1})

        ' The first LoadLog runs with CurrLogID at -1, so it reads the newest g.LogLength LogIDs.
        ' The log sorter is attached afterwards, and assigning it sorts the filled list once.
        LoadLog()
        ListViewLog.ListViewItemSorter = lvL

        ' These Tag strings are the keys that MnuView_Log_Click, the popup handlers, mnuFile_Open
        ' and ToolBar1_ButtonClick compare against the focused control's Tag; renaming one breaks
        ' dispatch for that control.
        listView1.Tag = "ListView1"
        lLog.Tag = "ListViewLog"
        TreeView1.Tag = "TreeView"

        ' Report items and the saved layout come after the tree and display objects exist.
        ' MyPrologue selects a tree node, and that selection rebuilds the main list through ct, rt
        ' or rct.
        Me.BuildReportItems()
        Me.MyPrologue()

        RegTools.SyncTime()
        Me.Cursor = Cursors.Default

        'If first time running display registration tip
        If bFirstTimeIn Then
            ' On a first run the about dialog is shown modally and disposed before help opens at a
            ' fixed topic of the setup help file in the application folder.
            Dim aboutDialog As New Welcome
            aboutDialog.ShowDialog(Me)
            aboutDialog.Dispose()
            Help.ShowHelp(Me, RegTools.AddSlash(g.AppPath) & "ajmsetup.chm", HelpNavigator.Topic, "aj_1814")
        End If
        'If still not registered prompt for registration
        If bFirstTimeIn Then
            ' bDBVersionID is recomputed after the registration dialog closes, and the database
            ' check below acts on that value.
            Dim RegisterDLG As New Aj_2238
            RegisterDLG.ShowDialog(Me)
            bDBVersionID = RegTools.IsVersionValid("")
            RegisterDLG.Dispose()
        End If

        'check for a valid DB
        If Not bDBVersionID Then
            ' Any answer other than OK hands off to Aj_714.Aj_907 with True. OK opens the
            ' registration dialog again; if bDBVersionID is still false afterwards, the process
            ' ends at once with End.
            If Aj_1921.Aj_1953("Invalid database structure detected." & vbCrLf & "Do you wish to replace this database with an empty default one?", PutMsgTypes.gblCancelOk, 0) <> vbOK Then
                RegTools.EndProgram(True)
            Else
                Dim RegisterDLG As New Aj_2238
                RegisterDLG.ShowDialog(Me)
                If Not bDBVersionID Then
                    Aj_1921.Aj_1953("Cannot run the program with wrong database structure." & vbCrLf & "Program aborted.", PutMsgTypes.gblInfo, 0)
                    End
                End If
            End If
        End If

        Dim iVerMajor As Long
        Const iVerDug As Long = 30   ' the trial's length in days (TrialDaysLeft: key date + 30)
        ' iVerMajor takes iVersionKey before the timer starts. It is compared with 27 here and
        ' later shown in the trial message as the actions left out of iVerDug.
        iVerMajor = iVersionKey
        If Not g.C_Info.RegUpdate Then
            If iVerMajor <= 27 Then
                RegTools.BackupDatabase()
            End If
        End If

        ' The timer is created only after every startup dialog above has closed, so no tick can
        ' reload the log or change the status panel while those prompts are open.
        MainTimer = New System.Timers.Timer
        AddHandler MainTimer.Elapsed, AddressOf OnMainTimer
        MainTimer.SynchronizingObject = Me
        MainTimer.Interval = 5000
        ' Indicates that MainTimer executes until stopped
        MainTimer.AutoReset = True
        ' Start the timer
        MainTimer.Start()

        Aj_1921.Main(False)

        'display trial messege
        If bTrialVersion And Not bFirstTimeIn Then
            ' The trial notice is skipped on a first run, where the registration dialog was just
            ' shown.
            Aj_1921.Aj_1953("No license key detected." & vbCrLf & "This program is running in 'Trial' mode with limited resources." & vbCrLf & "Number of actions left: " & iVerMajor & " of " & iVerDug & " total free actions.", PutMsgTypes.gblInfo, 0)
        End If

        ' Cleared at the end of Load, so the first-run flag never outlives startup.
        bFirstTimeIn = False
    End Sub

    ''' <summary>
    ''' The check mark and the bar's visibility are flipped separately; they stay in step only
    ''' because both start true in the designer.
    ''' </summary>
    Private Sub mnuView_StatusBar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuView_StatusBar.Click
        mnuView_StatusBar.Checked = Not mnuView_StatusBar.Checked
        Me.StatusBar1.Visible = Not Me.StatusBar1.Visible
    End Sub

    Private Sub mnuView_ToolBar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuView_ToolBar.Click
        mnuView_ToolBar.Checked = Not mnuView_ToolBar.Checked
        Me.ToolBar1.Visible = Not Me.ToolBar1.Visible
    End Sub

    ''' <summary>
    ''' Splits the selected node's Tag into its type letter and the number after it; Val turns a
    ''' missing or non-numeric remainder into 0, which UpdateNode ignores. Example: Tag "R17" gives
    ''' "R" and 17, and UpdateNode opens Aj_2775 for ID 17.
    ''' </summary>
    Private Sub TreeView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TreeView1.DoubleClick
        Dim iSelectedID As Integer
        Dim cSelectedType As String
        Dim nTreeNode As System.Windows.Forms.TreeNode = Me.TreeView1.SelectedNode

        cSelectedType = Mid(nTreeNode.Tag.ToString, 1, 1)
        iSelectedID = CInt(Val(Mid(nTreeNode.Tag.ToString, 2)))
        Me.UpdateNode(cSelectedType, iSelectedID)
    End Sub

    ''' <summary>
    ''' Same Tag parsing as the tree handler, applied to the first selected list item.
    ''' </summary>
    Private Sub ListView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles listView1.DoubleClick
        If Me.listView1.SelectedItems.Count = 0 Then Exit Sub
        Dim iSelectedID As Integer
        Dim cSelectedType As String
        Dim nItem As System.Windows.Forms.ListViewItem = Me.listView1.SelectedItems(0)

        cSelectedType = Mid(nItem.Tag.ToString, 1, 1)
        iSelectedID = CInt(Val(Mid(nItem.Tag.ToString, 2)))
        Me.UpdateNode(cSelectedType, iSelectedID)
    End Sub

    ''' <summary>
    ''' Passes ID 0 to the same dialog type that UpdateNode opens with a positive ID.
    ''' </summary>
    Private Sub mnuFile_NewContact_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFile_NewContact.Click
        Windows.Forms.Cursor.Current = Cursors.WaitCursor
        Dim ContactEditDLGref As New Aj_1041(ct, 0)
        ContactEditDLGref.ShowDialog(Me)
    End Sub

    Private Sub mnuFile_NewResource_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFile_NewResource.Click
        Windows.Forms.Cursor.Current = Cursors.WaitCursor
        Dim ResourceEditDLGref As New Aj_2775(rt, 0)
        ResourceEditDLGref.ShowDialog(Me)
    End Sub

    Private Sub mnuFile_NewResCheck_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFile_NewResCheck.Click
        Windows.Forms.Cursor.Current = Cursors.WaitCursor
        ' The check dialog receives rct, ct and rt together with the ID.
        Dim ResourceCheckDLGref As New Aj_2544(rct, ct, rt, 0)
        ResourceCheckDLGref.ShowDialog(Me)
    End Sub

    ''' <summary>
    ''' Chooses what to show from the focused control's Tag. In the tree, only a nonzero "A" node
    ''' opens Aj_3191 with its ID. In the log list, the selected row's LogID opens Aj_3142. In the
    ''' main list, an "A" item opens Aj_3191. Every other case, including a root node, an empty
    ''' selection or an untagged control, leaves bNoLogShown true and ends with the select-an-item
    ''' prompt.
    ''' </summary>
    Private Sub MnuView_Log_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuView_Log.Click
        Dim bNoLogShown As Boolean = True
        Dim errCtrl As Control = Me.ActiveControl
        Dim iSelectedID As Integer
        Dim [cType] As String = errCtrl.Tag

        Select Case [cType]
            Case "TreeView"
                Dim nTreeNode As System.Windows.Forms.TreeNode = Me.TreeView1.SelectedNode
                Dim cSelectedType As String

                cSelectedType = Mid(nTreeNode.Tag.ToString, 1, 1)
                Select Case cSelectedType
                    Case "A"
                        iSelectedID = CInt(Val(Mid(nTreeNode.Tag.ToString, 2)))
                        If iSelectedID <> 0 Then
                            windows.Forms.Cursor.Current = Windows.Forms.Cursors.WaitCursor
                            Dim objLogDetailDLGref = New ViewExecLog(iSelectedID)
                            objLogDetailDLGref.showdialog(Me)
                            bNoLogShown = False
                        End If
                End Select
            Case "ListViewLog"
                If Me.lLog.SelectedItems.Count = 0 Then Exit Select
                Dim nItem As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem

                nItem = Me.lLog.SelectedItems(0)
                iSelectedID = CInt(Val(nItem.SubItems(1).Text.ToString))
                ' The Tag written by LoadLog holds the LogID, and that value, not the column text
                ' read above, is what the detail dialog receives.
                iSelectedID = nItem.Tag
                bNoLogShown = False

                windows.Forms.Cursor.Current = Windows.Forms.Cursors.WaitCursor
                Dim objLogDetailDLGref = New ViewExecDtl(iSelectedID)
                objLogDetailDLGref.showdialog(Me)
            Case "ListView1"
                If Me.listView1.SelectedItems.Count = 0 Then Exit Select
                Dim nItem As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem
                Dim cSelectedType As String

                nItem = Me.listView1.SelectedItems(0)
                cSelectedType = Mid(nItem.Tag, 1, 1)
                Select Case cSelectedType
                    Case "A"
                        iSelectedID = CInt(Val(Mid(nItem.Tag, 2)))
                        bNoLogShown = False
                        windows.Forms.Cursor.Current = Windows.Forms.Cursors.WaitCursor
                        Dim objLogDetailDLGref = New ViewExecLog(iSelectedID)
                        objLogDetailDLGref.showdialog(Me)
                End Select
        End Select

        If bNoLogShown Then
            Aj_1921.Aj_1953("You must select a log item to display." & vbCrLf & "Please select a log item.", PutMsgTypes.gblInfo, 0)
        End If
    End Sub

    Private Sub mnuTools_Options_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuTools_Options.Click
        Windows.Forms.Cursor.Current = Cursors.WaitCursor
        Dim RunDLGref As New Options()
        RunDLGref.ShowDialog(Me)
    End Sub

    Private Sub mnuTreePopup_NewContact_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuTreePopup_NewContact.Click
        mnuFile_NewContact_Click(sender, e)
    End Sub

    Private Sub mnuTreePopup_NewResource_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuTreePopup_NewResource.Click
        mnuFile_NewResource_Click(sender, e)
    End Sub

    Private Sub mnuTreePopup_NewResCheck_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuTreePopup_NewResCheck.Click
        mnuFile_NewResCheck_Click(sender, e)
    End Sub

    ''' <summary>
    ''' Removes the object behind the focused control's selection through DeleteNode, which asks for
    ''' confirmation. Log entries are deleted by mnuLogPopup_Delete instead. The list branch reads
    ''' gbllDisplay, the shared reference to listView1 set in Load.
    ''' </summary>
    Private Sub mnuTreePopup_Delete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuTreePopup_Delete.Click
        Dim errCtrl As Object = Me.ActiveControl
        Dim [cType] As String = errCtrl.tag
        Dim iSelectedID As Integer
        Dim nTreeNode As System.Windows.Forms.TreeNode
        Dim nItem As System.Windows.Forms.ListViewItem
        Dim cSelectedType As String

        Select Case [cType]
            Case "ListViewLog"
                'NADA
            Case "ListView1"
                nItem = Aj_1921.gbllDisplay.SelectedItems(0)
                cSelectedType = Mid(nItem.Tag.ToString, 1, 1)
                iSelectedID = CInt(Val(Mid(nItem.Tag.ToString, 2)))
                Me.DeleteNode(cSelectedType, iSelectedID, nItem.Text.ToString)
            Case "TreeView"
                nTreeNode = Me.TreeView1.SelectedNode
                cSelectedType = Mid(nTreeNode.Tag.ToString, 1, 1)
                iSelectedID = CInt(Val(Mid(nTreeNode.Tag.ToString, 2)))
                Me.DeleteNode(cSelectedType, iSelectedID, nTreeNode.Text.ToString)
        End Select
    End Sub

    ''' <summary>
    ''' Edit reuses the double-click handlers, so it follows the same Tag parsing and positive-ID
    ''' check as UpdateNode.
    ''' </summary>
    Private Sub mnuTreePopup_Change_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuTreePopup_Change.Click
        Dim errCtrl As Object = Me.ActiveControl
        Dim [cType] As String = errCtrl.tag

        Select Case [cType]
            Case "ListViewLog"
                'NADA
            Case "ListView1"
                ListView1_DoubleClick(sender, e)
            Case "TreeView"
                TreeView1_DoubleClick(sender, e)
        End Select
    End Sub

    ''' <summary>
    ''' Queues an immediate run through rct.Exec_Now for the ID parsed from the selected item or
    ''' node. The type letter is parsed but not tested here; PopupMenuSetup shows this item only for
    ''' "A" objects with a nonzero ID. If focus is on some other control, iSelectedID keeps its
    ''' default 0, and that is what gets passed.
    ''' </summary>
    Private Sub mnuTreePopup_execNow_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuTreePopup_execNow.Click
        Dim errCtrl As Object = Me.ActiveControl
        Dim [cType] As String = errCtrl.tag
        Dim iSelectedID As Integer
        Dim nTreeNode As System.Windows.Forms.TreeNode
        Dim nItem As System.Windows.Forms.ListViewItem
        Dim cSelectedType As String

        Select Case [cType]
            Case "ListViewLog"
                'NADA
                Exit Sub
            Case "ListView1"
                nItem = Aj_1921.gbllDisplay.SelectedItems(0)
                cSelectedType = Mid(nItem.Tag.ToString, 1, 1)
                iSelectedID = CInt(Val(Mid(nItem.Tag.ToString, 2)))
            Case "TreeView"
                nTreeNode = Me.TreeView1.SelectedNode
                cSelectedType = Mid(nTreeNode.Tag.ToString, 1, 1)
                iSelectedID = CInt(Val(Mid(nTreeNode.Tag.ToString, 2)))
        End Select
        rct.ResumeTest(iSelectedID)
        Me.StatusBar1.Panels(0).Text = "Check is queued for execution."
    End Sub

    ''' <summary>
    ''' Mirrors the run-now handler but calls rct.Cancel_Now; the status text only confirms the
    ''' request was passed on.
    ''' </summary>
    Private Sub mnuTreePopup_StopExec_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuTreePopup_StopExec.Click
        Dim errCtrl As Object = Me.ActiveControl
        Dim [cType] As String = errCtrl.tag
        Dim iSelectedID As Integer
        Dim nTreeNode As System.Windows.Forms.TreeNode
        Dim nItem As System.Windows.Forms.ListViewItem
        Dim cSelectedType As String

        Select Case [cType]
            Case "ListViewLog"
                'NADA
                Exit Sub
            Case "ListView1"
                nItem = Aj_1921.gbllDisplay.SelectedItems(0)
                cSelectedType = Mid(nItem.Tag.ToString, 1, 1)
                iSelectedID = CInt(Val(Mid(nItem.Tag.ToString, 2)))
            Case "TreeView"
                nTreeNode = Me.TreeView1.SelectedNode
                cSelectedType = Mid(nTreeNode.Tag.ToString, 1, 1)
                iSelectedID = CInt(Val(Mid(nTreeNode.Tag.ToString, 2)))
        End Select
        Me.rct.StopTest(iSelectedID)
        Me.StatusBar1.Panels(0).Text = "Cancel order has been requested."

    End Sub

    Private Sub mnuTreePopup_ViewLog_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuTreePopup_ViewLog.Click
        MnuView_Log_Click(sender, e)
    End Sub

    Private Sub toolmnu_NewContact_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles toolmnu_NewContact.Click
        mnuFile_NewContact_Click(sender, e)
    End Sub

    Private Sub toolmnu_NewResource_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles toolmnu_NewResource.Click
        mnuFile_NewResource_Click(sender, e)
    End Sub

    Private Sub toolmnu_NewResTest_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles toolmnu_NewResTest.Click
        mnuFile_NewResCheck_Click(sender, e)
    End Sub

    Private Sub mnuTools_ScheduleBuilder_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuTools_ScheduleBuilder.Click
        Windows.Forms.Cursor.Current = Cursors.WaitCursor
        Dim HolidayDLGref As New ScheduleBuilder
        HolidayDLGref.ShowDialog(Me)
    End Sub

    Private Sub mnuTools_Holidays_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuTools_Holidays.Click
        Dim HolidayDLGref As New Holiday
        HolidayDLGref.ShowDialog(Me)
    End Sub

    Private Sub mnuHelp_About_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuHelp_About.Click
        Dim AboutDLGref As New Aj_1
        AboutDLGref.ShowDialog(Me)
    End Sub

    ''' <summary>
    ''' In the Keys enumeration, KeyValue 13 is Enter, 46 is Delete and 45 is Insert. Enter edits,
    ''' Delete removes, and Insert opens the new-object dialog matching the selected node's type
    ''' letter, so a "C" node gives a new contact.
    ''' </summary>
    Private Sub TreeView1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TreeView1.KeyDown
        Dim cSelectedType As String
        Dim nTreeNode As System.Windows.Forms.TreeNode = Me.TreeView1.SelectedNode

        cSelectedType = Mid(nTreeNode.Tag.ToString, 1, 1)
        Select Case e.KeyValue
            Case 13
                TreeView1_DoubleClick(sender, e)
                e.Handled = True
            Case 46
                mnuTreePopup_Delete_Click(sender, e)
                e.Handled = True
            Case 45
                Select Case cSelectedType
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
    ''' A right click first selects the node under the pointer, so the context actions, which all
    ''' read SelectedNode, target that node. Clicking empty space keeps the old selection but passes
    ''' Nothing, which hides the item actions.
    ''' </summary>
    Private Sub TreeView1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TreeView1.MouseDown
        If e.Button = MouseButtons.Right Then
            ' MOUSE clicked, find the node by coordinates, and select it.
            Dim apNode As TreeNode = TreeView1.GetNodeAt(e.X, e.Y)
            If Not apNode Is Nothing Then
                TreeView1.SelectedNode = apNode
            End If
            PopupMenuSetup(apNode)
        End If
    End Sub

    ''' <summary>
    ''' The selection is cleared before the clicked item is selected, so SelectedItems(0), which
    ''' every action reads, is that item. As with the tree, empty space passes Nothing.
    ''' </summary>
    Private Sub listView1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles listView1.MouseDown
        If e.Button = MouseButtons.Right Then
            ' MOUSE clicked, find the node by coordinates, and select it.
            Dim apItem As ListViewItem = listView1.GetItemAt(e.X, e.Y)
            If Not apItem Is Nothing Then
                listView1.SelectedItems.Clear()
                apItem.Selected = True
            End If
            PopupMenuSetup(apItem)
        End If
    End Sub

    ''' <summary>
    ''' Same key mapping as the tree handler, taken from the first selected item; with nothing
    ''' selected the key is ignored.
    ''' </summary>
    Private Sub listView1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles listView1.KeyDown
        If listView1.SelectedItems.Count = 0 Then Exit Sub
        Dim cSelectedType As String
        Dim nItem As System.Windows.Forms.ListViewItem = Me.listView1.SelectedItems(0)

        cSelectedType = Mid(nItem.Tag.ToString, 1, 1)
        Select Case e.KeyValue
            Case 13
                ListView1_DoubleClick(sender, e)
                e.Handled = True
            Case 46
                mnuTreePopup_Delete_Click(sender, e)
                e.Handled = True
            Case 45
                Select Case cSelectedType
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
    ''' Fits the shared context menu to the clicked node or item through late-bound access to its
    ''' Tag. The type letter sets the log, stop and run-now items, shown only for "A". The ID then
    ''' overrides: 0 hides every item action, and any other value shows Change and Delete. Example:
    ''' Tag "A4" shows all five actions, "R4" only Change and Delete, and the root Tag "A" none of
    ''' them. The New submenu is never touched.
    ''' </summary>
    Public Sub PopupMenuSetup(ByVal o As Object)
        Dim iSelectedID As Integer
        Dim cSelectedType As Char

        If o Is Nothing Then
            mnuTreePopup_Change.Visible = False
            mnuTreePopup_Delete.Visible = False
            mnuTreePopup_ViewLog.Visible = False
            mnuTreePopup_StopExec.Visible = False
            mnuTreePopup_execNow.Visible = False
            Exit Sub
        End If

        cSelectedType = CChar(Mid(o.tag.ToString, 1, 1))
        iSelectedID = CInt(Val(Mid(o.tag.ToString, 2)))
        Select Case cSelectedType
            Case "C"
                mnuTreePopup_ViewLog.Visible = False
                mnuTreePopup_StopExec.Visible = False
                mnuTreePopup_execNow.Visible = False
            Case "R"
                mnuTreePopup_ViewLog.Visible = False
                mnuTreePopup_StopExec.Visible = False
                mnuTreePopup_execNow.Visible = False
            Case "A"
                mnuTreePopup_ViewLog.Visible = True
                mnuTreePopup_StopExec.Visible = True
                mnuTreePopup_execNow.Visible = True
        End Select
        Select Case iSelectedID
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

#End Region

#Region " MainTimer - SQL Server Restart "
    ''' <summary>
    ''' Each tick reloads new log rows, refreshes the date panel, re-checks the service status when
    ''' due and occasionally revalidates the database. A tick is skipped outright while gblDBBusy is
    ''' set, and the timer is disabled during the work so a slow tick cannot overlap the next.
    ''' </summary>
    Private Sub OnMainTimer(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs)
        ' Static keeps the count across calls; only ticks that get past the busy check are
        ' counted.
        Static blivecounter As Integer = 1

        If gblDBBusy Then Exit Sub
        Me.MainTimer.Enabled = False
        LoadLog()

        panel2.Text = Date.Now.ToLongDateString
        panel2.ToolTipText = Date.Now.ToShortTimeString
        If Now > Me.NextStatCheckDate Then Me.SetMonitorStatus(panel3)

        ' The counter wraps to 1 above 4,000,000, well inside Integer range, and every 4822nd
        ' counted tick recomputes bDBVersionID. At 5 seconds per tick that is roughly every 6.7
        ' hours of running.
        blivecounter += 1
        If blivecounter > 4000000 Then
            blivecounter = 1
        End If
        If blivecounter Mod 4822 = 0 Then
            bDBVersionID = RegTools.IsVersionValid("")
        End If
        'check for invalid DB
        If Not bDBVersionID Then
            ' While the flag is false, this hands off to Aj_714.Aj_907 with True on every tick
            ' until the flag is recomputed as true.
            RegTools.EndProgram(True)
        End If

        ' Re-enabling restarts the 5-second interval, so the next tick is measured from the end of
        ' this one.
        Me.MainTimer.Enabled = True
    End Sub
#End Region

    Private Sub mnuLogPopup_Details_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuLogPopup_Details.Click
        MnuView_Log_Click(sender, e)
    End Sub

    ''' <summary>
    ''' Clears only the visible rows. CurrLogID keeps its value, so the next poll adds only entries
    ''' newer than those already shown, and Refresh brings the recent history back.
    ''' </summary>
    Private Sub mnuLogPopup_ClearLog_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuLogPopup_ClearLog.Click
        ListViewLog.Items.Clear()
    End Sub

    ''' <summary>
    ''' Incremental loader for the log list, called on each timer tick, and with bLogRefresh True
    ''' after deletions and from Refresh. A first call or a refresh clears the list and starts from
    ''' the newest g.LogLength LogIDs; later calls read only rows above CurrLogID. Rows arrive
    ''' oldest first and each is inserted at the top, so the newest ends first. Example: a maximum
    ''' LogID of 1500 with g.LogLength 200 gives a threshold of 1300; a maximum of 150 gives 0,
    ''' which loads everything.
    ''' </summary>
    Public Sub LoadLog(Optional ByVal bLogRefresh As Boolean = False)
        Dim iConnection As New OleDbConnection
        Dim iCommand As New OleDbCommand
        Dim iDataReader As OleDbDataReader = Nothing
        Dim nItem As ListViewItem
        Dim bFoundNew As Boolean = False

        Try
            ' Held while the log list changes, so a timer tick and a UI handler never modify or
            ' sort it at the same time; the lock object is the list's Name string.
            SyncLock lLog.Name
                If RegTools.OpenDB(iConnection) Then
                    iCommand.Connection = iConnection
                    If CurrLogID = -1 Or bLogRefresh = True Then
                        lLog.Items.Clear()
                        ' On an empty table max returns DBNull, the conversion to Long throws, and
                        ' the Catch falls back to 0.
                        iCommand.CommandText = "SELECT max(LogID) AS maxLogID FROM [Log]"
                        Try
                            CurrLogID = iCommand.ExecuteScalar
                        Catch ex As Exception
                            CurrLogID = 0
                        End Try
                        If CurrLogID > g.LogLength Then
                            CurrLogID -= g.LogLength
                        Else
                            CurrLogID = 0
                        End If
                    End If
                    ' The inner join leaves out Log rows whose ResID has no Resource row. The
                    ' threshold is a Long concatenated into the SQL text. Although the order is by
                    ' dtAdded, CurrLogID ends as the highest LogID read.
                    iCommand.CommandText = "SELECT Log.LogID, Log.ResID, Log.dtAdded, Resource.Name, Log.cType, Log.CheckName, Log.CheckResult FROM [Log] INNER JOIN Resource ON Log.ResID=Resource.ResID WHERE (Log.LogID>" & CurrLogID & ")ORDER BY Log.dtAdded"
                    iDataReader = iCommand.ExecuteReader
                    ' Redraw is suspended only for full reloads; incremental ticks insert without
                    ' suspending it.
                    If bLogRefresh Then
                        Me.lLog.BeginUpdate()
                    End If
                    Do While iDataReader.Read
                        bFoundNew = True
                        ' The cap is checked before each insert and removes at most one row, so
                        ' the list settles one above g.MaxLogLength. Example: with 500, it trims
                        ' from 501 to 500 and the insert brings it back to 501.
                        If lLog.Items.Count > g.MaxLogLength Then DropOldestLogEntry()
                        ' These subitems must follow the six log columns added in Load: date
                        ' added, ResID, resource name, check name, cType, and the CheckResult text
                        ' passed through Aj_714.Aj_966.
                        nItem = lLog.Items.Insert(0, iDataReader.Item("dtAdded").ToString)
                        nItem.SubItems.Add(iDataReader.Item("ResID").ToString)
                        nItem.SubItems.Add(iDataReader.Item("Name").ToString)
                        nItem.SubItems.Add(iDataReader.Item("CheckName").ToString)
                        nItem.SubItems.Add(iDataReader.Item("cType").ToString)
                        nItem.SubItems.Add(RegTools.ReplaceCrLf(iDataReader.Item("CheckResult").ToString))
                        ' Entries with cType "F" are drawn red and all others green.
                        If iDataReader.Item("cType").ToString = "F" Then
                            nItem.ForeColor = Color.Red
                        Else
                            nItem.ForeColor = Color.Green
                        End If
                        ' The Tag keeps the LogID for the detail and delete handlers, which read
                        ' it back from the selected row.
                        nItem.Tag = iDataReader.Item("LogID")
                        If CLng(iDataReader.Item("LogID")) > CurrLogID Then CurrLogID = CLng(iDataReader.Item("LogID"))
                        ' While the main list shows the "A" category, the test named by each new
                        ' row's CheckName is refreshed by rct under the same lock that BuildDisplay and the column-click
                        ' sort hold on listView1; full refreshes skip this.
                        If Aj_1921.gblcSelectedType = "A" And Not bLogRefresh Then
                            SyncLock listView1.Name
                                rct.UpdLViewTest(rct.GetIDByName(iDataReader.Item("CheckName").ToString))
                            End SyncLock
                        End If
                    Loop
                    If bLogRefresh Then
                        Me.lLog.EndUpdate()
                    End If
                    iDataReader.Close()
                End If
            End SyncLock
            ' Aj_913 receives the connection after the lock is released, whether or not Aj_886
            ' reported success.
            RegTools.CloseDB(iConnection)
            ' When new rows arrive while the status icon is anything but green, the next status
            ' check is pulled in to now. The date test OnMainTimer makes right after LoadLog then
            ' passes, and panel3 is refreshed without waiting out the 90 seconds.
            If bFoundNew And Me.panel3.Icon IsNot Aj_1921.icoGreen Then
                NextStatCheckDate = Now
            End If
        Catch ex As Exception
            If iDataReader IsNot Nothing AndAlso Not iDataReader.IsClosed Then
                If bLogRefresh Then Me.lLog.EndUpdate()
                iDataReader.Close()
            End If
            RegTools.CloseDB(iConnection)
            Aj_1921.Aj_1953("Error reading from log." & vbCrLf & ex.Message, PutMsgTypes.gblError, 0)
        End Try
    End Sub

    ''' <summary>
    ''' Removes the row with the earliest parsable date in its first column. A row whose date text
    ''' does not parse becomes the candidate, and the running minimum is set to 1 January of the
    ''' current year, so an even older parsable date can still replace it. When no date earlier
    ''' than now was found, nothing is removed.
    ''' </summary>
    Private Sub DropOldestLogEntry()
        Dim nTester As ListViewItem
        Dim dTester As Date = Now
        Dim iTester As Short = -1
        Dim xTester As String

        For Each nTester In lLog.Items
            xTester = nTester.SubItems(0).Text.ToString
            If IsDate(xTester) Then
                If dTester > CDate(xTester) Then
                    dTester = CDate(xTester)
                    iTester = CShort(nTester.Index)
                End If
            Else
                dTester = CDate("1/1")
                iTester = CShort(nTester.Index)
            End If
        Next
        If iTester >= 0 Then
            lLog.Items.RemoveAt(iTester)
        End If
    End Sub

    ''' <summary>
    ''' Records the selected type letter and ID, but rebuilds the main list only when the type
    ''' letter changes; moving between nodes of one category just updates iSelectedID. This handler
    ''' uses CInt on the remainder without Val, so a child Tag must hold digits after its letter.
    ''' Example: going from "R5" to "R9" causes no rebuild, while going from "R9" to "A" does.
    ''' </summary>
    Private Sub TreeView1_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterSelect

        Dim boverridedisplay As Boolean = False
        Dim trnode As System.Windows.Forms.TreeNode

        trnode = e.Node
        If Aj_1921.gblcSelectedType <> Mid(trnode.Tag.ToString, 1, 1) Then boverridedisplay = True
        Aj_1921.gblcSelectedType = Mid(trnode.Tag.ToString, 1, 1)
        If trnode.Tag.ToString = Aj_1921.gblcSelectedType Then
            iSelectedID = 0
        Else
            iSelectedID = CInt(Mid(trnode.Tag.ToString, 2))
        End If
        If Not (boverridedisplay) Then Exit Sub
        BuildDisplay()
    End Sub


    ''' <summary>
    ''' Rebuilds the main list for the current category under the listView1 lock. Clear drops
    ''' columns and items, and the sorter's column types are emptied. Each category then adds its
    ''' columns with matching types and hands the list to ct, rt or rct. Finally, sorting resets to
    ''' column 0 ascending.
    ''' </summary>
    Private Function BuildDisplay() As Boolean
        SyncLock listView1.Name
            Aj_1921.gbllDisplay.BeginUpdate()
            Aj_1921.gbllDisplay.Clear()
            Do While lvC.cTypes.Count > 0
                lvC.cTypes.Remove(1)
            Loop

            Select Case Aj_1921.gblcSelectedType
                Case "C"    'CONTACTS
                    Aj_1921.gbllDisplay.Columns.Add("aj_386", 120, HorizontalAlignment.Left)
                    lvC.cTypes.Add(Aj_1909.ColTypeEnum.coltypetext)
                    Aj_1921.gbllDisplay.Columns.Add("aj_1081", 100, HorizontalAlignment.Left)
                    lvC.cTypes.Add(Aj_1909.ColTypeEnum.coltypetext)
                    Aj_1921.gbllDisplay.Columns.Add("aj_1082", 100, HorizontalAlignment.Left)
                    lvC.cTypes.Add(Aj_1909.ColTypeEnum.coltypetext)
                    Aj_1921.gbllDisplay.Columns.Add("aj_1083", 100, HorizontalAlignment.Left)
                    lvC.cTypes.Add(Aj_1909.ColTypeEnum.coltypetext)
                    Aj_1921.gbllDisplay.Columns.Add("aj_1856", 200, HorizontalAlignment.Left)
                    lvC.cTypes.Add(Aj_1909.ColTypeEnum.coltypetext)
                    Aj_1921.gbllDisplay.Columns.Add("aj_1857", 200, HorizontalAlignment.Left)
                    lvC.cTypes.Add(Aj_1909.ColTypeEnum.coltypetext)

                    ct.GetAll(Aj_1921.gbllDisplay)

                Case "R"    'RESOURCES
                    Aj_1921.gbllDisplay.Columns.Add("aj_1858", 120, HorizontalAlignment.Left)
                    lvC.cTypes.Add(Aj_1909.ColTypeEnum.coltypetext)
                    Aj_1921.gbllDisplay.Columns.Add("aj_602", 120, HorizontalAlignment.Left)
                    lvC.cTypes.Add(Aj_1909.ColTypeEnum.coltypetext)
                    Aj_1921.gbllDisplay.Columns.Add("aj_603", 600, HorizontalAlignment.Left)
                    lvC.cTypes.Add(Aj_1909.ColTypeEnum.coltypetext)

                    rt.Aj_372(Aj_1921.gbllDisplay)
                Case "A"
                    Aj_1921.gbllDisplay.Columns.Add("aj_1859", 120, HorizontalAlignment.Left)
                    lvC.cTypes.Add(Aj_1909.ColTypeEnum.coltypetext)
                    Aj_1921.gbllDisplay.Columns.Add("aj_1858", 120, HorizontalAlignment.Left)
                    lvC.cTypes.Add(Aj_1909.ColTypeEnum.coltypetext)
                    Aj_1921.gbllDisplay.Columns.Add("aj_467", 60, HorizontalAlignment.Left)
                    lvC.cTypes.Add(Aj_1909.ColTypeEnum.coltypetext)
                    Aj_1921.gbllDisplay.Columns.Add("aj_1550", 60, HorizontalAlignment.Left)
                    lvC.cTypes.Add(Aj_1909.ColTypeEnum.coltypetext)
                    Aj_1921.gbllDisplay.Columns.Add("aj_1860", 80, HorizontalAlignment.Left)
                    lvC.cTypes.Add(Aj_1909.ColTypeEnum.coltypetext)
                    Aj_1921.gbllDisplay.Columns.Add("aj_1861", 120, HorizontalAlignment.Left)
                    lvC.cTypes.Add(Aj_1909.ColTypeEnum.coltypedate)
                    Aj_1921.gbllDisplay.Columns.Add("aj_1862", 120, HorizontalAlignment.Left)
                    lvC.cTypes.Add(Aj_1909.ColTypeEnum.coltypedate)
                    Aj_1921.gbllDisplay.Columns.Add("aj_1863", 80, HorizontalAlignment.Left)
                    lvC.cTypes.Add(Aj_1909.ColTypeEnum.coltypenum)
                    Aj_1921.gbllDisplay.Columns.Add("aj_1864", 60, HorizontalAlignment.Left)
                    lvC.cTypes.Add(Aj_1909.ColTypeEnum.coltypenum)
                    Aj_1921.gbllDisplay.Columns.Add("aj_1865", 60, HorizontalAlignment.Left)
                    lvC.cTypes.Add(Aj_1909.ColTypeEnum.coltypenum)
                    rct.LoadAllTests(Aj_1921.gbllDisplay)
            End Select

            ' Order 1 pairs with SortOrder.Ascending here, as in the column-click handler, where
            ' -1 goes with Descending.
            lvC.column = 0
            lvC.order = 1
            listView1.Sorting = SortOrder.Ascending
            Aj_1921.gbllDisplay.Sort()

            Aj_1921.gbllDisplay.EndUpdate()
        End SyncLock
    End Function

    ''' <summary>
    ''' Confirms and deletes one contact, resource or check by ID; ID 0, as a root gives, does
    ''' nothing. Deleting a resource or a check then reloads the whole log list with LoadLog(True)
    ''' instead of waiting for the incremental poll, while a contact deletion leaves the log alone.
    ''' The cursor is restored on every path.
    ''' </summary>
    Private Function DeleteNode(ByVal strItemType As String, ByVal intItemID As Integer, ByVal szName As String) As Boolean
        Me.Cursor = Cursors.WaitCursor

        Select Case strItemType
            Case "C"
                If intItemID > 0 Then
                    Dim resp As MsgBoxResult
                    resp = MsgBox("Delete Contact: " & szName & "?" & vbCrLf & "(Other contacts may be also deleted)" & vbCrLf & "Are you sure you want to delete this contact from the contact database?", MsgBoxStyle.OKCancel, "quadeTro Network Monitor")
                    If resp = MsgBoxResult.Ok Then
                        ct.Delete(intItemID)
                    End If
                End If
            Case "R"
                If intItemID > 0 Then
                    Dim resp As MsgBoxResult
                    resp = MsgBox("Delete Resource '" & szName & "'?" & vbCrLf & "(Other Resources may be deleted also)" & vbCrLf & "Are you sure you want to delete this resource from the database?", MsgBoxStyle.OKCancel, "quadeTro Network Monitor")
                    If resp = MsgBoxResult.Ok Then
                        rt.Aj_360(intItemID)
                        Me.LoadLog(True)
                    End If
                End If
            Case "A"
                If intItemID > 0 Then
                    Dim resp As MsgBoxResult
                    resp = MsgBox("Delete Resource Test for: '" & szName & "'?" & vbCrLf & "(Other resources tests may be deleted also)" & vbCrLf & "Are you sure you want to delete this entry from the database?", MsgBoxStyle.OKCancel, "quadeTro Network Monitor")
                    If resp = MsgBoxResult.Ok Then
                        rct.DeleteTest(intItemID)
                        Me.LoadLog(True)
                    End If
                End If
        End Select

        Me.Cursor = Cursors.Default
    End Function

    ''' <summary>
    ''' Opens the edit dialog matching the type letter for a positive ID. Roots and unknown letters
    ''' are ignored, and the result is always True.
    ''' </summary>
    Private Function UpdateNode(ByVal strItemType As String, ByVal intItemID As Integer) As Boolean
        UpdateNode = True
        Select Case strItemType
            Case "C"
                If intItemID > 0 Then
                    Windows.Forms.Cursor.Current = Windows.Forms.Cursors.WaitCursor
                    Dim ContactEditDLGref As New Aj_1041(ct, intItemID)
                    ContactEditDLGref.ShowDialog(Me)
                End If
            Case "R"
                If intItemID > 0 Then
                    windows.Forms.Cursor.Current = Windows.Forms.Cursors.WaitCursor
                    Dim ResourceEditDLGref As New Aj_2775(rt, intItemID)
                    ResourceEditDLGref.ShowDialog(Me)
                End If
            Case "A"
                If intItemID > 0 Then
                    windows.Forms.Cursor.Current = Windows.Forms.Cursors.WaitCursor
                    Dim ResourceCheckDLGref As New Aj_2544(rct, ct, rt, intItemID)
                    ResourceCheckDLGref.ShowDialog(Me)
                End If
        End Select
    End Function

    ''' <summary>
    ''' Clicking the sorted column again flips the direction; clicking another column switches to it
    ''' in ascending order, with lvC.order tracking the direction as 1 or -1. Example: after
    ''' BuildDisplay sets column 0, two clicks on column 2 sort it ascending, then descending; a
    ''' click on column 3 then sorts that column ascending.
    ''' </summary>
    Private Sub listView1_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles listView1.ColumnClick
        SyncLock listView1.Name
            If lvC.column = e.Column Then
                If listView1.Sorting = SortOrder.Ascending Then
                    listView1.Sorting = SortOrder.Descending
                    lvC.order = -1
                Else
                    listView1.Sorting = SortOrder.Ascending
                    lvC.order = 1
                End If
            Else
                lvC.column = e.Column
                listView1.Sorting = SortOrder.Ascending
                lvC.order = 1
            End If

            listView1.BeginUpdate()  ' performance turn off redraw
            listView1.Sort()
            listView1.EndUpdate()  ' performance turn on redraw
        End SyncLock
    End Sub

    ''' <summary>
    ''' Same toggle for the log list, under the log list's lock, since LoadLog can insert rows
    ''' on each timer tick.
    ''' </summary>
    Private Sub listViewLog_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles ListViewLog.ColumnClick
        SyncLock lLog.Name
            If lvL.column = e.Column Then
                If ListViewLog.Sorting = SortOrder.Ascending Then
                    ListViewLog.Sorting = SortOrder.Descending
                    lvL.order = -1
                Else
                    ListViewLog.Sorting = SortOrder.Ascending
                    lvL.order = 1
                End If
            Else
                lvL.column = e.Column
                ListViewLog.Sorting = SortOrder.Ascending
                lvL.order = 1
            End If

            ListViewLog.BeginUpdate()  ' performance turn off redraw
            ListViewLog.Sort()
            ListViewLog.EndUpdate()  ' performance turn on redraw
        End SyncLock
    End Sub

#Region " toolbar definition "

    ''' <summary>
    ''' Dispatches on each button's Tag, which must equal the Tag set in the designer; the same
    ''' strings become the button captions in mnuView_Captions_Click. The New button shows its
    ''' drop-down menu as a context menu 20 pixels in from the toolbar's left edge. Open forwards
    ''' the focused control as the sender.
    ''' </summary>
    Private Sub ToolBar1_ButtonClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles ToolBar1.ButtonClick
        Dim errCtrl As Control = Me.ActiveControl
        Dim [cType] As String = errCtrl.Tag
        Select Case e.Button.Tag
            Case "aj_1762" 'New
                Dim l As Point = New Point
                l.X = 20
                l.Y = 0
                Me.ToolBar1.ContextMenu = Me.ToolBar1.Buttons(0).DropDownMenu.GetContextMenu
                Me.ToolBar1.ContextMenu.Show(Me.ToolBar1, l)

            Case "aj_1775" 'Open
                mnuFile_Open_Click(errCtrl, Nothing)

            Case "aj_1215" 'Export
                mnuFile_Export_Click(sender, e)

            Case "aj_1780" 'Help
                mnuHelp_Contents_Click(sender, e)

            Case "aj_1789" 'Support
                mnuHelp_Support_Click(sender, e)

            Case "aj_69" 'Start Execution
                mnuTools_Restart_Click(sender, e)

            Case "aj_1783" 'Stop Execution
                mnuTools_Halt_Click(sender, e)

            Case "aj_1787"
                'Not Implimented

            Case "aj_1785"
                'Not Implimented

            Case "aj_1744" 'Reports
                ' The dialog is stored in Aj_2961.gblRptForm before it is shown, as in
                ' mnuReportsItemClick.
                Dim rptDLG As New Aj_2438
                Aj_2961.gblRptForm = rptDLG
                rptDLG.ShowDialog(Me)

            Case "aj_1769" 'Log
                MnuView_Log_Click(sender, e)
        End Select
    End Sub

#End Region

#Region " show log detail "
    Private Sub ListViewLog_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListViewLog.Doubleclick
        MnuView_Log_Click(sender, e)
    End Sub

    ''' <summary>
    ''' Enter opens the entry details; Delete removes the entry from the database after
    ''' confirmation.
    ''' </summary>
    Private Sub ListViewLog_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ListViewLog.KeyDown
        Select Case e.KeyValue
            Case 13
                ListViewLog_DoubleClick(sender, e)
                e.Handled = True
            Case 46
                mnuLogPopup_Delete_Click(sender, e)
                e.Handled = True
        End Select
    End Sub
#End Region

    ''' <summary>
    ''' The layout is saved before Aj_1921.Epilogue runs.
    ''' </summary>
    Private Sub obnetoMain_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        MyEpilogue()
        Aj_1921.Epilogue(Me)
    End Sub

    Private Sub mnuHelp_Support_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelp_Support.Click
        Dim rc As Long = NativeMethods.GetDesktopWindow()
        Dim strURL As String = "aj_1873"
        RegTools.RunShellExecute("open", strURL, Nothing, Nothing, 1)
    End Sub

    ''' <summary>
    ''' Starts the companion executable from the application folder only when no process of that
    ''' name is running, then reports success or failure from Aj_714.Aj_925. A successful start
    ''' pulls the next status check to 10 seconds ahead so panel3 soon reflects it. The cursor is
    ''' restored in Finally even when Process.Start throws.
    ''' </summary>
    Private Sub mnuTools_Restart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTools_Restart.Click
        Dim bExeFound As Boolean

        Windows.Forms.Cursor.Current = Cursors.WaitCursor
        Try
            ' A failed change of directory is ignored, and the start continues.
            ChDir(g.AppPath)
        Catch ex As Exception
        End Try
        Try
            Dim testy() As Process = Process.GetProcessesByName("obnetoLLNX")
            ' UBound of an empty array is -1, so a result of 0 or more means at least one match.
            bExeFound = (UBound(testy) >= 0)
            If Not bExeFound Then
                Dim strCmd As String = RegTools.AddSlash(g.AppPath) & "obnetoLLNX.exe"
                Process.Start(strCmd)
            End If

            If RegTools.PauseScheduler() Then
                NextStatCheckDate = DateAdd(DateInterval.Second, 10, Now)
                Aj_1921.Aj_1953("Monitoring Service started.", PutMsgTypes.gblInfo, 0)
            Else
                Aj_1921.Aj_1953("Unable to start Monitoring Service.", PutMsgTypes.gblInfo, 0)
            End If
        Catch ex As Exception
            Aj_1921.Aj_1953("Unable to start Monitoring Service.", PutMsgTypes.gblInfo, 0)
        Finally
            Windows.Forms.Cursor.Current = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' A successful halt likewise brings the status check forward to 10 seconds from now.
    ''' </summary>
    Private Sub mnuTools_Halt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTools_Halt.Click
        If RegTools.ResumeScheduler() Then
            NextStatCheckDate = DateAdd(DateInterval.Second, 10, Now)
            Aj_1921.Aj_1953("Monitoring Service Stopped.", PutMsgTypes.gblInfo, 0)
        Else
            Aj_1921.Aj_1953("Unable to halt Monitoring Service.", PutMsgTypes.gblInfo, 0)
        End If
    End Sub

#Region " check & set monitor execution status "
    ''' <summary>
    ''' Reads the newest active Status row and sets the panel's icon and tooltip from its
    ''' StatusCode: "N" maroon, "H" yellow, "R" green, anything else maroon. After the first
    ''' sighting, a non-"N" row whose CreatedAt equals the previous check's turns the icon red.
    ''' Example: checks at 10:00 and 10:01:30 both see CreatedAt 09:58 with "R", so the second shows
    ''' red; a newer row restores green. A database error skips the update and retries in 90
    ''' seconds.
    ''' </summary>
    Private Sub SetMonitorStatus(ByVal p As StatusBarPanel)
        Dim mStatus As Char
        Dim iConnection As New OleDbConnection
        Dim iDataReader As OleDbDataReader
        Dim iCommand As New OleDbCommand
        Dim bRow As Boolean

        Try
            RegTools.OpenDB(iConnection)
            iCommand.CommandText = "SELECT Status.StatusCode, Status.EqLogCode, Status.CreatedAt FROM Status WHERE (Status.Active = 1) ORDER BY CreatedAt DESC;"
            iCommand.Connection = iConnection
            ' SingleRow limits the reader to the first row of the descending order, which is the
            ' newest active status.
            iDataReader = iCommand.ExecuteReader(CommandBehavior.SingleRow)
            bRow = iDataReader.Read
            If bRow Then
                If IsDBNull(iDataReader("StatusCode")) Then
                    mStatus = CChar("aj_46")
                Else
                    mStatus = CChar(iDataReader("StatusCode"))
                End If
            End If
        Catch e As Exception
            NextStatCheckDate = DateAdd(DateInterval.Second, 90, Now)
            RegTools.CloseDB(iConnection)
            Exit Sub
        End Try

        Select Case mStatus
            Case "N" 'Not running
                p.Icon = Aj_1921.icoMaroon
                p.ToolTipText = "Monitor not running" & iDataReader("CreatedAt").ToString
            Case "H" 'Halted
                p.Icon = Aj_1921.icoYellow
                p.ToolTipText = "Monitoring Service was halted at: " & iDataReader("CreatedAt").ToString
            Case "R" 'Running
                p.Icon = Aj_1921.icoGreen
                p.ToolTipText = "Monitoring service started at: " & iDataReader("CreatedAt").ToString
            Case Else 'Unknown
                p.Icon = Aj_1921.icoMaroon
                p.ToolTipText = "Text file not conform of confused."
        End Select

        ' A Year of 1 means the field still holds its default, so the first check only records
        ' CreatedAt. With no active row (the monitor never ran) there is nothing to record.
        If Not bRow Then
        ElseIf dateLastStat.Year = 1 Then
            If Not IsDBNull(iDataReader("CreatedAt")) Then dateLastStat = CDate(iDataReader("CreatedAt"))
        Else
            If Not IsDBNull(iDataReader("StatusCode")) Then
                If iDataReader("StatusCode") <> "N" And iDataReader("CreatedAt") = dateLastStat Then
                    p.Icon = Aj_1921.icoRed
                    p.ToolTipText = "Monitoring service may not be running:" & iDataReader("CreatedAt").ToString
                Else
                    dateLastStat = CDate(iDataReader("CreatedAt"))
                End If
            End If
        End If

        ' Both the success path and the error path schedule the next check 90 seconds ahead and
        ' pass the connection to Aj_913.
        NextStatCheckDate = DateAdd(DateInterval.Second, 90, Now)
        RegTools.CloseDB(iConnection)
    End Sub
#End Region

#Region " my menu program "
    ''' <summary>
    ''' Restores window position and size, the caption setting, log height, tree width and the last
    ''' selected category from a per-form key under HKEY_LOCAL_MACHINE, written by MyEpilogue with
    ''' the same value names. Each GetValue falls back to the current value, so a first run keeps
    ''' the designer layout. On Error Resume Next lets a failed step pass on to the next.
    ''' </summary>
    Private Function MyPrologue() As Boolean
        Dim ctrl As Control
        Dim RegistryKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine

        On Error Resume Next
        RegistryKey = RegistryKey.CreateSubKey("Software\\obneto Software\\quadeTro\\" & Me.Name)
        Me.Top = CInt(RegistryKey.GetValue("aj_1890", Me.Top))
        Me.Left = CInt(RegistryKey.GetValue("aj_1891", Me.Left))
        Me.Height = CInt(RegistryKey.GetValue("aj_1892", Me.Height))
        Me.Width = CInt(RegistryKey.GetValue("aj_1893", Me.Width))
        ' Positions off the primary screen are pulled back to 0. Example: a saved Top of 1400 on a
        ' primary screen 1080 pixels high becomes 0, and a saved Left of -20 becomes 0.
        If Me.Top > System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height Or Me.Top < 0 Then
            Me.Top = 0
        End If
        If Me.Left > System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width Or Me.Left < 0 Then
            Me.Left = 0
        End If
        ' The click handler toggles the check mark, so it is cleared first; the call then sets it
        ' back and applies the larger captioned buttons.
        mnuView_Captions.Checked = CBool(RegistryKey.GetValue("aj_1741", mnuView_Captions.Checked))
        If mnuView_Captions.Checked Then
            mnuView_Captions.Checked = False
            Dim e As New EventArgs
            Dim a As Object = New Object
            mnuView_Captions_Click(a, e)
            a.dispose()
        End If

        For Each ctrl In Me.Controls
            Select Case ctrl.Name
                Case "ListViewLog"
                    ctrl.Height = CInt(RegistryKey.GetValue("aj_1895", ctrl.Height))
                Case "TreeView1"
                    ctrl.Width = CInt(RegistryKey.GetValue("aj_1896", ctrl.Width))
            End Select
        Next

        Dim cSelectedType As String
        cSelectedType = CStr(RegistryKey.GetValue("aj_1898", "A"))

        RegistryKey.Close()

        'select level node
        Dim node As TreeNode
        ' Only root nodes have a Tag that is just the letter, so this selects a root. Setting
        ' SelectedNode raises AfterSelect, which builds the main list when the category differs
        ' from the current one.
        For Each node In TreeView1.Nodes
            If node.tag = cSelectedType Then
                TreeView1.SelectedNode = node
                Exit For
            End If
        Next node

        Return True
    End Function

    ''' <summary>
    ''' Writes the values MyPrologue reads, under the same key and value names; a rename must be
    ''' made in both.
    ''' </summary>
    Private Function MyEpilogue() As Boolean
        Dim ctrl As Control
        Dim RegistryKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine

        On Error Resume Next
        RegistryKey = RegistryKey.CreateSubKey("Software\\obneto Software\\quadeTro\\" & Me.Name)
        RegistryKey.SetValue("aj_1890", Me.Top)
        RegistryKey.SetValue("aj_1891", Me.Left)
        RegistryKey.SetValue("aj_1892", Me.Height)
        RegistryKey.SetValue("aj_1893", Me.Width)
        RegistryKey.SetValue("aj_1741", Me.mnuView_Captions.Checked)

        For Each ctrl In Me.Controls
            Select Case ctrl.Name
                Case "ListViewLog"
                    RegistryKey.SetValue("aj_1895", ctrl.Height)
                Case "TreeView1"
                    RegistryKey.SetValue("aj_1896", ctrl.Width)
            End Select
        Next

        ' The current category letter is stored so MyPrologue can reselect its root next time.
        RegistryKey.SetValue("aj_1898", Aj_1921.gblcSelectedType)

        RegistryKey.Close()

        Return True
    End Function
#End Region

#Region " Main Menu definition "
#Region " File "

    Private Sub mnuFile_Archive_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFile_Archive.Click
        'Archive menu features hidden until implementation
        Dim ArchDialog As New Aj_48
        ArchDialog.ShowDialog(Me)
    End Sub

    ''' <summary>
    ''' A full refresh clears the log list and reloads the newest g.LogLength entries with redraw
    ''' suspended.
    ''' </summary>
    Private Sub mnuLogPopup_Refresh_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuLogPopup_Refresh.Click
        Me.Cursor = Cursors.WaitCursor
        LoadLog(True)
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' SubItems(1) is the ResID column LoadLog fills, so the dialog opens with the resource ID of
    ''' the selected entry rather than its LogID.
    ''' </summary>
    Private Sub mnuLogPopup_History_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuLogPopup_History.Click
        If Me.lLog.SelectedItems.Count = 0 Then Exit Sub
        Dim nItem As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem

        nItem = Me.lLog.SelectedItems(0)
        Dim iSelectedID As Integer = CInt(Val(nItem.SubItems(1).Text.ToString))

        Dim objLogHistoryDLGref = New ViewExecLog(iSelectedID)
        objLogHistoryDLGref.showdialog(Me)
    End Sub

    ''' <summary>
    ''' Deletes the selected log row from the database after confirmation, then removes it from the
    ''' list. The LogID comes from the row's Tag and passes through CInt before entering the SQL
    ''' text. The connection goes to Aj_913 in Finally whether or not the delete succeeded.
    ''' </summary>
    Private Sub mnuLogPopup_Delete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuLogPopup_Delete.Click
        If Me.lLog.SelectedItems.Count = 0 Then Exit Sub
        Dim nItem As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem
        Dim iConnection As New OleDbConnection
        Dim iCommand As New OleDbCommand

        Dim iResult As Long

        If Aj_1921.Aj_1953("Are you sure you want to delete this item?", PutMsgTypes.gblCancelOk, 0) <> vbOK Then
            Exit Sub
        End If
        nItem = Me.lLog.SelectedItems(0)
        Dim iSelectedID As Integer = CInt(Val(nItem.Tag))
        Try
            RegTools.OpenDB(iConnection)
            iCommand.Connection = iConnection
            Dim strCommand As String = "DELETE FROM Log WHERE Log.LogID =" & CStr(iSelectedID)

            iCommand.CommandText = strCommand
            iResult = iCommand.ExecuteNonQuery
            lLog.Items.Remove(nItem)
            lLog.SelectedItems.Clear()
            Me.StatusBar1.Panels(0).Text = "Log entry deleted."
        Catch ex As Exception
            Aj_1921.Aj_1953("Error reading from log." & vbCrLf & ex.Message, PutMsgTypes.gblError, 0)
        Finally
            RegTools.CloseDB(iConnection)
        End Try
    End Sub

    Private Sub mnuFile_Exit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFile_Exit.Click
        Me.Close()
    End Sub

#End Region

#Region " View "
    Private Sub mnuView_SysLog_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuView_SysLog.Click
        Dim DLBlogConfig As New ViewSysLog()
        DLBlogConfig.ShowDialog(Me)
    End Sub

    ''' <summary>
    ''' With captions on, buttons grow to 44 by 36 and show their Tag text; with captions off, they
    ''' return to 24 by 22 and share one fixed text.
    ''' </summary>
    Private Sub mnuView_Captions_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuView_Captions.Click
        mnuView_Captions.Checked = Not mnuView_Captions.Checked
        Dim tbe As ToolBarButton
        Dim newSize As Size = New Size
        If mnuView_Captions.Checked Then
            newSize.Height = 36
            newSize.Width = 44
            For Each tbe In ToolBar1.Buttons
                tbe.Text = CStr(tbe.Tag)
            Next
        Else
            newSize.Height = 22
            newSize.Width = 24
            For Each tbe In ToolBar1.Buttons
                tbe.Text = "aj_46"
            Next
        End If
        ToolBar1.ButtonSize = newSize
    End Sub

#End Region

#Region " Tools "

    Private Sub mnuDate_Utilities_Archive_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuDate_Utilities_Archive.Click
        Dim ArchDialog As New Aj_48
        ArchDialog.ShowDialog(Me)
    End Sub

    Private Sub mnuData_Utilities_Compact_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuData_Utilities_Compact.Click
        Aj_1921.Aj_1959()
    End Sub

#End Region

#End Region

    Private Sub mnuFile_Export_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFile_Export.Click
        Windows.Forms.Cursor.Current = Cursors.WaitCursor
        Dim ExportDlgRef As New Export
        ExportDlgRef.ShowDialog(Me)
    End Sub

#Region "report definition"
    Private Structure rptInfoStruct
        Dim rptName As String
        Dim rptShowOnMena As Boolean
    End Structure

    ''' <summary>
    ''' Rebuilds the Reports submenu from the Reports rows with rptPlaceOnMenu set, adding each
    ''' name to fRpt and to the menu. It then always appends a final fixed item and, in Finally,
    ''' attaches mnuReportsItemClick to every item. If Aj_886 reports no connection, the submenu
    ''' stays empty.
    ''' </summary>
    Public Function BuildReportItems() As Object
        Dim iconnection As New Data.OleDb.OleDbConnection
        Dim iCommand As New Data.OleDb.OleDbCommand
        Dim iDataReader As Data.OleDb.OleDbDataReader
        Dim rptInfo As rptInfoStruct = New rptInfoStruct()

        Me.mnuReports.MenuItems.Clear()

        If RegTools.OpenDB(iconnection) Then
            Try
                iCommand.CommandText = "SELECT * FROM Reports WHERE (rptPlaceOnMenu <> 0)"
                iCommand.Connection = iconnection
                iDataReader = iCommand.ExecuteReader
                Do While iDataReader.Read
                    rptInfo.rptName = CStr(iDataReader.Item("rptDispName"))
                    fRpt.Add(rptInfo)
                    Me.mnuReports.MenuItems.Add(iDataReader.Item("rptDispName"))
                Loop
                iDataReader.Close()
            Catch e As Exception
                Aj_1921.Aj_1957(e, Me.Name.ToString, False)
            Finally
                RegTools.CloseDB(iconnection)
                Me.mnuReports.MenuItems.Add("aj_1906")
                For i As Integer = 0 To Me.mnuReports.MenuItems.Count - 1
                    ' The handler tells items apart only by their text, so each report's menu text
                    ' must equal its rptDispName.
                    AddHandler Me.mnuReports.MenuItems(i).Click, AddressOf mnuReportsItemClick
                Next
            End Try
        End If
    End Function

    ''' <summary>
    ''' The fixed final item opens Aj_2438; any other item opens Aj_2871 with the item's text as
    ''' ReportName.
    ''' </summary>
    Private Sub mnuReportsItemClick(ByVal sender As Object, ByVal e As System.EventArgs)
        windows.Forms.Cursor.Current = Windows.Forms.Cursors.WaitCursor
        Dim a As String = sender.text
        Select Case a
            Case "aj_1906" ' more...
                Dim rptDLG As New Aj_2438
                Aj_2961.gblRptForm = rptDLG
                rptDLG.ShowDialog(Me)
            Case Else
                Dim rptDLGref As New Aj_2871
                rptDLGref.ReportName = a
                rptDLGref.ShowDialog(Me)
        End Select
    End Sub

#End Region

    Private Sub mnuView_Contacts_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuView_Contacts.Click

    End Sub

    Private Sub mnuView_Servers_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuView_Servers.Click

    End Sub

    Private Sub mnuView_ServerTests_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuView_ServerTests.Click

    End Sub

    ''' <summary>
    ''' Forwards to the double-click handler of whichever of the three tagged controls has focus;
    ''' any other focus does nothing.
    ''' </summary>
    Private Sub mnuFile_Open_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFile_Open.Click
        Dim errCtrl As Object = Me.ActiveControl
        Dim [cType] As String = errCtrl.tag

        Select Case [cType]
            Case "ListView1"
                ListView1_DoubleClick(errCtrl, e)
            Case "TreeView"
                TreeView1_DoubleClick(errCtrl, e)
            Case "ListViewLog"
                ListViewLog_DoubleClick(errCtrl, e)
        End Select
    End Sub

    Private Sub mnuHelp_Register_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuHelp_Register.Click
        Dim RegisterDLG As New Aj_2238
        RegisterDLG.ShowDialog(Me)
    End Sub

    Private Sub mnuHelp_Contents_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuHelp_Contents.Click
        Dim strHelpFile = RegTools.AddSlash(g.AppPath) & "ajmsetup.chm"
        Help.ShowHelp(Me, strHelpFile, HelpNavigator.TableOfContents)
    End Sub

    Private Sub mnuHelp_Search_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuHelp_Search.Click
        Dim strHelpFile = RegTools.AddSlash(g.AppPath) & "HelpTextFiles/help_pages/setup_the_system/odbc_config.htm"
        Help.ShowHelp(Me, strHelpFile, HelpNavigator.Find, "")
    End Sub

    Private Sub MnuHelp_BugReport_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuHelp_BugReport.Click
        Dim rc As Long = NativeMethods.GetDesktopWindow()
        Dim strURL As String = "aj_1908"
        RegTools.RunShellExecute("open", strURL, Nothing, Nothing, 1)
    End Sub

    ''' <summary>
    ''' End stops the process at once without raising Closing, so MyEpilogue does not save the
    ''' layout on this path.
    ''' </summary>
    Public Sub cleanup()
        End
    End Sub
End Class
