' Edits the application settings in a tabbed dialog. The load handler copies values from an
' AppConfig into the controls, attaches change handlers and then clears the dirty flags, so only
' user edits count as changes. Two flags track unsaved work: bDataChanged for the general, e-mail
' and time settings, and bProxyDataChanged for the proxy shown in the editor. Apply saves a
' changed proxy first and then validates and writes the general settings. Save and the closing
' handler close the form only when a successful save has cleared both flags, and adding, renaming
' or deleting a proxy updates both proxy combo lists together.
Option Explicit On

Partial Public Class Options

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Builds the label text the same way as the load handler, so the label always shows the
    ''' current slider value.
    ''' </summary>
    Private Sub tbTimeOut_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbTimeOut.Scroll
        lblTimeOut.Text = tbTimeOut.Value.ToString & " sec"
        bDataChanged = True
    End Sub

    Private Sub Options_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call Prologue(Me)
        ' The other handlers use c, t and p. p is replaced with a new ProxyServer whenever a proxy
        ' is selected or a new proxy is saved.
        c = New AppConfig

        t = New TimeServer
        p = New ProxyServer

        ' Only the Enabled state changes here. The stored CDO setting is still loaded into the box
        ' below.
        If g.osPlatform <> PlatformID.Win32NT Then chkCDO.Enabled = False
        txtDefTimeOut.Text = c.DefTimeOut.ToString
        ' The MaxLength values only limit how much can be typed. ValidateData checks the numeric
        ' ranges.
        txtDefTimeOut.MaxLength = 5

        txtLogSize.Text = c.LogLength.ToString
        txtLogSize.MaxLength = 3
        txtMaxLog.Text = c.MaxLogLength.ToString
        txtMaxLog.MaxLength = 3

        txtanonPW.Text = c.FTPAnonPW
        txtanonPW.MaxLength = 255

        chkDispDateUTC.Checked = c.DateDispUTC

        ' Fills both proxy lists before one of them is selected further down.
        LoadProxies()

        txtServer.Text = c.emServer.ToString
        txtServer.MaxLength = 50
        txtReturnAddr.Text = c.emAddr.ToString
        txtReturnAddr.MaxLength = 50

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
        ' A stored value outside the slider's Minimum to Maximum range makes the TrackBar throw.
        tbTimeOut.Value = c.emTimeOut

        lblTimeOut.Text = tbTimeOut.Value.ToString & " sec"

        t.FillList(cmbTimeServer1.Items)
        cmbTimeServer1.Text = c.TimeServer1

        t.FillList(cmbTimeServer2.Items)
        cmbTimeServer2.Text = c.TimeServer2
        spinSyncfreq.Value = c.TimeSyncFreq

        ' Setting SelectedIndex raises SelectedIndexChanged, which loads the first proxy into the
        ' fields. With no proxies, the new-proxy handler clears and enables the fields instead.
        ' bStarting is cleared only at the end of this handler, so that handler skips its save
        ' prompt here.
        If cmbProxyName.Items.Count > 0 Then
            cmbProxyName.Text = cmbProxyName.Items(0).ToString
            cmbProxyName.SelectedIndex = 0
        Else
            cmdNewProxy_Click(cmbProxyName, New System.EventArgs)
        End If

        cmbTimeProxy.Text = gszCategNONE
        ' The time proxy shows a stored name only when a proxy ID is configured and the read
        ' reports success. Otherwise it stays at the none entry.
        If c.TSProxy <> 0 Then
            p.Read(c.TSProxy)
            If p.Status Then cmbTimeProxy.Text = p.Name
        End If

        Dim szLink As String = g.WebSite & "timefreq/service/"
        LinkLabel1.Text = szLink
        ' Makes the whole label text a single link whose LinkData is the same address.
        ' LinkLabel1_LinkClicked opens that address.
        LinkLabel1.Links.Add(0, Len(szLink), szLink)

        ' The handlers are attached only after the fields are filled, so loading the config does
        ' not mark the form as changed.
        AddHandler txtDefTimeOut.TextChanged, AddressOf TxtChanged
        AddHandler txtLogSize.TextChanged, AddressOf TxtChanged
        AddHandler txtMaxLog.TextChanged, AddressOf TxtChanged
        AddHandler txtanonPW.TextChanged, AddressOf TxtChanged

        AddHandler txtServer.TextChanged, AddressOf TxtChanged
        AddHandler txtReturnAddr.TextChanged, AddressOf TxtChanged
        AddHandler txtSMTPAccount.TextChanged, AddressOf TxtChanged
        AddHandler txtSMTPPassword.TextChanged, AddressOf TxtChanged
        AddHandler txtSMTPPort.TextChanged, AddressOf TxtChanged

        AddHandler txtProxy.TextChanged, AddressOf ProxyTxtChanged
        AddHandler txtProxyPort.TextChanged, AddressOf ProxyTxtChanged
        AddHandler txtLogon.TextChanged, AddressOf ProxyTxtChanged
        AddHandler txtProxyPassword.TextChanged, AddressOf ProxyTxtChanged
        AddHandler txtLoginScript.TextChanged, AddressOf ProxyTxtChanged

        ' Setting the check boxes, slider, spinner and combos above already raised their
        ' Handles-bound events, so both flags are reset last.
        bDataChanged = False
        bProxyDataChanged = False
        bStarting = False
        System.Windows.Forms.Cursor.Current = Cursors.Default
    End Sub

    Private Sub Options_Closing(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        If bDataChanged Or bProxyDataChanged Then
            ' Yes runs Apply. If validation or saving leaves either flag set, closing is cancelled
            ' so the user can fix the field that FlagMsg focused. No closes without saving. Cancel
            ' returns before Epilogue runs.
            Select Case PutMsg("Save Changes to Options Form?", PutMsgTypes.gblCancelOk, 3)
                Case MsgBoxResult.Yes
                    cmdApply_Click(sender, e)
                    If bDataChanged Or bProxyDataChanged Then e.Cancel = True
                Case MsgBoxResult.No
                Case MsgBoxResult.Cancel
                    e.Cancel = True
                    Exit Sub
            End Select
        End If
        Call Epilogue(Me)
    End Sub

    ''' <summary>
    ''' Puts the none entry first in the time-proxy list only. The proxy editor list gets just the
    ''' stored names, trimmed.
    ''' </summary>
    Private Sub LoadProxies()
        txtProxy.Text = ""
        txtProxyPort.Text = ""
        txtLogon.Text = ""
        txtProxyPassword.Text = ""
        txtLoginScript.Text = ""
        cmbTimeProxy.Items.Add(gszCategNONE)

        For Each s As String In c.Proxies
            cmbProxyName.Items.Add(s.Trim)
            cmbTimeProxy.Items.Add(s.Trim)
        Next

        cmbTimeProxy.Text = gszCategNONE
    End Sub

    Private Sub cmdApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdApply.Click
        ' The proxy is saved before the general settings. If the proxy fails validation, its flag
        ' stays set, but the general settings are still validated and saved.
        If bProxyDataChanged Then cmdSaveProxy()
        If ValidateData() Then UpdateData()
    End Sub

    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSave.Click
        cmdApply_Click(sender, e)
        ' Closes only when nothing is left unsaved. A failed validation or a failed config save
        ' keeps the matching flag set and the form open.
        If Not bProxyDataChanged And Not bDataChanged Then Close()
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Checks the fields in tab order and stops at the first bad one. FlagMsg shows that field's
    ''' tab (0 for general, 2 for e-mail), and Exit Function returns the default False. For example,
    ''' a timeout of 250 is below 500, so the form switches to tab 0 and focuses the timeout box.
    ''' </summary>
    Private Function ValidateData() As Boolean

        Dim cTab As Integer = 0
        If Not ckNumeric(txtDefTimeOut, cTab) Then Exit Function
        Dim d As Long = Val(txtDefTimeOut.Text.ToString)
        If d < 500 Or d > 30000 Then
            FlagMsg(cTab, txtDefTimeOut, "Timeout must be between 500 and 30,000 milliseconds.")
            Exit Function

        End If

        If Not ckNumeric(txtLogSize, cTab) Then Exit Function
        d = Val(txtLogSize.Text.ToString)
        If d < 0 Or d > 400 Then
            FlagMsg(cTab, txtLogSize, "Log Window Size must be a number from 0 to 400.")
            Exit Function
        End If

        If Not ckNumeric(txtMaxLog, cTab) Then Exit Function
        d = Val(txtMaxLog.Text.ToString)
        ' The lower bound is the current log window size. With a window size of 100, a maximum of
        ' 50 is rejected and 100 to 400 is accepted.
        If d < Val(txtLogSize.Text.ToString) Or d > 400 Then
            FlagMsg(cTab, txtMaxLog, "Maximum Log Length must be a number from " & Math.Max(Val(txtLogSize.Text.ToString), 2) & " to 400.")
            Exit Function
        End If

        cTab = 2

        If Trim(txtServer.Text.ToString) = "" Then
            FlagMsg(cTab, txtServer, "Server field cannot be empty.")
            Exit Function
        End If

        If Trim(txtReturnAddr.Text.ToString) = "" Then
            FlagMsg(cTab, txtReturnAddr, "Return Address field cannot be empty.")
            Exit Function
        End If

        ' An account ID is required only when logon is checked. The password may be left blank.
        If chkLogon.Checked Then
            If Trim(txtSMTPAccount.Text.ToString) = "" Then
                FlagMsg(cTab, txtSMTPAccount, "Account ID field cannot be empty. Please enter an ID.")
                Exit Function
            End If
        End If


        If Not ckNumeric(txtSMTPPort, cTab) Then Exit Function
        d = Val(txtSMTPPort.Text.ToString)
        If d < 1 Or d > 32767 Then
            FlagMsg(cTab, txtSMTPPort, "The port number must be between 1 and 32767." & ControlChars.CrLf & "The default SMTP port is 25.")
            Exit Function
        End If

        Return True
    End Function

    ''' <summary>
    ''' Empty text is not numeric, so a blank field is rejected here. On failure it flags the field
    ''' and falls through to the default False.
    ''' </summary>
    Private Function ckNumeric(ByVal c As System.Windows.Forms.Control, ByVal cTab As Integer) As Boolean

        If IsNumeric(c.Text) Then Return True

        FlagMsg(cTab, c, "This field must have a numeric value.")
        Exit Function


    End Function

    ''' <summary>
    ''' The text values are assigned directly to the config properties and converted implicitly.
    ''' ValidateData must pass first so the numeric fields hold numbers.
    ''' </summary>
    Private Function UpdateData() As Boolean

        c.DefTimeOut = txtDefTimeOut.Text
        c.LogLength = txtLogSize.Text
        c.MaxLogLength = txtMaxLog.Text
        c.DateDispUTC = chkDispDateUTC.Checked
        c.FTPAnonPW = txtanonPW.Text

        c.emServer = txtServer.Text.ToString
        c.emAddr = txtReturnAddr.Text.ToString
        c.emUseCDO = chkCDO.Checked
        c.emUseLogon = chkLogon.Checked
        c.emAccount = txtSMTPAccount.Text.ToString
        c.emPassword = txtSMTPPassword.Text.ToString
        c.emUseSPA = chkSPA.Checked
        c.emPort = CType(txtSMTPPort.Text, Long)
        c.emSecure = chkSecure.Checked
        c.emTimeOut = tbTimeOut.Value

        c.TimeServer1 = cmbTimeServer1.Text
        c.TimeServer2 = cmbTimeServer2.Text
        c.TimeSyncFreq = spinSyncfreq.Value
        ' Stores the ID that the selected time-proxy name maps to.
        c.TSProxy = p.GetID(cmbTimeProxy.Text)

        ' bDataChanged is cleared only when the config save reports success. A failed save keeps
        ' Save and the closing handler from closing the form.
        If c.Save(1) Then
            bDataChanged = False
            obnetoMainref.StatusBar1.Panels(0).Text = "Options Updated."
            Return True
        Else
            Return False
        End If
    End Function


    ''' <summary>
    ''' Account, password and SPA apply only to a logon, so they follow the logon box.
    ''' </summary>
    Private Sub chkLogon_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkLogon.CheckedChanged
        txtSMTPAccount.Enabled = chkLogon.Checked
        txtSMTPPassword.Enabled = chkLogon.Checked
        chkSPA.Enabled = chkLogon.Checked
        bDataChanged = True
    End Sub

    ''' <summary>
    ''' Selects the tab first so the control is on the visible page before the message appears and
    ''' Focus is called.
    ''' </summary>
    Private Sub FlagMsg(ByVal iTab As Integer, ByVal c As System.Windows.Forms.Control, ByVal szmsg As String)
        TabControl1.SelectedIndex = iTab
        PutMsg(szmsg, PutMsgTypes.gblInfo, 0)
        c.Focus()
    End Sub

    Private Sub cmbProxyName_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbProxyName.SelectedIndexChanged

        Dim szProxyName As String = cmbProxyName.SelectedItem.ToString
        ' Each selection starts from a new ProxyServer and drops any unsaved new entry without
        ' asking. The record read below stays in p, and cmdSaveProxy takes the old name from it.
        p = Nothing
        p = New ProxyServer
        bNewProxy = False

        Dim iProxy As Integer = p.GetID(szProxyName)
        ' The none entry, a blank name or a name with no stored ID leaves the fields empty and
        ' disabled.
        If szProxyName = gszCategNONE Or szProxyName = "" Or iProxy = 0 Then
            txtProxy.Text = ""
            txtProxyPort.Text = ""
            txtLogon.Text = ""
            txtProxyPassword.Text = ""
            txtLoginScript.Text = ""
            FlagProxyFlds(False)
            bProxyDataChanged = False
            Exit Sub
        End If

        p.Read(iProxy)
        txtProxy.Text = p.Addr
        txtProxyPort.Text = p.Port.ToString
        txtLogon.Text = p.Login
        txtProxyPassword.Text = p.Password
        txtLoginScript.Text = p.Script

        FlagProxyFlds(True)
        ' Filling the fields raised their TextChanged events; what was loaded is not an edit.
        bProxyDataChanged = False
    End Sub

    Private Sub cmdNewProxy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNewProxy.Click
        ' Asks only when proxy edits are pending and the form is not still loading. If Yes leaves
        ' the flag set because the save failed, the method stops so the edits are not lost.
        If bProxyDataChanged And Not bStarting Then
            Select Case PutMsg("Save changes to the current proxy?", PutMsgTypes.gblCancelOk, 3)
                Case MsgBoxResult.Yes
                    cmdSaveProxy()
                    If bProxyDataChanged Then Exit Sub
                Case MsgBoxResult.No
                Case MsgBoxResult.Cancel
                    Exit Sub
            End Select
        End If

        ' cmdSaveProxy reads bNewProxy to create a new ProxyServer and to refuse a name that
        ' already exists.
        bNewProxy = True
        FlagProxyFlds(True)
        cmbProxyName.Text = ""
        cmbProxyName.Focus()

        txtProxy.Text = ""
        txtProxyPassword.Text = ""
        txtProxyPort.Text = ""
        txtLoginScript.Text = ""
        txtLogon.Text = ""

        ' Clearing the fields above raised ProxyTxtChanged, so the flag is reset afterwards.
        bProxyDataChanged = False
    End Sub

    Private Sub cmdDeleteProxy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDeleteProxy.Click

        ' An unsaved new entry has no stored record to delete.
        If bNewProxy Then Exit Sub
        If cmbProxyName.Text = "None" Then Exit Sub

        If PutMsg("Are you sure you want to delete " & cmbProxyName.Text.Trim & "?", PutMsgTypes.gblCancelOk, 0) <> MsgBoxResult.Ok Then Exit Sub

        p.Delete(p.GetID(cmbProxyName.Text))

        ' Resets the time proxy first if it pointed at the proxy being deleted, while its name is
        ' still in the list.
        If cmbTimeProxy.Text = cmbProxyName.Text Then cmbTimeProxy.Text = gszCategNONE

        Dim x As Integer
        ' Exit For right after RemoveAt removes only the first match and keeps the loop from
        ' running past the shortened list.
        For x = 0 To cmbTimeProxy.Items.Count - 1
            If cmbTimeProxy.Items(x).ToString = cmbProxyName.Text Then
                cmbTimeProxy.Items.RemoveAt(x)
                Exit For
            End If

        Next

        For x = 0 To cmbProxyName.Items.Count - 1
            If cmbProxyName.Items(x).ToString = cmbProxyName.Text Then
                cmbProxyName.Items.RemoveAt(x)
                Exit For

            End If

        Next

        ' Selecting the first remaining proxy reloads the fields through SelectedIndexChanged.
        ' With none left, the fields are cleared and disabled.
        If cmbProxyName.Items.Count > 0 Then
            cmbProxyName.Text = cmbProxyName.Items(0).ToString
            cmbProxyName.SelectedIndex = 0
        Else
            cmbProxyName.Text = gszCategNONE
            txtProxy.Text = ""
            txtProxyPort.Text = ""
            txtLogon.Text = ""
            txtProxyPassword.Text = ""
            txtLoginScript.Text = ""
            FlagProxyFlds(False)

        End If

        bProxyDataChanged = False
        obnetoMainref.StatusBar1.Panels(0).Text = "Deleted Proxy."
    End Sub

    ''' <summary>
    ''' Turns the proxy detail fields and the edit and delete buttons on or off together. Callers
    ''' ignore the return value.
    ''' </summary>
    Private Function FlagProxyFlds(ByVal b As Boolean) As Boolean
        txtProxy.Enabled = b
        txtProxyPort.Enabled = b
        txtLogon.Enabled = b
        txtProxyPassword.Enabled = b
        txtLoginScript.Enabled = b
        cmdEditScript.Enabled = b
        cmdDeleteProxy.Enabled = b
        Return False
    End Function

    ''' <summary>
    ''' Returns no value itself. Callers check bProxyDataChanged, which is cleared only after a
    ''' successful save.
    ''' </summary>
    Private Function cmdSaveProxy() As Boolean
        If ValidateProxyData() Then

            If bNewProxy Then
                p = Nothing
                p = New ProxyServer
            End If

            ' Keeps the name the record was loaded under so a rename can be found and the combo
            ' lists can be updated.
            Dim szOldProxy As String = p.Name
            p.Name = cmbProxyName.Text
            p.Addr = txtProxy.Text
            p.Port = txtProxyPort.Text
            p.Login = txtLogon.Text
            p.Password = txtProxyPassword.Text
            p.Script = txtLoginScript.Text

            Dim iProxy As Integer = p.GetID(p.Name)
            ' A new proxy may not take a name that already has an ID.
            If bNewProxy And iProxy > 0 Then
                FlagMsg(1, cmbProxyName, "There is a Proxy with this name already." & ControlChars.CrLf & "Invalid Proxy Name")
                Exit Function
            End If

            ' An existing proxy keeps the ID stored under its previous name. The new name may
            ' not belong to a different stored proxy.
            If Not bNewProxy Then
                Dim iOldProxy As Integer = p.GetID(szOldProxy)
                If iProxy > 0 And iProxy <> iOldProxy Then
                    FlagMsg(1, cmbProxyName, "There is a Proxy with this name already." & ControlChars.CrLf & "Invalid Proxy Name")
                    Exit Function
                End If
                iProxy = iOldProxy
            End If

            ' For a new proxy, iProxy is the lookup result for a name that has no ID yet. For an
            ' existing proxy, it is the ID from the old name.
            p.Save(iProxy)

            ' p.Status reports whether the save worked. On failure the lists and the flag are left
            ' unchanged.
            If p.Status Then
                If bNewProxy Then
                    cmbProxyName.Items.Add(p.Name)
                    cmbTimeProxy.Items.Add(p.Name)
                    bNewProxy = False
                ElseIf szOldProxy <> cmbProxyName.Text And Not bNewProxy Then
                    If szOldProxy = cmbTimeProxy.Text Then cmbTimeProxy.Text = cmbProxyName.Text
                    cmbProxyName.Items.Add(p.Name)
                    cmbTimeProxy.Items.Add(p.Name)
                    Dim x As Integer
                    For x = 0 To cmbTimeProxy.Items.Count - 1
                        If cmbTimeProxy.Items(x).ToString = szOldProxy Then
                            cmbTimeProxy.Items.RemoveAt(x)
                            Exit For
                        End If
                    Next

                    For x = 0 To cmbProxyName.Items.Count - 1
                        If cmbProxyName.Items(x).ToString = szOldProxy Then
                            cmbProxyName.Items.RemoveAt(x)
                            Exit For
                        End If
                    Next
                End If

                bProxyDataChanged = False
                obnetoMainref.StatusBar1.Panels(0).Text = "Saved Proxy."
            End If
        End If
    End Function

    ''' <summary>
    ''' All proxy checks report on tab 1. The name is compared upper-cased with cCaption_None, so
    ''' any casing of that reserved name is refused.
    ''' </summary>
    Private Function ValidateProxyData() As Boolean

        Dim cTab As Short = 1
        If cmbProxyName.Text.Trim = "" Then
            FlagMsg(1, cmbProxyName, "Proxy Name cannot be empty.")
            Exit Function
        End If

        If UCase(cmbProxyName.Text.Trim) = cCaption_None Then
            FlagMsg(1, cmbProxyName, "You can't save a proxy named <None>." & ControlChars.CrLf & "Please enter a different name.")
            Exit Function
        End If

        ' A blank port is rejected because empty text is not numeric.
        If Not ckNumeric(txtProxyPort, cTab) Then Exit Function
        Dim d As Long = Val(txtProxyPort.Text.ToString)
        If d < 0 Or d > 32767 Then
            FlagMsg(cTab, txtProxyPort, "Proxy port must be a number from 0 to 32767.")
            Exit Function
        End If
        Return True
    End Function

    Private Sub cmdFileLookup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFileLookup.Click
        With OpenFileDialog1
            .Filter = "Script Files|*.scr|All Files|*.*"
            ' The dialog starts in the Scripts folder under the configured data location.
            .InitialDirectory = GetNormalDir(g.dbLocation) & "Scripts\"
            .Multiselect = False
            .ShowHelp = True
            .CheckFileExists = True
            .FileName = txtLoginScript.Text

            If .ShowDialog = DialogResult.OK Then
                ' A path longer than the field is cut to MaxLength characters and an error is
                ' shown, so the field may hold a shortened path.
                If .FileName.Length <= txtLoginScript.MaxLength Then
                    txtLoginScript.Text = .FileName
                Else
                    txtLoginScript.Text = .FileName.Substring(0, txtLoginScript.MaxLength)
                    PutMsg("Directory path too long for entry field." & vbCrLf & _
                    "Login Script field stores up to " & txtLoginScript.MaxLength & " characters." & _
                     vbCrLf & " Please enter or search in a minimum number of folders.", PutMsgTypes.gblError, 0)
                End If
            End If
        End With
    End Sub

    Private Sub cmdEditScript_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEditScript.Click
        Dim iHwnd As Long = MainWindow.GetHandle()
        Dim iShowStyle As Integer
        Dim szIn, szfPath As String
        Dim Dir, Param As Object

        szIn = "Notepad"
        szfPath = "Script Editor"

        ' A blank field passes an empty file argument. Otherwise .scr is added unless the name
        ' already ends with it, ignoring case.
        If txtLoginScript.Text.Trim = "" Then
            Dir = ""
        ElseIf UCase(txtLoginScript.Text.ToString).EndsWith(".SCR") Then
            Dir = txtLoginScript.Text
        Else
            Dir = txtLoginScript.Text & ".scr"
        End If

        Param = 0
        Param = "0" & Chr(0)

        iShowStyle = 1

        ' Opens the script file in Notepad through RunShellExecute.
        RunShellExecute(szIn, szfPath.ToString, Dir, Param, iShowStyle)
    End Sub

    Private Sub chkCDO_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkCDO.CheckedChanged
        ' Checking CDO disables the logon, port and timeout controls. Account and password stay
        ' enabled only when logon is checked and CDO is off.
        chkLogon.Enabled = Not chkCDO.Checked
        txtSMTPAccount.Enabled = chkLogon.Checked And Not chkCDO.Checked
        txtSMTPPassword.Enabled = chkLogon.Checked And Not chkCDO.Checked
        txtSMTPPort.Enabled = Not chkCDO.Checked
        tbTimeOut.Enabled = Not chkCDO.Checked
        bDataChanged = True
    End Sub

    Private Sub LinkLabel1_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        ' Marks the link visited and opens its LinkData. Any exception from the launch is caught
        ' and ignored, so the form stays as it was.
        Try
            'Set the LinkVisited property to true to change the color.
            LinkLabel1.Links(LinkLabel1.Links.IndexOf(e.Link)).Visited = True
            'Navigate to a URL.

            Process.Start(e.Link.LinkData.ToString)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub cmdDetails1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDetails1.Click
        ShowTimeDetails(cmbTimeServer1.Text)
    End Sub

    Private Sub cmdDetails2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDetails2.Click
        ShowTimeDetails(cmbTimeServer2.Text)
    End Sub

    ''' <summary>
    ''' Returns True only when the server name resolves to a record that reads successfully and the
    ''' stats dialog is shown. Otherwise it shows a not-configured message. The local t hides the
    ''' form's field of the same name.
    ''' </summary>
    Private Function ShowTimeDetails(ByVal szServer As String) As Boolean
        Dim t As New TimeServer
        If t.Read(t.GetID(szServer)) Then
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
            Dim t2 As New TimeServerStats(t)
            t2.ShowDialog(Me)
            Return True
        Else
            PutMsg("Server Not Configured: " & szServer, PutMsgTypes.gblInfo, 0)
        End If
    End Function

    ''' <summary>
    ''' Shared by the general and e-mail text boxes, which are hooked up only at the end of the load
    ''' handler.
    ''' </summary>
    Private Sub TxtChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        bDataChanged = True
    End Sub

    ''' <summary>
    ''' Shared by the proxy detail boxes. Filling them from code also fires this handler, which is
    ''' why the selection and new-proxy handlers reset the flag afterwards.
    ''' </summary>
    Private Sub ProxyTxtChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        bProxyDataChanged = True
    End Sub

    ''' <summary>
    ''' This and the handlers below also fire when the load handler sets their controls, which is
    ''' why that handler clears bDataChanged last.
    ''' </summary>
    Private Sub chkSPA_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSPA.CheckedChanged
        bDataChanged = True
    End Sub

    Private Sub cmbTimeServer1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbTimeServer1.SelectedIndexChanged
        bDataChanged = True
    End Sub

    Private Sub cmbTimeServer2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbTimeServer2.SelectedIndexChanged
        bDataChanged = True
    End Sub

    Private Sub spinSyncfreq_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles spinSyncfreq.ValueChanged
        bDataChanged = True
    End Sub

    Private Sub cmbTimeProxy_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbTimeProxy.SelectedIndexChanged
        bDataChanged = True
    End Sub
End Class
