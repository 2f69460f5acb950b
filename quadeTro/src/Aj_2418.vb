' Shows the records of the [Reports] table in a ListView and lets the user create, open, rename,
' copy, delete and build them through the main menu, the popup menu or the toolbar. Each of these
' routes calls the same menu handlers. Each list item carries its record's fdID in Tag, and every
' database action finds its row through that Tag. Copy stores an id in CopyID, and Paste later
' clones that record. Build runs GetTemplate first, which fills CurRpt, and then DoBuild reads
' CurRpt. Every query opens its own connection with FillGlobalConnection and releases it with
' CloseGlobalConnection in a Finally or error path.
Imports System.Data.OleDb

Partial Public Class Aj_2418

    ''' <summary>
    ''' Holds the template details that GetTemplate copies from [ReportTemplates]. DoBuild reads
    ''' rptFileName and passes CurRpt to FillSQLString, so GetTemplate must succeed before those
    ''' reads.
    ''' </summary>
    Dim CurRpt As Aj_1916
    ''' <summary>
    ''' Tooltip that LoadReports creates anew on each call. The MouseMove handler changes its text
    ''' to the description of the item under the pointer.
    ''' </summary>
    Dim t As ToolTip
    ''' <summary>
    ''' fdID of the report picked by Copy. 0 means nothing has been copied: Paste then does nothing,
    ''' and the popup Paste item is disabled. The value is kept after a paste, so the same report
    ''' can be pasted again.
    ''' </summary>
    Dim CopyID As Integer = 0

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Restores the view saved by Reports_Closing. mnuView_Captions_Click toggles the current
    ''' state, so it is only called when captions were on at the last close.
    ''' </summary>
    Private Sub Reports_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Prologue(Me)

        Me.lvReports.View = gblRptLastView
        If gblCapsVisible Then
        End If
        If gblLastCaptions Then
            mnuView_Captions_Click(Nothing, Nothing)
        End If
        LoadReports()
        Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub
    ''' <summary>
    ''' Saves the list view mode and the captions check state, so the next Load restores them.
    ''' </summary>
    Private Sub Reports_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Epilogue(Me)
        gblRptLastView = Me.lvReports.View
        gblLastCaptions = mnuView_Captions.Checked
    End Sub

    ''' <summary>
    ''' Rebuilds the list from scratch. It clears the items and columns, adds the three columns at
    ''' their saved widths, then adds one item per [Reports] row ordered by fdName. Errors are only
    ''' logged, so the list may be empty or partly filled with no message to the user.
    ''' </summary>
    Private Function LoadReports()
        t = New ToolTip
        t.ShowAlways = True
        t.AutoPopDelay = g.AutoPopDelay
        t.InitialDelay = g.InitialDelay
        t.ReshowDelay = g.ReshowDelay
        Me.lvReports.Clear()
        Me.lvReports.Columns.Add("Name", gblRptWidth0, HorizontalAlignment.Left)
        Me.lvReports.Columns.Add("Title", gblRptWidth1, HorizontalAlignment.Left)
        Me.lvReports.Columns.Add("Description", gblrptwidth2, HorizontalAlignment.Left)
        Dim gconn As New OleDbConnection
        Dim oCmd As New OleDbCommand
        Dim oRs As OleDbDataReader
        Dim i As Integer = 1
        Dim itmTmp As New ListViewItem
        ' If no connection is obtained, the list keeps its columns but has no items.
        If FillGlobalConnection(gconn) Then
            Try
                oCmd.CommandText = "select * from [Reports] order by fdName"
                oCmd.Connection = gconn
                oRs = oCmd.ExecuteReader()
                Do While oRs.Read()
                    ' The name is shown as stored, while Title, Description and fdID are passed
                    ' through Decrypt.
                    itmTmp = Me.lvReports.Items.Add(CType(oRs("fdName"), String), 0)
                    ' Each item gets exactly two sub items, which the tooltip and RefreshReport
                    ' rely on when they index SubItems 1 and 2.
                    itmTmp.SubItems.Add(Decrypt(oRs("Title")))
                    itmTmp.SubItems.Add(Decrypt(oRs("Description")))
                    ' This Tag is the record key used by Copy, Delete, Rename, Build and
                    ' RefreshReport.
                    itmTmp.Tag = Decrypt(oRs("fdID"))
                    i = i + 1
                Loop
                oRs.Close()
            Catch ex As Exception
                PutSrvEventLog(ex, Me.Name.ToString, False)
            Finally
                ' Runs whether or not the read succeeded.
                CloseGlobalConnection(gconn)
            End Try
        End If
    End Function

    ''' <summary>
    ''' Sets the tooltip to the Description column of the item under the pointer. Over empty space
    ''' the previous tooltip text stays.
    ''' </summary>
    Private Sub lvReports_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvReports.MouseMove
        Dim ItemUnder As New ListViewItem
        ItemUnder = Me.lvReports.GetItemAt(e.X, e.Y)

        If IsNothing(ItemUnder) Then Exit Sub
        t.SetToolTip(Me.lvReports, ItemUnder.SubItems.Item(2).Text.ToString)
    End Sub
    ''' <summary>
    ''' Copies the current column widths into the globals that LoadReports uses. The empty Catch
    ''' ignores the case where the columns don't exist.
    ''' </summary>
    Private Sub lvReports_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvReports.SizeChanged
        Try
            gblRptWidth0 = Me.lvReports.Columns(0).Width
            gblRptWidth1 = Me.lvReports.Columns(1).Width
            gblrptwidth2 = Me.lvReports.Columns(2).Width
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Opens the report editor modally for the first selected item, passing its name. It assumes at
    ''' least one item is selected, which the Open menu and the toolbar check before calling it.
    ''' </summary>
    Private Sub lvReports_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvReports.DoubleClick
        Dim LVI As New ListViewItem
        LVI = Me.lvReports.SelectedItems(0)

        Dim aReport As New Aj_2851
        aReport.ReportName = LVI.Text

        ' show the wait cursor
        Cursor.Current = Cursors.WaitCursor

        aReport.ShowDialog(Me)
    End Sub
    ''' <summary>
    ''' Saves an in-place rename. Setting CancelEdit puts the old text back, so the list never shows
    ''' a name the database rejected.
    ''' </summary>
    Private Sub lvReports_AfterLabelEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.LabelEditEventArgs) Handles lvReports.AfterLabelEdit
        ' A Nothing label means the edit ended without a new text, so there is nothing to save.
        If e.Label Is Nothing Then
            'label is probably vbnull already
            Exit Sub
        End If

        ' A name made only of spaces is rejected. Example: "   " trims to "" and the edit is
        ' cancelled.
        If e.Label.Trim = "" Then
            PutMsg("Report names cannot be blank.", PutMsgTypes.gblError, 0)
            e.CancelEdit = True
            Exit Sub
        End If

        ' DoRename works on SelectedItems(0), which is the item that mnuFile_Rename_Click put into
        ' edit mode.
        If DoRename(e.Label) = False Then
            ' rename failed so rename back
            e.CancelEdit = True
        End If
    End Sub

    Private Sub mnuFile_Exit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFile_Exit.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' The menu check mark and the toolbar visibility are flipped together, so they stay in step.
    ''' </summary>
    Private Sub mnuView_Toolbar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuView_Toolbar.Click
        Me.mnuView_Toolbar.Checked = Not Me.mnuView_Toolbar.Checked
        Me.ToolBar1.Visible = Not Me.ToolBar1.Visible
        RelocateList()
    End Sub

    ''' <summary>
    ''' Toggles the toolbar captions. When checked, each button shows its Tag as text and buttons
    ''' are 44 by 36. When unchecked, text is blanked and buttons are 24 by 22. ToolBar1_ButtonClick
    ''' also dispatches on those Tags, so a Tag serves both as caption and as command key.
    ''' </summary>
    Private Sub mnuView_Captions_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuView_Captions.Click
        Dim tbbTmp As System.Windows.Forms.ToolBarButton
        Dim szsTmp As New System.Drawing.Size
        Me.mnuView_Captions.Checked = Not Me.mnuView_Captions.Checked
        If Me.mnuView_Captions.Checked = True Then
            szsTmp.Height = 36
            szsTmp.Width = 44
            For Each tbbTmp In Me.ToolBar1.Buttons
                tbbTmp.Text = tbbTmp.Tag
            Next
        Else
            szsTmp.Height = 22
            szsTmp.Width = 24
            For Each tbbTmp In Me.ToolBar1.Buttons
                tbbTmp.Text = ""
            Next
        End If
        Me.ToolBar1.ButtonSize = szsTmp
        ' Moves the list back to the top of its container after the toolbar height changes.
        Me.lvReports.Top = 0
    End Sub
    Private Function RelocateList()
    End Function

    Private Sub mnuView_Icons_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuView_Icons.Click
        Me.lvReports.View = View.LargeIcon
    End Sub
    Private Sub mnuView_Details_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuView_Details.Click
        Me.lvReports.View = View.Details
    End Sub
    ''' <summary>
    ''' The menu item named List switches the control to the SmallIcon view, not the List view.
    ''' </summary>
    Private Sub mnuView_List_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuView_List.Click
        Me.lvReports.View = View.SmallIcon
    End Sub

    ''' <summary>
    ''' Opens the report editor with an empty name, which is the create path as opposed to opening
    ''' an existing report.
    ''' </summary>
    Private Sub mnuFile_New_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFile_New.Click

        Dim aReport As New Aj_2851
        aReport.ReportName = ""

        ' show the wait cursor
        Cursor.Current = Cursors.WaitCursor

        aReport.ShowDialog(Me)
    End Sub
    ''' <summary>
    ''' Opening requires a selection. Nothing is passed as the event arguments, which the
    ''' double-click handler does not read.
    ''' </summary>
    Private Sub mnuFile_Open_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFile_Open.Click
        If Me.lvReports.SelectedItems.Count > 0 Then
            Me.lvReports_DoubleClick(Me.lvReports, Nothing)
        End If
    End Sub
    ''' <summary>
    ''' The success message appears only when DoBuild returns True. That happens when the build
    ''' succeeded and the report is not set to open afterwards.
    ''' </summary>
    Private Sub mnuFile_Build_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFile_Build.Click
        If Me.lvReports.SelectedItems.Count > 0 Then
            Me.Cursor = Cursors.WaitCursor
            If DoBuild() Then PutMsg("Report object built successfully", PutMsgTypes.gblInfo, 0)
            Me.Cursor = Cursors.Default
        End If
    End Sub
    Private Sub mnuFile_Delete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFile_Delete.Click
        DoDelete()
    End Sub
    ''' <summary>
    ''' Only the record id is remembered. Nothing goes to the clipboard, and the copy exists only
    ''' while this form is open.
    ''' </summary>
    Private Sub mnuEdit_Copy_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuEdit_Copy.Click
        If Me.lvReports.SelectedItems.Count > 0 Then
            Dim LVI As New ListViewItem
            LVI = Me.lvReports.SelectedItems(0)
            CopyID = CType(LVI.Tag, Integer)
        End If
    End Sub
    ''' <summary>
    ''' CloneRpt reports its own specific errors, so this message adds a general failure notice on
    ''' top.
    ''' </summary>
    Private Sub mnuEdit_Paste_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuEdit_Paste.Click
        If CopyID = 0 Then Exit Sub
        If CloneRpt(CopyID) = False Then
            PutMsg("Could not make copy", PutMsgTypes.gblError, 0)
        End If
    End Sub
    Private Sub mnuHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuHelp.Click
        ' The help file is expected in the application folder, and this topic name is opened
        ' within it.
        Dim szHelpFile As Object = FixPath(g.AppPath) & "Doc_Help.chm"
        Help.ShowHelp(Me, szHelpFile, HelpNavigator.Topic, "Report_Objects_Dialog_Box")
    End Sub

    ''' <summary>
    ''' Enables the item commands only when something is selected, and Paste only when a report has
    ''' been copied.
    ''' </summary>
    Private Sub List_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles List_ContextMenu.Popup
        If Me.lvReports.SelectedItems.Count <= 0 Then
            Me.mnuPopup_Build.Enabled = False
            Me.mnuPopup_Copy.Enabled = False
            Me.mnuPopup_Delete.Enabled = False
            Me.mnuPopup_Open.Enabled = False
            Me.mnuPopup_Rename.Enabled = False
        Else
            Me.mnuPopup_Build.Enabled = True
            Me.mnuPopup_Copy.Enabled = True
            Me.mnuPopup_Delete.Enabled = True
            Me.mnuPopup_Open.Enabled = True
            Me.mnuPopup_Rename.Enabled = True
        End If
        If CopyID = 0 Then
            Me.mnuPopup_Paste.Enabled = False
        Else
            Me.mnuPopup_Paste.Enabled = True
        End If
    End Sub
    ''' <summary>
    ''' The popup items below forward to the matching main menu handlers, so both menus behave
    ''' alike.
    ''' </summary>
    Private Sub mnuPopup_Delete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuPopup_Delete.Click
        mnuFile_Delete_Click(sender, e)
    End Sub
    Private Sub mnuPopup_Paste_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPopup_Paste.Click
        mnuEdit_Paste_Click(sender, e)
    End Sub
    Private Sub mnuPopup_Copy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPopup_Copy.Click
        mnuEdit_Copy_Click(sender, e)
    End Sub
    Private Sub mnuPopup_Build_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPopup_Build.Click
        mnuFile_Build_Click(sender, e)
    End Sub
    Private Sub mnuPopup_Open_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPopup_Open.Click
        mnuFile_Open_Click(sender, e)
    End Sub
    Private Sub mnuPopup_New_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPopup_New.Click
        mnuFile_New_Click(sender, e)
    End Sub

    ''' <summary>
    ''' Only starts in-place editing of the first selected item. The database change happens in
    ''' lvReports_AfterLabelEdit when editing ends.
    ''' </summary>
    Private Sub mnuFile_Rename_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFile_Rename.Click
        Dim LVI As New ListViewItem
        If Me.lvReports.SelectedItems.Count = 0 Then Exit Sub
        LVI = Me.lvReports.SelectedItems(0)
        LVI.BeginEdit()
    End Sub
    Private Sub mnuPopup_Rename_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuPopup_Rename.Click
        mnuFile_Rename_Click(sender, e)
    End Sub

    ''' <summary>
    ''' Dispatches on the clicked button's Tag. Tags must match these strings exactly, including the
    ''' &amp; markers, and a Tag with no match does nothing.
    ''' </summary>
    Private Sub ToolBar1_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles ToolBar1.ButtonClick
        Dim objActive As Control = Me.ActiveControl
        Dim szType As String = objActive.Tag
        Dim eve As System.EventArgs

        Select Case e.Button.Tag
            Case "&New..."
                mnuFile_New_Click(sender, e)
            Case "&Open..."
                If Me.lvReports.SelectedItems.Count > 0 Then
                    ' Open passes the active control and an unassigned EventArgs; the double-click
                    ' handler uses neither.
                    Me.lvReports_DoubleClick(objActive, eve)
                End If
            Case "Copy"
                mnuEdit_Copy_Click(sender, e)
            Case "Paste &Copy"
                mnuEdit_Paste_Click(sender, e)
            Case "&Delete"
                mnuFile_Delete_Click(sender, e)
            Case "Re&build"
                mnuFile_Build_Click(sender, e)
            Case "&Large Icon"
                mnuView_Icons_Click(sender, e)
            Case "Sm&all Icon"
                mnuView_List_Click(sender, e)
            Case "&Details"
                mnuView_Details_Click(sender, e)
            Case Else
        End Select
    End Sub
    ''' <summary>
    ''' Builds the selected report. It reads its row by fdID, loads its template into CurRpt, fills
    ''' an Aj_2772 with name, title, paths, dates and generated SQL, then calls Build. Returns True
    ''' only when the build succeeds and fdOpen is false. When fdOpen is true, it opens the output
    ''' file and returns False, so the caller shows no success message. A missing row or an
    ''' exception also ends with False.
    ''' </summary>
    Private Function DoBuild() As Boolean
        Dim gconn As New OleDbConnection
        Dim oRs As OleDbDataReader
        Dim oCmd As New OleDbCommand
        Dim LVI As New ListViewItem
        LVI = Me.lvReports.SelectedItems(0)
        If IsNothing(LVI) Then Exit Function
        If FillGlobalConnection(gconn) Then
            Try
                oCmd.CommandText = "SELECT * FROM [Reports] WHERE [fdID] = " & LVI.Tag
                oCmd.Connection = gconn
                oRs = oCmd.ExecuteReader(CommandBehavior.SingleRow)
                If oRs.Read Then
                    ' The template is looked up by the report's fdDispName. If that fails, the
                    ' build stops before CurRpt is read.
                    If GetTemplate(oRs("fdDispName")) = False Then
                        PutMsg("Template Error", PutMsgTypes.gblError, 0)
                        Return False
                    End If
                    Dim CurReport As New Aj_2772
                    CurReport.RptName = oRs("fdName").ToString
                    CurReport.RptTitle = oRs("Title").ToString
                    CurReport.RptPath = oRs("fdOutputPath").ToString
                    CurReport.RptCreatePath = oRs("fdCreateFolder")
                    CurReport.RptStartDate = PrepDateEx(oRs("fdFromDate"))
                    CurReport.RptEndDate = PrepDateEx(oRs("fdToDate"))
                    CurReport.RptDateRange = Decrypt(oRs("fdLastOrCustom"))
                    ' Called after the stored dates and range kind are set and before
                    ' FillSQLString, so the SQL uses the dates as they stand after this call.
                    ReportDateRange(CurReport.RptDateRange, CurReport.RptStartDate, CurReport.RptEndDate)
                    ' CurRpt was filled by the GetTemplate call above.
                    CurReport.RptTemplate = CurRpt.rptFileName
                    CurReport.RptSQL = FillSQLString(CurRpt, oRs("fdBetweenDates"), CurReport.RptDateRange, CurReport.RptStartDate, CurReport.RptEndDate, oRs("fdSort").ToString, oRs("fdIsCrystal"), oRs("fdSpArgs").ToString)
                    If CurReport.Build() = True Then
                        If oRs("fdOpen") = True Then
                            RunViaShellEx(CurReport.RptFileName)
                            Return False
                        Else
                            Return True
                        End If
                    Else
                        PutMsg("Error building report " + CurReport.RptName + ": " + vbCrLf + CurReport.RptMessage, PutMsgTypes.gblError, 0)
                        Return False
                    End If
                End If
            Catch ex As Exception
                PutMsg("Error building report " + LVI.Text + ": " + vbCrLf + ex.Message, PutMsgTypes.gblError, 0)
            Finally
                ' The reader is closed only if ExecuteReader got far enough to create it.
                If oRs IsNot Nothing Then oRs.Close()
                CloseGlobalConnection(gconn)
            End Try
        End If
    End Function
    ''' <summary>
    ''' Looks up the template by display name with a query parameter and copies its output path,
    ''' table name, server flag, date flag and display name into CurRpt. Returns True if a row is
    ''' found. Returns False if no row matches or no connection is obtained. There is no Catch, so
    ''' exceptions pass to DoBuild's handler after Finally closes the connection.
    ''' </summary>
    Private Function GetTemplate(ByVal szTemplate As Object) As Boolean
        Dim gconn As New OleDbConnection
        Dim oRs As OleDbDataReader
        Dim oCmd As New OleDbCommand
        'sort out the report template 
        If FillGlobalConnection(gconn) Then
            Try
                oCmd.CommandText = "SELECT * FROM [ReportTemplates] WHERE [fdDispName] = ?"
                oCmd.Parameters.AddWithValue("fdDispName", CStr(szTemplate))
                oCmd.Connection = gconn
                oRs = oCmd.ExecuteReader(CommandBehavior.SingleRow)
                If oRs.Read Then
                    CurRpt.rptFileName = oRs("fdOutputPath")
                    CurRpt.rptTblName = oRs("fdTblName")
                    CurRpt.rptServerNeeded = oRs("fdServerNeeded")
                    CurRpt.rptDateNeeded = oRs("fdDateNeeded")
                    CurRpt.rptDispName = oRs("fdDispName")
                    Return True
                Else
                    Return False
                End If
            Finally
                CloseGlobalConnection(gconn)
            End Try
        End If
    End Function
    ''' <summary>
    ''' Copies a report record in four steps on one connection. It reads the source row, picks an
    ''' unused "Copy of" name, inserts the new row, then takes the new id and adds a list item. Each
    ''' failing step shows its own message, closes the connection and returns False.
    ''' </summary>
    Private Function CloneRpt(ByVal ID As Integer) As Boolean
        Dim gconn As New OleDbConnection
        Dim oRs As OleDbDataReader
        Dim oCmd As New OleDbCommand

        Dim szSQL As String
        Dim szValues As String
        Dim szRptName As String
        Dim szRptTitle As String
        Dim szRptDesc As String

        Dim szListViewName As String
        Dim iCount As Integer = 0
        Dim iRecs As Integer

        If FillGlobalConnection(gconn) Then
            ' obtain reports details
            Try
                oCmd.CommandText = "SELECT * FROM [Reports] WHERE [fdID] = " & ID
                oCmd.Connection = gconn
                oRs = oCmd.ExecuteReader(CommandBehavior.SingleRow)
                If oRs.Read Then
                    szRptName = oRs("fdName").ToString
                    szRptTitle = oRs("Title").ToString
                    szRptDesc = oRs("Description").ToString
                    ' The INSERT is built in two parts. szSQL ends at "values (" and szValues
                    ' starts with ", ", so the new name is placed between them at insert time.
                    ' fdPostCreate is always written as False, and both dates are wrapped in #
                    ' delimiters.
                    szSQL = "INSERT INTO [Reports] ( [fdName], [Title], [fdDispName], [Description], [fdTitleLen], [fdOutputPath], [fdPostCreate], [fdOpen], [fdBetweenDates],"
                    szSQL += " [fdSpArgs], [fdIsCrystal], [fdCreateFolder], [fdLastOrCustom], [fdFromDate], [fdToDate], [fdSort])"
                    szSQL += " values ("
                    szValues = ", " & PrepTextEx(szRptTitle) & ", " & PrepTextEx(oRs("fdDispName").ToString) & ", " & PrepTextEx(szRptDesc) & ", " & Val(oRs("fdTitleLen").ToString) & ", " & PrepTextEx(oRs("fdOutputPath").ToString) & ", " & False & ", " & oRs("fdOpen") & ", " & oRs("fdBetweenDates") & "," & PrepTextEx(oRs("fdSpArgs").ToString) & ", " & oRs("fdIsCrystal") & ", " & oRs("fdCreateFolder") & ", " & PrepTextEx(oRs("fdLastOrCustom").ToString) & ", #" & PrepDateEx(oRs("fdFromDate").ToString) & "#, #" & PrepDateEx(oRs("fdToDate").ToString) & "#, " & PrepTextEx(oRs("fdSort").ToString) & ")"
                    oRs.Close()
                End If
            Catch ex As Exception
                PutMsg("Could not read report details: " & ex.Message, PutMsgTypes.gblError, 0)
                CloseGlobalConnection(gconn)
                Return False
            End Try

            ' find next copy name
            While 1
                If iCount = 0 Then
                    szListViewName = "Copy of " & szRptName
                Else
                    szListViewName = "Copy (" & iCount & ") of " & szRptName
                End If
                ' Kept to 50 characters. The counter sits near the front, so truncation only
                ' shortens the source name and the candidates still differ.
                szListViewName = Mid(szListViewName, 1, 50)
                ' check to see if it exists
                Try
                    oCmd.CommandText = "SELECT * FROM [Reports] WHERE [fdName] = " & PrepTextEx(szListViewName)
                    oCmd.Connection = gconn
                    oRs = oCmd.ExecuteReader(CommandBehavior.SingleRow)
                    If oRs.Read Then
                        iCount = iCount + 1
                    Else
                        Exit While
                    End If
                Catch ex As Exception
                    PutMsg("Could not clone report: " & ex.Message, PutMsgTypes.gblError, 0)
                    CloseGlobalConnection(gconn)
                    Return False
                Finally
                    oRs.Close()
                End Try
            End While

            ' add a record
            Try
                oCmd.CommandText = szSQL & PrepTextEx(Mid(szListViewName, 1, 50)) & szValues
                iRecs = oCmd.ExecuteNonQuery
            Catch ex As Exception
                PutMsg("Could not insert new report: " & ex.Message, PutMsgTypes.gblError, 0)
                CloseGlobalConnection(gconn)
                Return False
            End Try

            ' get new ID
            Try
                ' The new record's id is taken as the largest fdID in the table, which assumes the
                ' row just inserted has the highest id.
                szSQL = "SELECT Max(Reports.fdID) AS MaxID FROM Reports;"
                oCmd.CommandText = szSQL
                Dim LVI As New ListViewItem
                LVI = Me.lvReports.Items.Add(szListViewName, 0)
                LVI.Tag = oCmd.ExecuteScalar
                ' The copied title and description are raw column values, so they are decrypted
                ' for display just as in LoadReports.
                LVI.SubItems.Add(Decrypt(szRptTitle))
                LVI.SubItems.Add(Decrypt(szRptDesc))
                LVI.EnsureVisible()
                Return True
            Catch ex As Exception
                PutMsg("Could not get new ID: " & ex.Message, PutMsgTypes.gblError, 0)
                Return False
            Finally
                CloseGlobalConnection(gconn)
            End Try
        End If
    End Function
    ''' <summary>
    ''' Deletes every selected report after one confirmation. The prompt shows the count when
    ''' several are selected, or the name when one is. Each DELETE must affect exactly one row.
    ''' Otherwise it stops with an error, and reports already deleted stay gone.
    ''' </summary>
    Private Function DoDelete() As Boolean
        Dim gconn As New OleDbConnection
        Dim iRecs As Integer
        Dim LVI As New ListViewItem
        Dim oCmd As New OleDbCommand
        Dim i As Integer
        Dim szMsg As String

        LVI = New ListViewItem
        If Me.lvReports.SelectedItems.Count = 0 Then Exit Function
        LVI = Me.lvReports.SelectedItems(0)
        If IsNothing(LVI) Then Exit Function

        If Me.lvReports.SelectedItems.Count > 1 Then
            szMsg = "Delete " & Me.lvReports.SelectedItems.Count & " reports?"
        Else
            szMsg = "Delete " & LVI.Text.ToString & "?"
        End If

        ' Any answer other than OK cancels before the database is touched.
        If PutMsg(szMsg, PutMsgTypes.gblCancelOk, 0) <> MsgBoxResult.Ok Then Return False

        If FillGlobalConnection(gconn) Then
            Try
                ' Walks the selection from last to first, because removing an item shrinks
                ' SelectedItems and would shift the items still to be processed.
                For i = Me.lvReports.SelectedItems.Count - 1 To 0 Step -1
                    LVI = Me.lvReports.SelectedItems(i)
                    oCmd.CommandText = "DELETE FROM [Reports] WHERE [fdID] = " & LVI.Tag
                    oCmd.Connection = gconn
                    iRecs = oCmd.ExecuteNonQuery()
                    If iRecs <> 1 Then
                        PutMsg("Error deleting report """ & LVI.Text & """.", PutMsgTypes.gblError, 0)
                        Return False
                    Else
                        Me.lvReports.Items.Remove(LVI)
                        Me.lvReports.Refresh()
                        ' Writes a status line on the main form after each deletion.
                        quadeTro.obnetoMainref.StatusBar1.Panels(0).Text = "Report deleted"
                    End If
                Next
            Catch ex As Exception
                PutMsg("Error deleting report """ & LVI.Text & """." & vbCrLf & ex.Message, PutMsgTypes.gblError, 0)
            Finally
                CloseGlobalConnection(gconn)
            End Try
        End If
    End Function
    ''' <summary>
    ''' Writes a new fdName for the first selected report, with the name sent as a query parameter.
    ''' Returns True only when exactly one row changed. It returns False on a missing connection, an
    ''' exception or an unexpected row count.
    ''' </summary>
    Private Function DoRename(ByVal szNewName As String) As Boolean

        Dim gconn As New OleDbConnection
        Dim iRecs As Integer
        Dim LVI As New ListViewItem
        Dim oCmd As New OleDbCommand

        LVI = New ListViewItem
        LVI = Me.lvReports.SelectedItems(0)
        If IsNothing(LVI) Then Exit Function

        If FillGlobalConnection(gconn) Then
            Try
                ' The name is a parameter, while the id is appended from the item's Tag.
                oCmd.CommandText = "UPDATE [Reports] SET [fdName] = ? WHERE [fdID] = " & LVI.Tag
                oCmd.Parameters.AddWithValue("fdName", szNewName)
                oCmd.Connection = gconn
                iRecs = oCmd.ExecuteNonQuery()
                If iRecs <> 1 Then
                    PutMsg("Error renaming report """ & LVI.Text & """.", PutMsgTypes.gblError, 0)
                    Return False
                Else
                    Me.lvReports.Refresh()
                End If
            Catch ex As Exception
                PutMsg("Error renaming report """ & LVI.Text & """." & vbCrLf & ex.Message, PutMsgTypes.gblError, 0)
                Return False
            Finally
                CloseGlobalConnection(gconn)
            End Try
        Else
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' Updates or adds the list item for record rID with the given name, title and description,
    ''' used as given without Decrypt. It then sorts and repaints the list.
    ''' </summary>
    Public Function RefreshReport(ByVal rID As Integer, ByVal szName As String, ByVal szTitle As String, ByVal szDesc As String)
        Dim i As Integer = -1
        Dim LVI As New ListViewItem
        ' Val turns each Tag into a number, whether it came from Decrypt in LoadReports or
        ' ExecuteScalar in CloneRpt. Example: with tags 5 and 7, rID 7 exits the loop at i = 1.
        ' rID 9 ends the loop with i = 2, equal to Count.
        If Me.lvReports.Items.Count > 0 Then
            For i = 0 To Me.lvReports.Items.Count - 1
                If Val(Me.lvReports.Items(i).Tag) = rID Then
                    Exit For
                End If
            Next
        End If
        ' i equals Count when there is no match, and stays -1 when the list is empty. Both cases
        ' fall to the Else branch and add a new item.
        If i >= 0 And i < Me.lvReports.Items.Count Then
            LVI = Me.lvReports.Items(i)
            LVI.Text = szName
            LVI.SubItems(1).Text = szTitle
            LVI.SubItems(2).Text = szDesc
        Else
            LVI = Me.lvReports.Items.Add(szName, 0)
            LVI.SubItems.Add(szTitle)
            LVI.SubItems.Add(szDesc)
            LVI.Tag = rID
        End If
        Me.lvReports.Sort()
        Me.lvReports.Refresh()
    End Function

End Class
