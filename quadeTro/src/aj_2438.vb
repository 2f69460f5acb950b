''' <summary>
''' The form keeps two pieces of state between events: CurRpt, filled by GetTemplate and then read
''' by DoBuild, and CopyID, set by Copy and read by Paste and the context menu. Each list item holds
''' the report name as its text, the title and description as subitems 1 and 2, and the rID in Tag.
''' Build, Rename, Delete and Copy all find the database row through that Tag.
''' </summary>
Public Class Aj_2438

    ''' <summary>
    ''' Only builds the designer controls. The list is filled later, by the Load handler.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#Region "Code"
    ''' <summary>
    ''' GetTemplate writes the template's file name, table, flags and display name into this.
    ''' DoBuild reads it right afterwards, so GetTemplate must succeed first.
    ''' </summary>
    Dim CurRpt As Aj_1921.Rptinfo
    ''' <summary>
    ''' A new one is created on each LoadReports call. lvReports_MouseMove uses it, so LoadReports
    ''' must have run before the mouse moves over the list.
    ''' </summary>
    Dim t As ToolTip
    ''' <summary>
    ''' Restores the view and caption settings saved by Reports_Closing, then fills the list.
    ''' </summary>
    Private Sub Reports_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Aj_1921.Prologue(Me)

        lvReports.View = gblRptLastView
        If (gblCapsVisible) Then
        End If
        ' Captions starts unchecked in the designer and its handler toggles the check. Calling it
        ' once, only when gblLastCaptions is True, therefore leaves captions shown; calling it in
        ' every case would turn them on when they were saved as off.
        If gblLastCaptions Then mnuView_Captions_Click(Nothing, Nothing)
        Call LoadReports()

        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Saves the view and caption state for the next load. Column widths are recorded separately,
    ''' by lvReports_SizeChanged.
    ''' </summary>
    Private Sub Reports_Closing(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Aj_1921.Epilogue(Me)
        gblRptLastView = lvReports.View
        gblLastCaptions = mnuView_Captions.Checked


    End Sub
    ''' <summary>
    ''' Rebuilds the whole list. Clear removes the columns as well as the items, so the three
    ''' columns are added again with the saved widths before any rows are read. The query returns
    ''' rows in rTitleText order, but the designer sets Sorting to Ascending, so the list shows them
    ''' sorted by item text, which is rName.
    ''' </summary>
    Private Function LoadReports()
        t = New ToolTip
        t.ShowAlways = True
        t.AutoPopDelay = g.AutoPopDelay
        t.InitialDelay = g.InitialDelay
        t.ReshowDelay = g.ReshowDelay
        Me.lvReports.Clear()
        Me.lvReports.Columns.Add("Name", gblRptWidth0, HorizontalAlignment.Left)
        Me.lvReports.Columns.Add("rTitleText", gblRptWidth1, HorizontalAlignment.Left)
        Me.lvReports.Columns.Add("rDesc", gblrptwidth2, HorizontalAlignment.Left)
        Dim cn As OleDb.OleDbConnection
        cn = New OleDb.OleDbConnection
        Dim rs As OleDb.OleDbDataReader
        Dim cmd As New OleDb.OleDbCommand
        Dim i As Integer = 1

        Dim itmX As New ListViewItem
        ' The query runs only when Aj_714.Aj_886 returns True for the new connection. Otherwise
        ' the list is left with just its column headers.
        If RegTools.OpenDB(cn) Then
            Try
                cmd.CommandText = "SELECT * FROM Reports order by rTitleText"
                cmd.Connection = cn
                rs = cmd.ExecuteReader
                Do While rs.Read
                    ' Every report uses image 0. The Tag set two lines below is the key that later
                    ' database calls send back.
                    itmX = lvReports.Items.Add(rs("rName"), 0)
                    itmX.SubItems.Add(RegTools.DbText(rs("rTitleText")))
                    itmX.SubItems.Add(RegTools.DbText(rs("rDesc")))
                    itmX.Tag = RegTools.DbText(rs("rID"))
                    i = i + 1
                Loop
                rs.Close()
            Catch ex As Exception
                Call Aj_1921.Aj_1957(ex, Me.Name.ToString, False)
            Finally
                Call RegTools.CloseDB(cn)
            End Try
        End If
    End Function

    ''' <summary>
    ''' The tooltip shows the hovered item's description, which is subitem 2. Hovering over empty
    ''' space exits early and leaves the previous tooltip text in place.
    ''' </summary>
    Private Sub lvReports_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvReports.MouseMove
        Dim itmX As New ListViewItem
        itmX = lvReports.GetItemAt(e.X, e.Y)
        If IsNothing(itmX) Then Exit Sub
        t.SetToolTip(lvReports, itmX.SubItems(2).Text.ToString)
    End Sub

    ''' <summary>
    ''' Copies the current column widths to the globals that LoadReports uses next time. Before the
    ''' columns exist, the indexing throws and the previous widths are kept.
    ''' </summary>
    Private Sub lvReports_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvReports.SizeChanged
        Try
            gblRptWidth0 = lvReports.Columns(0).Width
            gblRptWidth1 = lvReports.Columns(1).Width
            gblrptwidth2 = lvReports.Columns(2).Width
        Catch ex As Exception
            'throw away last resize
        End Try
    End Sub

    ''' <summary>
    ''' Opens the selected report by name in an Aj_2871 dialog. SelectedItems(0) throws when nothing
    ''' is selected, which is why the Open menu and the toolbar check the count before calling this.
    ''' </summary>
    Private Sub lvReports_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvReports.DoubleClick
        Dim itmX As New ListViewItem
        itmX = lvReports.SelectedItems(0)
        Dim frmX As New Aj_2871
        frmX.ReportName = itmX.Text
        Cursor.Current = Cursors.WaitCursor
        frmX.ShowDialog(Me)
    End Sub

    ''' <summary>
    ''' Label is Nothing when the edit is cancelled. A blank name is refused with a message. Any
    ''' other name is written by DoRename, and setting CancelEdit puts the old text back if DoRename
    ''' fails.
    ''' </summary>
    Private Sub lvReports_AfterLabelEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.LabelEditEventArgs) Handles lvReports.AfterLabelEdit
        If e.Label Is Nothing Then Exit Sub
        If e.Label.Trim = "" Then
            Call Aj_1921.Aj_1953("Report name cannot be blank", RegTools.PutMsgTypes.gblError, 0)
            e.CancelEdit = True
        ElseIf Not (DoRename(e.Label)) Then
            e.CancelEdit = True
        End If
    End Sub

    Private Sub mnuFile_Exit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFile_Exit.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' The menu check and the toolbar visibility are both toggled, and both start out true, so they
    ''' stay in step.
    ''' </summary>
    Private Sub mnuView_Toolbar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuView_Toolbar.Click
        mnuView_Toolbar.Checked = Not mnuView_Toolbar.Checked
        ToolBar1.Visible = Not ToolBar1.Visible
        Call RelocateList()
    End Sub

    ''' <summary>
    ''' When checked, each button shows its Tag as its caption at 44x36. When unchecked, the text is
    ''' cleared and the buttons shrink to 24x22.
    ''' </summary>
    Private Sub mnuView_Captions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuView_Captions.Click
        Dim sz As Size
        Dim itmX As ToolBarButton
        mnuView_Captions.Checked = Not mnuView_Captions.Checked
        sz = New Size
        If mnuView_Captions.Checked Then
            sz.Height = 36
            sz.Width = 44
            ' Button Tags serve both as captions here and as command keys in ToolBar1_ButtonClick.
            ' Changing a Tag changes both.
            For Each itmX In ToolBar1.Buttons
                itmX.Text = itmX.Tag
            Next
        Else
            sz.Height = 22
            sz.Width = 24
            For Each itmX In ToolBar1.Buttons

                itmX.Text = ""
            Next
        End If
        ToolBar1.ButtonSize = sz

        lvReports.Top = 0
        Exit Sub
    End Sub

    Private Function RelocateList()
        Exit Function
    End Function

    ''' <summary>
    ''' The chosen view, like the two below, is saved to gblRptLastView when the form closes.
    ''' </summary>
    Private Sub mnuView_Icons_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuView_Icons.Click
        lvReports.View = View.LargeIcon
    End Sub

    Private Sub mnuView_Details_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuView_Details.Click
        lvReports.View = View.Details
    End Sub

    Private Sub mnuView_List_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuView_List.Click
        lvReports.View = View.List
    End Sub

    ''' <summary>
    ''' Uses the same dialog as Open, with an empty ReportName.
    ''' </summary>
    Private Sub mnuFile_New_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFile_New.Click
        Dim frmX As New Aj_2871
        frmX.ReportName = ""
        Cursor.Current = Cursors.WaitCursor
        frmX.ShowDialog(Me)
    End Sub

    Private Sub mnuFile_Open_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFile_Open.Click
        ' The count check is needed because lvReports_DoubleClick reads SelectedItems(0) without
        ' checking.
        If lvReports.SelectedItems.Count > 0 Then Call lvReports_DoubleClick(lvReports, Nothing)
    End Sub

    Private Sub mnuFile_Build_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFile_Build.Click
        If lvReports.SelectedItems.Count <= 0 Then Exit Sub
        Me.Cursor = Cursors.WaitCursor

        ' DoBuild returns True only for a successful build without auto-launch. Its failures are
        ' reported inside DoBuild, so only success shows a message here.
        If DoBuild() Then Call Aj_1921.Aj_1953("Report built successfully", RegTools.PutMsgTypes.gblInfo, 0)

        Me.Cursor = Cursors.Default
        Exit Sub
    End Sub

    Private Sub mnuFile_Delete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFile_Delete.Click

        ' DoDelete does its own selection check and confirmation.
        DoDelete()

    End Sub

    ''' <summary>
    ''' Only the selected report's rID is kept. Nothing is put on the clipboard, and the value lasts
    ''' until the form closes.
    ''' </summary>
    Private Sub mnuEdit_Copy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEdit_Copy.Click
        If lvReports.SelectedItems.Count > 0 Then
            Dim itmX As New ListViewItem
            itmX = lvReports.SelectedItems(0)
            CopyID = itmX.Tag
        End If
    End Sub

    Private Sub mnuEdit_Paste_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEdit_Paste.Click
        ' CopyID of 0 means nothing has been copied yet.
        If CopyID = 0 Then Exit Sub

        ' CloneRpt shows its own database errors, so a failure there can produce two messages.
        If Not CloneRpt(CopyID) Then Call Aj_1921.Aj_1953("Report paste failed", RegTools.PutMsgTypes.gblError, 0)


    End Sub

    Private Sub mnuHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelp.Click
        Dim szHelp As Object
        ' The help file is looked for beside the folder returned by Aj_714.Aj_937, and opens at
        ' the IndexHelp.htm topic.
        szHelp = RegTools.AddSlash(g.AppPath) & "\IMOHelp.chm"
        System.Windows.Forms.Help.ShowHelp(Me, szHelp, HelpNavigator.Topic, "IndexHelp.htm")
    End Sub


    ''' <summary>
    ''' Commands that act on a report are enabled only when something is selected, and Paste only
    ''' after a Copy. New is always enabled.
    ''' </summary>
    Private Sub List_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles List_ContextMenu.Popup
        If lvReports.SelectedItems.Count <= 0 Then
            mnuPopup_Build.Enabled = False
            mnuPopup_Copy.Enabled = False
            mnuPopup_Delete.Enabled = False
            mnuPopup_Open.Enabled = False
            mnuPopup_Rename.Enabled = False
        Else
            mnuPopup_Build.Enabled = True
            mnuPopup_Copy.Enabled = True
            mnuPopup_Delete.Enabled = True
            mnuPopup_Open.Enabled = True
            mnuPopup_Rename.Enabled = True
        End If
        If CopyID = 0 Then
            mnuPopup_Paste.Enabled = False
        Else
            mnuPopup_Paste.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' This and the other popup handlers forward to the menu handlers, so both routes share one
    ''' implementation and its guards.
    ''' </summary>
    Private Sub mnuPopup_Delete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPopup_Delete.Click
        Call mnuFile_Delete_Click(sender, e)
    End Sub

    Private Sub mnuPopup_Paste_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPopup_Paste.Click
        Call mnuEdit_Paste_Click(sender, e)
    End Sub

    Private Sub mnuPopup_Copy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPopup_Copy.Click
        Call mnuEdit_Copy_Click(sender, e)
    End Sub

    Private Sub mnuPopup_Build_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPopup_Build.Click
        Call mnuFile_Build_Click(sender, e)
    End Sub

    Private Sub mnuPopup_Open_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPopup_Open.Click
        Call mnuFile_Open_Click(sender, e)
    End Sub

    Private Sub mnuPopup_New_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPopup_New.Click
        Call mnuFile_New_Click(sender, e)
    End Sub

    Private Sub mnuFile_Rename_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFile_Rename.Click
        Dim itmX As New ListViewItem
        If lvReports.SelectedItems.Count = 0 Then Exit Sub
        itmX = lvReports.SelectedItems(0)
        ' Starts in-place editing, which LabelEdit in the designer allows. The new text arrives in
        ' lvReports_AfterLabelEdit.
        itmX.BeginEdit()
    End Sub

    Private Sub mnuPopup_Rename_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPopup_Rename.Click
        Call mnuFile_Rename_Click(sender, e)
    End Sub

    ''' <summary>
    ''' Dispatches on the clicked button's Tag, which must match the strings set in the designer.
    ''' Separator buttons have no Tag and match no case.
    ''' </summary>
    Private Sub ToolBar1_ButtonClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles ToolBar1.ButtonClick
        Dim ctl As Control
        Dim szText As String
        ctl = Me.ActiveControl
        szText = ctl.Tag
        Select Case e.Button.Tag
            Case "New" : Call mnuFile_New_Click(sender, e)
            ' Open keeps its own selection check because lvReports_DoubleClick needs a selected
            ' item.
            Case "Open" : If lvReports.SelectedItems.Count > 0 Then Call lvReports_DoubleClick(ctl, Nothing)
            Case "Copy" : Call mnuEdit_Copy_Click(sender, e)
            Case "Paste" : Call mnuEdit_Paste_Click(sender, e)
            Case "Delete" : Call mnuFile_Delete_Click(sender, e)
            Case "Build" : Call mnuFile_Build_Click(sender, e)
            Case "Icons" : Call mnuView_Icons_Click(sender, e)
            Case "List" : Call mnuView_List_Click(sender, e)
            Case "Details" : Call mnuView_Details_Click(sender, e)
        End Select
        Exit Sub
    End Sub
