Option Explicit On
Imports System.ComponentModel

''' <summary>
''' Edits application settings on four tabs: values are loaded from a ConfigInfo object in
''' Options_Load and written back by UpdateData once ValidateData passes. Two dirty flags divide the
''' work. bDataChanged covers the general, email and time-server controls, while bProxyDataChanged
''' covers the proxy detail fields, which cmdSaveProxy saves separately into a ProxyInfo record.
''' Apply saves a pending proxy first and then validates and saves the rest; Save runs Apply and
''' closes only when both flags are clear, and Closing offers the same save. The proxy names are
''' mirrored in the time-proxy combo, so adding, renaming or deleting a proxy updates both lists.
''' </summary>
Public Class Options

    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Tab indexes passed to FlagMsg so the tab holding a bad field is selected; they match the
    ''' order in which the designer adds tabs to TabControl1 (General, Proxies, Email/Paging, Time
    ''' Servers).
    ''' </summary>
    Const PNL_GENERAL As Short = 0
    Const PNL_PROXIES As Short = 1
    Const PNL_EMAIL As Short = 2

    ''' <summary>
    ''' Configuration object filled into the controls in Options_Load and written from them in
    ''' UpdateData; a new one is created on each Load.
    ''' </summary>
    Private c As Aj_619
    ''' <summary>
    ''' Current proxy record, replaced with a fresh ProxyInfo on every proxy selection and before a
    ''' new proxy is saved; cmdSaveProxy reads its Name before overwriting it to handle renames.
    ''' </summary>
    Private p As Aj_378
    ''' <summary>
    ''' Used only in Options_Load, to fill both time-server combo lists.
    ''' </summary>
    Private t As TimeServerInfo
    ''' <summary>
    ''' True until Options_Load finishes, so cmdNewProxy_Click can skip its save prompt when Load
    ''' calls it for an empty proxy list.
    ''' </summary>
    Private bStarting As Boolean = True
    ''' <summary>
    ''' Set by New; it makes cmdSaveProxy add rather than update, blocks Delete, and is cleared only
    ''' after a new proxy has saved successfully.
    ''' </summary>
    Private bNewProxy As Boolean = False
    ''' <summary>
    ''' Save, Closing and New read these flags to decide whether to prompt or close;
    ''' bProxyDataChanged belongs to cmdSaveProxy and bDataChanged to UpdateData.
    ''' </summary>
    Private bProxyDataChanged As Boolean
    Private bDataChanged As Boolean

    'Default constructor - called by .NET
    Public Sub New()

        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Scroll fires only for user moves, so the value set in Options_Load does not reach this
    ''' handler; the label shows the value in seconds, within the designer range of 30 to 300.
    ''' </summary>
    Private Sub tbTimeOut_Scroll(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbTimeOut.Scroll
        lblTimeOut.Text = tbTimeOut.Value.ToString & " seconds"
        bDataChanged = True

    End Sub

    ''' <summary>
    ''' Fills every control from the stored configuration and wires the TextChanged dirty handlers
    ''' only after the values are in place. The flags are cleared and bStarting dropped at the end
    ''' because CheckedChanged, SelectedIndexChanged and ValueChanged handlers fire while the
    ''' controls are being filled.
    ''' </summary>
    Private Sub Options_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Paired with Epilogue(Me) in Options_Closing.
        Prologue(Me)

        'Create class objects
        c = New Aj_619
        t = New TimeServerInfo
        p = New Aj_378

        'If not win2k/winNT then disable cdo
        If g.osPlatform <> PlatformID.Win32NT Then
            ' On any platform other than Win32NT the CDOSYS option stays disabled.
            chkCDO.Enabled = False

        End If

        'Set Option values
        'General page
        txtDefTimeOut.Text = c.DefTimeOut.ToString
        ' These MaxLength values replace the designer ones; txtMaxLog drops from 4 to 3
        ' characters, so at most 999 can be typed, and ValidateData then caps it at 400.
        txtDefTimeOut.MaxLength = 5
        txtLogSize.Text = c.LogLength.ToString
        txtLogSize.MaxLength = 3
        txtMaxLog.Text = c.MaxLogLength.ToString
        txtMaxLog.MaxLength = 3
        txtanonPW.Text = c.FTPAnonPW
        txtanonPW.MaxLength = 255
        ' The checkbox is hidden in the designer, but its value is still loaded here and saved in
        ' UpdateData.
        chkDispDateUTC.Checked = c.DateDispUTC

        'Proxy page
        LoadProxies()

        'Email page
        txtServer.Text = c.emServer.ToString
        txtServer.MaxLength = 50
        txtReturnAddr.Text = c.emAddr.ToString
        txtReturnAddr.MaxLength = 50
        ' When these values differ from unchecked, chkCDO_CheckedChanged and
        ' chkLogon_CheckedChanged run and enable or disable the dependent SMTP fields.
        chkCDO.Checked = c.emUseCDO
        chkLogon.Checked = c.emUseLogon
        txtSMTPAccount.Text = c.emAccount.ToString
        txtSMTPAccount.MaxLength = 50
        txtSMTPPassword.Text = c.emPassword.ToString
        txtSMTPPassword.MaxLength = 50
        chkSPA.Checked = c.emUseSPA
        txtSMTPPort.Text = c.emPort.ToString
        txtSMTPPort.MaxLength = 5
        chkSecure.Checked = c.emSecure
        ' The stored timeout must lie within the TrackBar's 30 to 300 range, or setting Value
        ' raises an exception.
        tbTimeOut.Value = c.emTimeOut
        lblTimeOut.Text = tbTimeOut.Value.ToString & " seconds"

        'Time Servers
        t.FillList(cmbTimeServer1.Items)
        ' Text is set after the list is filled, so a stored server that is not in the list still
        ' shows as typed text.
        cmbTimeServer1.Text = c.TimeServer1
        t.FillList(cmbTimeServer2.Items)
        cmbTimeServer2.Text = c.TimeServer2
        ' The spinner accepts 1 to 168, so a stored frequency outside that range raises an
        ' exception here.
        spinSyncfreq.Value = CType(c.TimeSyncFreq, Decimal)

        ' Selecting index 0 raises cmbProxyName_SelectedIndexChanged, which loads that proxy's
        ' fields; with no proxies the form starts in new-proxy mode instead, and the still-True
        ' bStarting suppresses the save prompt.
        If (cmbProxyName.Items.Count > 0) Then
            cmbProxyName.Text = cmbProxyName.Items(0).ToString()
            cmbProxyName.SelectedIndex = 0

        Else
            cmdNewProxy_Click(cmbProxyName, New System.EventArgs())

        End If


        cmbTimeProxy.Text = "<no proxy>"

        ' A TSProxy of zero leaves "<no proxy>" showing; otherwise the name is shown only when the
        ' fetch reports success through tp.Status. It is fetched into its own object, so p keeps
        ' the proxy shown on the proxy tab.
        If c.TSProxy <> 0 Then
            Dim tp As New Aj_378
            tp.Aj_309(c.TSProxy)

            If tp.Status Then
                cmbTimeProxy.Text = tp.Name

            End If

        End If


        Dim szLink As String
        szLink = g.WebSite & "/tips.htm"
        LinkLabel1.Text = szLink
        ' The link covers the whole text and carries the address as LinkData, which
        ' LinkLabel1_LinkClicked opens.
        LinkLabel1.Links.Add(0, Len(szLink), szLink)

        'Setup change dlg handlers
        AddHandler txtDefTimeOut.TextChanged, AddressOf TxtChanged
        AddHandler txtLogSize.TextChanged, AddressOf TxtChanged
        AddHandler txtMaxLog.TextChanged, AddressOf TxtChanged
        AddHandler txtanonPW.TextChanged, AddressOf TxtChanged
        AddHandler txtServer.TextChanged, AddressOf TxtChanged
        AddHandler txtReturnAddr.TextChanged, AddressOf TxtChanged
        AddHandler txtSMTPAccount.TextChanged, AddressOf TxtChanged
        AddHandler txtSMTPPassword.TextChanged, AddressOf TxtChanged
        AddHandler txtSMTPPort.TextChanged, AddressOf TxtChanged


        ' Proxy detail fields feed their own flag so that a proxy can be saved on its own; typing
        ' in cmbProxyName is not tracked by either handler.
        AddHandler txtProxy.TextChanged, AddressOf ProxyTxtChanged
        AddHandler txtProxyPort.TextChanged, AddressOf ProxyTxtChanged
        AddHandler txtLogon.TextChanged, AddressOf ProxyTxtChanged
        AddHandler txtProxyPassword.TextChanged, AddressOf ProxyTxtChanged
        AddHandler txtLoginScript.TextChanged, AddressOf ProxyTxtChanged


        'Clear modified flags
        bDataChanged = False
        bProxyDataChanged = False

        'Initial property setup complete
        bStarting = False

        'Put mouse pointer back to default
        Cursor.Current = Cursors.Default

    End Sub

    ''' <summary>
    ''' Runs for Cancel, for Save and for the window's close box. With unsaved changes, Yes goes
    ''' through cmdApply_Click and keeps the form open if either flag is still set after validation
    ''' or saving; Cancel returns before Epilogue and leaves the form open.
    ''' </summary>
    Private Sub Options_Closing(ByVal sender As Object, ByVal e As CancelEventArgs) Handles MyBase.Closing

        If bDataChanged Or bProxyDataChanged Then
            Select Case Aj_1953("Close and save Options?", PutMsgTypes.gblCancelOk, MsgBoxStyle.YesNoCancel)

                Case MsgBoxResult.Yes
                    'Try to save any pending changes
                    cmdApply_Click(sender, e)

                    'If still modified then cancel
                    If bDataChanged Or bProxyDataChanged Then
                        e.Cancel = True

                    End If

                Case MsgBoxResult.No
                    'Normal close

                Case MsgBoxResult.Cancel
                    'No action - user wants to continue edit
                    e.Cancel = True
                    Exit Sub

            End Select

        End If

        ' Reached on the No and Yes paths, the latter even when e.Cancel was set; only the Cancel
        ' answer returns before it.
        Epilogue(Me)

    End Sub

    ''' <summary>
    ''' Blanks the proxy detail fields and fills both proxy combos from c.Proxies, trimming each
    ''' name. The time combo gets "&lt;no proxy&gt;" first, so it sits at index 0 there, while
    ''' cmbProxyName holds only real proxies. Neither list is cleared beforehand, and Options_Load
    ''' is the only caller.
    ''' </summary>
    Private Sub LoadProxies()

        'Clear other tab fields
        txtProxy.Text = g.DEFAULT_BLANK
        txtProxyPort.Text = g.DEFAULT_BLANK
        txtLogon.Text = g.DEFAULT_BLANK
        txtProxyPassword.Text = g.DEFAULT_BLANK
        txtLoginScript.Text = g.DEFAULT_BLANK

        'Add special case of no proxy
        cmbTimeProxy.Items.Add("<no proxy>")
        Dim Proxy As String
        For Each Proxy In c.Proxies

            'Include in combo box
            cmbProxyName.Items.Add(Proxy.Trim())
            cmbTimeProxy.Items.Add(Proxy.Trim())

        Next

        'Reset time proxy combo
        cmbTimeProxy.Text = "<no proxy>"


    End Sub

    ''' <summary>
    ''' A dirty proxy is saved first. If its validation fails, the general validation and save still
    ''' run afterwards, and bProxyDataChanged stays set, which keeps Save and Closing from closing
    ''' the form.
    ''' </summary>
    Private Sub cmdApply_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdApply.Click

        If bProxyDataChanged Then cmdSaveProxy()

        If ValidateData() Then
            UpdateData()
        End If


    End Sub

    ''' <summary>
    ''' Closes only when Apply has cleared both flags, so a validation or save failure leaves the
    ''' dialog open on the flagged field.
    ''' </summary>
    Private Sub cmdSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdSave.Click
        cmdApply_Click(sender, e)
        If Not bProxyDataChanged And Not bDataChanged Then Me.Close()

    End Sub

    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdCancel.Click

        Me.Close()

    End Sub

    ''' <summary>
    ''' Checks the general and email fields in order and stops at the first failure, after FlagMsg
    ''' has switched tabs and focused that field. Each number passes IsNumeric before Val, since Val
    ''' alone would read "12ab" as 12. The time-server fields are not checked.
    ''' </summary>
    Private Function ValidateData() As Boolean

        'Check general tab
        Dim cTab As Integer = PNL_GENERAL
        If Not ckNumeric(txtDefTimeOut, cTab) Then Return False
        Dim l As Long
        l = Val(txtDefTimeOut.Text.ToString)
        ' The value is in milliseconds: 500 and 30000 pass, while 499 and 30001 fail.
        If l < 500 Or l > 30000 Then
            FlagMsg(cTab, txtDefTimeOut, "Default timeout must be between 500 and 30000 milliseconds")
            Return False
        End If
        If Not ckNumeric(txtLogSize, cTab) Then Return False
        l = Val(txtLogSize.Text.ToString)
        If l < 0 Or l > 400 Then
            FlagMsg(cTab, txtLogSize, "Log truncate threshold must be between 0 and 400")
            Return False
        End If
        If Not ckNumeric(txtMaxLog, cTab) Then Return False
        l = Val(txtMaxLog.Text.ToString)
        ' The maximum may not fall below the truncate threshold: with a threshold of 100, a
        ' maximum of 80 fails and 100 passes; both values are capped at 400.
        If l < Val(txtLogSize.Text.ToString) Or l > 400 Then
            FlagMsg(cTab, txtMaxLog, "Maximum Log length must be less than 400 and greater than " & Math.Max(Val(txtLogSize.Text.ToString), 2) & ".")
            Return False
        End If


        'Check email tab
        cTab = PNL_EMAIL
        If Trim(txtServer.Text.ToString) = g.DEFAULT_BLANK Then
            FlagMsg(cTab, txtServer, "SMTP Server required")
            Return False
        End If


        If Trim(txtReturnAddr.Text.ToString) = g.DEFAULT_BLANK Then
            FlagMsg(cTab, txtReturnAddr, "Return email address required")
            Return False
        End If


        ' The account is required only when logon is checked; the password may always stay blank.
        If chkLogon.Checked Then
            If Trim(txtSMTPAccount.Text.ToString) = g.DEFAULT_BLANK Then
                FlagMsg(cTab, txtSMTPAccount, "SMTP Acount Required")
                Return False
            End If

        End If


        If Not ckNumeric(txtSMTPPort, cTab) Then Return False
        l = Val(txtSMTPPort.Text.ToString)
        ' For example, 25 passes, while 0 and 40000 fail.
        If l < 1 Or l > 32767 Then
            FlagMsg(cTab, txtSMTPPort, "SMTP Port must be between 1 and 32767" & vbCrLf & "Traditional SMTP port is 25")
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' Shared by both validators; inside this function the parameter c hides the configuration
    ''' field of the same name. IsNumeric rejects empty text, so a cleared field fails here.
    ''' </summary>
    Private Function ckNumeric(ByVal c As Control, ByVal cTab As Integer) As Boolean

        If IsNumeric(c.Text) Then
            Return True
        Else
            FlagMsg(cTab, c, "Enter or fix numeric values before saving")
            Return False
        End If

    End Function

    ''' <summary>
    ''' Copies every control into c and saves it. The numeric text boxes are assigned as strings and
    ''' depend on ValidateData having already proved them numeric. Only a successful c.Save clears
    ''' bDataChanged, so a failed save keeps Save and Closing from closing the form.
    ''' </summary>
    Private Function UpdateData() As Boolean


        'General tab
        c.DefTimeOut = txtDefTimeOut.Text
        c.LogLength = txtLogSize.Text
        c.MaxLogLength = txtMaxLog.Text
        c.DateDispUTC = chkDispDateUTC.Checked
        c.FTPAnonPW = txtanonPW.Text

        'Email tab
        c.emServer = txtServer.Text.ToString
        c.emAddr = txtReturnAddr.Text.ToString
        c.emUseCDO = chkCDO.Checked
        c.emUseLogon = chkLogon.Checked
        c.emAccount = txtSMTPAccount.Text.ToString
        c.emPassword = txtSMTPPassword.Text.ToString
        c.emUseSPA = chkSPA.Checked
        c.emPort = txtSMTPPort.Text
        c.emSecure = chkSecure.Checked
        c.emTimeOut = tbTimeOut.Value

        c.TimeServer1 = cmbTimeServer1.Text
        c.TimeServer2 = cmbTimeServer2.Text

        ' The spinner's range of 1 to 168 fits in a Short.
        c.TimeSyncFreq = CType(spinSyncfreq.Value, Short)

        ' Stored as the index FindIndex gives for the selected name; Options_Load passes this
        ' number back to p.Fetch.
        c.TSProxy = p.Aj_325(cmbTimeProxy.Text)

        'Data updated
        If c.Aj_327(1) Then
            bDataChanged = 0
            obnetoMainref.StatusBar1.Panels(0).Text = "Options updated"

            Return True
        Else
            Return False

        End If


    End Function

    ''' <summary>
    ''' Account, password and SPA follow the logon box; chkCDO_CheckedChanged also sets the account
    ''' and password, so their state depends on both boxes.
    ''' </summary>
    Private Sub chkLogon_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkLogon.CheckedChanged
        txtSMTPAccount.Enabled = chkLogon.Checked
        txtSMTPPassword.Enabled = chkLogon.Checked
        chkSPA.Enabled = chkLogon.Checked
        bDataChanged = True

    End Sub

    ''' <summary>
    ''' The tab is switched before the message and the focus call so that focus lands on a visible
    ''' control; iTab must be a TabControl1 index.
    ''' </summary>
    Private Sub FlagMsg(ByVal iTab As Integer, ByVal c As Control, ByVal szmsg As String)

        TabControl1.SelectedIndex = iTab
        Aj_1953(szmsg, PutMsgTypes.gblInfo, MsgBoxStyle.OkOnly)
        c.Focus()

    End Sub

    ''' <summary>
    ''' Loads the chosen proxy into the detail fields through a fresh ProxyInfo. A FindIndex result
    ''' of 0, a blank name or "&lt;no proxy&gt;" blanks and disables the fields instead of fetching.
    ''' </summary>
    Private Sub cmbProxyName_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbProxyName.SelectedIndexChanged

        'Get proxy name
        Dim szProxy As String = cmbProxyName.SelectedItem.ToString

        p = Nothing
        p = New Aj_378
        bNewProxy = False

        'Get proxy index
        Dim Index As Integer = p.Aj_325(szProxy)

        'If special case of no proxy chosen then show empty controls
        If szProxy = "<no proxy>" Or szProxy = g.DEFAULT_BLANK Or Index = 0 Then
            txtProxy.Text = g.DEFAULT_BLANK
            txtProxyPort.Text = g.DEFAULT_BLANK
            txtLogon.Text = g.DEFAULT_BLANK
            txtProxyPassword.Text = g.DEFAULT_BLANK
            txtLoginScript.Text = g.DEFAULT_BLANK
            FlagProxyFlds(False)
            bProxyDataChanged = False
            Exit Sub

        End If

        'Get proxy class object
        p.Aj_309(Index)


        'Populate text boxes with proxy class object values
        txtProxy.Text = p.Addr
        txtProxyPort.Text = p.Port.ToString
        txtLogon.Text = p.Login
        txtProxyPassword.Text = p.Password
        txtLoginScript.Text = p.Script

        'Enable the proxy fields
        FlagProxyFlds(True)
        ' Filling the fields raised their TextChanged events; what was loaded is not an edit.
        bProxyDataChanged = False

    End Sub

    ''' <summary>
    ''' Unless called from Options_Load, this prompts to save a dirty proxy: Yes stops here if the
    ''' save failed, No discards the edits, and Cancel keeps editing. It then blanks the name and
    ''' detail fields and enables them for entry.
    ''' </summary>
    Private Sub cmdNewProxy_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdNewProxy.Click

        'Save any changes (unless this is the first new click during initilization - (clicked within the form load routine)
        If bProxyDataChanged And Not bStarting Then
            'Check if user changes any data
            Select Case Aj_1953("Save changes to current proxy before creating a new proxy?", PutMsgTypes.gblCancelOk, MsgBoxStyle.YesNoCancel)

                Case MsgBoxResult.Yes
                    cmdSaveProxy()

                    'If unable to save data then exit
                    If bProxyDataChanged Then
                        Exit Sub
                    End If


                Case MsgBoxResult.No
                    'do nothing


                Case MsgBoxResult.Cancel
                    'No action - user wants to continue edit
                    Exit Sub

            End Select

        End If


        'Set Proxy New Flag and Focus to the Name combo
        bNewProxy = True
        FlagProxyFlds(True)
        ' Only the displayed text is blanked; the list items stay, and cmdSaveProxy adds the new
        ' name when it saves.
        cmbProxyName.Text = g.DEFAULT_BLANK
        cmbProxyName.Focus()

        txtProxy.Text = g.DEFAULT_BLANK
        txtProxyPassword.Text = g.DEFAULT_BLANK
        txtProxyPort.Text = g.DEFAULT_BLANK
        txtLoginScript.Text = g.DEFAULT_BLANK
        txtLogon.Text = g.DEFAULT_BLANK

        ' Reset after the blanking above, whose TextChanged events set the flag, so an untouched
        ' new proxy is not treated as changed.
        bProxyDataChanged = False


    End Sub

    ''' <summary>
    ''' Deletes the proxy named in cmbProxyName from storage and removes that name from both combos.
    ''' It then selects the first remaining proxy, or blanks and disables the fields when none
    ''' remain. Nothing happens while a new proxy is being entered.
    ''' </summary>
    Private Sub cmdDeleteProxy_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdDeleteProxy.Click
        Dim iProxy As Integer
        Dim proxy As String

        'Cannot do when editing new proxy
        If bNewProxy Then Exit Sub

        'Get proxy name
        proxy = cmbProxyName.Text

        'No action if attempt to delete only filler list value
        If proxy = "None" Then Exit Sub


        ' With OkOnly, any result other than Ok leaves the proxy untouched.
        If Aj_1953("Are you sure you want to delete " & cmbProxyName.Text.Trim() & "?", PutMsgTypes.gblCancelOk, MsgBoxStyle.OkOnly) <> MsgBoxResult.Ok Then Exit Sub

        p.Aj_360(p.Aj_325(cmbProxyName.Text))

        'Update time tab proxy option if not already done
        If cmbTimeProxy.Text = cmbProxyName.Text Then
            cmbTimeProxy.Text = "<no proxy>"

        End If

        'Remove the item in each combo box
        Dim iProxyCtr As Integer
        ' Each loop removes only the first exact match and stops, because RemoveAt shifts later
        ' items and the upper bound was fixed when the loop began.
        For iProxyCtr = 0 To cmbTimeProxy.Items.Count - 1
            If cmbTimeProxy.Items(iProxyCtr).ToString() = cmbProxyName.Text Then
                cmbTimeProxy.Items.RemoveAt(iProxyCtr)
                Exit For

            End If

        Next

        For iProxyCtr = 0 To cmbProxyName.Items.Count - 1
            If (cmbProxyName.Items(iProxyCtr).ToString()) = (cmbProxyName.Text) Then
                cmbProxyName.Items.RemoveAt(iProxyCtr)
                Exit For

            End If

        Next

        'Reset the current proxy
        If cmbProxyName.Items.Count > 0 Then
            cmbProxyName.Text = cmbProxyName.Items(0).ToString()
            cmbProxyName.SelectedIndex = 0

        Else
            cmbProxyName.Text = "<no proxy>"
            txtProxy.Text = g.DEFAULT_BLANK
            txtProxyPort.Text = g.DEFAULT_BLANK
            txtLogon.Text = g.DEFAULT_BLANK
            txtProxyPassword.Text = g.DEFAULT_BLANK
            txtLoginScript.Text = g.DEFAULT_BLANK
            FlagProxyFlds(False)

        End If


        ' The field changes above come from the deletion, not from editing, so the proxy flag is
        ' cleared.
        bProxyDataChanged = False
        obnetoMainref.StatusBar1.Panels(0).Text = "Proxy deleted"

    End Sub

    ''' <summary>
    ''' Enables or disables the detail fields together with Edit and Delete; the name combo and New
    ''' stay enabled, so a proxy can still be chosen or created.
    ''' </summary>
    Private Function FlagProxyFlds(ByVal b As Boolean) As Boolean

        txtProxy.Enabled = b
        txtProxyPort.Enabled = b
        txtLogon.Enabled = b
        txtProxyPassword.Enabled = b
        txtLoginScript.Enabled = b
        cmdEditScript.Enabled = b
        cmdDeleteProxy.Enabled = b

    End Function

    ''' <summary>
    ''' Validates the fields, copies them into p and saves under the index FindIndex returns for the
    ''' name, reading success from p.Status. For a new proxy, an index above 0 means the name
    ''' already exists, and the save is refused. Callers judge success by bProxyDataChanged, which
    ''' stays set after any failure.
    ''' </summary>
    Private Function cmdSaveProxy() As Boolean
        Dim iProxy As Integer
        Dim iProxyMax As Integer
        Dim iProxyCtr As Integer
        Dim szoldproxy As String

        'If edit data is not valid
        If Not ValidateProxyData() Then
            Exit Function
        End If

        'If new proxy then clear the class object
        If bNewProxy Then
            p = Nothing
            p = New Aj_378
        End If

        'Get proxy data into class object
        szoldproxy = p.Name
        p.Name = cmbProxyName.Text
        p.Addr = txtProxy.Text
        p.Port = txtProxyPort.Text
        p.Login = txtLogon.Text
        p.Password = txtProxyPassword.Text
        p.Script = txtLoginScript.Text

        'Ck if duplicate

        iProxy = p.Aj_325(p.Name)

        If bNewProxy And iProxy > 0 Then
            FlagMsg(PNL_PROXIES, cmbProxyName, "A proxy already exists with this name!" & vbCrLf & "Consider using Edit instead of New!")
            Exit Function

        End If
        ' An edit, renamed or not, saves over the record loaded under the old name.
        If Not bNewProxy Then iProxy = p.Aj_325(szoldproxy)


        p.Aj_327(iProxy)

        If p.Status Then
            'Update proxy combo box lists by removing old value and adding new name
            If bNewProxy Then
                cmbProxyName.Items.Add(p.Name)
                cmbTimeProxy.Items.Add(p.Name)
                bNewProxy = False

            ElseIf szoldproxy <> cmbProxyName.Text And Not bNewProxy Then
                'If proxy name is changed then find the old value & remove it
                If cmbTimeProxy.Text = szoldproxy Then
                    cmbTimeProxy.Text = cmbProxyName.Text
                End If
                cmbProxyName.Items.Add(p.Name)
                cmbTimeProxy.Items.Add(p.Name)

                'Remove old proxy name from combo lists
                Dim iProxyCtr2 As Integer
                For iProxyCtr2 = 0 To cmbTimeProxy.Items.Count - 1
                    If (cmbTimeProxy.Items(iProxyCtr2).ToString()) = (szoldproxy) Then
                        cmbTimeProxy.Items.RemoveAt(iProxyCtr2)
                        Exit For

                    End If

                Next

                For iProxyCtr2 = 0 To cmbProxyName.Items.Count - 1
                    If cmbProxyName.Items(iProxyCtr2).ToString() = szoldproxy Then
                        cmbProxyName.Items.RemoveAt(iProxyCtr2)
                        Exit For

                    End If

                Next

            End If

            bProxyDataChanged = False
            obnetoMainref.StatusBar1.Panels(0).Text = "Proxy saved"

        End If

    End Function

    ''' <summary>
    ''' Requires a non-blank name other than "none" in any letter case, and a numeric port from 0 to
    ''' 32767; for example, 8080 passes and 70000 fails. The login, password and script are not
    ''' checked.
    ''' </summary>
    Private Function ValidateProxyData() As Boolean

        'Name must be filled in
        Dim cTab As Short = PNL_PROXIES


        If cmbProxyName.Text.Trim() = g.DEFAULT_BLANK Then
            FlagMsg(PNL_PROXIES, cmbProxyName, "A proxy name must exist.")
            Return False

        End If

        If UCase(cmbProxyName.Text.Trim()) = "NONE" Then
            FlagMsg(PNL_PROXIES, cmbProxyName, "Sorry, you can't define another proxy titled this!" & vbCrLf & "Try something else.")
            Return False

        End If

        'Check numeric items

        If Not ckNumeric(txtProxyPort, cTab) Then Return False

        Dim l As Long
        l = Val(txtProxyPort.Text.ToString)

        If l < 0 Or l > 32767 Then
            FlagMsg(cTab, txtProxyPort, "Proxy port must be a number from 0 to 32767.")
            Return False

        End If

        Return True

    End Function

    ''' <summary>
    ''' Opens the file picker in the Proxies folder next to the database location, starting from the
    ''' current script path. A chosen path longer than txtLoginScript.MaxLength (128) is cut to fit
    ''' and the user is told; for example, a 140-character path keeps its first 128 characters.
    ''' </summary>
    Private Sub cmdFileLookup_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdFileLookup.Click

        With OpenFileDialog1

            .Filter = "All Files (*.*)|*.*"
            .InitialDirectory = GetFolderName(g.dbLocation) & "\Proxies"
            .Multiselect = False
            .ShowHelp = True
            .CheckFileExists = True
            .FileName = txtLoginScript.Text

            If .ShowDialog() = DialogResult.OK Then
                If .FileName.Length <= txtLoginScript.MaxLength Then
                    txtLoginScript.Text = .FileName

                Else
                    txtLoginScript.Text = .FileName.Substring(0, txtLoginScript.MaxLength)
                    Aj_1953("Selected path too long; truncated to " & txtLoginScript.MaxLength & " characters." & vbCrLf & "Try a shorter file path.", PutMsgTypes.gblError, MsgBoxStyle.OkOnly)

                End If


            End If

        End With

    End Sub

    ''' <summary>
    ''' Works out the script path. A blank name stays blank, a name ending in .txt in any letter
    ''' case is kept, and any other name gets .txt appended; for example, "login" becomes
    ''' "login.txt" and "LOGIN.TXT" is unchanged. The result is passed to RunShellExecute with
    ''' Notepad as the command.
    ''' </summary>
    Private Sub cmdEditScript_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdEditScript.Click

        Dim lRetCode As Long = NativeMethods.GetDesktopWindow()
        Dim szCommand As String = "Notepad.exe"
        Dim szCommand2 As String = "c:\obneto\pubs-arch.asp"
        Dim szPath As Object
        Dim vwStyle As Object


        'Get the command file; check if user specified a file (except for default dir path value)
        If txtLoginScript.Text.Trim() = g.DEFAULT_BLANK Then

            szPath = g.DEFAULT_BLANK

        ElseIf UCase(txtLoginScript.Text.ToString).EndsWith(".TXT") Then
            'If user did specify, make sure it has .txt extension
            szPath = txtLoginScript.Text

        Else
            'If no .txt exists then add it
            szPath = txtLoginScript.Text & ".txt"

        End If

        'Try to open using the user specified .txt file
        vwStyle = 0
        vwStyle = "notepad" & Chr(0)
        RunShellExecute("open", szCommand, szPath, vbNullString, 1)

    End Sub

    ''' <summary>
    ''' Checking CDO disables the logon, port and timeout controls. Account and password stay
    ''' enabled only when logon is checked and CDO is not; chkSPA is left to
    ''' chkLogon_CheckedChanged.
    ''' </summary>
    Private Sub chkCDO_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkCDO.CheckedChanged
        chkLogon.Enabled = Not chkCDO.Checked
        txtSMTPAccount.Enabled = chkLogon.Checked And Not chkCDO.Checked
        txtSMTPPassword.Enabled = chkLogon.Checked And Not chkCDO.Checked
        txtSMTPPort.Enabled = Not chkCDO.Checked
        tbTimeOut.Enabled = Not chkCDO.Checked
        bDataChanged = True

    End Sub

    ''' <summary>
    ''' Marks the clicked link visited and starts its stored address through the shell; any
    ''' exception from either step is swallowed.
    ''' </summary>
    Private Sub LinkLabel1_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked

        Try
            LinkLabel1.Links(LinkLabel1.Links.IndexOf(e.Link)).Visited = True
            System.Diagnostics.Process.Start(e.Link.LinkData.ToString())
        Catch ex As Exception

        End Try

    End Sub

    Private Sub cmdDetails1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdDetails1.Click
        ShowTimeDetails(cmbTimeServer1.Text)

    End Sub

    Private Sub cmdDetails2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdDetails2.Click
        ShowTimeDetails(cmbTimeServer2.Text)

    End Sub

    ''' <summary>
    ''' Looks up the server by name. When the fetch succeeds, TimeServerDetails opens modally with
    ''' the wait cursor set and the result is True; otherwise the name is reported and the result is
    ''' False.
    ''' </summary>
    Private Function ShowTimeDetails(ByVal szServer As String) As Boolean

        Dim ts As New TimeServerInfo

        If ts.Fetch(ts.FindIndex(szServer)) Then
            Cursor.Current = Cursors.WaitCursor
            Dim frmDetails As New TimeServerDetails(ts)
            frmDetails.ShowDialog(Me)
            Return True
        End If

        Aj_1953("Unable to find details for time server " & szServer, PutMsgTypes.gblInfo, MsgBoxStyle.OkOnly)
        Return False

    End Function

    ''' <summary>
    ''' Attached in Options_Load to the general and email text boxes.
    ''' </summary>
    Private Sub TxtChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        bDataChanged = True

    End Sub

    ''' <summary>
    ''' Attached in Options_Load to the proxy detail text boxes.
    ''' </summary>
    Private Sub ProxyTxtChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        bProxyDataChanged = True

    End Sub

    Private Sub chkSPA_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkSPA.CheckedChanged
        bDataChanged = True

    End Sub

    ''' <summary>
    ''' Also fires when the selection is changed in code, which is why Options_Load clears the flag
    ''' after filling.
    ''' </summary>
    Private Sub cmbTimeServer1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbTimeServer1.SelectedIndexChanged
        bDataChanged = True

    End Sub

    Private Sub cmbTimeServer2_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbTimeServer2.SelectedIndexChanged
        bDataChanged = True

    End Sub

    Private Sub spinSyncfreq_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles spinSyncfreq.ValueChanged
        bDataChanged = True

    End Sub

    Private Sub cmbTimeProxy_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbTimeProxy.SelectedIndexChanged
        bDataChanged = True

    End Sub


End Class
