Option Strict Off
Option Explicit On

Imports ADODB
Public Class RptOptions
    Inherits System.Windows.Forms.Form
    Public ReportName As String
    Private bDataChanged As Boolean
    Private rId As Integer
    Private bLoading As Boolean
    Dim bUpdatingDates As Boolean = False
    Private conn As New System.Data.OleDb.OleDbConnection
    Private sqlcommand As New System.Data.OleDb.OleDbCommand
    Private bIncludeAll As Boolean
    Dim bInclude As Boolean
    Private CurRpt As AppGlobals.RptRecord
    Private fRpt As New Collection
    Private Structure FieldDesc
        Dim fname As String
        Dim ftype As String
        Dim flength As Integer
    End Structure
    Dim fDesc(0) As FieldDesc
    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub
    Private Sub RptOptions_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        AppGlobals.Prologue(Me)
        LoadTemplates(cmbRptName)
        LoadServer(lstServers)
        chkViewReport.Checked = True
        chkIncludeAll.Checked = True
        radioInclude.Checked = True
        clstDateRange.Items.Clear()
        clstDateRange.Items.Add("Date Range")
        clstDateRange.SetItemChecked(0, True)
        clstDateRange.Items.Add("Today")
        clstDateRange.Items.Add("Yesterday")
        clstDateRange.Items.Add("Last 7 Days")
        clstDateRange.Items.Add("Last 30 Days")
        clstDateRange.Items.Add("This Week")
        clstDateRange.Items.Add("Last Week")
        clstDateRange.Items.Add("This Month")
        clstDateRange.Items.Add("Last Month")
        If ReportName <> "" Then
            LoadOptions(ReportName)
        End If
        ' Turn off the DataChanged Flag, sice nothing has been entered into the screen yet
        bDataChanged = False
        Cursor.Current = Cursors.Default
    End Sub
    Private Sub Export_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim nAnswer As Integer

        If bDataChanged = True Then
            nAnswer = AppGlobals.PutMsg("Data has been modified. Save Changes?", DbUtils.PutMsgTypes.gblCancelOk, 3)
            If nAnswer = MsgBoxResult.Yes Then
                If SaveOptions() = False Then
                    e.Cancel = True
                    Exit Sub
                End If
            ElseIf nAnswer = MsgBoxResult.Cancel Then
                e.Cancel = True
                Exit Sub
            End If
        End If

        AppGlobals.Epilogue(Me)
    End Sub
    Private Sub cmbrptname_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbRptName.SelectedIndexChanged
        For Each CurRpt In fRpt
            If CurRpt.rptDispName = cmbRptName.Text Then
                LoadFieldNames()
                Exit For
            End If
        Next
        bDataChanged = True
    End Sub
    Private Sub radioInclude_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radioInclude.CheckedChanged
        If radioInclude.Checked Then
            lblServerIncExc.Text = "Include Systems"
        End If
        bDataChanged = True
    End Sub
    Private Sub radioExclude_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radioExclude.CheckedChanged
        If radioExclude.Checked Then
            lblServerIncExc.Text = "Exclude Systems"
        End If
        bDataChanged = True
    End Sub
    Private Sub dtStartDate_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtStartDate.ValueChanged
        ' The ValueChanged event tends to get tripped off while being updated programatically,
        ' so ignore it if in this condition
        If bUpdatingDates Then
            Exit Sub
        End If
        Dim i As Integer

        For Each i In clstDateRange.CheckedIndices
            clstDateRange.SetItemChecked(i, False)
        Next
        bDataChanged = True
    End Sub
    Private Sub dtEndDate_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtEndDate.ValueChanged
        dtStartDate_ValueChanged(sender, e)
    End Sub
    Private Sub clstDateRange_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles clstDateRange.SelectedIndexChanged
        Dim vTmp As Object
        Dim nTmp As Integer

        For Each vTmp In clstDateRange.CheckedIndices
            nTmp = CInt(vTmp)
            If nTmp <> clstDateRange.SelectedIndex Then
                clstDateRange.SetItemChecked(nTmp, False)
            End If
        Next
        Dim fEnd As DateTime
        Dim fStart As DateTime
        If clstDateRange.CheckedItems.Count > 0 Then
            If clstDateRange.CheckedItems(0) <> "Date Range" Then
                RptUtils.GetDateRange(clstDateRange.CheckedItems(0), fStart, fEnd)
                ' A change in the date_Range will trigger the start value changed which will override it
                ' So use the bUpdatingDates flag to tell the change_Data_Event to ignore
                bUpdatingDates = True
                dtStartDate.Value = fStart
                dtEndDate.Value = fEnd
                bUpdatingDates = False
            End If
        End If

        bDataChanged = True
    End Sub

    Private Sub cmdSaveopt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSave.Click
        If ValidateInput() = False Then
            Exit Sub
        End If
        SaveOptions()
    End Sub
    Private Sub cmdLoadOpt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If GetOptFilename(OpenFileDialog1) = Windows.Forms.DialogResult.OK Then
            LoadOptions(OpenFileDialog1.FileName.ToString.Trim())
        End If
    End Sub
    Private Sub cmdAddAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAddAll.Click
        Dim i As Integer
        For i = 0 To lstServers.Items.Count - 1
            lstIncludeServers.Items.Add(lstServers.Items(i))
        Next i
        lstServers.Items.Clear()
    End Sub
    Private Sub cmdAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAdd.Click
        Dim i As Integer
        Dim k As Integer

        For i = 0 To lstServers.SelectedItems.Count - 1
            lstIncludeServers.Items.Add(lstServers.SelectedItems(i))
        Next i
        For k = 0 To lstServers.SelectedItems.Count - 1
            lstServers.Items.Remove(lstServers.SelectedItems(0))
        Next k
    End Sub
    Private Sub cmdRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRemove.Click
        Dim i As Integer
        Dim k As Integer

        For i = 0 To lstIncludeServers.SelectedItems.Count - 1
            lstServers.Items.Add(lstIncludeServers.SelectedItems(i))
        Next i
        For k = 0 To lstIncludeServers.SelectedItems.Count - 1
            lstIncludeServers.Items.Remove(lstIncludeServers.SelectedItems(0))
        Next k
    End Sub
    Private Sub cmdRemoveAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRemoveAll.Click
        Dim i As Integer
        For i = 0 To lstIncludeServers.Items.Count - 1
            lstServers.Items.Add(lstIncludeServers.Items(i))
        Next i
        lstIncludeServers.Items.Clear()
    End Sub
    Private Sub chkIncludeAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkIncludeAll.CheckedChanged
        ' Enable or disable controls based on check status
        lstServers.Enabled = Not chkIncludeAll.Checked
        lstIncludeServers.Enabled = Not chkIncludeAll.Checked
        cmdAdd.Enabled = Not chkIncludeAll.Checked
        cmdRemove.Enabled = Not chkIncludeAll.Checked
        cmdAddAll.Enabled = Not chkIncludeAll.Checked
        cmdRemoveAll.Enabled = Not chkIncludeAll.Checked
        radioExclude.Enabled = Not chkIncludeAll.Checked
        radioInclude.Enabled = Not chkIncludeAll.Checked
        bDataChanged = True
    End Sub
    Private Sub cmdBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFileLookup.Click
        If GetFilename(OpenFileDialog1) = System.Windows.Forms.DialogResult.OK Then
            If OpenFileDialog1.FileName.ToString.Trim() <> "" Then
                If OpenFileDialog1.FileName.Length <= txtReportPath.MaxLength Then
                    txtReportPath.Text = OpenFileDialog1.FileName.ToString.Trim()
                Else
                    txtReportPath.Text = OpenFileDialog1.FileName.Substring(0, txtReportPath.MaxLength)
                    AppGlobals.PutMsg("Selected Text is " & CStr(txtReportPath.MaxLength) & " characters or less. " & vbCrLf & "Path Name has been truncated", DbUtils.PutMsgTypes.gblError, 0)
                End If
            End If
        End If
    End Sub
    Private Function GetFilename(ByVal obj As Object) As DialogResult
        With obj
            .AddExtension = True
            .DefaultExt = "sql"
            .Filter = "SQL Files (*.sql)|*.sql|ALL Files (*.*)|*.*"
            .Title = "Open File Name"
            .CheckFileExists = False
            .CheckPathExists = True
            .ValidateNames = True
            .RestoreDirectory = True
            ' This allows the file lookup to use the name or the path/name
            ' else use DefaultExt, which will fall back to *sql
            ' if no name or path is entered.
            If txtReportPath.Text.ToString.Trim() <> "" Then
                .FileName = txtReportPath.Text.ToString.Trim()
            ElseIf txtRptName.Text.Trim() <> "" Then
                .FileName = txtRptName.Text.Trim() & ".sql"
            End If
            Return .ShowDialog
        End With
    End Function
    Private Function GetOptFilename(ByVal obj As Object) As DialogResult
        With obj
            .AddExtension = True
            .DefaultExt = "rpt"
            .Filter = "Rpt Files (*.rpt)|*.rpt|ALL Files (*.*)|*.*"
            .Title = "Open Report Options"
            .CheckFileExists = False
            .CheckPathExists = True
            .ValidateNames = True
            .RestoreDirectory = True
            Return .ShowDialog
        End With
    End Function
    Private Sub cmdBuild_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBuild.Click
        If ValidateInput() = False Then
            Exit Sub
        End If
        Cursor = Cursors.WaitCursor
        If DoBuild() Then
            AppGlobals.PutMsg("Report has been created. ", DbUtils.PutMsgTypes.gblInfo, 0)
        End If
        Cursor = Cursors.Default
    End Sub
    Private Function LoadTemplates(ByVal cmb As ComboBox, Optional ByVal szText As String = "") As Boolean
        Dim rs As OleDb.OleDbDataReader
        Dim fRecord As AppGlobals.RptRecord
        ' Load the list of standard reports into combobox

        If DbUtils.OpenConnection(conn) Then
            Try
                sqlcommand.CommandText = "Select * " & vbCrLf & "From Report" & vbCrLf & "Order By rptDispName"
                sqlcommand.Connection = conn
                rs = sqlcommand.ExecuteReader
                cmb.Items.Clear()
                While rs.Read
                    cmb.Items.Add(rs.Item("rptDispName"))
                    fRecord.rptDispName = rs.Item("rptDispName")
                    fRecord.rptFileName = rs.Item("rptPath")
                    fRecord.rptTblName = rs.Item("rptTblName")
                    fRecord.rptDateNeeded = rs.Item("rptDateNeeded")
                    fRecord.rptServerNeeded = rs.Item("rptServerNeeded")
                    fRpt.Add(fRecord)
                End While
                rs.Close()
                ' Set first report in list
                If szText = "" Then
                    CurRpt = fRpt(1)
                    cmb.Text = cmb.Items(0).ToString
                Else
                    cmb.Text = szText
                End If
            Catch exCmp As Exception
                AppGlobals.HandleException(exCmp, Name.ToString, False)
            Finally
                DbUtils.CloseConnection(conn)
            End Try
        End If
    End Function
    Private Function LoadServer(ByVal lst As ListBox) As Boolean
        Dim rs As OleDb.OleDbDataReader
        ' Load the list of servers into the field list box
        If DbUtils.OpenConnection(conn) Then
            Try
                sqlcommand.CommandText = "Select  *" & vbCrLf & "From System" & vbCrLf & "Order By SystemName"
                sqlcommand.Connection = conn
                rs = sqlcommand.ExecuteReader
                lst.Items.Clear()
                While rs.Read
                    lst.Items.Add(rs.Item("SystemName"))
                End While
                rs.Close()
            Catch exCmp As Exception
                AppGlobals.HandleException(exCmp, Name.ToString, False)
            Finally
                DbUtils.CloseConnection(conn)
            End Try
        End If
    End Function
    Private Function LoadFieldNames()
        Dim conn As New OleDb.OleDbConnection
        Dim sqlcommand As New OleDb.OleDbCommand
        Dim rs As OleDb.OleDbDataReader
        Dim szQuery As String
        Dim i As Integer

        bLoading = True
        If DbUtils.OpenConnection(conn) Then
            Try
                szQuery = "Select * from " & CurRpt.rptTblName
                sqlcommand.CommandText = szQuery
                sqlcommand.Connection = conn
                rs = sqlcommand.ExecuteReader
                With rs.GetSchemaTable
                    ReDim fDesc(.Rows.Count - 1)
                    cmbColumns.Items.Clear()
                    Dim myDataRow As DataRow
                    For i = 0 To .Rows.Count - 1
                        myDataRow = .Rows(i)
                        fDesc(i).fname = myDataRow(0).ToString()
                        fDesc(i).flength = myDataRow(2).ToString()
                        fDesc(i).ftype = myDataRow(6).ToString
                        cmbColumns.Items.Add("[" & fDesc(i).fname & "]")
                    Next i
                    cmbColumns.Text = cmbColumns.Items(0)
                End With
                rs.Close()
            Catch exCmp As Exception
                AppGlobals.HandleException(exCmp, Name.ToString, False)
            Finally
                DbUtils.CloseConnection(conn)
                bLoading = False
            End Try
            TabControl1.TabPages(2).Enabled = CurRpt.rptDateNeeded
            TabControl1.TabPages(3).Enabled = CurRpt.rptServerNeeded
        End If

    End Function
    Private Function ValidateInput() As Boolean
        ' See if we have a Report Name
        ' See if we have a Report Path
        ' See if there are no items in Included Servers
        ' See if Date Range is correct
        If Trim(cmbRptName.Text) = "" Then
            AppGlobals.PutMsg("Report Template must be provided", DbUtils.PutMsgTypes.gblError, 0)
            TabControl1.SelectedIndex = 0
            cmbRptName.Focus()
            Return False
        End If
        If Trim(txtReportTitle.Text) = "" Then
            AppGlobals.PutMsg("Report Title must be provided", DbUtils.PutMsgTypes.gblError, 0)
            TabControl1.SelectedIndex = 0
            txtReportTitle.Focus()
            Return False
        End If
        If CurRpt.rptServerNeeded = True Then
            If chkIncludeAll.Checked = False Then
                If radioInclude.Checked = True And _
                    lstIncludeServers.Items.Count = 0 Then
                    AppGlobals.PutMsg("One or more systems should be included", DbUtils.PutMsgTypes.gblError, 0)
                    TabControl1.SelectedIndex = 1
                    lstIncludeServers.Focus()
                    Return False
                End If
            End If
        End If
        If CurRpt.rptDateNeeded Then
            If clstDateRange.CheckedItems.Count = 0 Then
                If dtStartDate.Value > Now() Then
                    AppGlobals.PutMsg("Start Date cannot be a future date", DbUtils.PutMsgTypes.gblError, 0)
                    TabControl1.SelectedIndex = 2
                    dtStartDate.Focus()
                    Return False
                End If
                If dtEndDate.Value < dtStartDate.Value Then
                    AppGlobals.PutMsg("End Date cannot precede Start Date", DbUtils.PutMsgTypes.gblError, 0)
                    TabControl1.SelectedIndex = 2
                    dtEndDate.Focus()
                    Return False
                End If
            End If
        End If
        ' Prevalidation of the Where clause
        If ValidateWhereClause() = False Then
            TabControl1.SelectedIndex = 3
            txtWhereClause.Focus()
            Return False
        End If
        Return True
    End Function
    Private Function ValidateWhereClause() As Boolean
        Dim rs As OleDb.OleDbDataReader
        Dim szQuery As String
        If Trim(txtWhereClause.Text) = "" Then
            Return True
        End If
        Try
            DbUtils.OpenConnection(conn)
            sqlcommand.Connection = conn
            ' Construct the SQL Query
            szQuery = "Select * " & vbCrLf & _
                "From " & CurRpt.rptTblName & " x " & vbCrLf & _
                " Where " & txtWhereClause.Text
            sqlcommand.CommandText = szQuery
            rs = sqlcommand.ExecuteReader
            Return True
        Catch ex As Exception
            AppGlobals.PutMsg("Invalid Where Clause. " & vbCrLf & ex.Message, DbUtils.PutMsgTypes.gblWarning, 0)
            Return False
        Finally
            DbUtils.CloseConnection(conn)
        End Try
    End Function
    Private Function DoBuild() As Boolean
        Dim fBuild As New ReportBuilder
        fBuild.RptName = txtRptName.Text
        fBuild.RptTitle = txtReportTitle.Text
        fBuild.RptPath = txtReportPath.Text
        Dim DateRange As String
        If clstDateRange.CheckedItems.Count > 0 Then
            DateRange = clstDateRange.CheckedItems(0).ToString()
        Else
            DateRange = ""
        End If
        fBuild.RptSQL = RptUtils.BuildReportSql _
                        (CurRpt, _
                        chkIncludeAll.Checked(), _
                        DateRange, _
                        dtStartDate.Value(), _
                        dtEndDate.Value(), _
                        txtWhereClause.Text, _
                        radioInclude.Checked(), _
                        BuildServerList())
        fBuild.RptCreatePath = chkCreatePath.Checked
        fBuild.RptStartDate = dtStartDate.Value
        fBuild.RptEndDate = dtEndDate.Value
        fBuild.RptDateRange = clstDateRange.SelectedItem
        fBuild.RptTemplate = CurRpt.rptFileName
        If fBuild.Build() Then
            If chkViewReport.Checked Then
                RptUtils.ViewReport(fBuild.RptFileName)
                Return False
            End If

        Else
            AppGlobals.PutMsg("Report Options for " & txtRptName.Text & " could not be built." & vbCrLf & fBuild.RptMessage, DbUtils.PutMsgTypes.gblError, 0)
            Return False
        End If
        Return True
    End Function
    Private Function BuildServerList() As String
        Dim szServers As String
        Dim i As Integer
        szServers = ""
        For i = 0 To lstIncludeServers.Items.Count - 1
            szServers += DbUtils.SqlQuote(lstIncludeServers.Items(i)) & ","
        Next i
        If szServers <> "" Then
            szServers = szServers.Substring(0, szServers.Length - 1)
            Return szServers
        End If
    End Function
    Private Function SaveOptions() As Boolean
        'Save the options set for this report
        Dim nRet As Long
        Dim szSQL As String
        Dim szSvrString As String
        Dim szDateRange As String
        szSvrString = BuildServerList()
        If clstDateRange.CheckedItems.Count > 0 AndAlso clstDateRange.CheckedItems(0).ToString() <> "Date Range" Then
            szDateRange = clstDateRange.CheckedItems(0).ToString()
        Else
            szDateRange = Nothing
        End If
        Try
            DbUtils.OpenConnection(conn)
            sqlcommand.Connection = conn
            ' If we are editing a report, this will need to be an update
            If rId = 0 Then
                ' Only the initial add uses the RID for a default name
                ' Changed names or titles are part of the content of the form
                ' and DOES NOT effect the RID
                szSQL = "Insert into ReportParm "
                szSQL &= "(ParmName, ParmTitle, rptDispName, rptDescription, rptCreatorId, rptPath, " & _
                "rptMenuFlag, rptViewFlag, rptIncludeAll, rptServerList, rptIncludeFlag, " & _
                "rptCreateFlag, rptTimeRange, rptStartDate, rptEndDate, rptWhere ) "
                szSQL &= "Values ("

                szSQL &= DbUtils.SqlQuote(txtRptName.Text) & ","
                szSQL &= DbUtils.SqlQuote(txtReportTitle.Text) & ","
                szSQL &= DbUtils.SqlQuote(cmbRptName.Text) & ","
                szSQL &= DbUtils.SqlQuote(txtRptDesc.Text) & ","
                szSQL &= CStr(0) & ","      ' Creator
                szSQL &= DbUtils.SqlQuote(txtReportPath.Text) & ","
                szSQL &= CStr(chkPlaceOnMenu.Checked) & ","
                szSQL &= CStr(chkViewReport.Checked) & ","
                szSQL &= CStr(chkIncludeAll.Checked) & ","
                szSQL &= DbUtils.SqlQuote(szSvrString) & ","
                szSQL &= CStr(radioInclude.Checked) & ","
                szSQL &= CStr(chkCreatePath.Checked) & ","
                szSQL &= DbUtils.SqlQuote(szDateRange) & ","
                szSQL &= DbUtils.SqlDate(dtStartDate.Value) & ","
                szSQL &= DbUtils.SqlDate(dtEndDate.Value) & ","
                szSQL &= DbUtils.SqlQuote(txtWhereClause.Text) & ")"
                ' Save the record to the database
                sqlcommand.CommandText = szSQL

                nRet = sqlcommand.ExecuteNonQuery()
                ' Get the identity returned, so we can put it in the form
                ' for editing, preventing duplicates
                sqlcommand.CommandText = "Select @@Identity"
                rId = sqlcommand.ExecuteScalar
            Else
                szSQL = "UPDATE ReportParm "
                szSQL = szSQL & "SET " & "ParmName = " & DbUtils.SqlQuote(txtRptName.Text) & ","
                szSQL = szSQL & "ParmTitle = " & DbUtils.SqlQuote(txtReportTitle.Text) & ","
                szSQL &= "rptDispName = " & DbUtils.SqlQuote(cmbRptName.Text) & ","
                szSQL &= "rptDescription = " & DbUtils.SqlQuote(txtRptDesc.Text) & ","
                szSQL &= "rptCreatorId = " & CStr(0) & "," ' Creator
                szSQL &= "rptPath = " & DbUtils.SqlQuote(txtReportPath.Text) & ","
                szSQL &= "rptMenuFlag = " & CStr(chkPlaceOnMenu.Checked) & ","
                szSQL &= "rptViewFlag = " & CStr(chkViewReport.Checked) & ","
                szSQL &= "rptIncludeAll = " & CStr(chkIncludeAll.Checked) & ","
                szSQL &= "rptServerList = " & DbUtils.SqlQuote(szSvrString) & ","
                szSQL &= "rptIncludeFlag = " & CStr(radioInclude.Checked) & ","
                szSQL &= "rptCreateFlag = " & CStr(chkCreatePath.Checked) & ","
                szSQL &= "rptTimeRange = " & DbUtils.SqlQuote(szDateRange) & ","
                szSQL &= "rptStartDate = " & DbUtils.SqlDate(dtStartDate.Value) & ","
                szSQL &= "rptEndDate = " & DbUtils.SqlDate(dtEndDate.Value) & ","
                szSQL &= "rptWhere = " & DbUtils.SqlQuote(txtWhereClause.Text) & " "
                szSQL &= "WHERE rptId = " & CStr(rId)
                ' Save the record to the database
                sqlcommand.CommandText = szSQL
                nRet = sqlcommand.ExecuteNonQuery()
            End If
            DbUtils.CloseConnection(conn)
            bDataChanged = False
            Try
                RptUtils.gblRptForm.UpdateReportEntry(rId, txtRptName.Text, txtReportTitle.Text, txtRptDesc.Text)
                AppGlobals.obnetoMainref.RefreshReports()
            Catch exCmp As Exception
            End Try
            AppGlobals.obnetoMainref.StatusBar1.Panels(0).Text = "Options Saved"
            Return True
        Catch exCmp As Exception
            DbUtils.CloseConnection(conn)
            AppGlobals.PutMsg("Error Saving Report. " & vbCrLf & exCmp.Message, _
                    DbUtils.PutMsgTypes.gblWarning, 0)
            Return False
        End Try

    End Function

    Private Function LoadOptions(ByVal szRptName As String) As Boolean
        ' Return True if we successfully loaded our settings, false if rptName not found or other problem
        Dim rs As OleDb.OleDbDataReader
        Dim szQuery As String
        Dim i, n As Integer
        Dim szParsedText As String
        Dim szTmp As String

        Try
            DbUtils.OpenConnection(conn)
            sqlcommand.Connection = conn
            ' Construct the SQL Query
            szQuery = "Select * " & vbCrLf & _
                "From ReportParm " & vbCrLf & _
                "Where rptId = " & DbUtils.SqlQuote(szRptName)
            sqlcommand.CommandText = szQuery
            rs = sqlcommand.ExecuteReader
            If rs.Read Then
                ' We found a record, so load the data
                rId = rs.Item("rptId")
                txtRptName.Text = rs.Item("ParmName")
                txtReportTitle.Text = DbUtils.NullToString(rs.Item("ParmTitle"))
                txtRptDesc.Text = DbUtils.NullToString(rs.Item("rptDescription"))
                cmbRptName.Text = DbUtils.NullToString(rs.Item("rptDispName"))
                txtReportPath.Text = DbUtils.NullToString(rs.Item("rptPath"))
                chkPlaceOnMenu.Checked = rs.Item("rptMenuFlag")
                chkViewReport.Checked = rs.Item("rptViewFlag")
                chkIncludeAll.Checked = rs.Item("rptIncludeAll")
                cmdRemoveAll_Click(Nothing, Nothing)
                If chkIncludeAll.Checked Then
                    radioInclude.Checked = True
                Else
                    If rs.Item("rptIncludeFlag") Then
                        radioInclude.Checked = True
                    Else
                        radioExclude.Checked = True
                    End If
                    ' Select and click the Add Button the servers as needed
                    i = 1
                    szTmp = DbUtils.NullToString(rs.Item("rptServerList"))
                    szParsedText = DbUtils.StripQuotes(DbUtils.szParseString(szTmp, ",", i))
                    Do While szParsedText <> ""
                        For n = 0 To lstServers.Items.Count - 1
                            If lstServers.Items(n) = szParsedText Then
                                lstServers.SetSelected(n, True)
                                Exit For
                            End If
                        Next n
                        i += 1
                        szParsedText = DbUtils.StripQuotes(DbUtils.szParseString(szTmp, ",", i))
                    Loop
                    cmdAdd_Click(Nothing, Nothing)
                End If
                chkCreatePath.Checked = rs.Item("rptCreateFlag")
                txtWhereClause.Text = DbUtils.NullToString(rs.Item("rptWhere"))
                If IsDBNull(rs.Item("rptTimeRange")) Then
                    ' Time range field is null, so Date Range was used for this report
                    ' Set the Start and end times
                    If Not IsDBNull(rs.Item("rptStartDate")) Then
                        dtStartDate.Value = rs.Item("rptStartDate")
                    End If
                    If Not IsDBNull(rs.Item("rptEndDate")) Then
                        dtEndDate.Value = rs.Item("rptEndDate")
                    End If
                Else
                    ' A Time Range was specified, so find the value in the list, and check it, and push the
                    ' Proper times into place
                    For n = 0 To clstDateRange.Items.Count - 1
                        If rs.Item("rptTimeRange") = clstDateRange.Items(n) Then
                            clstDateRange.SetItemCheckState(n, System.Windows.Forms.CheckState.Checked)
                            clstDateRange.SelectedIndex = n
                            clstDateRange_SelectedIndexChanged(Nothing, Nothing)
                            Exit For
                        End If
                    Next n
                End If
                bDataChanged = False
                Return True
            Else
                AppGlobals.PutMsg("Report Options for " & szRptName & " were not found.", DbUtils.PutMsgTypes.gblInfo, 0)
                rId = 0 ' No data for this report, so we're going to do an add
                Return False
            End If
        Catch exCmp As Exception
            rId = 0 ' This signals an add for any errors
            ' Error encountered. Tell user.
            AppGlobals.PutMsg("Error opening Report " & szRptName & "." & _
                    vbCrLf & exCmp.Message, DbUtils.PutMsgTypes.gblError, 0)
            Return False
        Finally
            DbUtils.CloseConnection(conn)
        End Try
    End Function
    Private Sub EnableControls()
        Dim vTmp As Control
        For Each vTmp In Me.Controls
            vTmp.Enabled = True
        Next
        chkIncludeAll_CheckedChanged(Nothing, Nothing)
        TabControl1.TabPages(2).Enabled = CurRpt.rptDateNeeded
        TabControl1.TabPages(3).Enabled = CurRpt.rptServerNeeded
    End Sub
    Private Sub DisableControls()
        Dim vTmp As Control
        Dim szType As String
        ' go through and disable all controls on the screen,
        ' except for the Command buttons, since we want a way out
        For Each vTmp In Me.Controls
            szType = TypeName(vTmp)
            If szType <> "Button" AndAlso szType <> "CommandButton" Then
                vTmp.Enabled = False
            End If
        Next
    End Sub
    Private Sub mnuExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub
    Private Sub cmdTestSQL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdTestSQL.Click
        ' See if we have a selection criteria
        If ValidateWhereClause() Then
            AppGlobals.PutMsg("Where Clause Executed OK", DbUtils.PutMsgTypes.gblInfo, 0)
        End If
    End Sub
    Private Sub cmbColumns_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbColumns.SelectedIndexChanged
        ' Get the column name selected and put it into the text field
        If Not bLoading Then
            txtWhereClause.Text = txtWhereClause.Text & cmbColumns.Text
        End If
    End Sub
    Private Sub txtRptName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtRptName.TextChanged
        bDataChanged = True
    End Sub
    Private Sub txtReportTitle_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtReportTitle.TextChanged
        bDataChanged = True
    End Sub
    Private Sub txtRptDesc_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtRptDesc.TextChanged
        bDataChanged = True
    End Sub
    Private Sub txtWhereClause_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtWhereClause.TextChanged
        bDataChanged = True
    End Sub
    Private Sub lstIncludeServers_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstIncludeServers.SelectedIndexChanged
        bDataChanged = True
    End Sub
    Private Sub txtReportPath_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtReportPath.TextChanged
        bDataChanged = True
    End Sub
    Private Sub chkCreatePath_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkCreatePath.CheckedChanged
        bDataChanged = True
    End Sub
    Private Sub chkPlaceOnMenu_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPlaceOnMenu.CheckedChanged
        bDataChanged = True
    End Sub
    Private Sub chkViewReport_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkViewReport.CheckedChanged
        bDataChanged = True
    End Sub
End Class