#End Region
#Region "DB functions"
    ''' <summary>
    ''' Reads the selected report's row, loads its template into CurRpt, fills a ReportBuilder with the
    ''' name, title, paths, dates and SQL, and builds with Run. It returns True only when the
    ''' build succeeds and cAutoLaunch is false. A missing row or a caught exception ends with the
    ''' function's default value of False.
    ''' </summary>
    Private Function DoBuild() As Boolean
        Dim rs As OleDb.OleDbDataReader
        Dim cn As New OleDb.OleDbConnection
        Dim cmd As New OleDb.OleDbCommand
        Dim itmX As New ListViewItem
        itmX = lvReports.SelectedItems(0)
        If Not IsNothing(itmX) Then
            If RegTools.OpenDB(cn) Then
                Try
                    ' OleDb binds parameters by position to each "?", so the "rID" name plays no
                    ' part in the binding.
                    cmd.CommandText = "SELECT * FROM Reports WHERE rID = ?"
                    cmd.Parameters.Add(New OleDb.OleDbParameter("rID", itmX.Tag))
                    cmd.Connection = cn
                    rs = cmd.ExecuteReader(CommandBehavior.SingleRow)
                    If rs.Read Then
                        ' GetTemplate opens its own connection while this reader is still open.
                        ' CurRpt must be filled before the RptTemplate and RptSQL lines below read
                        ' it.
                        If Not (GetTemplate(rs("rTemplate"))) Then
                            Call Aj_1921.Aj_1953("Template load failed", RegTools.PutMsgTypes.gblError, 0)
                            Return False
                        End If
                        Dim rpt As ReportBuilder
                        rpt = New ReportBuilder
                        rpt.RptName = rs("rName").ToString
                        rpt.RptTitle = rs("rTitleText").ToString
                        rpt.RptPath = rs("rFilePath").ToString
                        rpt.RptCreatePath = rs("cPathBox")
                        rpt.RptStartDate = RegTools.DbDate(rs("dStartDate"))
                        rpt.RptEndDate = RegTools.DbDate(rs("dEndDate"))
                        rpt.RptDateRange = RegTools.DbText(rs("rDateRange"))
                        ' The date range and both dates go to Aj_2961.Aj_2980 before they are used
                        ' to build the SQL.
                        Call Aj_2961.Aj_2980(rpt.RptDateRange, rpt.RptStartDate, rpt.RptEndDate)
                        rpt.RptTemplate = CurRpt.rptFileName
                        ' The SQL is built from the template in CurRpt, plus the row's rOneTime,
                        ' rOneACH, field list and server, and the date values as they stand after
                        ' Aj_2980.
                        rpt.RptSQL = Aj_2961.Aj_2965(CurRpt, rs("rOneTime"), rpt.RptDateRange, rpt.RptStartDate, rpt.RptEndDate, rs("rFieldList").ToString, rs("rOneACH"), rs("rServer").ToString)

                        If rpt.Run() Then
                            ' With auto-launch, the built file is passed to Aj_2961.Aj_2986 and
                            ' False is returned, so the caller shows no success message.
                            If rs("cAutoLaunch") Then
                                Call Aj_2961.Aj_2986(rpt.RptFileName)
                                Return False
                            Else
                                Return True
                            End If
                        Else
                            Call Aj_1921.Aj_1953("Report " & rpt.RptName & " failed: " & vbCrLf & rpt.RptMessage, RegTools.PutMsgTypes.gblError, 0)
                            Return False
                        End If
                    Else
                        Exit Function
                    End If
                Catch ex As Exception
                    ' Any exception during the build is reported here with the item's text.
                    Call Aj_1921.Aj_1953("Report " & itmX.Text & " failed: " & vbCrLf & ex.Message, RegTools.PutMsgTypes.gblError, 0)
                Finally
                    If Not IsNothing(rs) Then rs.Close()
                    Call RegTools.CloseDB(cn)
                End Try
            End If
        End If
    End Function

    ''' <summary>
    ''' Looks up the template by its title and copies its columns into CurRpt. It returns True only
    ''' when a row is found. There is no Catch, so query errors propagate to the Catch in DoBuild.
    ''' </summary>
    Private Function GetTemplate(ByVal szTemplate) As Boolean
        Dim cn As New OleDb.OleDbConnection
        Dim rs As OleDb.OleDbDataReader
        Dim cmd As New OleDb.OleDbCommand
        If RegTools.OpenDB(cn) Then
            Try
                cmd.CommandText = "SELECT * FROM Templates WHERE rTitle = ?"
                cmd.Parameters.Add(New OleDb.OleDbParameter("rTitle", szTemplate.ToString))
                cmd.Connection = cn
                rs = cmd.ExecuteReader(CommandBehavior.SingleRow)
                If rs.Read Then
                    CurRpt.rptFileName = rs("rFilePath")
                    CurRpt.rptTblName = rs("rTable")
                    CurRpt.rptServerNeeded = rs("tServer")
                    CurRpt.rptDateNeeded = rs("tDates")
                    CurRpt.rptDispName = rs("rTemplate")
                    Return True
                Else
                    Return False
                End If

            Finally
                Call RegTools.CloseDB(cn)
            End Try
        End If
    End Function

    ''' <summary>
    ''' Runs in four phases on one connection and one command: read the source row into vals, find
    ''' an unused copy name, insert the row, then fetch the new identity and add a list item.
    ''' </summary>
    Private Function CloneRpt(ByVal ID As Integer) As Boolean
        Dim cn As New OleDb.OleDbConnection
        Dim rs As OleDb.OleDbDataReader
        Dim iCtr As Integer = 0
        Dim szSQL1 As String
        Dim szSQL2 As String
        Dim szNewName As String
        Dim szName As String
        Dim szTitle As String
        Dim szDesc As String
        Dim iRet As Integer
        Dim vals() As Object
        Dim v As Object
        Dim cmd As New OleDb.OleDbCommand
        If RegTools.OpenDB(cn) Then
            Try
                cmd.CommandText = "SELECT * FROM Reports WHERE rID=" & ID
                cmd.Connection = cn
                rs = cmd.ExecuteReader(CommandBehavior.SingleRow)
                If rs.Read Then
                    szName = rs("rName").ToString
                    szTitle = rs("rTitleText").ToString
                    szDesc = rs("rDesc").ToString
                    szSQL1 = "INSERT INTO Reports ("
                    szSQL1 = szSQL1 & "rName, rTitleText, rTemplate, rDesc, dHighDate, rFilePath, cStaticPath, cAutoLaunch, rOneTime, rServer, rOneACH, cPathBox, rDateRange, dStartDate, dEndDate, rFieldList"
                    szSQL1 = szSQL1 & ") VALUES ("
                    szSQL2 = ", ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)"
                    ' Order matters: these 15 values follow the column list after rName, and with
                    ' the rName value added at insert time they fill all 16 placeholders.
                    ' cStaticPath is always set to False.ToString. dHighDate goes through Val, so
                    ' "12abc" becomes "12".
                    vals = New Object() {szTitle, rs("rTemplate").ToString, szDesc, _
                        CStr(Val(rs("dHighDate").ToString)), rs("rFilePath").ToString, False.ToString, _
                        rs("cAutoLaunch").ToString, rs("rOneTime").ToString, rs("rServer").ToString, _
                        rs("rOneACH").ToString, rs("cPathBox").ToString, rs("rDateRange").ToString, _
                        CStr(RegTools.DbDate(rs("dStartDate").ToString)), CStr(RegTools.DbDate(rs("dEndDate").ToString)), _
                        rs("rFieldList").ToString}
                    ' The reader must be closed before cmd runs again on the same connection.
                    rs.Close()
                End If
            Catch ex As Exception
                Call Aj_1921.Aj_1953("Database error: " & ex.Message, RegTools.PutMsgTypes.gblError, 0)
                Call RegTools.CloseDB(cn)
                Return False
            End Try

            ' Tries "Copy of X" first, then "Copy of (1) of X", "Copy of (2) of X" and so on. If
            ' the first two names already exist, iCtr reaches 2 and the new name is "Copy of (2)
            ' of X".
            Do
                If iCtr = 0 Then
                    szNewName = "Copy of " & szName
                Else
                    szNewName = "Copy of (" & iCtr & ") of " & szName
                End If
                szNewName = Mid(szNewName, 1, 50)
                Try
                    cmd.CommandText = "SELECT * FROM REPORTS where rName = ?"
                    ' Parameters are cleared because cmd is reused on every pass.
                    cmd.Parameters.Clear()
                    cmd.Parameters.Add(New OleDb.OleDbParameter("rName", szNewName))
                    cmd.Connection = cn
                    rs = cmd.ExecuteReader(CommandBehavior.SingleRow)
                    If rs.Read Then
                        iCtr = iCtr + 1
                    Else
                        Exit Do
                    End If
                Catch ex As Exception
                    Call Aj_1921.Aj_1953("Database error: " & ex.Message, RegTools.PutMsgTypes.gblError, 0)
                    Call RegTools.CloseDB(cn)
                    Return False
                Finally
                    rs.Close()
                End Try
            Loop
            Try
                cmd.CommandText = szSQL1 & "?" & szSQL2
                cmd.Parameters.Clear()
                ' The name was cut to 50 characters above, so the stored name, the check and the
                ' list item added below agree.
                cmd.Parameters.Add(New OleDb.OleDbParameter("rName", Mid(szNewName, 1, 50)))
                For Each v In vals
                    ' Positional binding, so each "?" name is irrelevant and the order of vals
                    ' decides which column each value fills.
                    cmd.Parameters.Add(New OleDb.OleDbParameter("?", v))
                Next
                iRet = cmd.ExecuteNonQuery
            Catch ex As Exception
                Call Aj_1921.Aj_1953("Database error: " & ex.Message, RegTools.PutMsgTypes.gblError, 0)
                Call RegTools.CloseDB(cn)
                Return False

            End Try

            Try

                ' @@IDENTITY gives the last identity value generated on this connection. The same
                ' cn is reused so that it returns the row just inserted, which becomes the new
                ' item's Tag.
                szSQL1 = "SELECT @@IDENTITY"
                cmd.Parameters.Clear()
                cmd.CommandText = szSQL1
                Dim itmX As New ListViewItem
                ' The copy is added to the list directly rather than by reloading.
                itmX = lvReports.Items.Add(szNewName, 0)
                itmX.Tag = cmd.ExecuteScalar
                itmX.SubItems.Add(RegTools.DbText(szTitle))
                itmX.SubItems.Add(RegTools.DbText(szDesc))
                itmX.EnsureVisible()
                Return True

            Catch ex As Exception
                Call Aj_1921.Aj_1953("Database error: " & ex.Message, RegTools.PutMsgTypes.gblError, 0)
                Return False
            Finally
                Call RegTools.CloseDB(cn)
            End Try


        End If
    End Function

    ''' <summary>
    ''' Asks for confirmation, then deletes each selected row by rID, removing its item and updating
    ''' the main window's status bar. It stops at the first row where the affected count is not 1.
    ''' MultiSelect is False in the designer, so in practice there is one item.
    ''' </summary>
    Private Function DoDelete() As Boolean
        Dim cn As New OleDb.OleDbConnection
        Dim iRet As Integer
        Dim itmX As New ListViewItem
        Dim cmd As New OleDb.OleDbCommand
        itmX = New ListViewItem

        If lvReports.SelectedItems.Count = 0 Then Exit Function
        itmX = lvReports.SelectedItems(0)
        If Not IsNothing(itmX) Then
            Dim szMsg As String
            If lvReports.SelectedItems.Count > 1 Then
                szMsg = "Delete " & lvReports.SelectedItems.Count & " reports?"
            Else
                szMsg = "Delete " & itmX.Text.ToString & "?"
            End If
            ' Continues only when Aj_1921.Aj_1953 returns 1 for the Cancel/OK prompt.
            If Aj_1921.Aj_1953(szMsg, RegTools.PutMsgTypes.gblCancelOk, 0) <> 1 Then Return False
            If RegTools.OpenDB(cn) Then
                Try
                    Dim i As Integer
                    For i = lvReports.SelectedItems.Count - 1 To 0 Step -1
                        itmX = lvReports.SelectedItems(i)
                        cmd.CommandText = "DELETE FROM Reports WHERE rID = ?"
                        cmd.Parameters.Clear()
                        cmd.Parameters.Add(New OleDb.OleDbParameter("rID", itmX.Tag))
                        cmd.Connection = cn
                        iRet = cmd.ExecuteNonQuery
                        ' A count of 0 means no row with that rID was found. The item stays in the
                        ' list.
                        If iRet <> 1 Then
                            Call Aj_1921.Aj_1953("Delete of report " & itmX.Text & " failed", RegTools.PutMsgTypes.gblError, 0)
                            Return False
                        End If
                        lvReports.Items.Remove(itmX)
                        lvReports.Refresh()
                        Aj_1921.obnetoMainref.StatusBar1.Panels(0).Text = "Report deleted"
                    Next
                Catch ex As Exception
                    Call Aj_1921.Aj_1953("Delete of report " & itmX.Text & " failed" & vbCrLf & ex.Message, RegTools.PutMsgTypes.gblError, 0)
                Finally
                    Call RegTools.CloseDB(cn)
                End Try
            End If
        End If
    End Function

    ''' <summary>
    ''' Writes the new rName for the selected item's row. It is called from AfterLabelEdit before
    ''' the list commits the new label, so itmX.Text in the messages is still the old name. It
    ''' returns True only when exactly one row changes.
    ''' </summary>
    Private Function DoRename(ByVal szNewName As String) As Boolean
        Dim cn As New OleDb.OleDbConnection
        Dim itmX As New ListViewItem
        Dim iRet As Integer
        Dim cmd As New OleDb.OleDbCommand
        itmX = New ListViewItem
        itmX = lvReports.SelectedItems(0)
        If Not IsNothing(itmX) Then
            If RegTools.OpenDB(cn) Then
                Try
                    ' Values bind in placeholder order, name first and then rID, matching the Add
                    ' calls below.
                    cmd.CommandText = "UPDATE Reports SET rName = ? WHERE rID = ?"
                    cmd.Parameters.Add(New OleDb.OleDbParameter("rName", szNewName))
                    cmd.Parameters.Add(New OleDb.OleDbParameter("rID", itmX.Tag))
                    cmd.Connection = cn
                    iRet = cmd.ExecuteNonQuery
                    If iRet <> 1 Then
                        Call Aj_1921.Aj_1953("Rename of report " & itmX.Text & " failed", RegTools.PutMsgTypes.gblError, 0)
                        Return False
                    End If
                    lvReports.Refresh()
                    Return True
                Catch ex As Exception
                    Call Aj_1921.Aj_1953("Rename of report " & itmX.Text & " failed" & vbCrLf & ex.Message, RegTools.PutMsgTypes.gblError, 0)
                    Return False
                Finally
                    Call RegTools.CloseDB(cn)
                End Try
            Else
                Return False
            End If
        End If
    End Function
