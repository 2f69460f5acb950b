''' <summary>
''' Edits one scheduled network check record held in the Aj_405 object passed in, using Aj_282 for
''' the contact list and Aj_597 for server names. Load fills the lists and lays out the protocol
''' panel, and when an ID is given it copies the stored record into the controls. lclUpdate runs the
''' tab validators in order, copies the controls back into rc and saves it. Contact rows move
''' between lvContacts and lvNotify, and the check cells in lvNotify become each contact's notify
''' flags. bDataChanged is raised by almost every control event and drives the save prompt on
''' closing, while the Test button builds a one-off test object from the same fields and runs it
''' without saving.
''' </summary>
Public Class Aj_2544

    ''' <summary>
    ''' Identifier of the record being edited. 0 means a new record; after a successful save it is
    ''' looked up again by test name, so later Apply clicks update instead of adding.
    ''' </summary>
    Dim iResCheckID As Integer
    ''' <summary>
    ''' Set by EditGeneralTab from the server name, so it holds a current value only after
    ''' InpValidate has run; lclUpdate copies it into rc.ServerID.
    ''' </summary>
    Dim iResourceID As Integer
    ''' <summary>
    ''' Dirty flag raised by control events and cleared at the end of Load and after each successful
    ''' save; ResCheck_Closing prompts only while it is True.
    ''' </summary>
    Dim bDataChanged As Boolean
    ''' <summary>
    ''' Holds ADD_TYPE or UPD_TYPE and switches to UPD_TYPE after the first successful save.
    ''' </summary>
    Dim iUpdateType As Integer
    Dim iLastTab As Integer
    Dim rc As clsTests_Active
    Dim c As Aj_282
    Dim r As Aj_597
    ''' <summary>
    ''' Fills the firewall and proxy lists, and turns their names into IDs on save and IDs back into
    ''' names on load.
    ''' </summary>
    Dim p As Aj_378
    ''' <summary>
    ''' Output list for a running test, shared between RunTest, which fetches it, and DisplayLog,
    ''' which appends each log message to it.
    ''' </summary>
    Dim mBox As ListBox
    Const ADD_TYPE As Integer = 1
    Const UPD_TYPE As Integer = 2
    ''' <summary>
    ''' Subitem indexes of the check columns in lvNotify rows. Index 0 is the contact name, so the
    ''' columns run from 1 to 8 in the same order as the headers added in Load.
    ''' </summary>
    Const NCOL_FIRST As Integer = 1
    Const NCOL_LAST As Integer = 8
    Const COL_HOME As Integer = 1
    Const COL_EMAIL1 As Integer = 2
    Const COL_WORK As Integer = 3
    Const COL_CELL As Integer = 4
    Const COL_PAGER1 As Integer = 5
    Const COL_PAGER2 As Integer = 6
    Const COL_PAGER3 As Integer = 7
    Const COL_EMAIL2 As Integer = 8
    ''' <summary>
    ''' Subitem index of the contact ID in lvContacts rows; cmdAdd moves it into the lvNotify row's
    ''' Tag, and cmdRemove puts it back as subitem 9.
    ''' </summary>
    Const COL_ID As Integer = 9

    ''' <summary>
    ''' Opens the form for a new record; iResCheckID stays 0, so Load takes the add path.
    ''' </summary>
    Public Sub New(ByVal ResChecks As clsTests_Active, ByVal Contacts As Aj_282, ByVal Resources As Aj_597)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        rc = ResChecks
        c = Contacts
        r = Resources

        iResCheckID = 0

    End Sub
    ''' <summary>
    ''' Opens the form on an existing record. The Long ID is narrowed implicitly to the Integer
    ''' field, so a value outside the Integer range throws at this assignment.
    ''' </summary>
    Public Sub New(ByVal ResChecks As clsTests_Active, ByVal Contacts As Aj_282, ByVal Resources As Aj_597, ByVal ID As Long)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        rc = ResChecks
        c = Contacts
        r = Resources

        iResCheckID = ID

    End Sub

    Private Sub ResCheck_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Paired with the Epilogue call in ResCheck_Closing.
        Aj_1921.Prologue(Me)

        p = New Aj_378

        ' Replaces the designer minimum of 1 with the global minimum interval; the designer
        ' maximum of 1440 stays.
        numRepeat.Minimum = RegTools.g.minInterval

        ' Only names show in List view, but cmdAdd and SetupPanelData read subitems 1 to 9 from
        ' each row, so c.Aj_368 has to supply the eight contact fields and the ID on every row.
        lvContacts.View = View.List
        lvContacts.FullRowSelect = True
        lvContacts.GridLines = True
        lvContacts.Sorting = SortOrder.Ascending
        lvContacts.BeginUpdate()
        c.GetMRUs(lvContacts)
        lvContacts.EndUpdate()

        lvNotify.View = View.Details


        ' A width of -2 sizes each column to its header text; the first column is then widened to
        ' 110 so contact names fit.
        lvNotify.Columns.Add("Test Contact", -2, HorizontalAlignment.Left)
        lvNotify.Columns.Add("Home", -2, HorizontalAlignment.Left)
        lvNotify.Columns.Add("Email 1", -2, HorizontalAlignment.Left)
        lvNotify.Columns.Add("Work", -2, HorizontalAlignment.Left)
        lvNotify.Columns.Add("Cell", -2, HorizontalAlignment.Left)
        lvNotify.Columns.Add("Pager 1", -2, HorizontalAlignment.Left)
        lvNotify.Columns.Add("Pager 2", -2, HorizontalAlignment.Left)
        lvNotify.Columns.Add("Pager 3", -2, HorizontalAlignment.Left)
        lvNotify.Columns.Add("Email 2", -2, HorizontalAlignment.Left)
        lvNotify.Columns(0).Width = 110

        cmbServer.BeginUpdate()
        ' The server combo stays editable rather than a drop-down list, so a name not in the list
        ' can be typed; EditGeneralTab then offers to add it.
        r.Aj_367(cmbServer.Items)
        cmbServer.EndUpdate()

        ' NODEFINED is added before p.Aj_367 appends its entries, so it heads the list; saving
        ' maps it to "-1".
        cmbFTPFirewall.Items.Add(RegTools.NODEFINED)

        cmbFTPFirewall.BeginUpdate()
        p.Aj_367(cmbFTPFirewall.Items)
        cmbFTPFirewall.EndUpdate()

        cmbProtocol.BeginUpdate()

        ' Alphabetize these
        cmbProtocol.Items.Add("Ping")
        cmbProtocol.Items.Add("FTP")
        cmbProtocol.Items.Add("POP3")
        cmbProtocol.Items.Add("SMTP")
        cmbProtocol.Items.Add("HTTP")
        cmbProtocol.Items.Add("HTTPS")
        ' Setting Sorted after the adds reorders the six entries alphabetically, so their indexes
        ' do not follow the add order; all code compares the protocol by its text.
        cmbProtocol.Sorted = True
        cmbProtocol.EndUpdate()

        ' This is the same NODEFINED entry as in the firewall list, but lclUpdate passes the proxy
        ' text, this entry included, straight to p.Aj_325.
        cmbProxyName.Items.Add(RegTools.NODEFINED)

        cmbProxyName.BeginUpdate()
        p.Aj_367(cmbProxyName.Items)
        cmbProxyName.EndUpdate()

        iLastTab = 0

        ' Must run before SetupPanelData, which selects the stored schedule by finding its name in
        ' cmbSchedule.
        LoadSchedules()

        ' Lays out the panels even when no protocol is chosen yet, so a new record shows
        ' pnlDefault.
        SetupParameterPage()

        ' Zero means add: the record object is reset with Aj_309(0) and the date pickers refuse
        ' times before now. Otherwise the stored record is loaded and copied into the controls
        ' only if rc.Status is True.
        If iResCheckID = 0 Then
            iUpdateType = ADD_TYPE
            Me.Text = "Add Network Test"
            rc.GetTestsbyID(0)
            dtStartDate.MinDate = Now()
            dtEndDate.MinDate = Now()
        Else
            iUpdateType = UPD_TYPE
            rc.GetTestsbyID(iResCheckID)
            If rc.Status Then
                Call SetupPanelData()
                Me.Text = "Update Network Test: " & rc.Server & " "
            End If
        End If

        ' These handlers are attached only after SetupPanelData, so filling the boxes from the
        ' record does not count as a change.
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

        ' Clears changes raised during loading by the Handles-clause events, such as cmbProtocol
        ' and the date pickers, which fire while SetupPanelData fills the controls.
        bDataChanged = False

        Cursor.Current = System.Windows.Forms.Cursors.Default

    End Sub

    ''' <summary>
    ''' Saves the form into rc. It returns False without touching rc if any tab fails validation,
    ''' and also returns False if rc.Aj_327 reports failure. Save closes the form only on True,
    ''' Apply ignores the result, and the Yes answer in ResCheck_Closing cancels the close on False.
    ''' </summary>
    Private Function lclUpdate() As Boolean

        Dim ccbb As Integer
        Dim bNotify As Boolean

        ' Invoke Exception handling routines
        '
        If Not InpValidate() Then
            Return False
        End If

        rc.TestName = txtTestName.Text
        rc.Server = cmbServer.Text
        rc.ServerID = iResourceID
        rc.Protocol = cmbProtocol.Text
        rc.Comments = txtComments.Text
        ' The decimal timeout is stored as text; SetupPanelData reads it back with CLng.
        rc.TimeOut = numTimeOut.Value.ToString()
        rc.Attempts = CInt(numAttempts.Value)
        rc.TestStartDate = dtStartDate.Value
        ' An open-ended run is stored as the fixed far-future stop date built here; SetupPanelData
        ' treats any stop date on or after it as continuous.
        If cbRepeat.Checked Then
            rc.TestStopDate = New DateTime(2099, 12, 31)
        Else
            rc.TestStopDate = dtEndDate.Value
        End If
        rc.tInterval = numRepeat.Value
        ' A blank schedule gives 0 from GetScheduleID, and a stored 0 leaves cmbSchedule
        ' unselected when the record is reloaded.
        rc.Schedule = GetScheduleID(cmbSchedule.Text)

        ' Empties the notify list before it is rebuilt from lvNotify. Each pass removes entry 1,
        ' and the loop bound is taken once at the start, so Count passes remove every entry.
        For ccbb = 1 To rc.NotifyList.Count
            rc.NotifyList.Remove(1)
        Next

        Dim ClientPriveleges As RegTools.ContactAlerts = New RegTools.ContactAlerts
        Dim lvItem As ListViewItem = New ListViewItem

        ' Each row's Tag holds the contact ID as text. A row is added to NotifyList only if at
        ' least one of its eight cells shows the check marker, so a contact with nothing ticked is
        ' dropped on save.
        For Each lvItem In lvNotify.Items
            ClientPriveleges.ContactID = CInt(lvItem.Tag.ToString)
            bNotify = False
            ' Each column index sets one flag. For example, a row with only column 2 ticked sets
            ' email1 True, leaves the other seven False and sets bNotify True.
            For ccbb = NCOL_FIRST To NCOL_LAST
                Select Case ccbb
                    Case COL_HOME
                        If (lvItem.SubItems(ccbb).Text.ToString = RegTools.USEER_CHECK) Then
                            ClientPriveleges.HomePhone = True
                            bNotify = True
                        Else
                            ClientPriveleges.HomePhone = False
                        End If

                    Case COL_EMAIL1
                        If (lvItem.SubItems(ccbb).Text.ToString = RegTools.USEER_CHECK) Then
                            ClientPriveleges.email1 = True
                            bNotify = True
                        Else
                            ClientPriveleges.email1 = False
                        End If

                    Case COL_WORK
                        If (lvItem.SubItems(ccbb).Text.ToString = RegTools.USEER_CHECK) Then
                            ClientPriveleges.WorkPhone = True
                            bNotify = True
                        Else
                            ClientPriveleges.WorkPhone = False
                        End If

                    Case COL_CELL
                        If (lvItem.SubItems(ccbb).Text.ToString = RegTools.USEER_CHECK) Then
                            ClientPriveleges.CellPhone = True
                            bNotify = True
                        Else
                            ClientPriveleges.CellPhone = False
                        End If

                    Case COL_PAGER1
                        If (lvItem.SubItems(ccbb).Text.ToString = RegTools.USEER_CHECK) Then
                            ClientPriveleges.Pager1 = True
                            bNotify = True
                        Else
                            ClientPriveleges.Pager1 = False
                        End If

                    Case COL_PAGER2
                        If (lvItem.SubItems(ccbb).Text.ToString = RegTools.USEER_CHECK) Then
                            ClientPriveleges.Pager2 = True
                            bNotify = True
                        Else
                            ClientPriveleges.Pager2 = False
                        End If

                    Case COL_PAGER3
                        If (lvItem.SubItems(ccbb).Text.ToString = RegTools.USEER_CHECK) Then
                            ClientPriveleges.Pager3 = True
                            bNotify = True
                        Else
                            ClientPriveleges.Pager3 = False
                        End If

                    Case COL_EMAIL2
                        If (lvItem.SubItems(ccbb).Text.ToString = RegTools.USEER_CHECK) Then
                            ClientPriveleges.email2 = True
                            bNotify = True
                        Else
                            ClientPriveleges.email2 = False
                        End If

                End Select
            Next ccbb
            If bNotify Then rc.NotifyList.Add(ClientPriveleges)
        Next



        ' Only the fld slots used by the chosen protocol are written. Slots it does not use keep
        ' whatever rc already held; POP3, for example, leaves fld4 untouched. HTTP and HTTPS fill
        ' the same slots from the shared HTTP panel.
        Select Case rc.Protocol
            Case "Ping"
                ' Nothing to see here.... move along
            Case "SMTP"
                rc.fld1 = txtSMTPLogonID.Text
                rc.fld2 = txtSMTPPassword.Text
                rc.fld3 = txtSMTPPort.Text
                rc.fld4 = txtSMTPToAddress.Text
                rc.fld26 = txtSMTPMsg.Text
            Case "POP3"
                rc.fld1 = txtPOP3LogonID.Text
                rc.fld2 = txtPOP3Password.Text
                rc.fld3 = txtPOP3Port.Text
            Case "FTP"
                rc.fld1 = txtFTPLogonID.Text
                rc.fld2 = txtFTPPassword.Text
                rc.fld3 = txtFTPPort.Text
                ' Stores "-1" for the NODEFINED entry instead of looking it up; any other name is
                ' turned into its ID by p.Aj_325.
                If cmbFTPFirewall.Text.Trim = RegTools.NODEFINED Then
                    rc.fld4 = "-1"
                Else
                    rc.fld4 = CStr(p.Aj_325(cmbFTPFirewall.Text.ToString))
                End If

                'Store the status of the Anon FTP.... Did they select it with the chkAnon control?
                rc.fld5 = chkAnon.Checked.ToString()

            Case "HTTP"
                rc.fld1 = txtHTTPLogonID.Text
                rc.fld2 = txtHTTPPassword.Text
                rc.fld3 = txtHTTPPort.Text
                rc.fld4 = txtHTTPPage.Text
                rc.fld5 = txtHTTPMaxReturn.Text
                rc.fld6 = CStr(p.Aj_325(cmbProxyName.Text.ToString))
            Case "HTTPS"
                rc.fld1 = txtHTTPLogonID.Text
                rc.fld2 = txtHTTPPassword.Text
                rc.fld3 = txtHTTPPort.Text
                rc.fld4 = txtHTTPPage.Text
                rc.fld5 = txtHTTPMaxReturn.Text
                rc.fld6 = CStr(p.Aj_325(cmbProxyName.Text.ToString))
        End Select

        ' Passes the current ID, which is 0 for a new record. On success the ID is fetched again
        ' by test name, so iResCheckID then holds the saved record's ID; this depends on the name
        ' finding the right record.
        If rc.UpdateTest(iResCheckID) Then
            Me.Text = "Network Test Preferences: " & rc.Server
            bDataChanged = False
            ' Reports into the main window's status bar through the reference held by Aj_1921.
            Aj_1921.obnetoMainref.StatusBar1.Panels(0).Text = "Changes saved."
            iUpdateType = UPD_TYPE
            iResCheckID = rc.GetIDByName(rc.TestName)
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Closes only when the save succeeded; because lclUpdate has cleared bDataChanged, the Closing
    ''' handler then closes without asking.
    ''' </summary>
    Private Sub cmdSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSave.Click
        'Time to save everything on each of the pages
        If lclUpdate() Then Me.Close()
    End Sub

    ''' <summary>
    ''' Saves and keeps the form open; a failed validation has already shown its own message.
    ''' </summary>
    Private Sub cmdApply_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdApply.Click
        lclUpdate()
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' A continuous run ignores the end date, so the picker is disabled while the box is checked.
    ''' </summary>
    Private Sub cbRepeat_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbRepeat.CheckedChanged
        dtEndDate.Enabled = Not cbRepeat.Checked
        bDataChanged = True
    End Sub

    ''' <summary>
    ''' Moves each selected contact from lvContacts to lvNotify as a row with eight empty check
    ''' cells. A cell whose source field is blank is greyed, and lvNotify_MouseDown will not toggle
    ''' grey cells, so a contact can be notified only through the channels it has.
    ''' </summary>
    Private Sub cmdAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAdd.Click
        Dim i As Integer
        Dim srcItem As New ListViewItem
        Dim newListItem As New ListViewItem

        For Each srcItem In lvContacts.SelectedItems
            newListItem = New ListViewItem
            ' Configure the newListItem
            newListItem.UseItemStyleForSubItems = False

            newListItem.Text = srcItem.Text

            ' Configure the newly added listviewitem

            For i = 1 To 8

                newListItem.SubItems.Add("")
                ' Check cells use the hidden txtWingding's font, so the USEER_CHECK marker is
                ' drawn in that font; UseItemStyleForSubItems was set False so that per-cell fonts
                ' and colours take effect.
                newListItem.SubItems(i).Font = New Font(txtWingding.Font, newListItem.Font.Style)
                If srcItem.SubItems(i).Text.ToString = "" Then
                    newListItem.SubItems(i).ForeColor = Color.LightGray
                End If
            Next
            ' The contact ID moves from subitem 9 into the Tag, where lclUpdate and EditNotifyTab
            ' read it back with CInt.
            newListItem.Tag = srcItem.SubItems(9).Text.ToString

            lvNotify.Items.Add(newListItem)
            srcItem.Remove()

        Next

    End Sub

    ''' <summary>
    ''' Moves the selected lvNotify rows back to lvContacts in the layout the contact list uses: the
    ''' name, eight blank subitems, and the ID from the Tag as subitem 9. The ticked state is not
    ''' carried back.
    ''' </summary>
    Private Sub cmdRemove_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdRemove.Click

        Dim srcItem As New ListViewItem
        Dim newListItem As New ListViewItem
        Dim i As Integer


        For Each srcItem In lvNotify.SelectedItems
            newListItem = New ListViewItem

            newListItem.Text = srcItem.Text

            For i = 1 To 8
                If srcItem.SubItems(i).ForeColor.ToString <> Color.LightGray.ToString Then
                    newListItem.SubItems.Add("")
                Else
                    newListItem.SubItems.Add("")
                End If
            Next i
            newListItem.SubItems.Add(srcItem.Tag.ToString)

            lvContacts.Items.Add(newListItem)

            srcItem.Remove()

        Next

    End Sub

    ''' <summary>
    ''' Toggles the check marker in the cell under a left click. The column is found by adding up
    ''' column widths from the row's left edge until the sum reaches the click's X.
    ''' </summary>
    Private Sub lvNotify_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvNotify.MouseDown
        'Handles only the left mouse key clicking within a cell of the listview

        ' Code Added for Column Support
        Dim srcItem As New ListViewItem
        Dim cellWid As Long
        Dim cellNo As Integer
        Dim PtR As Point

        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            srcItem = lvNotify.GetItemAt(e.X, e.Y)

            If srcItem Is Nothing Then Exit Sub

            cellNo = 0

            ' For example, with column 0 at 110 pixels, column 1 at 60 and a row starting at X 0,
            ' a click at X 150 passes the first test (110 < 150). That moves to column 1 with a
            ' sum of 170, and the loop stops there, so the Home cell toggles.
            PtR = srcItem.Bounds.Location
            cellWid = PtR.X + lvNotify.Columns(cellNo).Width
            While cellWid < e.X
                cellNo += 1
                cellWid = cellWid + lvNotify.Columns(cellNo).Width
            End While
            ' you have to translate index->column number ala subitems index->columns collum index 
            If cellNo < 1 Then Exit Sub

            ' Column 0 is the name and is never toggled. Grey cells mark channels the contact
            ' lacks and always stay blank.
            If srcItem.SubItems(cellNo).ForeColor.ToString <> Color.LightGray.ToString Then
                If srcItem.SubItems(cellNo).Text = "" Then
                    srcItem.SubItems(cellNo).Text = RegTools.USEER_CHECK
                Else
                    srcItem.SubItems(cellNo).Text = ""
                End If
            End If
        End If

        ' This runs for every mouse-down that does not exit early, right clicks included, so the
        ' form is marked changed even when no cell toggled.
        bDataChanged = True
    End Sub

    Private Sub lvNotify_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvNotify.Click
    End Sub

    ''' <summary>
    ''' Copies rc into the controls for an existing record. It must run after the contacts, servers,
    ''' proxies and schedules are loaded, because it selects entries by name and moves matching
    ''' contacts out of lvContacts.
    ''' </summary>
    Private Sub SetupPanelData()

        Dim i As Short
        Dim s As Short
        Dim CL As New RegTools.ContactAlerts
        Dim lvItem As New ListViewItem
        Dim nlvItem As New ListViewItem

        txtTestName.Text = rc.TestName
        cmbServer.Text = rc.Server
        cmbProtocol.Text = rc.Protocol
        txtComments.Text = rc.Comments

        ' numTimeOut accepts only 0 to 30000 and numAttempts only 1 to 10; a stored value outside
        ' those ranges throws when assigned.
        numTimeOut.Value = CLng(rc.TimeOut)
        numAttempts.Value = rc.Attempts
        dtStartDate.Value = rc.TestStartDate
        dtEndDate.Value = rc.TestStopDate
        ' If checked as continuous, there is no end date.  Check for this case.
        If rc.TestStopDate >= New Date(2099, 12, 31) Then
            ' A continuous record shows the current time in the disabled end picker, not the
            ' far-future stop date.
            dtEndDate.Value = Now
            dtEndDate.Enabled = False
            cbRepeat.Checked = True
        Else
            dtEndDate.Enabled = True
            cbRepeat.Checked = False
        End If
        ' The value must lie between minInterval and 1440, or the assignment throws.
        numRepeat.Value = rc.tInterval

        'Get the users schedule if defined
        If rc.Schedule > 0 Then
            cmbSchedule.SelectedIndex = cmbSchedule.FindString(GetScheduleName(rc.Schedule))
        End If

        s = 0
        ' NotifyList is indexed from 1 here, as in lclUpdate. For each entry, the lvContacts row
        ' whose subitem 9 matches its ContactID is rebuilt as an lvNotify row and removed from
        ' lvContacts, so a contact cannot appear in both lists. An entry with no matching contact
        ' is skipped.
        For i = NCOL_FIRST To CShort(rc.NotifyList.Count)
            s = i
            CL = rc.NotifyList(s)

            lvItem = New ListViewItem
            nlvItem = New ListViewItem

            For Each lvItem In lvContacts.Items

                If lvItem.SubItems(COL_ID).Text.ToString = CL.ContactID.ToString() Then

                    nlvItem.UseItemStyleForSubItems = False
                    nlvItem.Text = lvItem.Text
                    For s = NCOL_FIRST To NCOL_LAST
                        nlvItem.SubItems.Add("")
                        nlvItem.SubItems(s).Font = New Font(txtWingding.Font, nlvItem.Font.Style)
                        ' A blank contact field greys the cell and ignores the stored flag;
                        ' otherwise the marker appears only where the stored flag is True.
                        If lvItem.SubItems(s).Text.ToString = "" Then
                            nlvItem.SubItems(s).ForeColor = Color.LightGray
                        Else
                            Select Case s
                                Case COL_HOME
                                    If CL.HomePhone Then nlvItem.SubItems(s).Text = RegTools.USEER_CHECK
                                Case COL_EMAIL1
                                    If CL.email1 Then nlvItem.SubItems(s).Text = RegTools.USEER_CHECK
                                Case COL_WORK
                                    If CL.WorkPhone Then nlvItem.SubItems(s).Text = RegTools.USEER_CHECK
                                Case COL_CELL
                                    If CL.CellPhone Then nlvItem.SubItems(s).Text = RegTools.USEER_CHECK
                                Case COL_PAGER1
                                    If CL.Pager1 Then nlvItem.SubItems(s).Text = RegTools.USEER_CHECK
                                Case COL_PAGER2
                                    If CL.Pager2 Then nlvItem.SubItems(s).Text = RegTools.USEER_CHECK
                                Case COL_PAGER3
                                    If CL.Pager3 Then nlvItem.SubItems(s).Text = RegTools.USEER_CHECK
                                Case COL_EMAIL2
                                    If CL.email2 Then nlvItem.SubItems(s).Text = RegTools.USEER_CHECK
                            End Select
                        End If
                    Next
                    nlvItem.Tag = lvItem.SubItems(9).Text.ToString

                    lvNotify.Items.Add(nlvItem)
                    ' Exit For right after Remove stops the walk over lvContacts before the
                    ' changed collection is read again.
                    lvItem.Remove()
                    lvItem = Nothing
                    nlvItem = Nothing
                    Exit For

                End If
            Next

        Next
        ' Reads back the same fld slots that lclUpdate writes for each protocol; passwords are
        ' trimmed on load.
        Select Case rc.Protocol
            Case "Ping"
                ' Nothing to see here.... move along
            Case "SMTP"
                txtSMTPLogonID.Text = rc.fld1
                txtSMTPPassword.Text = Trim(rc.fld2)
                txtSMTPPort.Text = rc.fld3
                txtSMTPToAddress.Text = rc.fld4
                txtSMTPMsg.Text = rc.fld26

            Case "POP3"
                txtPOP3LogonID.Text = rc.fld1
                txtPOP3Password.Text = Trim(rc.fld2)
                txtPOP3Port.Text = rc.fld3

            Case "FTP"
                txtFTPLogonID.Text = rc.fld1
                txtFTPPassword.Text = Trim(rc.fld2)
                txtFTPPort.Text = rc.fld3
                ' fld4 holds the firewall ID, with "-1" for none. If p.Aj_309 leaves p.Status
                ' False, the box shows NODEFINED; a non-numeric fld4 throws in CLng.
                p.Aj_309(CLng(rc.fld4))
                If p.Status Then
                    cmbFTPFirewall.Text = p.Name
                Else
                    cmbFTPFirewall.Text = RegTools.NODEFINED
                End If
                'Restore the status of the Anon FTP with the chkAnon control
                If CBool(rc.fld5.Trim) Then
                    chkAnon.Checked = True
                Else
                    chkAnon.Checked = False
                End If

            Case "HTTP"
                txtHTTPLogonID.Text = rc.fld1
                txtHTTPPassword.Text = Trim(rc.fld2)
                txtHTTPPort.Text = rc.fld3
                txtHTTPPage.Text = rc.fld4
                ' On Error Resume Next lets a bad fld6, such as an empty string that fails CLng,
                ' skip the proxy lookup instead of ending the load with an exception; On Error
                ' GoTo 0 restores normal exceptions afterwards.
                On Error Resume Next
                txtHTTPMaxReturn.Text = rc.fld5
                p.Aj_309(CLng(rc.fld6))
                If p.Status Then
                    cmbProxyName.Text = p.Name
                Else
                    cmbProxyName.Text = RegTools.NODEFINED
                End If
                On Error GoTo 0
            Case "HTTPS"
                txtHTTPLogonID.Text = rc.fld1
                txtHTTPPassword.Text = Trim(rc.fld2)
                txtHTTPPort.Text = rc.fld3
                txtHTTPPage.Text = rc.fld4
                On Error Resume Next
                txtHTTPMaxReturn.Text = rc.fld5
                ' The box is set to NODEFINED first, so it still has a value if the lookup below
                ' errors and is skipped.
                cmbProxyName.Text = RegTools.NODEFINED
                p.Aj_309(CLng(rc.fld6))
                If p.Status Then
                    cmbProxyName.Text = p.Name
                Else
                    cmbProxyName.Text = RegTools.NODEFINED
                End If

                On Error GoTo 0

            Case Else
                ' Nothing to see here.... move along
        End Select
    End Sub

    ''' <summary>
    ''' Runs the tab checks in the order General, Parameters, Schedule, Notify and stops at the
    ''' first failure. Each failing check has already shown its message and switched to its tab.
    ''' </summary>
    Private Function InpValidate() As Boolean
        'Get the Tabs selected
        InpValidate = False
        If EditGeneralTab() Then
            If EditParameterTab() Then
                If EditScheduleTab() Then
                    If EditNotifyTab() Then
                        InpValidate = True
                    End If
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Besides checking fields, this sets iResourceID, which lclUpdate saves. A server name that
    ''' r.Aj_325 does not know (ID 0) leads to an offer to create the resource through Aj_2775,
    ''' after which the name is looked up again. The loop repeats until the name resolves or the
    ''' user answers No.
    ''' </summary>
    Private Function EditGeneralTab() As Boolean

        Const cTab As Integer = 0

        EditGeneralTab = False

        If Trim(txtTestName.Text.ToString) = "" Then
            MsgBox("You must select a Network Test.", MsgBoxStyle.Critical, "quadeTro Network Monitor")
            TabControl1.SelectedIndex = cTab
            txtTestName.Focus()
        ElseIf UCase(cmbServer.Text.ToString) = "" Then
            MsgBox("You must enter a resource name for your network test.  If you can't think of one, try using the DNS name of the machine.", MsgBoxStyle.Critical, "quadeTro Network Monitor")
            TabControl1.SelectedIndex = cTab
            cmbServer.Focus()
        Else
