Public Class Aj_2871 'Export Options

#Region "Variable Declarations"

    ' Create a structure for field names.
    '
    Private Structure FieldDesc
        Dim fname As String
        Dim ftype As String
        Dim flength As Integer
    End Structure

    ' Set up variables for the dialog.
    '
    Public ReportName As String ' var to hold the report name
    Private bDataChanged As Boolean  'var to hold if any data on this form has been changed
    Private rId As Integer 'var to hold the current options report type
    Private bLoading As Boolean 'global var to hold if the form is loading if setting text values
    Private bUpdatingDates As Boolean = False 'var to to if the dates are being updated internally
    Private conn As New OleDb.OleDbConnection 'Connection to the database
    Private sqlcommand As New OleDb.OleDbCommand 'Command Object
    Private bIncludeAll As Boolean  'global boolead - True if all servers are selected for report false if user picks
    Private bInclude As Boolean 'globabl variable- True if user is including selected servers; False if excluding
    Private CurRpt As Aj_1921.Rptinfo 'Hold the selected Report type
    Private fRpt As New Collection() ' Collection to hold the list of report types
    Private fDesc(0) As FieldDesc ' Array of FieldDesc structure

#End Region

    Public Sub New()
        MyBase.New()

        InitializeComponent()

    End Sub

#Region "Menu items"
    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Call Close()
    End Sub

#End Region

