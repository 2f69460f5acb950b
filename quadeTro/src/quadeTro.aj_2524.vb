' Edits one scheduled check. On load the form fills its contact, server, firewall, proxy and
' schedule lists. When it was built with a nonzero ID it also fills every tab from rc. On Save,
' Apply or a confirmed close, lclUpdate writes the screen back: it runs InpValidate over the
' general, parameter, schedule and notify tabs in that order, copies the controls onto rc,
' rebuilds rc.NotifyList from lvNotify and calls rc.Aj_327. Contacts move between lvContacts and
' lvNotify; both share the COL_ constants for columns 1 to 8, and the contact ID travels in column
' 9 or in the row Tag. The Test button builds an Aj_1977 from the screen and runs a protocol
' object through RunTest without saving, while bDataChanged, set by many change handlers, decides
' whether closing prompts.
Option Strict Off
Option Explicit On 

Public Class Aj_2524
#Region " Windows Form Designer generated code "

	''' <summary>
	''' Add mode: iResCheckID stays 0. ResCheck_Load reads that as a new check, and lclUpdate passes
	''' it to rc.Aj_327 until a first save replaces it.
	''' </summary>
	Public Sub New(ByVal ResChecks As Aj_405, ByVal Contacts As Aj_282, ByVal Resources As Aj_597)
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
		rc = ResChecks
		c = Contacts
		r = Resources
		iResCheckID = 0
	End Sub
	''' <summary>
	''' Edit mode for an existing check. The Long ID is narrowed to Integer here, so a value outside
	''' the Integer range throws OverflowException before the form loads.
	''' </summary>
	Public Sub New(ByVal ResChecks As Aj_405, ByVal Contacts As Aj_282, ByVal Resources As Aj_597, ByVal ID As Long)
		MyBase.New()
    'This call is required by the Windows Form Designer.
    InitializeComponent()
    rc = ResChecks
    c = Contacts
    r = Resources
		iResCheckID = CType(ID, Integer)
	End Sub