#End Region
#Region "Largely Vestigial"
    ''' <summary>
    ''' Zero means nothing has been copied. A report whose rID were 0 could not be pasted.
    ''' </summary>
    Dim CopyID As Integer = 0
    ''' <summary>
    ''' Public. Finds the item whose Tag equals rID and updates its text and subitems, or adds a new
    ''' item when there is no match, then re-sorts the list.
    ''' </summary>
    Public Function Aj_2543(ByVal rID As Integer, ByVal szName As String, ByVal szTitle As String, ByVal szDesc As String)
        Dim i As Integer = -1
        Dim itmX As New ListViewItem
        If lvReports.Items.Count > 0 Then
            For i = 0 To lvReports.Items.Count - 1
                ' Val compares numerically, so a Tag held as text or as a number both match.
                If Val(lvReports.Items.Item(i).Tag) = rID Then Exit For
            Next
        End If
        ' With no items, i stays at -1. With 3 items and no match, the For loop leaves i at 3.
        ' Both fail this test and take the add branch.
        If i >= 0 And i < lvReports.Items.Count Then
            itmX = lvReports.Items.Item(i)
            itmX.Text = szName
            itmX.SubItems.Item(1).Text = szTitle
            itmX.SubItems.Item(2).Text = szDesc
        Else
            itmX = lvReports.Items.Add(szName, 0)
            itmX.SubItems.Add(szTitle)
            itmX.SubItems.Add(szDesc)
            itmX.Tag = rID
        End If
        ' A changed name can move the item, so the list is sorted again by text.
        lvReports.Sort()

        lvReports.Refresh()
    End Function

#End Region
End Class