#Region "Form and Control Events"
    Private Sub RptOptions_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Used to initially load the form.
        '
        Call quadeTro.Aj_1921.Prologue(Me)

        ' Load the report templates.
        '
        Call LoadTemplates(cmbRptName)

        ' Load the server list.
        '
        Call LoadServer(lstServers)

        chkViewReport.Checked = True
        chkIncludeAll.Checked = True
        radioInclude.Checked = True

        ' Build the date listing of different time ranges.
        '
        With clstDateRange.Items
            .Clear()
            .Add("aj_1217")
            clstDateRange.SetItemChecked(0, True)
            .Add("aj_1218")
            .Add("aj_1219")
            .Add("aj_1220")
            .Add("aj_1221")
            .Add("aj_1222")
            .Add("aj_1223")
            .Add("aj_1224")
            .Add("aj_1225")
        End With

        If ReportName <> "aj_46" Then
            ' If starting dialog relates to a previously saved set of export options, 
            ' i.e., ReportName is set, reload the appropriate
            ' export options before initiating the export dialog.
            '
            LoadOptions(ReportName)
        End If

        bDataChanged = False
        Cursor.Current = Cursors.Default

    End Sub

    Private Sub Export_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

        If bDataChanged Then
            Select Case Aj_1921.Aj_1953("aj_1103", RegTools.PutMsgTypes.gblCancelOk, 3)
                Case MsgBoxResult.Yes
                    If SaveOptions() = False Then
                        e.Cancel = True
                        Exit Sub
                    End If
                Case MsgBoxResult.No
                    ' No code necessary for this case
                Case MsgBoxResult.Cancel
                    e.Cancel = True
                    Exit Sub
            End Select
        End If

        Call Aj_1921.Epilogue(Me) ' Close database connection...
    End Sub

    Private Sub cmbrptname_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbRptName.SelectedIndexChanged

        Dim i As Aj_1921.Rptinfo

        ' If the report type has been changed, reload the field names.
        '
        For Each i In fRpt
            CurRpt = i
            If CurRpt.rptDispName = cmbRptName.Text Then
                ' Loading information based on which report type the user 
                ' selected as the current report type.
                '
                LoadFieldNames()
                Exit For
            End If
        Next
        bDataChanged = True

    End Sub

    Private Sub radioInclude_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles radioInclude.CheckedChanged
        ' Sets a label letting the user know whether the servers listed 
        ' are selected for inclusion or exclusion.
        '
        If radioInclude.Checked Then
            lblServerIncExc.Text = "aj_1184"
        End If
        bDataChanged = True

    End Sub

    Private Sub radioExclude_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles radioExclude.CheckedChanged
        ' Sets a label letting the user know whether the servers listed 
        ' are selected for inclusion or exclusion.
        '
        If radioExclude.Checked Then
            lblServerIncExc.Text = "aj_1226"
        End If
        bDataChanged = True

    End Sub

    Private Sub dtStartDate_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtStartDate.ValueChanged
        ' When the start date changes, make sure the date ranges are all unchecked
        ' at the same time.
        '
        If bUpdatingDates = True Then
            ' We don't want to do anything while the dates are being updated internally.
            '
            Exit Sub
        End If

        ' Uncheck any checked date ranges.
        '
        For Each itm As Integer In clstDateRange.CheckedIndices
            clstDateRange.SetItemChecked(itm, False)
        Next

        bDataChanged = True

    End Sub

    Private Sub dtEndDate_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtEndDate.ValueChanged
        dtStartDate_ValueChanged(sender, e)
    End Sub

    Private Sub clstDateRange_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles clstDateRange.SelectedIndexChanged
        ' Handles clicks on the date range checklist box.
        '
        Dim itm As Integer
        Dim EndDate As DateTime
        Dim StartDate As DateTime

        ' Uncheck any checked date ranges.
        '
        For Each itm In clstDateRange.CheckedIndices
            If itm <> clstDateRange.SelectedIndex Then
                clstDateRange.SetItemChecked(itm, False)
            End If
        Next

        ' Select a date range if appropriate.
        '
        If clstDateRange.CheckedItems.Count > 0 Then
            If clstDateRange.CheckedItems(0) <> "aj_1217" Then
                Call Aj_2961.Aj_2980(clstDateRange.CheckedItems(0), StartDate, EndDate)

                bUpdatingDates = True
                dtStartDate.Value = StartDate
                dtEndDate.Value = EndDate
                bUpdatingDates = False

            End If
        End If

        bDataChanged = True
    End Sub

    Private Sub cmdSaveopt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSave.Click
        If ValidateInput() Then
            SaveOptions()
        End If

    End Sub

    Private Sub cmdLoadOpt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If GetOptFilename(OpenFileDialog1) = DialogResult.OK Then
            LoadOptions((OpenFileDialog1.FileName.ToString.Trim))
        End If
    End Sub

    Private Sub cmdAddAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAddAll.Click
        For i As Integer = 0 To lstServers.Items.Count - 1
            lstIncludeServers.Items.Add(lstServers.Items(i))
        Next
        lstServers.Items.Clear()
    End Sub

    Private Sub cmdAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAdd.Click
        Dim i As Integer, j As Integer
        For i = 0 To lstServers.SelectedItems.Count - 1
            lstIncludeServers.Items.Add(lstServers.SelectedItems(i))
        Next
        For j = 0 To lstServers.SelectedItems.Count - 1
            lstServers.Items.Remove(lstServers.SelectedItems(0))
        Next
    End Sub

    Private Sub cmdRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRemove.Click
        Dim i As Integer, j As Integer
        For i = 0 To lstIncludeServers.SelectedItems.Count - 1
            lstServers.Items.Add(lstIncludeServers.SelectedItems(i))
        Next
        For j = 0 To lstIncludeServers.SelectedItems.Count - 1
            lstIncludeServers.Items.Remove(lstIncludeServers.SelectedItems(0))
        Next
    End Sub

    Private Sub cmdRemoveAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRemoveAll.Click
        For i As Integer = 0 To lstIncludeServers.Items.Count - 1
            lstServers.Items.Add(lstIncludeServers.Items(i))
        Next
        lstIncludeServers.Items.Clear()
    End Sub

    Private Sub chkIncludeAll_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkIncludeAll.CheckedChanged
        ' Allows the user to set options relating to including / excluding all, 
        ' or only certain servers.
        '
        lstServers.Enabled = (chkIncludeAll.Checked = False)
        lstIncludeServers.Enabled = (chkIncludeAll.Checked = False)
        cmdAdd.Enabled = (chkIncludeAll.Checked = False)
        cmdRemove.Enabled = (chkIncludeAll.Checked = False)
        cmdAddAll.Enabled = (chkIncludeAll.Checked = False)
        cmdRemoveAll.Enabled = (chkIncludeAll.Checked = False)
        radioExclude.Enabled = (chkIncludeAll.Checked = False)
        radioInclude.Enabled = (chkIncludeAll.Checked = False)
        bDataChanged = True
    End Sub

    Private Sub cmdBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFileLookup.Click
        ' Handles the lookup of the filename.
        '
        If GetFilename(OpenFileDialog1) = DialogResult.OK Then
            If OpenFileDialog1.FileName.ToString.Trim <> "aj_46" Then
                If OpenFileDialog1.FileName.Length <= txtReportPath.MaxLength Then
                    txtReportPath.Text = OpenFileDialog1.FileName.ToString.Trim
                Else
                    txtReportPath.Text = OpenFileDialog1.FileName.Substring(0, txtReportPath.MaxLength)
                    Aj_1921.Aj_1953("aj_2174" & txtReportPath.MaxLength & "aj_2175" & vbNewLine & "aj_2918", RegTools.PutMsgTypes.gblError, 0)

                End If
            End If
        End If
    End Sub

    Private Function GetFilename(ByVal obj) As DialogResult
        With obj
            .AddExtension = True
            .DefaultExt = "aj_2919"
            .Filter = "aj_2920"
            .Title = "aj_2921"
            .CheckFileExists = False
            .CheckPathExists = True
            .ValidateNames = True
            .RestoreDirectory = True
            If txtReportPath.Text.ToString.Trim <> "aj_46" Then
                .FileName = txtReportPath.Text.ToString.Trim
            Else
                If txtRptName.Text.Trim <> "aj_46" Then
                    .FileName = txtRptName.Text.Trim & ".txt"
                End If
            End If
            Return .ShowDialog()
        End With
    End Function

    Private Function GetOptFilename(ByVal obj) As DialogResult
        With obj
            .AddExtension = True
            .DefaultExt = "aj_1235"
            .Filter = "aj_2922"
            .Title = "aj_2923"
            .CheckFileExists = False
            .CheckPathExists = True
            .ValidateNames = True
            .RestoreDirectory = True
            Return .ShowDialog()
        End With
    End Function

    Private Sub cmdBuild_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBuild.Click
        If ValidateInput() Then
            Me.Cursor = Cursors.WaitCursor
            If DoBuild() Then
                Aj_1921.Aj_1953("aj_2496", RegTools.PutMsgTypes.gblInfo, 0)
            End If
            Me.Cursor = Cursors.Default
        End If

    End Sub