goback:
            iResourceID = r.Aj_325(cmbServer.Text.ToString)

            ' Any nonzero ID counts as found; zero falls through to the Else branch.
            If iResourceID Then
            Else
                Dim iAnswer As MsgBoxResult = MsgBox("This is a new resource.  Do you wish to add that resource now?", MsgBoxStyle.YesNo Or MsgBoxStyle.ApplicationModal, "quadeTro Network Monitor")

                If iAnswer = MsgBoxResult.Yes Then
                    Dim frmResource As New Aj_2775(r, cmbServer.Text.ToString)
                    frmResource.ShowDialog(Me)
                    GoTo goback
                Else
                    MsgBox("If you have a name, the preferences will be saved.", MsgBoxStyle.Critical, "quadeTro Network Monitor")
                    TabControl1.SelectedIndex = cTab
                    cmbServer.Focus()
                    Exit Function
                End If
            End If

            If UCase(cmbProtocol.Text.ToString) = "" Then
                MsgBox("You must select a Network Protocol to monitor for the test.", MsgBoxStyle.Critical, "quadeTro Network Monitor")
                TabControl1.SelectedIndex = cTab
                cmbProtocol.Focus()
            Else
                EditGeneralTab = True
            End If
        End If
    End Function

    ''' <summary>
    ''' Calls the field check for the chosen protocol, always passing tab index 1 for tabParm. Ping
    ''' and any other text, HTTPS included, pass without field checks.
    ''' </summary>
    Private Function EditParameterTab() As Boolean
        Dim strProtocol As String
        Dim iParmTab As Integer = 1

        'Initialze Returned value
        EditParameterTab = False

        ' Verify protocol types are filled in with valid values
        strProtocol = cmbProtocol.Text

        Select Case strProtocol
            Case "Ping"
                EditParameterTab = True
            Case "SMTP"
                EditParameterTab = EditSMTPTab(iParmTab)
            Case "POP3"
                EditParameterTab = EditPOP3Tab(iParmTab)
            Case "FTP"
                EditParameterTab = EditFTPTab(iParmTab)
            Case "HTTP", "HTTPS"
                EditParameterTab = EditHTTPTab(iParmTab)
            Case Else
                EditParameterTab = True
        End Select

    End Function

    ''' <summary>
    ''' The SMTP logon and password may both be blank, but a password needs a logon. The port must
    ''' fall in 1 to 32767 and pass Aj_714.Aj_969.
    ''' </summary>
    Private Function EditSMTPTab(ByVal curtab As Integer) As Boolean
        Dim strVal As String
        Dim gblReturn As Boolean

        If Not (Trim(txtSMTPPassword.Text.ToString) = "") And _
             Trim(txtSMTPLogonID.Text.ToString) = "" Then
            MsgBox("You entered a password without a logonid." & vbCrLf & _
                   "Please enter a logon id and try again.", MsgBoxStyle.Critical, "quadeTro Network Monitor")
            TabControl1.SelectedIndex = curtab
            txtSMTPLogonID.Focus()
            Return False
        End If

        'Within the port range (1-32767)
        strVal = Trim(txtSMTPPort.Text)
        gblReturn = False
        ' Val reads only leading digits. "25" gives 25 and passes the range; "25x" also gives 25,
        ' so the decision then rests on Aj_969; "" gives 0 and fails.
        If (Val(strVal) < 1) Or (Val(strVal) > 32767) Then
            gblReturn = True
        Else
            If Not RegTools.IsValidChars(strVal) Then gblReturn = True
        End If
        If gblReturn Then
            MsgBox("The port number must be numeric, and a positive value (1-32767)." & _
                   vbCrLf & "Please enter a numeric port number from 1-32767 and try again.", MsgBoxStyle.Critical, "quadeTro Network Monitor")
            TabControl1.SelectedIndex = curtab
            txtSMTPPort.Focus()
            Return False
        End If
        EditSMTPTab = True
    End Function

    ''' <summary>
    ''' POP3 requires a logon name; the password may be blank.
    ''' </summary>
    Private Function EditPOP3Tab(ByVal curtab As Integer) As Boolean
        Dim strVal As String
        Dim gblReturn As Boolean

        If Trim(txtPOP3LogonID.Text.ToString) = "" Then
            MsgBox("You must supply a logon user name.", MsgBoxStyle.Critical, "quadeTro Network Monitor")
            TabControl1.SelectedIndex = curtab
            txtPOP3LogonID.Focus()
            Return False
        End If

        strVal = Trim(txtPOP3Port.Text)
        gblReturn = False
        ' The box's MaxLength is 5, so this length test catches only text that was set in code.
        If Len(strVal) > 5 Then
            gblReturn = True
        Else
            If (Val(strVal) < 1) Or (Val(strVal) > 32767) Then
                gblReturn = True
            Else
                If Not RegTools.IsValidChars(strVal) Then gblReturn = True
            End If
        End If
        If gblReturn Then
            MsgBox("The port number must be numeric, and a positive value (1-32767)." & _
                   vbCrLf & "Please enter a port number from 1-32767 and try again.", MsgBoxStyle.Critical, "quadeTro Network Monitor")
            TabControl1.SelectedIndex = curtab
            txtPOP3Port.Focus()
            Return False
        End If

        EditPOP3Tab = True
    End Function

    Private Function EditFTPTab(ByVal curtab As Integer) As Boolean
        Dim strVal As String
        Dim gblReturn As Boolean

        ' Anonymous mode waives the logon name; doFTP then substitutes the anonymous credentials.
        If (txtFTPLogonID.Text.ToString = "") And Not chkAnon.Checked Then
            MsgBox("You must supply a logon user name.", MsgBoxStyle.Critical, "quadeTro Network Monitor")
            TabControl1.SelectedIndex = curtab
            txtFTPLogonID.Focus()

            Return False
        End If

        strVal = Trim(txtFTPPort.Text)
        gblReturn = False
        ' The lower bound here is 0, not 1, so "0" passes the range test and goes on to Aj_969.
        If (Val(strVal) < 0) Or (Val(strVal) > 32767) Then
            gblReturn = True
        Else
            If Not RegTools.IsValidChars(strVal) Then gblReturn = True
        End If
        If gblReturn Then
            MsgBox("The port number must be numeric, and a valid value (1-32767)." & _
                    vbCrLf & "Please enter a numeric port number from 1-32767 and try again.", MsgBoxStyle.Critical, "quadeTro Network Monitor")
            TabControl1.SelectedIndex = curtab
            txtFTPPort.Focus()

            Return False
        End If

        EditFTPTab = True
    End Function

    ''' <summary>
    ''' HTTP needs the logon and password together or neither. The port may have at most 5
    ''' characters and must fall in 0 to 32767, and the maximum return code must fall in 200 to 599:
    ''' "404" passes, "100" fails.
    ''' </summary>
    Private Function EditHTTPTab(ByVal curtab As Integer) As Boolean
        Dim strVal As String
        Dim gblReturn As Boolean
        'user names and passwords may be blank
        Const LEN_CONST As Integer = 5

        'If PW is filled in, make sure LID is too
        If Trim(txtHTTPLogonID.Text.ToString) = "" And Not (Trim(txtHTTPPassword.Text.ToString) = "") Then

            MsgBox("You entered a password without a logonid." & _
            vbCrLf & "Please enter a logon id and try again.", MsgBoxStyle.Critical, "quadeTro Network Monitor")
            TabControl1.SelectedIndex = curtab
            txtHTTPLogonID.Focus()

            Return False
        Else
            If Not (Trim(txtHTTPLogonID.Text.ToString) = "") And Trim(txtHTTPPassword.Text.ToString) = "" Then
                MsgBox("You must supply a password when a logonid is provided." & _
                vbCrLf & "Please enter a password and try again.", MsgBoxStyle.Critical, "quadeTro Network Monitor")
                TabControl1.SelectedIndex = curtab
                txtHTTPPassword.Focus()

                Return False
            End If
        End If

        'Port range
        strVal = Trim(txtHTTPPort.Text)
        gblReturn = False
        If Len(strVal) > LEN_CONST Then
            gblReturn = True
        Else
            If (Val(strVal) < 0) Or (Val(strVal) > 32767) Then
                gblReturn = True
            Else
                If Not RegTools.IsValidChars(strVal) Then gblReturn = True
            End If
        End If
        If gblReturn Then
            MsgBox("The port number must be numeric, and a valid value (1-32767)." & _
                   vbCrLf & "Please enter a numeric port number from 1-32767 and try again.", MsgBoxStyle.Critical, "quadeTro Network Monitor")
            TabControl1.SelectedIndex = curtab
            txtHTTPPort.Focus()

            Return False
        End If

        ' gblReturn is still False at this point, because the port branch returns as soon as it is
        ' True.
        strVal = Trim(txtHTTPMaxReturn.Text)
        If (Val(strVal) < 200) Or (Val(strVal) > 599) Then
            gblReturn = True
        Else
            If Not RegTools.IsValidChars(strVal) Then gblReturn = True
        End If
        If gblReturn Then
            MsgBox("The maximum return code number must be a valid HTTP return code, and numeric, ie. (200-599)." & _
                   vbCrLf & "Please enter a valid HTTP return code.", MsgBoxStyle.Critical, "quadeTro Network Monitor")
            TabControl1.SelectedIndex = curtab
            txtHTTPMaxReturn.Focus()

            Return False
        End If

        EditHTTPTab = True

    End Function

    ''' <summary>
    ''' Always succeeds; no schedule fields are checked.
    ''' </summary>
    Private Function EditScheduleTab() As Boolean

        EditScheduleTab = False

        EditScheduleTab = True

    End Function

    ''' <summary>
    ''' Warns rather than blocks. Each condition asks the user through Aj_1953, and the save
    ''' continues if they answer Ok. Only the first matching condition is asked, in this order: no
    ''' contacts at all, some contact with nothing ticked, then no contact with either email column
    ''' ticked.
    ''' </summary>
    Private Function EditNotifyTab() As Boolean
        Dim strMsg As String
        Dim pTab As Integer
        Dim exists As Boolean
        Dim bNotify As Boolean
        Const gblCurrentTab As Integer = 3
        Dim lvItem As New ListViewItem
        Dim i_Notify As Boolean
        Dim noAddr As Boolean

        EditNotifyTab = False
        exists = False
        noAddr = False
        i_Notify = False

        For Each lvItem In lvNotify.Items
            ' CInt throws if a Tag is not numeric; strMsg is overwritten before it is shown.
            strMsg = CStr(CInt(lvItem.Tag.ToString))
            exists = True
            bNotify = False
            For pTab = NCOL_FIRST To NCOL_LAST
                Select Case pTab
                    Case COL_HOME
                        If lvItem.SubItems(pTab).Text.ToString = RegTools.USEER_CHECK Then
                            bNotify = True
                        End If

                    Case COL_EMAIL1
                        If lvItem.SubItems(pTab).Text.ToString = RegTools.USEER_CHECK Then
                            bNotify = True
                            noAddr = True
                        End If

                    Case COL_WORK
                        If lvItem.SubItems(pTab).Text.ToString = RegTools.USEER_CHECK Then
                            bNotify = True
                        End If

                    Case COL_CELL
                        If lvItem.SubItems(pTab).Text.ToString = RegTools.USEER_CHECK Then
                            bNotify = True
                        End If

                    Case COL_PAGER1
                        If lvItem.SubItems(pTab).Text.ToString = RegTools.USEER_CHECK Then
                            bNotify = True
                        End If

                    Case COL_PAGER2
                        If lvItem.SubItems(pTab).Text.ToString = RegTools.USEER_CHECK Then
                            bNotify = True
                        End If

                    Case COL_PAGER3
                        If lvItem.SubItems(pTab).Text.ToString = RegTools.USEER_CHECK Then
                            bNotify = True
                        End If

                    Case COL_EMAIL2
                        If lvItem.SubItems(pTab).Text.ToString = RegTools.USEER_CHECK Then
                            bNotify = True
                            noAddr = True
                        End If

                End Select
            Next
            If Not bNotify Then
                i_Notify = True
            End If
        Next


        ' Starting at Ok means the result is True when no prompt is shown.
        pTab = MsgBoxResult.Ok
        If Not exists Then
            strMsg = "No contacts selected!" & vbCrLf
            strMsg = strMsg & "Please select a contact to be notified." & vbCrLf
            strMsg = strMsg & "Would you like to try and save your changes anyway?"
            pTab = Aj_1921.Aj_1953(strMsg, RegTools.PutMsgTypes.gblCancelOk, 0)
        ElseIf i_Notify Then
            strMsg = "Not all contacts have been granted access to receive notification." & vbCrLf
            strMsg = strMsg & "Please select a contacts you wish to be notified." & vbCrLf
            strMsg = strMsg & "Would you like to try and save your changes anyway?"
            pTab = Aj_1921.Aj_1953(strMsg, RegTools.PutMsgTypes.gblCancelOk, 0)
        ElseIf Not noAddr Then
            strMsg = "You are using Email notifications, but have no email address assigned to your contact." & vbCrLf
            strMsg = strMsg & "Please select a contact to be notified." & vbCrLf
            strMsg = strMsg & "Would you like to try and save your changes anyway?"
            pTab = Aj_1921.Aj_1953(strMsg, RegTools.PutMsgTypes.gblCancelOk, 0)
        End If
        If pTab = MsgBoxResult.Ok Then
            EditNotifyTab = True
        Else
            ' Cancel switches to the Notifications tab, index 3.
            TabControl1.SelectedIndex = gblCurrentTab
            EditNotifyTab = False
        End If

    End Function

    ''' <summary>
    ''' Refills cmbSchedule with every schedule name in name order. Sorted is turned off because the
    ''' query already orders the names, and the list is cleared so a reload after adding a schedule
    ''' gives no duplicates.
    ''' </summary>
    Private Function LoadSchedules() As Boolean
        Dim cn As New OleDb.OleDbConnection
        Dim cmdReq As New OleDb.OleDbCommand
        Dim reader As OleDb.OleDbDataReader
        Dim i As Integer

        ' Open the database
        RegTools.OpenDB(cn)

        cmdReq.CommandText = "Select SchedulesPK AS nID, SchedName AS cName From Schedules Order By SchedName"
        cmdReq.Connection = cn
        ' Aj_714.Aj_886 has to leave cn open; ExecuteReader throws on a closed connection.
        reader = cmdReq.ExecuteReader()

        cmbSchedule.BeginUpdate()
        cmbSchedule.Sorted = False
        cmbSchedule.Items.Clear()
        Do While reader.Read()
            i = cmbSchedule.Items.Add(reader.Item("cName"))
        Loop
        cmbSchedule.EndUpdate()

        reader.Close()

        RegTools.CloseDB(cn)

    End Function

    ''' <summary>
    ''' Opens the schedule editor and selects the new schedule, if one appears. The row count is
    ''' taken before the dialog; after the reload, the row returned by the stored query is selected
    ''' only if its ScheduleID exceeds that count. For example, with 4 schedules before and a
    ''' returned row with ID 5, that row is selected.
    ''' </summary>
    Private Sub cmdCustomSchedule_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCustomSchedule.Click

        Dim cn As New OleDb.OleDbConnection
        Dim cmdReq As New OleDb.OleDbCommand
        Dim reader As OleDb.OleDbDataReader
        Dim frmSchedule As ScheduleBuilder
        Dim CurrentItemCount As Integer

        ' Open the database
        RegTools.OpenDB(cn)

        'Make sure that we're selecting a new item, and determine this by
        'counting the number of items currently in the list
        cmdReq.CommandText = "Select Count(*) From Schedules"
        cmdReq.Connection = cn
        ' The connection stays open while the modal dialog runs and is reused for the query
        ' afterwards.
        CurrentItemCount = CType(cmdReq.ExecuteScalar(), Integer)

        frmSchedule = New ScheduleBuilder
        frmSchedule.ShowDialog(Me)

        'Select the newly added schedule, if any

        Call LoadSchedules()
        cmdReq.CommandText = aj_44.aj_227("aj_2758")
        cmdReq.Connection = cn
        reader = cmdReq.ExecuteReader()
        If reader.Read Then
            If reader.Item("ScheduleID") > CurrentItemCount Then
                CurrentItemCount = cmbSchedule.FindString(reader.Item("cName").ToString)
                cmbSchedule.SelectedIndex = CurrentItemCount
            End If
        End If

        reader.Close()

        RegTools.CloseDB(cn)

    End Sub

    ''' <summary>
    ''' Returns the schedule name for an ID, or an empty string when no row matches; the numeric ID
    ''' is joined into the SQL text.
    ''' </summary>
    Private Function GetScheduleName(ByVal rID As Integer) As String
        Dim cn As New OleDb.OleDbConnection
        Dim cmdReq As New OleDb.OleDbCommand
        Dim reader As OleDb.OleDbDataReader
        Dim name As String

        ' Open the database
        RegTools.OpenDB(cn)

        cmdReq.CommandText = "Select SchedulesPK AS nID, SchedName AS cName From Schedules Where SchedulesPK = " & CStr(rID)
        cmdReq.Connection = cn
        reader = cmdReq.ExecuteReader()
        If reader.Read Then
            name = reader.Item("cName").ToString
        Else
            name = ""
        End If

        reader.Close()

        RegTools.CloseDB(cn)

        Return name

    End Function

    ''' <summary>
    ''' Returns 0 for a blank name or when no row matches. OleDb binds ? by position, so the
    ''' parameter name only labels it.
    ''' </summary>
    Private Function GetScheduleID(ByVal szName As String) As Integer
        Dim cn As New OleDb.OleDbConnection
        Dim cmdReq As New OleDb.OleDbCommand
        Dim reader As OleDb.OleDbDataReader
        Dim rId As Integer

        If Trim(szName) = "" Then
            Return 0
        End If

        ' Open the database
        RegTools.OpenDB(cn)

        cmdReq.CommandText = "Select SchedulesPK AS nID From Schedules Where SchedName = ?"
        cmdReq.Parameters.AddWithValue("cName", szName)
        cmdReq.Connection = cn
        reader = cmdReq.ExecuteReader()
        If reader.Read Then
            rId = CInt(reader.Item("nID").ToString())
        Else
            rId = 0
        End If

        reader.Close()

        RegTools.CloseDB(cn)

        Return rId

    End Function

    ''' <summary>
    ''' Swaps the visible panel to match the newly chosen protocol.
    ''' </summary>
    Private Sub cmbProtocol_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbProtocol.SelectedIndexChanged
        SetupParameterPage()
        bDataChanged = True
    End Sub

    ''' <summary>
    ''' Stretches every child of tabParm to fill the page, hides it and removes its border, then
    ''' shows the one panel for the current protocol. HTTP and HTTPS share pnlHTTP, and unmatched
    ''' text shows pnlDefault. Every child of tabParm must be a Panel, because the loop variable is
    ''' typed Panel.
    ''' </summary>
    Private Sub SetupParameterPage()
        Dim tmp As TabPage
        Dim ctl As Panel

        For Each tmp In TabControl1.TabPages
            If tmp.Name = "tabParm" Then
                Exit For
            End If
        Next

        For Each ctl In tmp.Controls
            ctl.Top = 5
            ctl.Left = 5
            ' For example, the 560 by 174 tab page gives each panel 550 by 164 at offset 5,5.
            ctl.Height = tmp.Height - 10
            ctl.Width = tmp.Width - 10
            ctl.Visible = False
            ctl.BorderStyle = BorderStyle.None
        Next

        Select Case cmbProtocol.Text
            Case "Ping"
                pnlPing.Visible = True

            Case "SMTP"
                pnlSMTP.Visible = True
            Case "POP3"
                pnlPOP3.Visible = True
            Case "FTP"
                pnlFTP.Visible = True

            Case "HTTP"
                pnlHTTP.Visible = True

            Case "HTTPS"
                pnlHTTP.Visible = True
            Case Else
                ' select case exists just to make sure you are filling in the correct paramter fields
                pnlDefault.Visible = True  'Not picked up by case, so display must be created for them here
        End Select
    End Sub

    ''' <summary>
    ''' Runs a one-off test from the current fields without saving. ValidateGeneral copies the
    ''' common settings into an Aj_1993 holder, the protocol's Validate function checks and copies
    ''' its own fields, and the matching do function builds the test object and hands it to RunTest.
    ''' nt is declared Object, so its members are bound late.
    ''' </summary>
    Private Sub cmdTest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdTest.Click
        Dim nt As Object

        ' start by Validating the general tab
        ' Do a stock validation, set up the common elements
        nt = New clsTestData
        If Not ValidateGeneral(nt) Then Exit Sub


        Select Case cmbProtocol.Text
            Case "Ping"
                If Not ValidatePing(nt) Then Exit Sub
                doPing(nt)

            Case "SMTP"
                If Not ValidateSMTP(nt) Then Exit Sub
                doSMTP(nt)
            Case "POP3"
                If Not ValidatePOP3(nt) Then Exit Sub
                doPOP3(nt)
            Case "FTP"
                If Not ValidateFTP(nt) Then Exit Sub
                doFTP(nt)
            Case "HTTP"
                If Not ValidateHTTP(nt) Then Exit Sub
                doHTTP(nt)
            Case "HTTPS"
                ' HTTPS reuses ValidateHTTP, so it copies the same fields as HTTP.
                If Not ValidateHTTP(nt) Then Exit Sub
                'HTTP Secure
                doHTTPS(nt)
        End Select

    End Sub

    ''' <summary>
    ''' Checks only that the server and protocol are not empty, then copies them and the timeout
    ''' into nt. No return type is declared, so the result is an Object.
    ''' </summary>
    Private Function ValidateGeneral(ByVal nt As clsTestData)
        If cmbServer.Text = "" Then
            MsgBox("You must enter a valid server before testing.", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "quadeTro Network Monitor")
            Return False
        End If

        If cmbProtocol.Text = "" Then
            MsgBox("You must enter a valid protocol before testing.", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, _
                       "quadeTro Network Monitor")
            Return False
        End If
        nt.Server = cmbServer.Text
        nt.Protocol = cmbProtocol.Text
        nt.TimeOut = numTimeOut.Value
        Return True
    End Function

    Private Function ValidatePing(ByVal nT As clsTestData) As Boolean
        Return True
    End Function

    ''' <summary>
    ''' The timeout becomes MaxWaitTime through CInt; 0 is possible because numTimeOut's minimum is
    ''' 0.
    ''' </summary>
    Private Function doPing(ByVal nT As clsTestData)
        Dim pT As Aj_2213
        Dim iDummy As Integer = 0

        pT = New Aj_2213(iDummy)
        pT.Server = nT.Server
        pT.MaxWaitTime = CInt(nT.TimeOut)
        RunTest(pT)
    End Function

    Private Function ValidateSMTP(ByVal nT As clsTestData) As Boolean
        ' Reuses the save-time check, so Test and Save accept the same SMTP fields.
        If Not EditParameterTab() Then
            Return False
        End If
        'SMTP is successful, fill in the other data for the test start here
        nT.fld1 = txtSMTPLogonID.Text
        nT.fld2 = txtSMTPPassword.Text
        nT.fld3 = txtSMTPPort.Text
        nT.fld4 = txtSMTPToAddress.Text
        nT.fld26 = txtSMTPMsg.Text
        Return True
    End Function

    Private Function doSMTP(ByVal nT As clsTestData)
        Dim pT As Aj_3086
        Dim iDummy As Integer = 0

        pT = New Aj_3086(iDummy)
        pT.Server = nT.Server
        pT.MaxWaitTime = CInt(nT.TimeOut)
        pT.LogonID = nT.fld1
        pT.Password = nT.fld2
        ' Val turns the port text into a number, so "25" gives 25; validation has already bounded
        ' it.
        pT.Port = CInt(Val(nT.fld3))
        pT.ToAddress = nT.fld4
        pT.MsgText = nT.fld26
        RunTest(pT)
    End Function

    Private Function ValidatePOP3(ByVal nT As clsTestData) As Boolean
        If Not EditParameterTab() Then
            Return False
        End If
        'POP3 is successful, fill in the other data for the test start here
        nT.fld1 = txtPOP3LogonID.Text
        nT.fld2 = txtPOP3Password.Text
        nT.fld3 = txtPOP3Port.Text
        Return True
    End Function

    Private Function doPOP3(ByVal nT As clsTestData)
        Dim pT As Aj_2229
        Dim iDummy As Integer = 0

        pT = New Aj_2229(iDummy)
        pT.Server = nT.Server
        pT.MaxWaitTime = CInt(nT.TimeOut)
        pT.LogonID = nT.fld1
        pT.Password = nT.fld2
        pT.Port = CInt(Val(nT.fld3))
        RunTest(pT)
    End Function
    Private Function ValidateFTP(ByVal nT As clsTestData) As Boolean
        If Not EditParameterTab() Then
            Return False
        End If
        'FTP is successful, fill in the other data for the test start here
        nT.fld1 = txtFTPLogonID.Text
        nT.fld2 = txtFTPPassword.Text
        nT.fld3 = txtFTPPort.Text
        ' Uses the same firewall mapping as lclUpdate: NODEFINED becomes "-1".
        If cmbFTPFirewall.Text.Trim = RegTools.NODEFINED Then
            nT.fld4 = "-1"
        Else
            nT.fld4 = CStr(p.Aj_325(cmbFTPFirewall.Text))
        End If
        'Store the status of the Anon FTP.... Did they select it with the chkAnon control?
        nT.fld5 = CStr(chkAnon.Checked)
        Return True
    End Function

    Private Function doFTP(ByVal nT As clsTestData)
        Dim pT As Aj_1319
        Dim iDummy As Integer = 0

        pT = New Aj_1319(iDummy)
        pT.Server = nT.Server
        pT.MaxWaitTime = CInt(nT.TimeOut)
        pT.LogonID = nT.fld1
        pT.Password = nT.fld2
        pT.Port = CInt(Val(nT.fld3))
        pT.ProxyID = CInt(nT.fld4)

        ' fld5 holds "True" or "False" from CStr. When it is True, the typed credentials are
        ' replaced by Aj_714.CANONLOG and the configured anonymous password.
        If CBool(nT.fld5.Trim) Then
            pT.LogonID = RegTools.CANONLOG
            pT.Password = RegTools.g.FTPAnonPW
        End If

        RunTest(pT)
    End Function

    Private Function ValidateHTTP(ByVal nT As clsTestData) As Boolean
        If Not EditParameterTab() Then
            Return False
        End If
        nT.fld1 = txtHTTPLogonID.Text
        nT.fld2 = txtHTTPPassword.Text
        nT.fld3 = txtHTTPPort.Text
        nT.fld4 = txtHTTPPage.Text
        nT.fld5 = txtHTTPMaxReturn.Text
        ' The proxy name goes straight to p.Aj_325, NODEFINED included.
        nT.fld6 = CStr(p.Aj_325(cmbProxyName.Text))
        Return True
    End Function

    Private Function doHTTP(ByVal nT As clsTestData)
        Dim pT As Aj_1496
        Dim iDummy As Integer = 0

        pT = New Aj_1496(iDummy)
        pT.Server = nT.Server
        pT.MaxWaitTime = CInt(nT.TimeOut)
        pT.LogonID = nT.fld1
        pT.Password = nT.fld2
        pT.Port = CInt(Val(nT.fld3))
        pT.WebPage = nT.fld4
        ' MaxReturnCode receives the raw text; ValidateHTTP has already limited it to 200 to 599.
        pT.MaxReturnCode = nT.fld5
        pT.ProxyID = CInt(nT.fld6)
        RunTest(pT)
        'END OF HTTP TEST
    End Function


    Private Function ValidateHTTPS(ByVal nT As clsTestData) As Boolean
        If Not EditParameterTab() Then
            Return False
        End If

        'HTTPS is successful, fill in the other data for the test start here
        nT.fld1 = txtHTTPLogonID.Text
        nT.fld2 = txtHTTPPassword.Text
        nT.fld3 = txtHTTPPort.Text
        nT.fld4 = txtHTTPPage.Text
        nT.fld5 = txtHTTPMaxReturn.Text
        nT.fld6 = CStr(p.Aj_325(cmbProxyName.Text))
        Return True
    End Function

    Private Function doHTTPS(ByVal nT As clsTestData)
        Dim pT As Aj_1568
        Dim iT As Integer = 0

        ' Built with the Secure connection type, the one thing that sets it apart from doHTTP.
        pT = New Aj_1568(iT, Aj_1568.ConnectionTypeEnum.Secure)
        pT.Server = nT.Server

        pT.MaxWaitTime = CInt(nT.TimeOut)
        pT.LogonID = nT.fld1
        pT.Password = nT.fld2
        pT.Port = CInt(Val(nT.fld3))
        pT.WebPage = nT.fld4
        pT.MaxReturnCode = nT.fld5
        pT.ProxyID = CInt(nT.fld6)
        RunTest(pT)
        'END OF HTTPS TEST
    End Function

    ''' <summary>
    ''' Runs a test object and lists its messages. Verbose is set and the Log handler attached, and
    ''' mBox is fetched, all before Aj_1335 starts, so DisplayLog has a target for the first
    ''' message. It returns True whatever the outcome; success or failure is written only to mBox.
    ''' </summary>
    Private Function RunTest(ByVal tEx As IServerQuery) As Boolean

        tEx.Verbose = True
        AddHandler tEx.Log, AddressOf DisplayLog
        mBox = Aj_1921.Aj_1941()

        Cursor = Cursors.WaitCursor
        ' Runs inside the click handler on the form's thread, so the form does not respond until
        ' it returns; the wait cursor shows in the meantime.
        If tEx.Execute() Then
            mBox.Items.Add("TEST SUCCESSFUL")
        Else
            mBox.Items.Add("TEST FAILED")
        End If

        Cursor = Cursors.Default
        mBox.Tag = "Done"
        Return True
    End Function

    ''' <summary>
    ''' Refresh repaints the list after each line, because the running test holds up the message
    ''' loop until it finishes.
    ''' </summary>
    Private Sub DisplayLog(ByVal sender As Object, ByVal e As Aj_1618)
        mBox.Items.Add(e.Msg)
        mBox.Refresh()
    End Sub

    ''' <summary>
    ''' With unsaved changes, asks through Aj_1953. Yes saves and cancels the close if the save
    ''' fails, No closes without saving, and Cancel keeps the form open and skips the Epilogue call.
    ''' </summary>
    Private Sub ResCheck_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim Answer As MsgBoxResult

        ' There are Changes
        If bDataChanged Then
            Answer = Aj_1921.Aj_1953(RegTools.CLOSE_WINDOW_SAVE_CHANGES, RegTools.PutMsgTypes.gblCancelOk, 3)

            Select Case Answer
                Case MsgBoxResult.Yes
                    If Not lclUpdate() Then
                        e.Cancel = True
                        Exit Sub
                    End If
                Case MsgBoxResult.No
                Case MsgBoxResult.Cancel
                    e.Cancel = True
                    Exit Sub
            End Select
        End If

        Aj_1921.Epilogue(Me)

    End Sub
    ''' <summary>
    ''' Shared TextChanged handler, attached in Load to the text boxes and the server combo.
    ''' </summary>
    Private Sub TxtChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        bDataChanged = True
    End Sub
    Private Sub cmbServer_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbServer.SelectedIndexChanged
        bDataChanged = True
    End Sub
    Private Sub numTimeOut_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles numTimeOut.ValueChanged
        bDataChanged = True
    End Sub
    Private Sub numAttempts_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles numAttempts.ValueChanged
        bDataChanged = True
    End Sub
    Private Sub cmbProxyName_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbProxyName.SelectedIndexChanged
        bDataChanged = True
    End Sub
    Private Sub dtStartDate_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtStartDate.ValueChanged
        bDataChanged = True
    End Sub
    Private Sub dtEndDate_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtEndDate.ValueChanged
        bDataChanged = True
    End Sub
    Private Sub cmbSchedule_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbSchedule.SelectedIndexChanged
        bDataChanged = True
    End Sub
    Private Sub numRepeat_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles numRepeat.ValueChanged
        bDataChanged = True
    End Sub

    Private Sub cmbFTPFirewall_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbFTPFirewall.SelectedIndexChanged
        bDataChanged = True
    End Sub

    ''' <summary>
    ''' Anonymous FTP disables the logon and password boxes. Their text is kept and still saved by
    ''' lclUpdate, but doFTP replaces it while fld5 is True.
    ''' </summary>
    Private Sub chkAnon_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAnon.CheckedChanged
        bDataChanged = True
        txtFTPLogonID.Enabled = Not chkAnon.Checked
        txtFTPPassword.Enabled = Not chkAnon.Checked

    End Sub
End Class