#End Region

  ''' <summary>
  ''' Zero while the check has never been saved. After a successful lclUpdate it holds the value
  ''' read back through rc.Aj_325 by test name, so later Apply clicks pass that value to rc.Aj_327.
  ''' </summary>
  Private iResCheckID As Integer
  ''' <summary>
  ''' Filled by EditGeneralTab from the server name lookup and copied into rc.ServerID by lclUpdate,
  ''' so it is only current once validation has run.
  ''' </summary>
  Private iResourceID As Integer
  ''' <summary>
  ''' Dirty flag: set by the change handlers, cleared at the end of ResCheck_Load and after a
  ''' successful save, and read by ResCheck_Closing to decide whether to prompt.
  ''' </summary>
  Private bDataChanged As Boolean
  Private iUpdateType As Integer
	Private iLastTab As Integer
  Private rc As Aj_405
  Private c As Aj_282
	Private r As Aj_597
  Private p As Aj_378
  ''' <summary>
  ''' Output list box taken from Aj_1905.Aj_1925 in RunTest; DisplayLog writes to it, so it must be
  ''' set before a test raises Log.
  ''' </summary>
  Private mBox As ListBox
  ''' <summary>
  ''' ADD_TYPE and UPD_TYPE are the two values written to iUpdateType.
  ''' </summary>
  Private Const ADD_TYPE As Integer = 1
  Private Const UPD_TYPE As Integer = 2
  ''' <summary>
  ''' The channel columns run from 1 to 8 in both list views; column 0 holds the contact name.
  ''' </summary>
  Private Const NCOL_FIRST As Integer = 1
  Private Const NCOL_LAST As Integer = 8
  Private Const COL_HOME As Integer = 1
  Private Const COL_EMAIL1 As Integer = 2
  Private Const COL_WORK As Integer = 3
  Private Const COL_CELL As Integer = 4
  Private Const COL_PAGER1 As Integer = 5
  Private Const COL_PAGER2 As Integer = 6
  Private Const COL_PAGER3 As Integer = 7
  Private Const COL_EMAIL2 As Integer = 8
  ''' <summary>
  ''' Only lvContacts rows carry this ninth column. In lvNotify the same ID lives in the row Tag,
  ''' and cmdAdd, cmdRemove and SetupPanelData convert between the two places.
  ''' </summary>
  Private Const COL_ID As Integer = 9

  Private Sub ResCheck_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    ' Aj_1905.Prologue is called first here and Aj_1905.Epilogue last in ResCheck_Closing, pairing
    ' the form's open and close.
    Aj_1905.Prologue(Me)
    p = New Aj_378

    numRepeat.Minimum = Aj_714.g.minInterval

    'Setup Screen Objects
    lvContacts.View = View.List
    lvContacts.FullRowSelect = True
    lvContacts.GridLines = True
    lvContacts.Sorting = 1
    lvContacts.BeginUpdate()
    ' c.Aj_368 fills lvContacts with the name, eight channel columns and the ID column;
    ' BeginUpdate and EndUpdate stop repainting while rows are added.
    c.Aj_368(lvContacts)
    lvContacts.EndUpdate()

    'Setup NotifyList
    lvNotify.View = View.Details
	' Nine columns: the name plus the eight channel columns matching COL_HOME through COL_EMAIL2.
	' Width -2 sizes each column to its header text; the name column is then widened to a fixed
	' 110 pixels.
	lvNotify.Columns.Add(aj_44.aj_227("aj_386"), -2, HorizontalAlignment.Left)
    lvNotify.Columns.Add(aj_44.aj_227("aj_2672"), -2, HorizontalAlignment.Left)
    lvNotify.Columns.Add(aj_44.aj_227("aj_2673"), -2, HorizontalAlignment.Left)
    lvNotify.Columns.Add(aj_44.aj_227("aj_2674"), -2, HorizontalAlignment.Left)
    lvNotify.Columns.Add(aj_44.aj_227("aj_2675"), -2, HorizontalAlignment.Left)
    lvNotify.Columns.Add(aj_44.aj_227("aj_318"), -2, HorizontalAlignment.Left)
    lvNotify.Columns.Add(aj_44.aj_227("aj_319"), -2, HorizontalAlignment.Left)
    lvNotify.Columns.Add(aj_44.aj_227("aj_320"), -2, HorizontalAlignment.Left)
    lvNotify.Columns.Add(aj_44.aj_227("aj_2676"), -2, HorizontalAlignment.Left)
    lvNotify.Columns(0).Width = 110

    'Setup the Server combo box
    cmbServer.BeginUpdate()
    r.Aj_367(cmbServer.Items)
    cmbServer.EndUpdate()
    ' The aj_2121 entry is added before the names from p.Aj_367, so it heads the list. lclUpdate
    ' and ValidateFTP treat a selection equal to this text as no firewall.
    cmbFTPFirewall.Items.Add(aj_44.aj_227("aj_2121"))
    cmbFTPFirewall.BeginUpdate()
	p.Aj_367(cmbFTPFirewall.Items)
	cmbFTPFirewall.EndUpdate()

    cmbProtocol.BeginUpdate()
    cmbProtocol.Items.Add(aj_44.aj_227("aj_2677"))
    cmbProtocol.Items.Add(aj_44.aj_227("aj_2678"))
    cmbProtocol.Items.Add(aj_44.aj_227("aj_2679"))
    cmbProtocol.Items.Add(aj_44.aj_227("aj_2680"))
    cmbProtocol.Items.Add(aj_44.aj_227("aj_2681"))
    cmbProtocol.Items.Add(aj_44.aj_227("aj_2682"))
    ' Sorted is set after the items are added, so the list order follows the protocol names' text
    ' rather than the order of the Add calls.
    cmbProtocol.Sorted = True
	cmbProtocol.EndUpdate()

	cmbProxyName.Items.Add(aj_44.aj_227("aj_2121"))
	cmbProxyName.BeginUpdate()
	p.Aj_367(cmbProxyName.Items)
	cmbProxyName.EndUpdate()

  iLastTab = 0

  'Initialize the schedule combo box
  LoadSchedules()

    'Setup the Parameters Tab so that the handling routines can hide/show as needed
    SetupParameterPage()

    'Get into the proper mode
    If iResCheckID = 0 Then
      ' New check: rc.Aj_309(0) is called, and both date pickers refuse dates before now.
      iUpdateType = ADD_TYPE
      Me.Text = aj_44.aj_227("aj_2683")
      rc.Aj_309(0)
      dtStartDate.MinDate = Now
      dtEndDate.MinDate = Now
    Else
      iUpdateType = UPD_TYPE
      rc.Aj_309(iResCheckID)
      ' The tabs are filled only when rc.Status is true after the load; otherwise the form stays
      ' blank with its designer caption.
      If rc.Status Then
        SetupPanelData()
		Me.Text = aj_44.aj_227("aj_2684") & rc.Server & aj_44.aj_227("aj_578")
      End If
    End If

    'Setup the event trap for dirty data handling
    AddHandler txtComments.TextChanged, AddressOf TxtChanged
    AddHandler txtFTPLogonID.TextChanged, AddressOf TxtChanged
    AddHandler txtFTPPassword.TextChanged, AddressOf TxtChanged
    AddHandler txtFTPPassword.TextChanged, AddressOf TxtChanged
    AddHandler txtFTPPort.TextChanged, AddressOf TxtChanged
    AddHandler txtPOP3LogonID.TextChanged, AddressOf TxtChanged
    AddHandler txtPOP3Password.TextChanged, AddressOf TxtChanged
    AddHandler txtPOP3Port.TextChanged, AddressOf TxtChanged
    AddHandler txtHTTPLogonID.TextChanged, AddressOf TxtChanged
    AddHandler txtHTTPMaxReturn.TextChanged, AddressOf TxtChanged
    AddHandler txtHTTPPage.TextChanged, AddressOf TxtChanged
    AddHandler txtHTTPPassword.TextChanged, AddressOf TxtChanged
    AddHandler txtHTTPPort.TextChanged, AddressOf TxtChanged
    AddHandler txtSMTPLogonID.TextChanged, AddressOf TxtChanged
    AddHandler txtSMTPMsg.TextChanged, AddressOf TxtChanged
    AddHandler txtSMTPPassword.TextChanged, AddressOf TxtChanged
    AddHandler txtSMTPPort.TextChanged, AddressOf TxtChanged
    AddHandler txtSMTPToAddress.TextChanged, AddressOf TxtChanged
    AddHandler txtTestName.TextChanged, AddressOf TxtChanged
    AddHandler cmbServer.TextChanged, AddressOf TxtChanged

    ' Handlers bound with Handles (numeric, date, combo and checkbox changes) were already live
    ' while the controls were being filled. The flag is reset here so the form starts clean.
    bDataChanged = False
    Cursor.Current = Cursors.Default

  End Sub

    ''' <summary>
    ''' Returns True only when validation passes and rc.Aj_327 reports success; after a validation
    ''' failure nothing has been copied onto rc. Called by Save, Apply and the Yes answer in
    ''' ResCheck_Closing.
    ''' </summary>
    Private Function lclUpdate() As Boolean
        Dim x, y As Integer
        Dim lvItem As New ListViewItem
        Dim nl As Aj_714.Aj_780
        Dim isNotify As Boolean

        'validate all data
        If InpValidate() = False Then
            lclUpdate = False
            Exit Function
        End If

        'update object with screen data
        rc.TestName = txtTestName.Text
        rc.Server = cmbServer.Text
        rc.ServerID = iResourceID
        rc.Protocol = cmbProtocol.Text
        rc.Comments = txtComments.Text
        rc.TimeOut = numTimeOut.Value.ToString
        rc.Attempts = CType(numAttempts.Value, Integer)
        rc.TestStartDate = dtStartDate.Value
        ' When repeat is ticked, the end date is replaced by the fixed far-future date.
        ' SetupPanelData later recognizes that date and ticks cbRepeat again.
        If cbRepeat.Checked Then
            rc.TestStopDate = #12/31/2099#
        Else
            rc.TestStopDate = dtEndDate.Value
        End If
        rc.tInterval = CType(numRepeat.Value, Long)
        ' GetScheduleID returns 0 for a blank or unmatched schedule name.
        rc.Schedule = GetScheduleID(cmbSchedule.Text)

        'Setup NotifyList
        For y = 1 To rc.NotifyList.Count
            ' The loop bound is read once, so removing item 1 that many times empties the 1-based
            ' collection. With three entries, Remove(1) runs three times and Count ends at 0.
            rc.NotifyList.Remove(1)
        Next
        nl = New Aj_714.Aj_780
        lvItem = New ListViewItem
        ' Each lvNotify row becomes a notify entry. Its ContactID comes from the row Tag set by
        ' cmdAdd or SetupPanelData.
        For Each lvItem In lvNotify.Items
            nl.ContactID = CType(lvItem.Tag.ToString, Integer)
            isNotify = False
            ' A channel counts as chosen when its cell text equals aj_2686, the same text
            ' lvNotify_MouseDown writes on a toggle.
            For x = NCOL_FIRST To NCOL_LAST
                Select Case x
                    Case COL_HOME
                        If lvItem.SubItems(x).Text.ToString = aj_44.aj_227("aj_2686") Then
                            nl.HomePhone = True
                            isNotify = True
                        Else
                            nl.HomePhone = False
                        End If
                    Case COL_EMAIL1
                        If lvItem.SubItems(x).Text.ToString = aj_44.aj_227("aj_2686") Then
                            nl.email1 = True
                            isNotify = True
                        Else
                            nl.email1 = False
                        End If
                    Case COL_WORK
                        If lvItem.SubItems(x).Text.ToString = aj_44.aj_227("aj_2686") Then
                            nl.WorkPhone = True
                            isNotify = True
                        Else
                            nl.WorkPhone = False
                        End If
                    Case COL_CELL
                        If lvItem.SubItems(x).Text.ToString = aj_44.aj_227("aj_2686") Then
                            nl.CellPhone = True
                            isNotify = True
                        Else
                            nl.CellPhone = False
                        End If
                    Case COL_PAGER1
                        If lvItem.SubItems(x).Text.ToString = aj_44.aj_227("aj_2686") Then
                            nl.Pager1 = True
                            isNotify = True
                        Else
                            nl.Pager1 = False
                        End If
                    Case COL_PAGER2
                        If lvItem.SubItems(x).Text.ToString = aj_44.aj_227("aj_2686") Then
                            nl.Pager2 = True
                            isNotify = True
                        Else
                            nl.Pager2 = False
                        End If
                    Case COL_PAGER3
                        If lvItem.SubItems(x).Text.ToString = aj_44.aj_227("aj_2686") Then
                            nl.Pager3 = True
                            isNotify = True
                        Else
                            nl.Pager3 = False
                        End If
                    Case COL_EMAIL2
                        If lvItem.SubItems(x).Text.ToString = aj_44.aj_227("aj_2686") Then
                            nl.email2 = True
                            isNotify = True
                        Else
                            nl.email2 = False
                        End If
                End Select
            Next
            ' Rows with no channel chosen are left out of rc.NotifyList.
            If isNotify Then
                rc.NotifyList.Add(nl)
            End If
        Next

        'Protocol Specific fields
        Select Case rc.Protocol
            ' Each protocol maps its own controls onto the generic fld slots, and SetupPanelData
            ' reads the same slots back, so the two mappings must change together. PING stores
            ' nothing.
            Case aj_44.aj_227("aj_2677")       'PING
            Case aj_44.aj_227("aj_2680")       'SMTP
                rc.fld1 = txtSMTPLogonID.Text
                rc.fld2 = txtSMTPPassword.Text
                rc.fld3 = txtSMTPPort.Text
                rc.fld4 = txtSMTPToAddress.Text
                rc.fld26 = txtSMTPMsg.Text
            Case aj_44.aj_227("aj_2679")       'POP3
                rc.fld1 = txtPOP3LogonID.Text
                rc.fld2 = txtPOP3Password.Text
                rc.fld3 = txtPOP3Port.Text
            Case aj_44.aj_227("aj_2678")       'FTP
                rc.fld1 = txtFTPLogonID.Text
                rc.fld2 = txtFTPPassword.Text
                rc.fld3 = txtFTPPort.Text
                ' With the no-firewall choice, fld4 takes the aj_2687 text; otherwise p.Aj_325
                ' maps the selected name to the stored value.
                If cmbFTPFirewall.Text.Trim = aj_44.aj_227("aj_2121") Then
					rc.fld4 = aj_44.aj_227("aj_2687")
                Else
                    rc.fld4 = p.Aj_325(cmbFTPFirewall.Text.ToString)
                End If
                ' The checkbox state is stored as the Boolean's text, which SetupPanelData
                ' converts back with CType.
                rc.fld5 = chkAnon.Checked.ToString
            Case aj_44.aj_227("aj_2681")       'HTTP
                rc.fld1 = txtHTTPLogonID.Text
                rc.fld2 = txtHTTPPassword.Text
                rc.fld3 = txtHTTPPort.Text
                rc.fld4 = txtHTTPPage.Text
                rc.fld5 = txtHTTPMaxReturn.Text
                ' HTTP and HTTPS store the same six fields, with the proxy value taken through
                ' p.Aj_325 from the selected name.
                rc.fld6 = p.Aj_325(cmbProxyName.Text.ToString)
            Case aj_44.aj_227("aj_2682")       'HTTPS
                rc.fld1 = txtHTTPLogonID.Text
                rc.fld2 = txtHTTPPassword.Text
                rc.fld3 = txtHTTPPort.Text
                rc.fld4 = txtHTTPPage.Text
                rc.fld5 = txtHTTPMaxReturn.Text
                rc.fld6 = p.Aj_325(cmbProxyName.Text.ToString)
        End Select

        'Save the object to the database
        If rc.Aj_327(iResCheckID) = True Then
            ' On success the form switches to update mode and clears the dirty flag, so a
            ' following close does not prompt.
            Me.Text = aj_44.aj_227("aj_2688") & rc.Server
            bDataChanged = False
            Aj_1905.obnetoMainref.StatusBar1.Panels(0).Text = aj_44.aj_227("aj_2689")
            iUpdateType = UPD_TYPE
            ' The value read back by test name becomes iResCheckID. After the first save of a new
            ' check it is no longer 0, so the next Apply passes it to rc.Aj_327.
            iResCheckID = rc.Aj_325(rc.TestName)
            lclUpdate = True
        Else
            lclUpdate = False
        End If

    End Function

  Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSave.Click
    'Save all the data and close the form
    If lclUpdate() = True Then
      ' Only a successful save closes the form; after a validation failure the form stays open on
      ' the tab that failed.
      Close()
    End If
  End Sub

  Private Sub cmdApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdApply.Click
    lclUpdate()
  End Sub

  ''' <summary>
  ''' Close still raises ResCheck_Closing, so unsaved changes are discarded only after the user
  ''' declines the save prompt there.
  ''' </summary>
  Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
    'Throw away any data changes and close the form
    Close()
  End Sub

  Private Sub cbRepeat_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbRepeat.CheckedChanged
    ' A repeating check has no end date; lclUpdate substitutes the far-future date while this box
    ' is ticked.
    dtEndDate.Enabled = Not cbRepeat.Checked
    bDataChanged = True
  End Sub

  ''' <summary>
  ''' Each selected contact becomes an lvNotify row with all eight channel cells set to aj_2690. The
  ''' contact row is then removed, so a contact appears in only one of the two lists.
  ''' </summary>
  Private Sub cmdAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAdd.Click
    'Move selected contacts to the notify box aka lvNotify
    Dim x As Integer
    Dim lvOld As New ListViewItem
    Dim lvNew As New ListViewItem

    For Each lvOld In lvContacts.SelectedItems
      lvNew = New ListViewItem
      ' Without this, the item's own style would override the per-cell Font and ForeColor set
      ' below.
      lvNew.UseItemStyleForSubItems = False
      lvNew.Text = lvOld.Text
      For x = NCOL_FIRST To NCOL_LAST
        lvNew.SubItems.Add(aj_44.aj_227("aj_2690"))
        ' Every channel cell uses txtWingding's font with the item's own style.
        lvNew.SubItems(x).Font = New Font(txtWingding.Font, lvNew.Font.Style)
        ' A contact column holding aj_370 marks a channel the contact lacks. Such cells are
        ' greyed, and lvNotify_MouseDown refuses to toggle grey cells.
        If lvOld.SubItems(x).Text.ToString = aj_44.aj_227("aj_370") Then
          lvNew.SubItems(x).ForeColor = Color.LightGray
        End If
      Next
      ' The contact ID moves from column 9 into the Tag, where lclUpdate and EditNotifyTab read
      ' it.
      lvNew.Tag = lvOld.SubItems(COL_ID).Text.ToString
      lvNotify.Items.Add(lvNew)
      lvOld.Remove()
    Next

  End Sub

  ''' <summary>
  ''' Reverse of cmdAdd: each selected notify row goes back to lvContacts. Columns 1 to 8 are
  ''' rebuilt from the grey state and column 9 from the Tag; ticked choices are not kept.
  ''' </summary>
  Private Sub cmdRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRemove.Click
    'Move selected contacts back to the contact box aka lvContacts
    Dim x As Integer
    Dim lvOld As New ListViewItem
    Dim lvNew As New ListViewItem
    Dim c, d As Color

    For Each lvOld In lvNotify.SelectedItems
      lvNew = New ListViewItem
      lvNew.Text = lvOld.Text
      For x = NCOL_FIRST To NCOL_LAST
        c = lvOld.SubItems(x).ForeColor
        d = Color.LightGray
        ' Colours are compared by their text form. A grey cell maps back to aj_370 and any other
        ' cell to aj_371.
        If c.ToString <> d.ToString Then
          lvNew.SubItems.Add(aj_44.aj_227("aj_371"))
        Else
          lvNew.SubItems.Add(aj_44.aj_227("aj_370"))
        End If
      Next
      lvNew.SubItems.Add(lvOld.Tag.ToString)
      lvContacts.Items.Add(lvNew)
      lvOld.Remove()
    Next

  End Sub

  ''' <summary>
  ''' A left click toggles one channel cell between aj_2690 and aj_2686; the column is found by
  ''' summing column widths from the row's left edge.
  ''' </summary>
  Private Sub lvNotify_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvNotify.MouseDown
    'Toggle the box in the row/column that was clicked
    Dim ListItem As New ListViewItem
    Dim Area As Rectangle
    Dim index, X As Integer

    If e.Button = System.Windows.Forms.MouseButtons.Left Then
      ListItem = lvNotify.GetItemAt(e.X, e.Y)
      If ListItem Is Nothing Then
        Exit Sub
      End If

      'Determine which column got clicked
      index = 0
      ' Example with widths 110, 60, 60, the row at X 0 and a click at 150: X starts at 110, which
      ' is below 150, so index becomes 1 and X 170. The loop stops and cell 1 (COL_HOME) toggles.
      ' A click at 50 leaves index 0 and exits below.
      Area = ListItem.Bounds
      X = Area.X + lvNotify.Columns(index).Width
      While X < e.X
        index += 1
        ' A click to the right of the last column leaves without toggling.
        If index >= lvNotify.Columns.Count Then Exit Sub
        X += lvNotify.Columns(index).Width
      End While
      ' Column 0 is the name and is not a toggle.
      If index < NCOL_FIRST Then Exit Sub

      'Change the report box, but only if not greyed out
      If ListItem.SubItems(index).ForeColor.ToString <> Color.LightGray.ToString Then
        ' Grey cells, the channels a contact lacks, are left untouched; other cells flip between
        ' the two texts.
        If ListItem.SubItems(index).Text = aj_44.aj_227("aj_2690") Then
          ListItem.SubItems(index).Text = aj_44.aj_227("aj_2686")
        Else
          ListItem.SubItems(index).Text = aj_44.aj_227("aj_2690")
        End If
      End If
    End If
    bDataChanged = True

  End Sub

  Private Sub lvNotify_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvNotify.Click

  End Sub

  ''' <summary>
  ''' Fills every tab from rc in edit mode. ResCheck_Load calls it once, after the lists are
  ''' populated, because it moves notify contacts out of lvContacts.
  ''' </summary>
  Private Sub SetupPanelData()
    Dim y As Short
    Dim nl As New Aj_714.Aj_780
    Dim lvItem As New ListViewItem
    Dim lvNew As New ListViewItem


    txtTestName.Text = rc.TestName
    cmbServer.Text = rc.Server
    cmbProtocol.Text = rc.Protocol
    txtComments.Text = rc.Comments
    numTimeOut.Value = CType(rc.TimeOut, Long)
    numAttempts.Value = CType(rc.Attempts, Decimal)
    dtStartDate.Value = rc.TestStartDate
    dtEndDate.Value = rc.TestStopDate
    ' The far-future stop date written by lclUpdate for repeating checks is recognized here: the
    ' end picker is set to now and disabled, and repeat is ticked.
    If rc.TestStopDate >= #12/31/2099# Then
      dtEndDate.Value = Now
      dtEndDate.Enabled = False
      cbRepeat.Checked = True
    Else
      dtEndDate.Enabled = True
      cbRepeat.Checked = False
    End If
    numRepeat.Value = CType(rc.tInterval, Decimal)
    ' A Schedule of 0 leaves the combo unselected. Otherwise the name from GetScheduleName is
    ' searched with FindString, which gives -1 and so clears the selection when nothing matches.
    If rc.Schedule > 0 Then
      cmbSchedule.SelectedIndex = cmbSchedule.FindString(GetScheduleName(CType(rc.Schedule, Integer)))
    End If

    ' rc.NotifyList is indexed from 1. For each entry, the contact with the matching column 9 ID
    ' is rebuilt as an lvNotify row as in cmdAdd, with cells ticked from the entry's flags.
    For y = 1 To rc.NotifyList.Count
      nl = rc.NotifyList(y)
      lvItem = New ListViewItem
      lvNew = New ListViewItem
      For Each lvItem In lvContacts.Items
        If lvItem.SubItems(COL_ID).Text.ToString = nl.ContactID.ToString Then
          lvNew.UseItemStyleForSubItems = False
          lvNew.Text = lvItem.Text
          For x As Short = NCOL_FIRST To NCOL_LAST
            lvNew.SubItems.Add(aj_44.aj_227("aj_2690"))
            lvNew.SubItems(x).Font = New Font(txtWingding.Font, lvNew.Font.Style)
            ' A grey cell stays at aj_2690 even when the stored flag is set, so lclUpdate reads
            ' that channel as not chosen on the next save.
            If lvItem.SubItems(x).Text.ToString = aj_44.aj_227("aj_370") Then
              lvNew.SubItems(x).ForeColor = Color.LightGray
            Else
              Select Case x
                Case COL_HOME
                  If nl.HomePhone Then
                    lvNew.SubItems(x).Text = aj_44.aj_227("aj_2686")
                  End If
                Case COL_EMAIL1
                  If nl.email1 Then
                    lvNew.SubItems(x).Text = aj_44.aj_227("aj_2686")
                  End If
                Case COL_WORK
                  If nl.WorkPhone Then
                    lvNew.SubItems(x).Text = aj_44.aj_227("aj_2686")
                  End If
                Case COL_CELL
                  If nl.CellPhone Then
                    lvNew.SubItems(x).Text = aj_44.aj_227("aj_2686")
                  End If
                Case COL_PAGER1
                  If nl.Pager1 Then
                    lvNew.SubItems(x).Text = aj_44.aj_227("aj_2686")
                  End If
                Case COL_PAGER2
                  If nl.Pager2 Then
                    lvNew.SubItems(x).Text = aj_44.aj_227("aj_2686")
                  End If
                Case COL_PAGER3
                  If nl.Pager3 Then
                    lvNew.SubItems(x).Text = aj_44.aj_227("aj_2686")
                  End If
                Case COL_EMAIL2
                  If nl.email2 Then
                    lvNew.SubItems(x).Text = aj_44.aj_227("aj_2686")
                  End If
              End Select
            End If
          Next
          lvNew.Tag = lvItem.SubItems(COL_ID).Text.ToString
          lvNotify.Items.Add(lvNew)
          lvItem.Remove()
          lvItem = Nothing
          lvNew = Nothing
          ' Scanning stops after the first match. An entry whose contact ID is absent from
          ' lvContacts adds no row.
          Exit For
        End If
      Next
    Next

    'Load the parameter screens
    Select Case rc.Protocol
      Case aj_44.aj_227("aj_2677")       'PING
        'no parameters
      Case aj_44.aj_227("aj_2680")       'SMTP
        txtSMTPLogonID.Text = rc.fld1
        txtSMTPPassword.Text = Trim(rc.fld2)
        txtSMTPPort.Text = rc.fld3
        txtSMTPToAddress.Text = rc.fld4
        txtSMTPMsg.Text = rc.fld26
      Case aj_44.aj_227("aj_2679")       'POP3
        txtPOP3LogonID.Text = rc.fld1
        txtPOP3Password.Text = Trim(rc.fld2)
        txtPOP3Port.Text = rc.fld3
      Case aj_44.aj_227("aj_2678")       'FTP
        txtFTPLogonID.Text = rc.fld1
        txtFTPPassword.Text = Trim(rc.fld2)
        txtFTPPort.Text = rc.fld3
        ' fld4 holds the firewall value written by lclUpdate. It is converted to Integer for
        ' p.Aj_309, and p.Status decides whether p.Name or the no-firewall entry is shown.
        p.Aj_309(CType(rc.fld4, Integer))
        If p.Status Then
          cmbFTPFirewall.Text = p.Name
        Else
          cmbFTPFirewall.Text = aj_44.aj_227("aj_2121")
        End If
        ' fld5 holds the text of a Boolean written by lclUpdate; CType turns it back.
        If CType(rc.fld5.Trim, Boolean) Then
          chkAnon.Checked = True
        Else
          chkAnon.Checked = False
        End If
      Case aj_44.aj_227("aj_2681")       'HTTP
        txtHTTPLogonID.Text = rc.fld1
        txtHTTPPassword.Text = Trim(rc.fld2)
        txtHTTPPort.Text = rc.fld3
        txtHTTPPage.Text = rc.fld4
        ' Up to On Error GoTo 0, a runtime error skips the failing statement and continues with
        ' the next one instead of ending the load.
        On Error Resume Next
        txtHTTPMaxReturn.Text = rc.fld5
        p.Aj_309(CType(rc.fld6, Integer))
        If p.Status Then
          cmbProxyName.Text = p.Name
        Else
          cmbProxyName.Text = aj_44.aj_227("aj_2121")
        End If
        On Error GoTo 0
      Case aj_44.aj_227("aj_2682")       'HTTPS
        txtHTTPLogonID.Text = rc.fld1
        txtHTTPPassword.Text = Trim(rc.fld2)
        txtHTTPPort.Text = rc.fld3
        txtHTTPPage.Text = rc.fld4
        On Error Resume Next
        txtHTTPMaxReturn.Text = rc.fld5
        cmbProxyName.Text = aj_44.aj_227("aj_2121")
        p.Aj_309(CType(rc.fld6, Integer))
        If p.Status Then
          cmbProxyName.Text = p.Name
        Else
          cmbProxyName.Text = aj_44.aj_227("aj_2121")
        End If
        On Error GoTo 0
      Case Else
        'Nothing
    End Select


  End Sub

  ''' <summary>
  ''' Runs the four tab checks in order and stops at the first that fails. Each failing check shows
  ''' its own message, selects its tab and focuses the offending control.
  ''' </summary>
  Private Function InpValidate() As Boolean
    Dim x As Boolean
    'Check each tab in turn
    x = False
    If EditGeneralTab() = True Then
      If EditParameterTab() = True Then
        If EditScheduleTab() = True Then
          If EditNotifyTab() = True Then
            x = True
          End If
        End If
      End If
    End If
    Return x
  End Function

  ''' <summary>
  ''' Tab 0: the test name, server and protocol must differ from the aj_46 text (only the name is
  ''' trimmed first), and the server must resolve to a nonzero ID.
  ''' </summary>
  Private Function EditGeneralTab() As Boolean
    Dim RET_VAL As Boolean = False
    Dim curtab As Integer = 0
    Dim mbr As MsgBoxResult

    If Trim(txtTestName.Text.ToString) = aj_44.aj_227("aj_46") Then
      MsgBox(aj_44.aj_227("aj_2695"), MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "quadeTro Network Monitor")
      TabControl1.SelectedIndex = curtab
      txtTestName.Focus()
      EditGeneralTab = False
      Exit Function
    End If

    If cmbServer.Text.ToString = aj_44.aj_227("aj_46") Then
      MsgBox(aj_44.aj_227("aj_2696"), MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "quadeTro Network Monitor")
      TabControl1.SelectedIndex = curtab
      cmbServer.Focus()
      EditGeneralTab = False
      Exit Function
    Else
      'check for bogus server name
      Do While True
        ' r.Aj_325 returning 0 means the name did not resolve. Yes opens Aj_2755 with the typed
        ' name and repeats the lookup; the loop ends only when an ID is found or the user answers
        ' No.
        iResourceID = r.Aj_325(cmbServer.Text.ToString)
        If iResourceID = 0 Then
          mbr = MsgBox(aj_44.aj_227("aj_2697"), MsgBoxStyle.YesNo, "quadeTro Network Monitor")
          If mbr = MsgBoxResult.Yes Then
            Dim os As New Aj_2755(r, cmbServer.Text.ToString)
            os.ShowDialog(Me)
          Else
            MsgBox(aj_44.aj_227("aj_2698"), MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "quadeTro Network Monitor")
            TabControl1.SelectedIndex = curtab
            cmbServer.Focus()
            EditGeneralTab = False
            Exit Function
          End If
        Else
          Exit Do
        End If
      Loop
    End If

    If cmbProtocol.Text.ToString = aj_44.aj_227("aj_46") Then
      MsgBox(aj_44.aj_227("aj_2699"), MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "quadeTro Network Monitor")
      TabControl1.SelectedIndex = curtab
      cmbProtocol.Focus()
      EditGeneralTab = False
      Exit Function
    End If

    RET_VAL = True
    Return RET_VAL

  End Function

  ''' <summary>
  ''' Tab 1 check, chosen by protocol text. PING and any unrecognized protocol pass. The Validate
  ''' functions behind the Test button also call it.
  ''' </summary>
  Private Function EditParameterTab() As Boolean
    Dim curtab As Integer = 1
        Dim bret_val As Boolean = False

        Select Case cmbProtocol.Text
            Case aj_44.aj_227("aj_2677") 'PING
                Return (True)
            Case aj_44.aj_227("aj_2680") 'SMTP
                Return (EditSMTPTab(curtab))
            Case aj_44.aj_227("aj_2679") 'POP3
                Return (EditPOP3Tab(curtab))
            Case aj_44.aj_227("aj_2678") 'FTP
                Return (EditFTPTab(curtab))
            Case aj_44.aj_227("aj_2681"), aj_44.aj_227("aj_2682") 'HTTP, HTTPS
                Return (EditHTTPTab(curtab))
            Case Else
                bret_val = True
        End Select
        Return (bret_val)
    End Function

    ''' <summary>
    ''' A password without a logon ID is rejected. The port must then lie between 1 and 32767 and be
    ''' accepted by Aj_714.Aj_957.
    ''' </summary>
    Private Function EditSMTPTab(ByVal curtab As Integer) As Boolean

    Dim S As String   'string to edit

    If Trim(txtSMTPPassword.Text.ToString) <> aj_44.aj_227("aj_46") And Trim(txtSMTPLogonID.Text.ToString) = aj_44.aj_227("aj_46") Then
      MsgBox(aj_44.aj_227("aj_2702") & vbCrLf & _
                aj_44.aj_227("aj_2703"), _
          MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, _
          "quadeTro Network Monitor")
      TabControl1.SelectedIndex = curtab
      txtSMTPLogonID.Focus()
      EditSMTPTab = False
      Exit Function
    End If

    'Make sure we have a valid Port#
    Dim bErr As Boolean
    S = Trim(txtSMTPPort.Text)
    bErr = False
    ' Val reads the leading number, so "abc" gives 0 and "40000" gives 40000, both out of range.
    ' Only text inside the range goes on to Aj_714.Aj_957.
    If (Val(S) < 1 Or Val(S) > 32767) Then
            bErr = True
    ElseIf Not Aj_714.Aj_957(S) Then
      bErr = True
    End If
    If bErr Then
      MsgBox(aj_44.aj_227("aj_2706") & vbCrLf & _
                aj_44.aj_227("aj_2707"), _
          MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, _
          "quadeTro Network Monitor")
      TabControl1.SelectedIndex = curtab
      txtSMTPPort.Focus()
      EditSMTPTab = False
      Exit Function
    End If

    EditSMTPTab = True
  End Function

  ''' <summary>
  ''' POP3 requires a logon ID. The port check first rejects text longer than five characters, so
  ''' "000025" fails on length although Val would give 25.
  ''' </summary>
  Private Function EditPOP3Tab(ByVal curtab As Integer) As Boolean

    If Trim(txtPOP3LogonID.Text.ToString) = aj_44.aj_227("aj_46") Then
      MsgBox(aj_44.aj_227("aj_2708"), MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "quadeTro Network Monitor")
      TabControl1.SelectedIndex = curtab
      txtPOP3LogonID.Focus()
      EditPOP3Tab = False
      Exit Function
    End If

    'Make sure we have a valid Port#
    Dim sz As String = Trim(txtPOP3Port.Text)
    Dim bErr As Boolean
    bErr = False
    If Len(sz) > 5 Then
      bErr = True
    ElseIf (Val(sz) < 1 Or Val(sz) > 32767) Then
      bErr = True
    ElseIf Not Aj_714.Aj_957(sz) Then
      bErr = True
    End If
    If bErr Then
      MsgBox(aj_44.aj_227("aj_2706") & vbCrLf & _
                aj_44.aj_227("aj_2709"), _
          MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, _
      "quadeTro Network Monitor")
      TabControl1.SelectedIndex = curtab
      txtPOP3Port.Focus()
      EditPOP3Tab = False
      Exit Function
    End If

    EditPOP3Tab = True
  End Function

  ''' <summary>
  ''' FTP needs a logon ID unless anonymous is ticked. Unlike the other tabs, the logon text is
  ''' compared untrimmed.
  ''' </summary>
  Private Function EditFTPTab(ByVal curtab As Integer) As Boolean

    If txtFTPLogonID.Text.ToString = aj_44.aj_227("aj_46") And Not chkAnon.Checked Then
      MsgBox(aj_44.aj_227("aj_2708"), MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "quadeTro Network Monitor")
      TabControl1.SelectedIndex = curtab
      txtFTPLogonID.Focus()
      EditFTPTab = False
      Exit Function
    End If

    'Make sure we have a valid Port#
    Dim sz As String = Trim(txtFTPPort.Text)
    Dim bErr As Boolean
    bErr = False
    ' The lower bound here is 0, so a port of 0 passes the range check, unlike SMTP and POP3.
    If (Val(sz) < 0 Or Val(sz) > 32767) Then
      bErr = True
    ElseIf Not Aj_714.Aj_957(sz) Then
      bErr = True
    End If
    If bErr Then
      MsgBox(aj_44.aj_227("aj_2710") & vbCrLf & _
                aj_44.aj_227("aj_2711"), _
          MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, _
          "quadeTro Network Monitor")
      TabControl1.SelectedIndex = curtab
      txtFTPPort.Focus()
      EditFTPTab = False
      Exit Function
    End If

    EditFTPTab = True
  End Function

  ''' <summary>
  ''' HTTP and HTTPS: the logon and password must be both filled or both blank. Then the port and
  ''' the max return code are checked.
  ''' </summary>
  Private Function EditHTTPTab(ByVal curtab As Integer) As Boolean

    If Trim(txtHTTPLogonID.Text.ToString) = aj_44.aj_227("aj_46") And Trim(txtHTTPPassword.Text.ToString) <> aj_44.aj_227("aj_46") Then
      MsgBox(aj_44.aj_227("aj_2712") & vbCrLf & _
                aj_44.aj_227("aj_2713"), _
          MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, _
          "quadeTro Network Monitor")
      TabControl1.SelectedIndex = curtab
      txtHTTPLogonID.Focus()
      EditHTTPTab = False
      Exit Function
    End If

    If Trim(txtHTTPLogonID.Text.ToString) <> aj_44.aj_227("aj_46") And Trim(txtHTTPPassword.Text.ToString) = aj_44.aj_227("aj_46") Then
      MsgBox(aj_44.aj_227("aj_2714") & vbCrLf & _
                aj_44.aj_227("aj_2715"), _
          MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, _
          "quadeTro Network Monitor")
      TabControl1.SelectedIndex = curtab
      txtHTTPPassword.Focus()
      EditHTTPTab = False
      Exit Function
    End If

    'Make sure we have a valid Port#
    Dim sz As String = Trim(txtHTTPPort.Text)
    Dim bErr As Boolean
    bErr = False
    ' Same five-character limit as POP3, with 0 allowed as for FTP.
    If Len(sz) > 5 Then
      bErr = True
    ElseIf (Val(sz) < 0 Or Val(sz) > 32767) Then
      bErr = True
    ElseIf Not Aj_714.Aj_957(sz) Then
      bErr = True
    End If
    If bErr Then
      MsgBox(aj_44.aj_227("aj_2710") & vbCrLf & _
                aj_44.aj_227("aj_2716"), _
          MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, _
          "quadeTro Network Monitor")
      TabControl1.SelectedIndex = curtab
      txtHTTPPort.Focus()
      EditHTTPTab = False
      Exit Function
    End If

    'Make sure we have a valid MaxReturnCode
    sz = Trim(txtHTTPMaxReturn.Text)
    ' The max return code must lie between 200 and 599: "404" passes the range check and "100"
    ' fails it.
    If (Val(sz) < 200 Or Val(sz) > 599) Then
      bErr = True
    ElseIf Not Aj_714.Aj_957(sz) Then
      bErr = True
    End If
    If bErr Then
      MsgBox(aj_44.aj_227("aj_2718") & vbCrLf & _
                aj_44.aj_227("aj_2719"), _
          MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, _
          "quadeTro Network Monitor")
      TabControl1.SelectedIndex = curtab
      txtHTTPMaxReturn.Focus()
      EditHTTPTab = False
      Exit Function
    End If

    EditHTTPTab = True
  End Function

  ''' <summary>
  ''' The schedule tab always passes.
  ''' </summary>
  Private Function EditScheduleTab() As Boolean
    Dim RET_VAL As Boolean = False
    Dim curtab As Integer = 2

    RET_VAL = True
    EditScheduleTab = RET_VAL

  End Function

  ''' <summary>
  ''' Tab 3 only warns, through Aj_1905.Aj_1937. Validation passes when no warning applies or when
  ''' the call returns 1.
  ''' </summary>
  Private Function EditNotifyTab() As Boolean
    Dim x, y, z, w As Boolean
    Dim curtab As Integer = 3
    Dim RET_VAL As Boolean = False
    Dim RI As Integer
    Dim lvItem As New ListViewItem
    Dim sz As String

    ' z means lvNotify has any row; w means some row has no channel ticked; x means some row ticks
    ' COL_EMAIL1 or COL_EMAIL2.
    z = False
    x = False
    w = False

    For Each lvItem In lvNotify.Items
      'Make sure we haven't punted them
      sz = CType(lvItem.Tag.ToString, Integer)

      z = True
      y = False
      For Rint As Integer = NCOL_FIRST To NCOL_LAST
        Select Case Rint
          Case COL_HOME
            If lvItem.SubItems(Rint).Text.ToString = aj_44.aj_227("aj_2686") Then
              y = True
            End If
          Case COL_EMAIL1
            If lvItem.SubItems(Rint).Text.ToString = aj_44.aj_227("aj_2686") Then
              y = True
              x = True
            End If
          Case COL_WORK
            If lvItem.SubItems(Rint).Text.ToString = aj_44.aj_227("aj_2686") Then
              y = True
            End If
          Case COL_CELL
            If lvItem.SubItems(Rint).Text.ToString = aj_44.aj_227("aj_2686") Then
              y = True
            End If
          Case COL_PAGER1
            If lvItem.SubItems(Rint).Text.ToString = aj_44.aj_227("aj_2686") Then
              y = True
            End If
          Case COL_PAGER2
            If lvItem.SubItems(Rint).Text.ToString = aj_44.aj_227("aj_2686") Then
              y = True
            End If
          Case COL_PAGER3
            If lvItem.SubItems(Rint).Text.ToString = aj_44.aj_227("aj_2686") Then
              y = True
            End If
          Case COL_EMAIL2
            If lvItem.SubItems(Rint).Text.ToString = aj_44.aj_227("aj_2686") Then
              y = True
              x = True
            End If
        End Select
      Next
      If y = False Then
        w = True
      End If
    Next

    ' RI starts at 1, so the check passes when no warning fires. The warnings are tried in order
    ' (no rows, then a row with nothing ticked, then no email channel), and only the first that
    ' applies is shown.
    RI = 1
    If z = False Then
      sz = aj_44.aj_227("aj_2724") & vbCrLf
      sz = sz & aj_44.aj_227("aj_2725") & vbCrLf
      sz = sz & aj_44.aj_227("aj_2726")
      RI = Aj_1905.Aj_1937(sz, Aj_714.PutMsgTypes.gblCancelOk, 0)
    ElseIf w = True Then
      sz = aj_44.aj_227("aj_2727") & vbCrLf
      sz = sz & aj_44.aj_227("aj_2728") & vbCrLf
      sz = sz & aj_44.aj_227("aj_2729")
      RI = Aj_1905.Aj_1937(sz, Aj_714.PutMsgTypes.gblCancelOk, 0)
    ElseIf x = False Then
      sz = aj_44.aj_227("aj_2730") & vbCrLf
      sz = sz & aj_44.aj_227("aj_2725") & vbCrLf
      sz = sz & aj_44.aj_227("aj_2731")
      RI = Aj_1905.Aj_1937(sz, Aj_714.PutMsgTypes.gblCancelOk, 0)
    End If

    ' Any other return keeps the user on the notify tab and fails validation.
    If RI = 1 Then
      RET_VAL = True
    Else
      TabControl1.SelectedIndex = curtab
    End If

    Return (RET_VAL)
  End Function

  ''' <summary>
  ''' Reloads the schedule combo with the aj_386 value of each row from the database; called at load
  ''' and after the custom schedule dialog. Items are cleared first, so a reload does not duplicate
  ''' names.
  ''' </summary>
  Private Function LoadSchedules() As Boolean
    Dim cn As New OleDb.OleDbConnection
    Dim dr As OleDb.OleDbDataReader
    Dim cmd As New OleDb.OleDbCommand

    'Open connection to database
    Aj_714.Aj_883(cn)

    cmd.CommandText = aj_44.aj_227("aj_2734")
    cmd.Connection = cn
    dr = cmd.ExecuteReader

    cmbSchedule.BeginUpdate()
    ' Sorting is off, so the query's row order is kept.
    cmbSchedule.Sorted = False
    cmbSchedule.Items.Clear()
    Do While dr.Read
      Dim x As Integer = cmbSchedule.Items.Add(dr(aj_44.aj_227("aj_386")))
    Loop
    cmbSchedule.EndUpdate()

    dr.Close()

    'Close connection to the database
    Aj_714.Aj_901(cn)

  End Function


  ''' <summary>
  ''' Opens the custom schedule dialog and selects a newly added schedule. The schedule count is
  ''' taken before the dialog; after the combo is reloaded, the first row of a second query is read.
  ''' </summary>
  Private Sub cmdCustomSchedule_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCustomSchedule.Click
    Dim cn As New OleDb.OleDbConnection
    Dim dr As OleDb.OleDbDataReader
    Dim cmd As New OleDb.OleDbCommand
    Dim OrigCnt As Integer
    Dim cs As Aj_2967

    'Open connection to database
    Aj_714.Aj_883(cn)

    'Get the current count of schedules
    cmd.CommandText = aj_44.aj_227("aj_2737")
    cmd.Connection = cn
    ' The same open connection is reused after the modal dialog for the second query.
    OrigCnt = CType(cmd.ExecuteScalar, Integer)

    'Display the form
    cs = New Aj_2967
    cs.ShowDialog(Me)

    'get the top item and set the combobox for that value
    LoadSchedules()
    cmd.CommandText = aj_44.aj_227("aj_2738")
    cmd.Connection = cn
    dr = cmd.ExecuteReader
    If dr.Read Then
      ' The row's name is selected only when its aj_308 value exceeds the earlier count. OrigCnt
      ' is then reused to hold the FindString index, which is -1 when the name is absent.
      If dr(aj_44.aj_227("aj_308")) > OrigCnt Then
        OrigCnt = cmbSchedule.FindString(dr(aj_44.aj_227("aj_386")).ToString)
        cmbSchedule.SelectedIndex = OrigCnt
      End If
    End If
    dr.Close()

    'Close connection to the database
    Aj_714.Aj_901(cn)
  End Sub

  ''' <summary>
  ''' Returns the aj_386 value of the schedule whose ID is appended to the query text, or the aj_46
  ''' text when no row matches.
  ''' </summary>
  Private Function GetScheduleName(ByVal rID As Integer) As String
    Dim cn As New OleDb.OleDbConnection
    Dim dr As OleDb.OleDbDataReader
    Dim cmd As New OleDb.OleDbCommand

    'Open connection to database
    Aj_714.Aj_883(cn)

    'Look up the name of the schedule
    cmd.CommandText = aj_44.aj_227("aj_2739") & rID
    cmd.Connection = cn
    dr = cmd.ExecuteReader
    If dr.Read Then
      GetScheduleName = dr(aj_44.aj_227("aj_386")).ToString
    Else
		GetScheduleName = aj_44.aj_227("aj_46")
    End If
    dr.Close()

    'Close connection to the database
    Aj_714.Aj_901(cn)

  End Function

  ''' <summary>
  ''' A blank name returns 0 without touching the database. Otherwise the name goes through
  ''' Aj_714.Aj_902 before being appended to the query, and 0 is returned when no row matches.
  ''' </summary>
  Private Function GetScheduleID(ByVal szName As String) As Integer
    Dim cn As New OleDb.OleDbConnection
    Dim dr As OleDb.OleDbDataReader
    Dim cmd As New OleDb.OleDbCommand

    If Trim(szName) = aj_44.aj_227("aj_46") Then
      Return (0)
    End If

    'Open connection to database
    Aj_714.Aj_883(cn)

    'Look up the ID of the schedule
    cmd.CommandText = aj_44.aj_227("aj_2740") & Aj_714.Aj_902(szName)
    cmd.Connection = cn
    dr = cmd.ExecuteReader
    If dr.Read Then
      GetScheduleID = CType(dr(aj_44.aj_227("aj_2741")).ToString, Integer)
    Else
      GetScheduleID = 0
    End If
    dr.Close()

    'Close connection to the database
    Aj_714.Aj_901(cn)

  End Function

  Private Sub cmbProtocol_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbProtocol.SelectedIndexChanged
    'Reconfigure the Parameters Tab if the protocol selection changes
    SetupParameterPage()
    bDataChanged = True
  End Sub

  ''' <summary>
  ''' Shows the one parameter panel for the selected protocol; called at load and on every protocol
  ''' change.
  ''' </summary>
  Private Sub SetupParameterPage()
    'Because there is more than one parameter set on a card, we search all panels
    '  and show the one that we want.
    Dim tp As TabPage
    Dim pnl As Panel

    'find the parameters tab
    For Each tp In TabControl1.TabPages
      ' The parameters page is the one whose Name matches aj_2598.
      If tp.Name = aj_44.aj_227("aj_2598") Then Exit For
    Next

    ' Every control directly on that page is read as a Panel, so a control of another type would
    ' make the loop throw InvalidCastException. Each panel is laid over the page with a 5-pixel
    ' margin: a 400 by 300 page gives a 390 by 290 panel at (5,5).
    For Each pnl In tp.Controls
      'Set the size and make it invisible
      pnl.Top = 5
      pnl.Left = 5
      pnl.Height = tp.Height - 10
      pnl.Width = tp.Width - 10
      pnl.Visible = False
      pnl.BorderStyle = BorderStyle.None
    Next

    'make the correct one visible
    Select Case cmbProtocol.Text
      Case aj_44.aj_227("aj_2677") 'PING
        pnlPing.Visible = True
      Case aj_44.aj_227("aj_2680") 'SMTP
        pnlSMTP.Visible = True
      Case aj_44.aj_227("aj_2679") 'POP3
        pnlPOP3.Visible = True
      Case aj_44.aj_227("aj_2678") 'FTP
        pnlFTP.Visible = True
      Case aj_44.aj_227("aj_2681") 'HTTP
        pnlHTTP.Visible = True
      ' HTTPS shares the HTTP panel, just as lclUpdate and SetupPanelData use the same fields for
      ' both protocols.
      Case aj_44.aj_227("aj_2682") 'HTTPS
        pnlHTTP.Visible = True
      ' A blank or unknown protocol shows the default panel.
      Case Else
        pnlDefault.Visible = True
    End Select
  End Sub

  ''' <summary>
  ''' Runs the check once with the values now on screen, without saving them. Each protocol branch
  ''' validates its tab, copies the fields onto nt and then runs the test.
  ''' </summary>
  Private Sub cmdTest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdTest.Click
    'Test the configuration
    Dim nt As New Aj_1977


    If Not ValidateGeneral(nt) Then Exit Sub

    Select Case cmbProtocol.Text
      Case aj_44.aj_227("aj_2677") 'PING
        If Not ValidatePing(nt) Then Exit Sub
        doPing(nt)
      Case aj_44.aj_227("aj_2680") 'SMTP
        If Not ValidateSMTP(nt) Then Exit Sub
        doSMTP(nt)
      Case aj_44.aj_227("aj_2679") 'POP3
        If Not ValidatePOP3(nt) Then Exit Sub
        doPOP3(nt)
      Case aj_44.aj_227("aj_2678") 'FTP
        If Not ValidateFTP(nt) Then Exit Sub
        doFTP(nt)
      Case aj_44.aj_227("aj_2681") 'HTTP
        If Not ValidateHTTP(nt) Then Exit Sub
        doHTTP(nt)
      Case aj_44.aj_227("aj_2682") 'HTTPS
        If Not ValidateHTTP(nt) Then Exit Sub
        doHTTPS(nt)
    End Select

  End Sub

  ''' <summary>
  ''' Checks only that the server and protocol differ from the aj_46 text; unlike EditGeneralTab,
  ''' the server name is not resolved to an ID. The two values and the timeout are then copied onto
  ''' nt.
  ''' </summary>
  Private Function ValidateGeneral(ByVal nt As Aj_1977)
    If cmbServer.Text = aj_44.aj_227("aj_46") Then
      MsgBox(aj_44.aj_227("aj_2743"), MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "quadeTro Network Monitor")
      Return (False)
    End If
    If cmbProtocol.Text = aj_44.aj_227("aj_46") Then
      MsgBox(aj_44.aj_227("aj_2744"), MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "quadeTro Network Monitor")
      Return (False)
    End If
    ' The timeout travels as text and is converted back to Integer in each do function.
    nt.Server = cmbServer.Text
    nt.Protocol = cmbProtocol.Text
    nt.TimeOut = CType(numTimeOut.Value, String)
    Return (True)
  End Function

  Private Function ValidatePing(ByVal nT As Aj_1977) As Boolean
    Return (True)
  End Function

  ''' <summary>
  ''' Each do function builds its protocol object with a 0 argument, copies nt onto it and hands it
  ''' to RunTest. The local p here hides the form-level p.
  ''' </summary>
  Private Function doPing(ByVal nT As Aj_1977)
    Dim p As Aj_2193
    p = New Aj_2193(0)   'PING
    p.Server = nT.Server
    p.MaxWaitTime = CType(nT.TimeOut, Integer)
    RunTest(p)

  End Function

  Private Function ValidateSMTP(ByVal nT As Aj_1977) As Boolean
    If Not EditParameterTab() Then Return (False)
    nT.fld1 = txtSMTPLogonID.Text
    nT.fld2 = txtSMTPPassword.Text
    nT.fld3 = txtSMTPPort.Text
    nT.fld4 = txtSMTPToAddress.Text
    nT.fld26 = txtSMTPMsg.Text
    Return (True)
  End Function

  Private Function doSMTP(ByVal nT As Aj_1977)
    Dim s As Aj_3066
    s = New Aj_3066(0)   'SMTP
    s.Server = nT.Server
    s.MaxWaitTime = CType(nT.TimeOut, Integer)
    s.LogonID = nT.fld1
    s.Password = nT.fld2
    ' Val takes the leading number of the port text, so "25" gives 25. The text was already
    ' range-checked by EditParameterTab.
    s.Port = CType(Val(nT.fld3), Integer)
    s.ToAddress = nT.fld4
    s.MsgText = nT.fld26
    RunTest(s)
  End Function

  Private Function ValidatePOP3(ByVal nT As Aj_1977) As Boolean
    If Not EditParameterTab() Then Return (False)
    nT.fld1 = txtPOP3LogonID.Text
    nT.fld2 = txtPOP3Password.Text
    nT.fld3 = txtPOP3Port.Text
    Return (True)
  End Function

  Private Function doPOP3(ByVal nT As Aj_1977)
    Dim p As Aj_2209
    p = New Aj_2209(0)   'POP3
    p.Server = nT.Server
    p.MaxWaitTime = CType(nT.TimeOut, Integer)
    p.LogonID = nT.fld1
    p.Password = nT.fld2
    p.Port = CType(Val(nT.fld3), Integer)
    RunTest(p)
  End Function

	Private Function ValidateFTP(ByVal nT As Aj_1977) As Boolean
		If Not EditParameterTab() Then Return (False)
		nT.fld1 = txtFTPLogonID.Text
		nT.fld2 = txtFTPPassword.Text
		nT.fld3 = txtFTPPort.Text
		' Same firewall mapping as lclUpdate: the no-firewall choice gives aj_2687, and any other
		' name is mapped by p.Aj_325. doFTP later converts fld4 to Integer.
		If cmbFTPFirewall.Text.Trim = aj_44.aj_227("aj_2121") Then
			nT.fld4 = aj_44.aj_227("aj_2687")
		Else
			nT.fld4 = CStr(p.Aj_325(cmbFTPFirewall.Text))
		End If
		nT.fld5 = CStr(chkAnon.Checked)
		Return (True)
	End Function

  Private Function doFTP(ByVal nT As Aj_1977)
    Dim p As Aj_1303
        p = New Aj_1303(0)   'FTP
    p.Server = nT.Server
    p.MaxWaitTime = CType(nT.TimeOut, Integer)
    p.LogonID = nT.fld1
    p.Password = nT.fld2
    p.Port = CType(Val(nT.fld3), Integer)
    p.ProxyID = CType(nT.fld4, Integer)
		' With anonymous ticked, the typed logon and password are replaced by aj_2746 and
		' Aj_714.g.FTPAnonPW.
		If CType(nT.fld5.Trim, Boolean) Then
      p.LogonID = aj_44.aj_227("aj_2746")
			p.Password = Aj_714.g.FTPAnonPW
    End If
    RunTest(p)
  End Function

  Private Function ValidateHTTP(ByVal nT As Aj_1977) As Boolean
    If Not EditParameterTab() Then Return (False)
    nT.fld1 = txtHTTPLogonID.Text
    nT.fld2 = txtHTTPPassword.Text
    nT.fld3 = txtHTTPPort.Text
    nT.fld4 = txtHTTPPage.Text
    nT.fld5 = txtHTTPMaxReturn.Text
    ' The proxy name is mapped through the form-level p, as in lclUpdate.
    nT.fld6 = CStr(p.Aj_325(cmbProxyName.Text))
    Return (True)
  End Function

  Private Function doHTTP(ByVal nT As Aj_1977)
        Dim p As Aj_1480
        p = New Aj_1480(0)   'HTTP
    p.Server = nT.Server
    p.MaxWaitTime = CType(nT.TimeOut, Integer)
    p.LogonID = nT.fld1
    p.Password = nT.fld2
    p.Port = CType(Val(nT.fld3), Integer)
    p.WebPage = nT.fld4
    p.MaxReturnCode = nT.fld5
    p.ProxyID = CType(nT.fld6, Integer)
    RunTest(p)
    End Function

    Private Function ValidateHTTPS(ByVal nT As Aj_1977) As Boolean
        If Not EditParameterTab() Then Return (False)
        nT.fld1 = txtHTTPLogonID.Text
        nT.fld2 = txtHTTPPassword.Text
        nT.fld3 = txtHTTPPort.Text
        nT.fld4 = txtHTTPPage.Text
        nT.fld5 = txtHTTPMaxReturn.Text
        nT.fld6 = CStr(p.Aj_325(cmbProxyName.Text))
        Return (True)
    End Function

    ''' <summary>
    ''' HTTPS uses Aj_1552 with the Secure connection type, but it takes its fields from
    ''' ValidateHTTP.
    ''' </summary>
    Private Function doHTTPS(ByVal nT As Aj_1977)
        Dim p As Aj_1552
        p = New Aj_1552(0, Aj_1552.ConnectionTypeEnum.Secure)
        p.Server = nT.Server
        p.MaxWaitTime = CType(nT.TimeOut, Integer)
        p.LogonID = nT.fld1
        p.Password = nT.fld2
        p.Port = CType(Val(nT.fld3), Integer)
        p.WebPage = nT.fld4
        p.MaxReturnCode = nT.fld5
        p.ProxyID = CType(nT.fld6, Integer)
        RunTest(p)
    End Function

    ''' <summary>
    ''' Shared runner for every protocol test. The test is made verbose, its Log events go to
    ''' DisplayLog, and the result of tEx.Aj_1319 adds one of two summary lines. The function
    ''' returns True whatever the outcome.
    ''' </summary>
    Private Function RunTest(ByVal tEx As Aj_1090) As Boolean
    'take all test parameters and do it
    tEx.Verbose = True
    AddHandler tEx.Log, AddressOf DisplayLog
    ' mBox must be set before Aj_1319 runs, because DisplayLog writes to it during the test.
    mBox = Aj_1905.Aj_1925
    Me.Cursor = Cursors.WaitCursor
    If tEx.Aj_1319 Then
      mBox.Items.Add(aj_44.aj_227("aj_2747"))
    Else
      mBox.Items.Add(aj_44.aj_227("aj_2748"))
    End If
    Me.Cursor = Cursors.Default
    mBox.Tag = aj_44.aj_227("aj_1976")
    Return (True)
  End Function

  ''' <summary>
  ''' Refresh repaints after each line, so log lines show while RunTest is still inside Aj_1319.
  ''' </summary>
  Private Sub DisplayLog(ByVal sender As Object, ByVal e As Aj_1602)
    mBox.Items.Add(e.Msg)
    mBox.Refresh()
  End Sub

  ''' <summary>
  ''' Raised for a successful Save, for Cancel and for the window's close box alike.
  ''' </summary>
  Private Sub ResCheck_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

    If bDataChanged Then
      ' Yes saves, and the form stays open if lclUpdate fails. No closes without saving. Cancel
      ' keeps the form open and returns before Epilogue.
      Select Case Aj_1905.Aj_1937(aj_44.aj_227("aj_1087"), Aj_714.PutMsgTypes.gblCancelOk, 3)
        Case System.Windows.Forms.DialogResult.Yes
          If Not lclUpdate() Then e.Cancel = True
        Case System.Windows.Forms.DialogResult.No
        Case System.Windows.Forms.DialogResult.Cancel
          e.Cancel = True
          Exit Sub
      End Select
    End If

    Aj_1905.Epilogue(Me)
  End Sub

  ''' <summary>
  ''' Shared TextChanged handler attached in ResCheck_Load.
  ''' </summary>
  Private Sub TxtChanged(ByVal sender As Object, ByVal e As System.EventArgs)
    bDataChanged = True
  End Sub

  Private Sub cmbServer_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbServer.SelectedIndexChanged
    bDataChanged = True
  End Sub

  Private Sub numTimeOut_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles numTimeOut.ValueChanged
    bDataChanged = True
  End Sub

  Private Sub numAttempts_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles numAttempts.ValueChanged
    bDataChanged = True
  End Sub

  Private Sub cmbProxyName_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbProxyName.SelectedIndexChanged
    bDataChanged = True
  End Sub

  Private Sub dtStartDate_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dtStartDate.ValueChanged
    bDataChanged = True
  End Sub

  Private Sub dtEndDate_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dtEndDate.ValueChanged
    bDataChanged = True
  End Sub

  Private Sub cmbSchedule_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbSchedule.SelectedIndexChanged
    bDataChanged = True
  End Sub

  Private Sub numRepeat_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles numRepeat.ValueChanged
    bDataChanged = True
  End Sub

  Private Sub cmbFTPFirewall_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbFTPFirewall.SelectedIndexChanged
    bDataChanged = True
  End Sub

  ''' <summary>
  ''' An anonymous FTP logon needs no typed credentials, so both boxes are disabled. EditFTPTab then
  ''' skips the logon check, and doFTP supplies fixed credentials.
  ''' </summary>
  Private Sub chkAnon_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAnon.CheckedChanged
    Dim ret As Boolean
    bDataChanged = True
    ret = chkAnon.Checked
    txtFTPLogonID.Enabled = Not ret
    txtFTPPassword.Enabled = Not ret
  End Sub

End Class