#End Region

#Region "Private Subs"

    Private Function LoadTemplates(ByVal cmb As ComboBox, Optional ByVal szText As String = "") As Boolean

        Dim sqldatareader As OleDb.OleDbDataReader
        Dim r As New Aj_1921.Rptinfo

        If RegTools.OpenDB(conn) Then
            Try

                sqlcommand.CommandText = "SELECT * FROM [aj_2925]"
                sqlcommand.Connection = conn
                sqldatareader = sqlcommand.ExecuteReader()
                cmb.Items.Clear()
                While sqldatareader.Read

                    cmb.Items.Add(sqldatareader.Item("aj_2500"))

                    r.rptDispName = sqldatareader.Item("aj_2500")
                    r.rptFileName = sqldatareader.Item("aj_2503")
                    r.rptTblName = sqldatareader.Item("aj_1243")
                    r.rptDateNeeded = sqldatareader.Item("aj_1244")
                    r.rptServerNeeded = sqldatareader.Item("aj_1245")

                    fRpt.Add(r)

                End While

                sqldatareader.Close()

                If szText = "aj_46" Then
                    CurRpt = fRpt.Item(1)
                    cmb.Text = cmb.Items.Item(0).ToString
                Else
                    cmb.Text = szText
                End If

            Catch ex As Exception
                Call Aj_1921.Aj_1957(ex, Me.Name.ToString, False)
            Finally
                Call RegTools.CloseDB(conn)
            End Try

        End If


    End Function

    Private Function LoadServer(ByVal lst As ListBox) As Boolean
        Dim sqldatareader As OleDb.OleDbDataReader

        If RegTools.OpenDB(conn) Then

            Try
                sqlcommand.CommandText = "SELECT * FROM [aj_1247]"
                sqlcommand.Connection = conn
                sqldatareader = sqlcommand.ExecuteReader()
                lst.Items.Clear()
                While sqldatareader.Read
                    lst.Items.Add(sqldatareader.Item("aj_514"))
                End While

                sqldatareader.Close()
            Catch ex As Exception
                Call Aj_1921.Aj_1957(ex, Me.Name.ToString, False)
            Finally
                Call RegTools.CloseDB(conn)
            End Try
        End If
    End Function

    Private Function LoadFieldNames()
        ' Code in this function sets up the column listing.
        '
        Dim MySqlDataReader As System.Data.OleDb.OleDbDataReader
        Dim MySqlConnection As New System.Data.OleDb.OleDbConnection
        Dim MySqlCommand As New System.Data.OleDb.OleDbCommand
        Dim SqlString As String, i As Integer

        ' Set the global variable that loading is occurring so we don't
        ' have the OnChange routine activated
        '
        bLoading = True

        ' First, open a connection to the database
        '
        If RegTools.OpenDB(MySqlConnection) Then
            ' Then use the data connection to read the columns of the report table
            '
            Try
                SqlString = "SELECT TOP 1 * FROM " & CurRpt.rptTblName
                MySqlCommand.CommandText = SqlString
                MySqlCommand.Connection = MySqlConnection

                MySqlDataReader = MySqlCommand.ExecuteReader()

                Dim schemaTable As DataTable = MySqlDataReader.GetSchemaTable()

                Dim r As DataRow

                ReDim fDesc(schemaTable.Rows.Count - 1)
                cmbColumns.Items.Clear()

                For i = 0 To schemaTable.Rows.Count - 1
                    r = schemaTable.Rows.Item(i)
                    fDesc(i).fname = r.Item(0).ToString
                    fDesc(i).flength = r.Item(2).ToString
                    fDesc(i).ftype = r.Item(6).ToString
                    cmbColumns.Items.Add("[" & fDesc(i).fname & "]")
                Next

                cmbColumns.Text = cmbColumns.Items.Item(0)

                MySqlDataReader.Close()

            Catch ex As Exception
                Call Aj_1921.Aj_1957(ex, Me.Name.ToString, False)
            Finally
                Call RegTools.CloseDB(MySqlConnection)
                bLoading = False
            End Try

            ' Enable / disable tabs based on the report type.
            '
            TabControl1.TabPages(2).Enabled = CurRpt.rptDateNeeded
            TabControl1.TabPages(1).Enabled = CurRpt.rptServerNeeded

        End If
    End Function

    Private Function ValidateInput() As Boolean
        ' Verify that the required information is present before we initiate the
        ' build cycle via the fOpt class.
        '
        If Trim(cmbRptName.Text) = "aj_46" Then
            Call Aj_1921.Aj_1953("aj_2927", RegTools.PutMsgTypes.gblError, 0)
            TabControl1.SelectedIndex = 0
            cmbRptName.Focus()
            Return False
        End If


        If Trim(txtReportTitle.Text) = "aj_46" Then
            Call Aj_1921.Aj_1953("aj_2928", RegTools.PutMsgTypes.gblError, 0)
            TabControl1.SelectedIndex = 0
            txtReportTitle.Focus()
            Return False
        End If

        If CurRpt.rptServerNeeded = True Then
            ' Only need to check for servers if the server tab is active in the 
            ' options dialog.
            '
            If chkIncludeAll.Checked = False Then
                If radioInclude.Checked = True And lstIncludeServers.Items.Count = 0 Then
                    Call Aj_1921.Aj_1953("aj_2929", RegTools.PutMsgTypes.gblError, 0)
                    TabControl1.SelectedIndex = 1
                    lstIncludeServers.Focus()
                    Return False
                End If
            End If
        End If

        ' Check date-related criteria if applicable.
        '
        If CurRpt.rptDateNeeded = True Then
            If clstDateRange.CheckedItems.Count = 0 Then
                If dtStartDate.Value > Now() Then
                    Call Aj_1921.Aj_1953("aj_1255", RegTools.PutMsgTypes.gblError, 0)
                    TabControl1.SelectedIndex = 2
                    dtStartDate.Focus()
                    Return False
                End If
                If dtEndDate.Value < dtStartDate.Value Then
                    Call Aj_1921.Aj_1953("aj_1256", RegTools.PutMsgTypes.gblError, 0)
                    TabControl1.SelectedIndex = 2
                    dtEndDate.Focus()
                    Return False
                End If
            End If
        End If

        ' Test the where clause validation.
        '
        If ValidateWhereClause() = False Then
            TabControl1.SelectedIndex = 3
            txtWhereClause.Focus()
            Return False
        End If

        Return True

    End Function

    Private Function ValidateWhereClause() As Boolean
        If Trim(txtWhereClause.Text) = "aj_46" Then
            Return True
        End If

        Dim sqldatareader As OleDb.OleDbDataReader
        Dim SqlString As String

        Try
            Call RegTools.OpenDB(conn)
            sqlcommand.Connection = conn

            SqlString = "SELECT * FROM " & CurRpt.rptTblName & " WHERE " & txtWhereClause.Text
            sqlcommand.CommandText = SqlString
            sqldatareader = sqlcommand.ExecuteReader()
            Return True
        Catch ex As Exception
            Call Aj_1921.Aj_1953("aj_2931" & vbNewLine & _
                                 ex.Message, RegTools.PutMsgTypes.gblWarning, 0)
            Return False
        Finally
            Call RegTools.CloseDB(conn)
        End Try

    End Function

    Private Function DoBuild() As Boolean
        Dim fOpt As New ReportBuilder

        With fOpt
            .RptName = txtRptName.Text
            .RptTitle = txtReportTitle.Text
            .RptPath = txtReportPath.Text

            Dim szRptName As String
            If clstDateRange.CheckedItems.Count > 0 Then
                szRptName = clstDateRange.CheckedItems.Item(0).ToString
            Else
                szRptName = "aj_46"
            End If

            .RptSQL = Aj_2961.Aj_2965(CurRpt, chkIncludeAll.Checked, szRptName, dtStartDate.Value, dtEndDate.Value, txtWhereClause.Text, radioInclude.Checked, BuildServerList)

            .RptCreatePath = chkCreatePath.Checked
            .RptStartDate = dtStartDate.Value
            .RptEndDate = dtEndDate.Value
            .RptDateRange = clstDateRange.SelectedItem
            .RptTemplate = CurRpt.rptFileName
            If .Run() Then
                If chkViewReport.Checked Then
                    Call Aj_2961.Aj_2986(.RptFileName)
                    Return False
                Else
                    Return True
                End If
            Else
                Call Aj_1921.Aj_1953("aj_2511" & txtRptName.Text & "aj_2512" & vbNewLine & .RptMessage, RegTools.PutMsgTypes.gblError, 0)
                Return False
            End If
        End With

    End Function

    Private Function BuildServerList() As String
        Dim szServers As String = "aj_46"
        For i As Integer = 0 To lstIncludeServers.Items.Count - 1
            szServers = szServers & RegTools.QuoteText(lstIncludeServers.Items(i)) & "aj_128"
        Next
        If szServers <> "aj_46" Then
            Return szServers.Substring(0, szServers.Length - 1)
        End If
    End Function

    Private Function SaveOptions() As Boolean
        Dim n As Long
        Dim SqlString As String
        Dim szDateRange As String

        Dim szServers As String = BuildServerList()

        If clstDateRange.CheckedItems.Count > 0 Then szDateRange = clstDateRange.CheckedItems(0)

        Try
            Call RegTools.OpenDB(conn)
            sqlcommand.Connection = conn
            If rId = 0 Then
                ' rId is not set, therefore this is a new report option.
                '
                SqlString = "INSERT INTO aj_2519"
                SqlString = SqlString & " (rptDispName, rptTitle, rptTypeDesc, rptDescription, rptTypeID, rptFilePath, rptPlaceOnMenu, rptNoScreen, rptIncludeAll, rptServers, rptIncInc, rptCreatePath, rptDateRange, rptStartDate, rptEndDate, rptWhere)"
                SqlString = SqlString & " VALUES (" & RegTools.QuoteText(txtRptName.Text) & _
                    "aj_128" & RegTools.QuoteText(txtReportTitle.Text) & _
                    "aj_128" & RegTools.QuoteText(cmbRptName.Text) & _
                    "aj_128" & RegTools.QuoteText(txtRptDesc.Text) & _
                    "aj_128" & 0 & _
                    "aj_128" & RegTools.QuoteText(txtReportPath.Text) & _
                    "aj_128" & chkPlaceOnMenu.Checked & _
                    "aj_128" & chkViewReport.Checked & _
                    "aj_128" & chkIncludeAll.Checked & _
                    "aj_335" & RegTools.QuoteText(szServers) & _
                    "aj_128" & radioInclude.Checked & _
                    "aj_128" & chkCreatePath.Checked & _
                    "aj_128" & RegTools.QuoteText(szDateRange) & _
                    "aj_128" & RegTools.DbDate(dtStartDate.Value) & _
                    "aj_128" & RegTools.DbDate(dtEndDate.Value) & _
                    "aj_128" & RegTools.QuoteText(txtWhereClause.Text) & _
                    "')"

                sqlcommand.CommandText = SqlString

                n = sqlcommand.ExecuteNonQuery

                sqlcommand.CommandText = "SELECT @@IDENTITY FROM [aj_2516]"
                rId = sqlcommand.ExecuteScalar

            Else
                'Updating dbase
                SqlString = "UPDATE aj_2519 SET "
                SqlString = SqlString & "[rptDispName]='" & RegTools.QuoteText(txtRptName.Text) & "aj_335"
                SqlString = SqlString & "[rptTitle]='" & RegTools.QuoteText(txtReportTitle.Text) & "aj_335"
                SqlString = SqlString & "[rptTypeDesc]='" & RegTools.QuoteText(cmbRptName.Text) & "aj_335"
                SqlString = SqlString & "[rptDescription]='" & RegTools.QuoteText(txtRptDesc.Text) & "aj_335"
                SqlString = SqlString & "[rptTypeID]=" & 0 & "aj_335"
                SqlString = SqlString & "[rptFilePath]='" & RegTools.QuoteText(txtReportPath.Text) & "aj_335"
                SqlString = SqlString & "[rptPlaceOnMenu]=" & chkPlaceOnMenu.Checked & "aj_335"
                SqlString = SqlString & "[rptNoScreen]=" & chkViewReport.Checked & "aj_335"
                SqlString = SqlString & "[rptIncludeAll]=" & chkIncludeAll.Checked & "aj_335"
                SqlString = SqlString & "[rptServers]='" & RegTools.QuoteText(szServers) & "aj_335"
                SqlString = SqlString & "[rptIncInc]=" & radioInclude.Checked & "aj_335"
                SqlString = SqlString & "[rptCreatePath]=" & chkCreatePath.Checked & "aj_335"
                SqlString = SqlString & "[rptDateRange]='" & RegTools.QuoteText(szDateRange) & "aj_335"
                SqlString = SqlString & "[rptStartDate]='" & RegTools.DbDate(dtStartDate.Value) & "aj_335"
                SqlString = SqlString & "[rptEndDate]='" & RegTools.DbDate(dtEndDate.Value) & "aj_335"
                SqlString = SqlString & "[rptWhere]='" & RegTools.QuoteText(txtWhereClause.Text) & "' "
                SqlString = SqlString & "WHERE [ID] = " & rId

                sqlcommand.CommandText = SqlString
                n = sqlcommand.ExecuteNonQuery

            End If

            Call RegTools.CloseDB(conn)
            bDataChanged = False

            'update the report form with the changes
            'the entries are by named & selected
            Try
                'the refresh of the dropdown may cause trouble
                'refresh dropdown from report form
                Aj_2961.gblRptForm.Aj_2543(rId, txtRptName.Text, txtReportTitle.Text, txtRptDesc.Text)
                'refresh dropdown on screen
                Call Aj_1921.obnetoMainref.BuildReportItems()
            Catch ex As System.Exception
                'probably trouble in dropdown refresh
            End Try
            Aj_1921.obnetoMainref.StatusBar1.Panels(0).Text = "aj_2953"

            Return True

        Catch ex As Exception
            Call RegTools.CloseDB(conn)
            Call Aj_1921.Aj_1953("aj_2954" & vbNewLine & ex.Message, RegTools.PutMsgTypes.gblWarning, 0)
            Return False
        End Try


    End Function

    Private Function LoadOptions(ByVal szRptName As String) As Boolean
        ' Code in this function is designed to select the correct report type and other
        ' associated information from the database.
        '

        ' This routine loads options associated with report options saved on another 
        ' form.  The report data is pulled based on where rptDispName is 
        ' equal to szRptName.
        '
        Dim e As System.EventArgs
        Dim sender As Object
        Dim SqlString As String
        Dim sqldatareader As OleDb.OleDbDataReader
        Dim j As Integer

        Try
            Call RegTools.OpenDB(conn)
            sqlcommand.Connection = conn
            SqlString = "SELECT * FROM aj_2516 WHERE rptDispName=" & RegTools.QuoteText(szRptName)
            sqlcommand.CommandText = SqlString
            sqldatareader = sqlcommand.ExecuteReader

            If sqldatareader.Read = True Then
                rId = sqldatareader.Item("aj_308") ' Internal report option record id field

                txtRptName.Text = sqldatareader.Item("aj_1905") ' Adhoc report name
                txtReportTitle.Text = RegTools.DbText(sqldatareader.Item("aj_2493")) ' Text description for printing in report header
                txtRptDesc.Text = RegTools.DbText(sqldatareader.Item("aj_603")) ' Text field
                cmbRptName.Text = RegTools.DbText(sqldatareader.Item("aj_2500")) ' Text report name shares common HrlySumm etc

                txtReportPath.Text = RegTools.DbText(sqldatareader.Item("aj_2503")) ' where to store the file
                chkPlaceOnMenu.Checked = sqldatareader.Item("aj_2957") ' Future menu entry location
                chkViewReport.Checked = sqldatareader.Item("aj_2510") ' True ViewReport False Export
                chkIncludeAll.Checked = sqldatareader.Item("aj_2507") ' Flag whether all servers are to be included.

                Call cmdRemoveAll_Click(sender, e)

                If chkIncludeAll.Checked Then
                    radioInclude.Checked = True
                Else
                    If sqldatareader.Item("aj_2509") Then
                        radioInclude.Checked = True
                    Else
                        radioExclude.Checked = True
                    End If

                    Dim posn As Integer
                    posn = 1

                    Dim tmpStr As String
                    Dim value As String
                    tmpStr = RegTools.DbText(sqldatareader.Item("aj_1311"))
                    value = RegTools.TrimQuotes(RegTools.szParseString(tmpStr, "aj_128", posn))
                    While value <> "aj_46"
                        For j = 0 To lstServers.Items.Count - 1
                            If lstServers.Items(j) = value Then
                                lstServers.SetSelected(j, True)
                                Exit For
                            End If
                        Next j
                        posn = posn + 1
                        value = RegTools.TrimQuotes(RegTools.szParseString(tmpStr, "aj_128", posn))
                    End While
                    Call cmdAdd_Click(sender, e)

                End If

                chkCreatePath.Checked = sqldatareader.Item("aj_2504") ' True = create a time specific directory on a different drive.

                txtWhereClause.Text = RegTools.DbText(sqldatareader.Item("aj_2508")) ' Custom where clause

                If IsDBNull(sqldatareader.Item("aj_2506")) Then ' custom date range
                    ' Loading a custom date range.
                    '
                    If Not IsDBNull(sqldatareader.Item("aj_1887")) Then
                        dtStartDate.Value = sqldatareader.Item("aj_1887") ' Start date
                    End If
                    If Not IsDBNull(sqldatareader.Item("aj_2505")) Then
                        dtEndDate.Value = sqldatareader.Item("aj_2505") ' End date
                    End If
                Else
                    ' Loading a predefined date range; must set that date range as being 
                    ' selected.
                    '
                    For j = 0 To clstDateRange.Items.Count - 1
                        If sqldatareader.Item("aj_2506") = clstDateRange.Items.Item(j) Then
                            clstDateRange.SetItemCheckState(j, CheckState.Checked)
                            clstDateRange.SelectedIndex = j
                            Call clstDateRange_SelectedIndexChanged(sender, e)
                            Exit For
                        End If
                    Next
                End If

                bDataChanged = False
                Return True
            Else
                ' Report option wasn't found.
                '
                Aj_1921.Aj_1953("aj_2511" & szRptName & "aj_2958", RegTools.PutMsgTypes.gblInfo, 0)
                rId = 0
                Return False

            End If

        Catch ex As Exception
            rId = 0
            Aj_1921.Aj_1953("aj_2959" & szRptName & "aj_851" & vbNewLine & ex.Message, RegTools.PutMsgTypes.gblError, 0)
            Return False
        Finally
            Call RegTools.CloseDB(conn)
        End Try


    End Function


    Private Sub EnableControls()
        ' Enables various controls on the form 
        '
        Dim i As Control
        Dim e As System.EventArgs
        Dim sender As Object

        For Each i In Me.Controls
            i.Enabled = True
        Next

        chkIncludeAll_CheckedChanged(sender, e)
        TabControl1.TabPages(2).Enabled = CurRpt.rptDateNeeded
        TabControl1.TabPages(3).Enabled = CurRpt.rptServerNeeded

    End Sub

    Private Sub DisableControls()

        Dim i As Control, tmpString As String

        For Each i In Me.Controls
            tmpString = TypeName(i)
            If tmpString <> "aj_1317" Then
                If tmpString <> "aj_1318" Then
                    i.Enabled = False
                End If
            End If
        Next
    End Sub

#End Region

#Region "Menu Items"

    Private Sub mnuExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Call Me.Close()
    End Sub

#End Region

#Region "aj_2532 Routines"
    '
    'This group of routines was added to allow portions of the old aj_2532.frm 
    'form to be pulled into this custom form and expanded upon.
    '

    Private Sub cmdTestSQL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdTestSQL.Click
        If ValidateWhereClause() Then
            Aj_1921.Aj_1953("aj_2960", RegTools.PutMsgTypes.gblInfo, 0)
        End If
    End Sub

    Private Sub cmbColumns_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbColumns.SelectedIndexChanged
        'load the where clause textbox with the selected column
        If bLoading = True Then
            Exit Sub
        End If
        txtWhereClause.Text = txtWhereClause.Text & cmbColumns.Text
    End Sub

#End Region

#Region "Set Change true routines"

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

#End Region


End Class
