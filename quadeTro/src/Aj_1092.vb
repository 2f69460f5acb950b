' Runs an export window that writes the rows of a chosen table to a quoted, delimited file or a
' fixed-width text file, and saves and restores its settings as a checksummed options file. On
' load it reads the table list (with per-table flags for date and server filtering), the server
' list and the date presets. Picking a table sets CurDB and reloads both the field checklist and
' the column descriptors in fDesc. Export runs ValidateInput and then DoExport, which copies the
' format choices into the b* fields before BuildSelectStatement and the writers read them. Most
' option handlers set bDataChanged, and the closing handler uses it to offer a save.
Imports System.Text
Imports System.IO
Imports System.ComponentModel
Imports quadeTro.Aj_714

Public Class Aj_1092

#Region "Private Data"

    ''' <summary>
    ''' Set by the option handlers and cleared after a successful save or load; while true, closing
    ''' the window prompts to save.
    ''' </summary>
    Private bDataChanged As Boolean
    ''' <summary>
    ''' True only while a chosen preset writes into the date pickers, so their change handler does
    ''' not uncheck that same preset.
    ''' </summary>
    Private bUpdatingDates As Boolean
    ''' <summary>
    ''' Path of the last options file loaded, or of one that failed to open; PutOptFilename proposes
    ''' it as the save name.
    ''' </summary>
    Private szCurrentOptionsFile As String = gszEMPTYSTRING
    ''' <summary>
    ''' Shared by LoadDB, LoadServer and DoExport. Each opens it through Aj_883 and releases it with
    ''' Aj_901, in a Finally block or on the early error path.
    ''' </summary>
    Private conn As New OleDb.OleDbConnection
    Private sqlcommand As New OleDb.OleDbCommand
    Private szLastDir As String = gszEMPTYSTRING

    ''' <summary>
    ''' These four are copied from the controls at the start of DoExport; BuildSelectStatement,
    ''' BuildServerlist and the writers read the copies, so they must not run before that copy.
    ''' </summary>
    Private bComma As Boolean
    Private bIncludeFieldNames As Boolean
    Private bIncludeAll As Boolean
    Private bInclude As Boolean
    ''' <summary>
    ''' The fDB entry whose display name matches the combo text; its two flags decide whether the
    ''' server and date tabs are enabled, validated, saved and used as filters.
    ''' </summary>
    Private CurDB As aDB
    ''' <summary>
    ''' One boxed aDB per row returned by the table-list query, in query order; as a VB Collection
    ''' it is indexed from 1.
    ''' </summary>
    Private fDB As New Collection

    Private Structure aDB
        Public dbDispName As String     'Display name
        Public dbTblName As String      'Actual name of table
        Public dbDateNeeded As Boolean
        Public dbServerNeeded As Boolean
    End Structure

    ''' <summary>
    ''' Holds one entry per column of the current table, filled by LoadFieldNames and searched by
    ''' column name in GetFieldDescriptor to choose fixed-width sizes.
    ''' </summary>
    Private fDesc(0) As fDef
    Private Structure fDef
        Public fname As String
        Public ftype As String
        Public flength As Integer
    End Structure

#End Region

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

#Region "Export Methods"

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub
    Private Sub Export_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The table and server lists are filled before any defaults are set, so the table
        ' selection handler has entries in fDB to match against.
        Aj_1905.Prologue(Me)
        LoadDB(cmbDbName, "")
        LoadServer(lstServers)
        radioComma.Checked = True
        chkIncludeAll.Checked = True
        radioInclude.Checked = True
        ' The presets are rebuilt with item 0 checked, so ValidateInput skips the explicit date
        ' checks until the user edits a date picker or unchecks the preset.
        clstDateRange.Items.Clear()
        clstDateRange.Items.Add(aj_44.aj_227("aj_1201"))
        clstDateRange.SetItemChecked(0, True)
        clstDateRange.Items.Add(aj_44.aj_227("aj_1202"))
        clstDateRange.Items.Add(aj_44.aj_227("aj_1203"))
        clstDateRange.Items.Add(aj_44.aj_227("aj_1204"))
        clstDateRange.Items.Add(aj_44.aj_227("aj_1205"))
        clstDateRange.Items.Add(aj_44.aj_227("aj_1206"))
        clstDateRange.Items.Add(aj_44.aj_227("aj_1207"))
        clstDateRange.Items.Add(aj_44.aj_227("aj_1208"))
        clstDateRange.Items.Add(aj_44.aj_227("aj_1209"))
        ' Setting the defaults above fires handlers that set the flag, so it is cleared last;
        ' otherwise an untouched window would prompt on close.
        bDataChanged = False
        System.Windows.Forms.Cursor.Current = Cursors.Default
    End Sub
    Private Sub Export_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim retVal As Integer
        ' Yes asks for a file and saves it, and closing is cancelled if the dialog is dismissed or
        ' the save fails. No closes without saving, and Cancel keeps the window open.
        If bDataChanged Then

            retVal = Aj_1905.Aj_1937(aj_44.aj_227("aj_1087"), PutMsgTypes.gblCancelOk, MsgBoxStyle.YesNoCancel)
            If retVal = MsgBoxResult.Yes Then
                If PutOptFilename(SaveFileDialog1) = Windows.Forms.DialogResult.OK Then
                    If Not (SaveOptions(SaveFileDialog1.FileName.ToString.Trim)) Then
                        e.Cancel = True
                        Return
                    End If
                Else
                    e.Cancel = True
                    Return
                End If
            ElseIf retVal = MsgBoxResult.Cancel Then
                e.Cancel = True
                Return
            End If
        End If
        ' Reached only when closing was not cancelled.
        Aj_1905.Epilogue(Me)                 'Unload this form
    End Sub

    Private Sub cmbDbName_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbDbName.SelectedIndexChanged
        ' The field CurDB is itself the loop variable, so after Exit For it keeps the matching
        ' entry for LoadFieldNames and every later export step.
        For Each CurDB In fDB
            If CurDB.dbDispName = cmbDbName.Text Then
                LoadFieldNames(clstFieldsToExport)
                Exit For
            End If
        Next
        bDataChanged = True
    End Sub

    Private Sub radioInclude_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radioInclude.CheckedChanged
        If radioInclude.Checked Then
            lblServerIncExc.Text = aj_44.aj_227("aj_1168")
        End If
        bDataChanged = True
    End Sub
    Private Sub radioExclude_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radioExclude.CheckedChanged
        If radioExclude.Checked Then
            lblServerIncExc.Text = aj_44.aj_227("aj_1210")
        End If
        bDataChanged = True
    End Sub

    Private Sub dtStartDate_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dtStartDate.ValueChanged
        ' A manual date edit clears all preset checks, which makes ValidateInput,
        ' BuildSelectStatement and SaveOptions use the picker values instead of a preset name.
        If Not (bUpdatingDates) Then
            ' We will manually uncheck the selected preset date range.
            ' The custom date range will be implied with the controls.
            Dim i As Integer
            For Each i In Me.clstDateRange.CheckedIndices
                Me.clstDateRange.SetItemChecked(i, False)
            Next
            bDataChanged = True
        End If
    End Sub
    Private Sub dtEndDate_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dtEndDate.ValueChanged
        ' Both pickers share one handler, so either edit clears the preset.
        dtStartDate_ValueChanged(sender, e)
    End Sub

    Private Sub clstDateRange_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles clstDateRange.SelectedIndexChanged
        Dim i As Integer

        '===========
        ' Uncheck all of the preset date range choices (except the one you clicked on).
        ' The datacontrols will reflect the preset ranges.
        For Each i In Me.clstDateRange.CheckedIndices
            If i <> Me.clstDateRange.SelectedIndex Then
                Me.clstDateRange.SetItemChecked(i, False)
            End If
        Next

        ' Only do this if they clicked on one of the preset ranges.
        ' Do not bother, if they clicked on the "Custom Range" option.
        '===========
        If Me.clstDateRange.CheckedItems.Count > 0 AndAlso Me.clstDateRange.CheckedItems.Item(0) <> aj_44.aj_227("aj_1201") Then
            Dim strStartDate As Date
            Dim strEndDate As Date

            ' So, if they clicked on one of the preset ranges...
            ' Get the dates for that specific date range.
            Aj_2941.Aj_2960(CStr(Me.clstDateRange.CheckedItems.Item(0)), strStartDate, strEndDate)

            ' Before we set the dates, disable the controls from running.
            bUpdatingDates = True

            ' Load the dates.
            Me.dtStartDate.Value = strStartDate
            Me.dtEndDate.Value = strEndDate

            ' After setting the dates, enable the controls to run.
            bUpdatingDates = False
        End If
        bDataChanged = True
    End Sub


    Private Sub cmdSaveopt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSaveopt.Click
        ' Saving here does not change szCurrentOptionsFile; only LoadOptions sets it.
        If (PutOptFilename(SaveFileDialog1) = Windows.Forms.DialogResult.OK) Then
            SaveOptions(SaveFileDialog1.FileName.ToString.Trim)
        End If
    End Sub
    Private Sub cmdLoadOpt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLoadOpt.Click
        If (GetOptFilename(OpenFileDialog1) = Windows.Forms.DialogResult.OK) Then
            LoadOptions(OpenFileDialog1.FileName.ToString.Trim)
        End If
    End Sub

    Private Sub cmdAddAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAddAll.Click
        Dim i As Integer
        ' The items are copied and the source list is then cleared in one step, so indexes stay
        ' stable during the copy.
        For i = 0 To lstServers.Items.Count - 1
            lstIncludeServers.Items.Add(lstServers.Items(i))
        Next i
        lstServers.Items.Clear()
    End Sub

    Private Sub cmdAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAdd.Click
        Dim i As Integer
        ' The first pass copies the selected items, and the second removes SelectedItems(0)
        ' repeatedly because each removal shifts the remaining selection down. The loop bound is
        ' read once, so it runs as many times as there were selections.
        For i = 0 To lstServers.SelectedItems.Count - 1
            lstIncludeServers.Items.Add(lstServers.SelectedItems(i))
        Next
        For i = 0 To lstServers.SelectedItems.Count - 1
            lstServers.Items.Remove(lstServers.SelectedItems(0))
        Next
    End Sub

    ''' <summary>
    ''' Mirrors cmdAdd_Click in the other direction, using the same copy-then-remove-first pattern.
    ''' </summary>
    Private Sub cmdRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRemove.Click
        Dim i As Integer
        For i = 0 To lstIncludeServers.SelectedItems.Count - 1
            lstServers.Items.Add(lstIncludeServers.SelectedItems(i))
        Next
        For i = 0 To lstIncludeServers.SelectedItems.Count - 1
            lstIncludeServers.Items.Remove(lstIncludeServers.SelectedItems(0))
        Next
    End Sub

    Private Sub cmdRemoveAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRemoveAll.Click
        Dim i As Integer
        For i = 0 To lstIncludeServers.Items.Count - 1
            lstServers.Items.Add(lstIncludeServers.Items(i))
        Next i
        lstIncludeServers.Items.Clear()
    End Sub

    Private Sub radioComma_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radioComma.CheckedChanged
        ' The header row is written only in comma mode (DoExport tests bIncludeFieldNames And
        ' bComma), so the checkbox is enabled only there.
        chkIncludeFieldNames.Enabled = radioComma.Checked
        bDataChanged = True
    End Sub

    Private Sub chkIncludeAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkIncludeAll.CheckedChanged
        ' When every server is included, the per-server lists and the include/exclude choice are
        ' disabled because ValidateInput and BuildSelectStatement then ignore them.
        lstServers.Enabled = Not (chkIncludeAll.Checked)
        lstIncludeServers.Enabled = Not (chkIncludeAll.Checked)
        cmdAdd.Enabled = Not (chkIncludeAll.Checked)
        cmdRemove.Enabled = Not (chkIncludeAll.Checked)
        cmdAddAll.Enabled = Not (chkIncludeAll.Checked)
        cmdRemoveAll.Enabled = Not (chkIncludeAll.Checked)
        radioExclude.Enabled = Not (chkIncludeAll.Checked)
        radioInclude.Enabled = Not (chkIncludeAll.Checked)
        bDataChanged = True
    End Sub

    Private Sub cmdFileLookup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFileLookup.Click
        Dim retval As Windows.Forms.DialogResult
        retval = GetFileName(OpenFileDialog1)
        If retval = Windows.Forms.DialogResult.OK Then
            ' An empty name from the dialog leaves the current text unchanged.
            If OpenFileDialog1.FileName.ToString.Trim <> gszEMPTYSTRING Then
                txtExportFileName.Text = OpenFileDialog1.FileName.ToString.Trim
            End If
        End If
    End Sub

#End Region

#Region "Dialog Methods"

    Private Function GetFileName(ByVal obj As OpenFileDialog) As System.Windows.Forms.DialogResult
        Dim obj1 As OpenFileDialog
        obj1 = obj
        With obj1
            .AddExtension = True
            ' The default extension and filter follow the chosen format, so a comma export and a
            ' fixed-width export propose different file types.
            If radioComma.Checked Then
                .DefaultExt = aj_44.aj_227("aj_1214")
                .Filter = aj_44.aj_227("aj_1215")
            Else
                .DefaultExt = aj_44.aj_227("aj_1216")
                .Filter = aj_44.aj_227("aj_1217")
            End If
            .Title = aj_44.aj_227("aj_1218")
            ' CheckFileExists is off so a new export file can be named; DoExport handles any
            ' existing file with its overwrite prompt.
            .CheckFileExists = False
            .CheckPathExists = True
            .ValidateNames = True
            .RestoreDirectory = True
            If txtExportFileName.Text.ToString.Trim <> gszEMPTYSTRING Then
                .FileName = (txtExportFileName.Text.ToString.Trim)
            Else
                .FileName = gszEMPTYSTRING
            End If
        End With
        Return (obj1.ShowDialog)
    End Function

    ''' <summary>
    ''' The parameter is typed Object, so the With block binds late and accepts any dialog that has
    ''' these members; it is called with OpenFileDialog1.
    ''' </summary>
    Private Function GetOptFilename(ByVal obj As Object) As System.Windows.Forms.DialogResult
        Dim obj1 As Object
        obj1 = obj
        With obj1
            .AddExtension = True
            .DefaultExt = aj_44.aj_227("aj_1219")
            .Filter = aj_44.aj_227("aj_1220")
            .Title = aj_44.aj_227("aj_1221")
            .CheckFileExists = False
            .CheckPathExists = True
            ' With no remembered folder, the start folder comes from g.dbLocation passed through
            ' Aj_923 and Aj_925, followed by aj_1144.
            If szLastDir <> gszEMPTYSTRING Then
                .InitialDirectory = szLastDir
            Else
                .initialdirectory = Aj_925(Aj_923(g.dbLocation)) & aj_44.aj_227("aj_1144")
            End If
            .ValidateNames = True
            .RestoreDirectory = True
            Return .ShowDialog
        End With
    End Function

    Private Function PutOptFilename(ByVal obj As SaveFileDialog) As System.Windows.Forms.DialogResult
        Dim obj1 As SaveFileDialog
        obj1 = obj
        With obj1
            .AddExtension = True
            .DefaultExt = aj_44.aj_227("aj_1219")
            .Filter = aj_44.aj_227("aj_1220")
            .Title = aj_44.aj_227("aj_1221")
            .CheckFileExists = False
            .CheckPathExists = True
            If szLastDir <> gszEMPTYSTRING Then
                .InitialDirectory = szLastDir
            Else
                .InitialDirectory = Aj_925(Aj_923(g.dbLocation)) & aj_44.aj_227("aj_1144")
            End If
            ' Proposes the last loaded options file, so loading and then saving overwrites the
            ' same file by default.
            If szCurrentOptionsFile <> gszEMPTYSTRING Then
                .FileName = szCurrentOptionsFile
            Else
                .FileName = aj_44.aj_227("aj_19")
            End If
            .ValidateNames = True
            .RestoreDirectory = True
            Return .ShowDialog()
        End With
    End Function

#End Region

#Region "DoExport"

    Private Sub cmdExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdExport.Click
        ' The wait cursor and the export run only after validation passes, and the success message
        ' appears only when DoExport returns True.
        If ValidateInput() Then
            Me.Cursor = Cursors.WaitCursor
            If DoExport() Then
                Aj_1905.Aj_1937(aj_44.aj_227("aj_1222"), PutMsgTypes.gblInfo, 0)
            End If
            Me.Cursor = Cursors.Default
        End If
    End Sub

    Private Function LoadDB(ByVal cmb As System.Windows.Forms.ComboBox, Optional ByVal szText As String = gszEMPTYSTRING) As Boolean
        Dim aRow As aDB
        With cmb
            ' If Aj_883 does not succeed, nothing is loaded and the function returns its default
            ' False.
            If Aj_883(conn) Then
                Try
                    sqlcommand.CommandText = aj_44.aj_227("aj_1225")
                    sqlcommand.Connection = conn
                    Dim rs As OleDb.OleDbDataReader
                    rs = sqlcommand.ExecuteReader()

                    .Items.Clear()
                    While rs.Read()
                        .Items.Add(rs(aj_44.aj_227("aj_1226")))
                        aRow.dbDispName = CStr(rs(aj_44.aj_227("aj_1226")))
                        aRow.dbTblName = CStr(rs(aj_44.aj_227("aj_1227")))
                        aRow.dbDateNeeded = CBool(rs(aj_44.aj_227("aj_1228")))
                        aRow.dbServerNeeded = CBool(rs(aj_44.aj_227("aj_1229")))
                        ' The structure is boxed as a copy, so reusing aRow on the next row does
                        ' not change entries already added.
                        fDB.Add(aRow, , , )
                    End While
                    rs.Close()
                    ' With no text given, CurDB and the combo start on the first table (Collection
                    ' index 1 matches combo index 0). When the query returns no rows, these lines
                    ' throw and the exception goes to Aj_1941.
                    If szText = gszEMPTYSTRING Then

                        CurDB = fDB.Item(1)
                        .Text = .Items(0).ToString

                    Else
                        .Text = szText
                    End If
                Catch e As Exception
                    Aj_1905.Aj_1941(e, Me.Name.ToString, False)
                Finally
                    Aj_901(conn)
                End Try
            End If
        End With
    End Function

    Private Function LoadServer(ByVal lst As System.Windows.Forms.ListBox) As Boolean
        With lst
            If Aj_883(conn) Then
                Try
                    ' Fills the server list from column aj_514 of the query result; the include
                    ' list is left as it is.
                    sqlcommand.CommandText = aj_44.aj_227("aj_1231")
                    sqlcommand.Connection = conn
                    Dim rs As OleDb.OleDbDataReader
                    rs = sqlcommand.ExecuteReader()
                    .Items.Clear()
                    While rs.Read()
                        .Items.Add(rs(aj_44.aj_227("aj_514")))
                    End While
                    rs.Close()
                Catch e As Exception
                    Aj_1905.Aj_1941(e, Me.Name.ToString, False)
                Finally
                    Aj_901(conn)
                End Try
            End If
        End With
    End Function

    Private Function LoadFieldNames(ByVal clst As System.Windows.Forms.CheckedListBox)
        ' Uses its own local connection object rather than the form's conn field, and runs it
        ' through the same Aj_883/Aj_901 pair.
        Dim conn As New OleDb.OleDbConnection
        Dim row As DataRow
        Dim rs As OleDb.OleDbDataReader
        Dim szSqlstr As String
        Dim idx As Integer
        If Aj_883(conn) Then
            Try
                szSqlstr = aj_44.aj_227("aj_1234") & CurDB.dbTblName
                sqlcommand.CommandText = szSqlstr
                sqlcommand.Connection = conn
                ' SchemaOnly returns column metadata without row data, which is all that is needed
                ' to build the checklist and fDesc.
                rs = sqlcommand.ExecuteReader(CommandBehavior.SchemaOnly)
                Dim dt1 As DataTable
                dt1 = rs.GetSchemaTable

                ' fDesc is resized to the column count; for a table with three columns it becomes
                ' fDesc(0) to fDesc(2).
                ReDim fDesc(0 To (dt1.Rows.Count) - 1)
                clst.Items.Clear()
                For idx = 0 To dt1.Rows.Count - 1
                    row = dt1.Rows(idx)
                    ' Schema-table columns are read by position: 0 for the column name, 2 for its
                    ' size and 6 for the provider type number that sized() switches on.
                    fDesc(idx).fname = (row(0).ToString)
                    fDesc(idx).flength = CInt(row(2).ToString)
                    fDesc(idx).ftype = (row(6).ToString)
                    ' Every field starts checked, so a new table exports all of its columns by
                    ' default.
                    clst.Items.Add(row(0).ToString, CheckState.Checked)
                Next
                rs.Close()
            Catch e As Exception
                Aj_1905.Aj_1941(e, Me.Name.ToString, False)
            Finally
                Aj_901(conn)
            End Try
            ' Tab 2 holds the date options and tab 1 the server options; this runs whether or not
            ' the schema read succeeded.
            Me.TabControl1.TabPages(2).Enabled = CurDB.dbDateNeeded
            Me.TabControl1.TabPages(1).Enabled = CurDB.dbServerNeeded
        End If

    End Function

    Private Function ValidateInput() As Boolean
        'Checks: table, empty server list, dates, no fields selected to be exported
        If Trim(Me.cmbDbName.Text) = gszEMPTYSTRING Then
            Aj_1905.Aj_1937(aj_44.aj_227("aj_1237"), PutMsgTypes.gblError, 0)
            Me.TabControl1.SelectedIndex = 0
            Me.cmbDbName.Focus()
            Return False
        End If
        If CurDB.dbServerNeeded = True Then
            If Me.chkIncludeAll.Checked = False Then
                ' In exclude mode the remaining server list must be non-empty, and in include mode
                ' the include list must be; including all servers skips both checks.
                If Me.radioExclude.Checked And (Me.lstServers.Items.Count = 0) Then
                    Aj_1905.Aj_1937(aj_44.aj_227("aj_1238"), PutMsgTypes.gblError, 0)
                    Me.TabControl1.SelectedIndex = 1
                    Me.lstServers.Focus()
                    Return False
                End If
                If Me.radioInclude.Checked And (Me.lstIncludeServers.Items.Count = 0) Then
                    Aj_1905.Aj_1937(aj_44.aj_227("aj_1238"), PutMsgTypes.gblError, 0)
                    Me.TabControl1.SelectedIndex = 1
                    Me.lstIncludeServers.Focus()
                    Return False
                End If
            End If
        End If

        If CurDB.dbDateNeeded = True Then
            ' Explicit dates are checked only when no preset is checked: the start may not be
            ' after now, and the end may not be before the start.
            If ((Me.clstDateRange.CheckedItems.Count = 0)) Then

                ' Cannot have Start Dates after today's date.
                If Me.dtStartDate.Value > Now Then
                    Aj_1905.Aj_1937(aj_44.aj_227("aj_1239"), PutMsgTypes.gblError, 0)
                    Me.TabControl1.SelectedIndex = 2
                    Me.dtStartDate.Focus()
                    Return False
                End If

                ' Cannot have End Date Less than Start Date
                If Me.dtEndDate.Value < Me.dtStartDate.Value Then
                    Aj_1905.Aj_1937(aj_44.aj_227("aj_1240"), PutMsgTypes.gblError, 0)
                    Me.TabControl1.SelectedIndex = 2
                    Me.dtEndDate.Focus()
                    Return False
                End If
            End If
        End If

        'At least one field must be checked
        If (Me.clstFieldsToExport.CheckedItems.Count = 0) Then
            Aj_1905.Aj_1937(aj_44.aj_227("aj_1241"), PutMsgTypes.gblError, 0)
            ' Tab 3 holds the field checklist.
            Me.TabControl1.SelectedIndex = 3
            Me.clstFieldsToExport.Focus()
            Return False
        End If
        Return True
    End Function

    Private Function BuildSelectStatement() As String
        ' Builds the query text as aj_1245, the checked fields, aj_1247, the table, then optional
        ' server and date conditions.
        Dim szConjunction As String
        Dim i As Integer
        Dim szSelect As String
        szConjunction = gszEMPTYSTRING
        szSelect = aj_44.aj_227("aj_1245")
        Dim j As Integer
        For i = 0 To Me.clstFieldsToExport.CheckedItems.Count - 1
            j = j + 1
            ' The separator goes before every field except the first; for checked fields A and B
            ' this gives aj_1245 & Aj_909("A") & aj_335 & Aj_909("B"). The checklist order sets
            ' the column order, and WriteExportHeaders uses the same order.
            If j <> 1 Then szSelect = szSelect & aj_44.aj_227("aj_335")
            szSelect = szSelect & Aj_909(CStr(Me.clstFieldsToExport.CheckedItems(i)))
        Next
        ' The first condition added is joined with aj_1246; once the server condition is present,
        ' the date condition is joined with aj_1248 instead.
        szConjunction = aj_44.aj_227("aj_1246")
        szSelect = szSelect & aj_44.aj_227("aj_1247") & Aj_909(CurDB.dbTblName)

        ' bIncludeAll is the copy taken in DoExport, so this must run after that copy.
        If CurDB.dbServerNeeded AndAlso Not (Me.bIncludeAll) Then
            Dim strTmp As Object = BuildServerlist()
            If Not strTmp = gszEMPTYSTRING Then
                szSelect = szSelect & aj_44.aj_227("aj_1246") & BuildServerlist()
                szConjunction = aj_44.aj_227("aj_1248")
            End If
        End If

        If CurDB.dbDateNeeded Then
            Dim strTmp2 As Object = gszEMPTYSTRING
            ' Passes the checked preset name, or an empty string when custom dates are in use,
            ' together with both picker values; the condition is added only if Aj_2950 returns
            ' non-blank text.
            If clstDateRange.CheckedItems.Count > 0 Then strTmp2 = clstDateRange.CheckedItems.Item(0)
            Dim myDate As String = Aj_2941.Aj_2950(CStr(strTmp2), dtStartDate.Value, dtEndDate.Value)
            If myDate.Trim() <> gszEMPTYSTRING Then
                szSelect = szSelect & szConjunction & myDate
            End If
        End If

        Return szSelect
    End Function

    Private Function BuildServerlist() As String
        Dim i As Integer
        Dim szCause As String
        szCause = aj_44.aj_227("aj_1250")
        ' The same list, lstIncludeServers, is used in both modes; bInclude only chooses between
        ' aj_1250 and aj_1251.
        If Not (Me.bInclude) Then szCause = aj_44.aj_227("aj_1251")
        ' An empty list gives no condition, so BuildSelectStatement adds nothing for servers.
        If Me.lstIncludeServers.Items.Count = 0 Then Return gszEMPTYSTRING
        Dim ServerString As String
        ' For servers S1 and S2 the result is aj_1252 & szCause & aj_1253 & Aj_902("S1") & aj_335
        ' & Aj_902("S2") & aj_578.
        ServerString = aj_44.aj_227("aj_1252") & szCause & aj_44.aj_227("aj_1253") & Aj_902(CStr(lstIncludeServers.Items(0)))
        For i = 1 To Me.lstIncludeServers.Items.Count - 1
            ServerString = ServerString & aj_44.aj_227("aj_335") & Aj_902(CStr(lstIncludeServers.Items(i)))
        Next
        ServerString = ServerString & aj_44.aj_227("aj_578")
        Return ServerString
    End Function

    Private Function DoExport() As Boolean
        Dim fs As StreamWriter
        Dim dr As OleDb.OleDbDataReader
        Dim szSelect As String
        Dim lRowsExported As Long
        Dim errObj As Exception
        lRowsExported = 0
        'warning if exists
        bComma = radioComma.Checked
        bIncludeFieldNames = chkIncludeFieldNames.Checked
        bIncludeAll = chkIncludeAll.Checked
        bInclude = radioInclude.Checked

        ' With no file name, the user is asked for one, and cancelling ends the export with False.
        If Trim(txtExportFileName.Text) = gszEMPTYSTRING Then
            If (Me.GetFileName(OpenFileDialog1) = Windows.Forms.DialogResult.OK) Then
                If (OpenFileDialog1.FileName.ToString.Trim() <> gszEMPTYSTRING) Then txtExportFileName.Text = (OpenFileDialog1.FileName.ToString.Trim())
            Else
                Return False
            End If
        End If
        ' The loop repeats while the chosen file exists. Ok on the warning keeps that file for
        ' overwriting; otherwise a new name is requested and checked again, and cancelling that
        ' dialog returns False.
        Do While File.Exists(Trim(Me.txtExportFileName.Text))
            If Aj_1905.Aj_1937(aj_44.aj_227("aj_1257") & Trim(Me.txtExportFileName.Text) & aj_44.aj_227("aj_1258") _
                        & vbCrLf & aj_44.aj_227("aj_1259"), PutMsgTypes.gblWarning, _
                            MsgBoxStyle.OkCancel) = MsgBoxResult.Ok Then Exit Do
            If (Me.GetFileName(OpenFileDialog1) = Windows.Forms.DialogResult.OK) Then
                If (OpenFileDialog1.FileName.ToString.Trim() <> gszEMPTYSTRING) Then txtExportFileName.Text = (OpenFileDialog1.FileName.ToString.Trim())
            Else
                Return False
            End If
        Loop
        If Aj_883(conn) Then
            Try
                ' Append is False, so an existing file is truncated; if it cannot be opened, the
                ' connection is released before returning.
                fs = New StreamWriter(txtExportFileName.Text.ToString(), False, System.Text.Encoding.Default)
            Catch errObj
                Aj_1905.Aj_1937(aj_44.aj_227("aj_1260") & txtExportFileName.Text.ToString() & aj_44.aj_227("aj_848") & vbCrLf _
                        & errObj.Message, PutMsgTypes.gblError, 0)
                Aj_901(conn)
                Return False
            End Try
            Try
                szSelect = BuildSelectStatement()

                Me.sqlcommand.CommandText = szSelect
                Me.sqlcommand.Connection = conn

                dr = Me.sqlcommand.ExecuteReader

                ' The header is written only for comma output with field names requested, and it
                ' comes before any data row.
                If (bIncludeFieldNames And bComma) Then WriteExportHeaders(fs)
                Do While dr.Read()
                    WriteExportFile(dr, fs)
                    lRowsExported = lRowsExported + 1

                Loop
                dr.Close()
                Return True
            Catch errObj
                Aj_1905.Aj_1941(errObj, Me.Name.ToString, False)
                Return False
            Finally
                ' The Finally block closes the file and connection after both the success return
                ' and the error return.
                fs.Close()
                Aj_901(conn)
            End Try
        End If
    End Function

    ''' <summary>
    ''' Writes one output line per data row; columns come in the order of the SELECT list.
    ''' </summary>
    Private Function WriteExportFile(ByVal dr As OleDb.OleDbDataReader, ByVal fs As StreamWriter)
        Dim i As System.Int32
        Dim mySB As String
        mySB = gszEMPTYSTRING
        Dim strQuote As String = """"
        If bComma Then
            For i = 0 To dr.FieldCount - 1

                ' Each value is wrapped in quotes with inner quotes doubled and followed by
                ' aj_128; for example, He said "hi" becomes "He said ""hi""" followed by the
                ' separator.
                mySB = mySB & strQuote & (dr(i).ToString.Replace(strQuote, strQuote & strQuote)) & strQuote & aj_44.aj_227("aj_128")

            Next i
            ' Cutting the last character removes the trailing separator, which assumes aj_128 is
            ' one character long.
            mySB = mySB.Substring(0, mySB.Length - 1)
        Else
            For i = 0 To dr.FieldCount - 1
                ' Fixed-width fields are joined with no separator, so each column's position
                ' depends on the widths chosen in sized.
                mySB = mySB & sized(dr, i)
            Next i
        End If
        fs.WriteLine(mySB)
    End Function

    ''' <summary>
    ''' Returns the value of column i padded or cut to a width chosen from the column's provider
    ''' type in fDesc.
    ''' </summary>
    Private Function sized(ByVal dr As OleDb.OleDbDataReader, ByVal i As Integer) As String
        Dim fd As fDef
        Dim j As Integer

        fd = GetFieldDescriptor(dr, i)
        sized = gszEMPTYSTRING
        'fd.ftype holds the provider type number of the column
        Select Case fd.ftype
            Case "0"        'Empty
                j = 1
            Case "1"
                j = 1
            Case "2"        'SmallInt
                j = 8
            Case "3"        'Integer
                j = 24
            Case "4"        'Single
                j = 24
            Case "5"        'Double
                j = 24
            Case "6"        'Currency
                j = 24
            Case "7"        'Date
                j = 24
            Case "8"        'BSTR
                ' String-like and some binary types use the schema column size, while several long
                ' types use a fixed 1024.
                j = fd.flength
            Case "9"        'IDispatch
                j = 1
            Case "10"       'Error
                j = 1
            Case "11"       'Boolean
                j = 5
                ' Booleans return one of two resource strings directly, so the padding step below
                ' is skipped and their width is set by those strings rather than by j.
                If CBool(dr(i)) Then
                    sized = aj_44.aj_227("aj_1263")
                Else
                    sized = aj_44.aj_227("aj_1264")
                End If
            Case "12"       'Variant
                j = fd.flength
            Case "13"       'IUnknown
                j = 1
            Case "14"       'Decimal
                j = 24
            Case "17"       'UnsignedTinyInt
                j = 1
            Case "8192"
                j = 1
            Case "16384"
                j = 1
            Case "16"       'TinyInt
                j = 2
            Case "18"       'UnsignedSmallInt
                j = 6
            Case "19"       'UnsignedInt
                j = 24
            Case "20"       'BigInt
                j = 24
            Case "21"       'UnsignedBigInt
                j = 24
            Case "72"       'Guid
                j = 1
            Case "4096"
                j = 1
            Case "32768"
                j = 1
            Case "128"      'Binary
                j = fd.flength
            Case "129"      'Char
                j = fd.flength
            Case "130"      'WChar
                j = fd.flength
            Case "131"      'Numeric
                j = 24
            Case "132"
                j = fd.flength
            Case "133"      'DBDate
                j = 24
            Case "134"      'DBTime
                j = 24
            Case "135"      'DBTimeStamp
                j = 24
            Case "200"      'VarChar
                j = fd.flength
            Case "201"      'LongVarChar
                j = fd.flength
            Case "202"      'VarWChar
                j = fd.flength
            Case "203"      'LongVarWChar
                j = 1024
            Case "204"      'VarBinary
                j = 1024
            Case "205"      'LongVarBinary
                j = 1024
            Case Else
                j = 24
        End Select
        If sized = gszEMPTYSTRING Then
            ' Appending j spaces and keeping the first j characters pads or truncates: with j = 5,
            ' "abc" becomes "abc  " and "abcdefg" becomes "abcde".
            sized = Mid((dr(i).ToString) & Space(j), 1, j)
        End If
    End Function

    ''' <summary>
    ''' Matches on column name rather than position. When no entry matches, the default fDef comes
    ''' back, and its empty type falls to the Case Else width of 24 in sized.
    ''' </summary>
    Private Function GetFieldDescriptor(ByVal dr As OleDb.OleDbDataReader, ByVal i As Integer) As fDef
        Dim j As Integer
        For j = 0 To UBound(fDesc)
            If (dr.GetName(i) = fDesc(j).fname) Then
                Return (fDesc(j))
            End If
        Next
    End Function


    Private Function WriteExportHeaders(ByVal fs As StreamWriter)
        Dim i As System.Int32
        Dim mySB As String
        Dim strQuote As String = """"
        mySB = gszEMPTYSTRING

        For i = 0 To Me.clstFieldsToExport.CheckedItems.Count - 1
            ' Header names are quoted like the data but their inner quotes are not doubled; the
            ' order matches the field list used in the SELECT.
            mySB = mySB & strQuote & (Me.clstFieldsToExport.CheckedItems(i)) & strQuote & aj_44.aj_227("aj_128")
        Next
        mySB = mySB.Substring(0, mySB.Length - 1)
        fs.WriteLine(mySB)

    End Function

#End Region

#Region "Export Options"

    Private Function SaveOptions(ByVal szOptFile As String) As Boolean
        Dim fs As StreamWriter
        Dim x As Long
        Dim szNewMsg As String

        ' The first four lines are a fixed header; ParseOptionFile skips lines that begin with
        ' aj_904 as whole lines.
        szNewMsg = aj_44.aj_227("aj_904") & vbCrLf
        szNewMsg = szNewMsg & aj_44.aj_227("aj_1267") & vbCrLf
        szNewMsg = szNewMsg & aj_44.aj_227("aj_1268") & vbCrLf
        szNewMsg = szNewMsg & aj_44.aj_227("aj_904") & vbCrLf

        szNewMsg = szNewMsg & aj_44.aj_227("aj_1269") & cmbDbName.Text & vbCrLf
        szNewMsg = szNewMsg & aj_44.aj_227("aj_1270") & txtExportFileName.Text & vbCrLf

        If radioComma.Checked Then
            szNewMsg = szNewMsg & aj_44.aj_227("aj_1271") & vbCrLf
            szNewMsg = szNewMsg & aj_44.aj_227("aj_1272") & CStr(chkIncludeFieldNames.Checked) & vbCrLf
        Else
            szNewMsg = szNewMsg & aj_44.aj_227("aj_1273") & vbCrLf
        End If

        Dim myStr As String
        myStr = gszEMPTYSTRING
        For x = 0 To Me.clstFieldsToExport.CheckedItems.Count - 1
            ' Checked fields are joined with aj_128, and Mid then drops the trailing separator;
            ' with no fields checked, no field line is written.
            myStr = myStr & Me.clstFieldsToExport.CheckedItems.Item(CInt(x)) & aj_44.aj_227("aj_128")
        Next
        If myStr <> gszEMPTYSTRING Then
            myStr = aj_44.aj_227("aj_1274") & Mid(myStr, 1, Len(myStr) - 1) & vbCrLf
        End If

        szNewMsg = szNewMsg & myStr

        ' Server settings are saved only for tables that use them. Include-all writes just the
        ' mode; otherwise the mode line is followed by the include list.
        If CurDB.dbServerNeeded = True Then

            szNewMsg = szNewMsg & aj_44.aj_227("aj_1275")

            myStr = gszEMPTYSTRING
            If chkIncludeAll.Checked Then
                szNewMsg = szNewMsg & aj_44.aj_227("aj_1276") & vbCrLf
            Else
                If radioExclude.Checked Then
                    szNewMsg = szNewMsg & aj_44.aj_227("aj_1162") & vbCrLf
                Else
                    szNewMsg = szNewMsg & aj_44.aj_227("aj_1164") & vbCrLf
                End If

                myStr = gszEMPTYSTRING
                For x = 0 To Me.lstIncludeServers.Items.Count - 1
                    myStr = myStr & Me.lstIncludeServers.Items(CInt(x)) & aj_44.aj_227("aj_128")
                Next
                If myStr <> gszEMPTYSTRING Then
                    myStr = aj_44.aj_227("aj_1277") & Mid(myStr, 1, Len(myStr) - 1) & vbCrLf
                End If

            End If
            szNewMsg = szNewMsg & myStr

        End If
        If CurDB.dbDateNeeded = True Then
            ' The explicit dates are saved when no preset is checked; otherwise only the preset
            ' name is saved.
            If Me.clstDateRange.CheckedItems.Count = 0 Then

                szNewMsg = szNewMsg & aj_44.aj_227("aj_1278") & dtStartDate.Value.Date.ToString & vbCrLf
                szNewMsg = szNewMsg & aj_44.aj_227("aj_1279") & dtEndDate.Value.Date.ToString & vbCrLf

            Else
                szNewMsg = szNewMsg & aj_44.aj_227("aj_1280") & Me.clstDateRange.CheckedItems(0) & vbCrLf
            End If

        End If
        ' Aj_1009 is computed over all the text written so far and stored after the aj_1281
        ' marker; LoadOptions recomputes it over the text before that marker to detect edits.
        szNewMsg = szNewMsg & aj_44.aj_227("aj_1281") & CStr(Aj_1009(szNewMsg)) & vbCrLf
        'do save
        Try
            fs = New StreamWriter(szOptFile, False, System.Text.Encoding.Default)
            fs.Write(szNewMsg)
            fs.Close()
            ' Only a successful write clears the changed flag and shows the file name in the
            ' title.
            bDataChanged = False
            Me.Text = aj_44.aj_227("aj_1282") & Aj_921(szOptFile)
            Aj_1905.obnetoMainref.StatusBar1.Panels(0).Text = aj_44.aj_227("aj_1283")
            Return True
        Catch oErr As Exception
            Aj_1905.Aj_1937(aj_44.aj_227("aj_1284") & szOptFile & vbCrLf & oErr.Message, PutMsgTypes.gblWarning, 0)
            Return False
        End Try
    End Function

    Private Function LoadOptions(ByVal szOptFile As String) As Boolean
        Dim fs As StreamReader
        Dim szFileData As String
        Dim lCS As Long
        Dim errObj As System.Exception
        Dim ky As String
        Dim value As String
        Try
            fs = New StreamReader(szOptFile, System.Text.Encoding.Default)

        Catch errObj
            ' A file that cannot be opened still becomes szCurrentOptionsFile, so the next save
            ' proposes that path.
            Me.Text = aj_44.aj_227("aj_1288") & szOptFile
            szCurrentOptionsFile = szOptFile
            Return False
        End Try
        szFileData = fs.ReadToEnd
        fs.Close()
        ' A file with no checksum marker is rejected as corrupt.
        lCS = InStr(szFileData, aj_44.aj_227("aj_1281"))
        If lCS = 0 Then
            Me.DispCorruptMsg(szOptFile)
            Return False
        End If
        Dim sCS As String
        ' The stored value is read from four characters past the marker's start, and the text
        ' checked is everything before the marker, which matches what SaveOptions summed.
        sCS = Aj_954(Mid(szFileData, CInt(lCS + 4)))
        szFileData = Mid(szFileData, 1, CInt(lCS - 1))
        If Aj_1009(szFileData) <> CLng(sCS) Then
            Me.DispCorruptMsg(szOptFile)
            Return False
        End If
        Dim i As Long
        Dim z As Long
        Dim strTmp As String
        ' Each pass consumes one line from szFileData through ParseOptionFile, and any unparsable
        ' line aborts the whole load.
        While szFileData <> gszEMPTYSTRING
            If ParseOptionFile(szFileData, ky, value) = False Then
                Me.DispCorruptMsg(szOptFile)
                Return False
            End If
            Select Case ky
                Case aj_44.aj_227("aj_1227")
                    ' Lines are applied in file order, and SaveOptions writes the table before the
                    ' field list. When this text selects a table entry, its change handler
                    ' rebuilds the field list before the saved field checks are applied.
                    cmbDbName.Text = value
                Case aj_44.aj_227("aj_1289")
                    txtExportFileName.Text = value
                Case aj_44.aj_227("aj_1290")
                    If value = aj_44.aj_227("aj_1291") Then
                        radioComma.Checked = True
                    Else
                        radioFixed.Checked = True
                    End If
                    chkIncludeFieldNames.Enabled = radioComma.Checked
                Case aj_44.aj_227("aj_1292")
                    chkIncludeFieldNames.Checked = CBool(value)
                Case aj_44.aj_227("aj_1190")
                    ' All fields are unchecked first, then each saved name that matches an item is
                    ' checked; saved names not present in the list are ignored.
                    For i = 0 To Me.clstFieldsToExport.Items.Count - 1
                        Me.clstFieldsToExport.SetItemCheckState(CInt(i), CheckState.Unchecked)
                    Next
                    z = 1
                    sCS = szParseString(value, aj_44.aj_227("aj_128"), z)
                    While sCS <> gszEMPTYSTRING
                        For i = 0 To Me.clstFieldsToExport.Items.Count - 1
                            If Me.clstFieldsToExport.Items(CInt(i)) = sCS Then
                                Me.clstFieldsToExport.SetItemCheckState(CInt(i), CheckState.Checked)
                                Exit For
                            End If
                        Next
                        z = z + 1
                        sCS = szParseString(value, aj_44.aj_227("aj_128"), z)
                    End While

                Case aj_44.aj_227("aj_1293")
                    strTmp = value

                    Select Case strTmp

                        Case aj_44.aj_227("aj_1294")
                            chkIncludeAll.Checked = True

                        Case aj_44.aj_227("aj_1164")
                            radioInclude.Checked = True
                            chkIncludeAll.Checked = False

                        Case aj_44.aj_227("aj_1162")
                            radioExclude.Checked = True
                            chkIncludeAll.Checked = False
                    End Select

                Case aj_44.aj_227("aj_1295")

                    ' Moves every server back to lstServers, selects the saved names there, then
                    ' moves the selection with cmdAdd_Click; both handlers ignore their arguments,
                    ' so Nothing is passed.
                    cmdRemoveAll_Click(Nothing, Nothing)

                    z = 1
                    sCS = Aj_714.szParseString(value, aj_44.aj_227("aj_128"), z)
                    While sCS <> gszEMPTYSTRING
                        For i = 0 To Me.lstServers.Items.Count - 1
                            If Me.lstServers.Items(CInt(i)) = sCS Then
                                Me.lstServers.SetSelected(CInt(i), True)
                                Exit For
                            End If
                        Next
                        z = z + 1
                        sCS = Aj_714.szParseString(value, aj_44.aj_227("aj_128"), z)
                    End While
                    cmdAdd_Click(Nothing, Nothing)

                Case aj_44.aj_227("aj_1296")
                    dtStartDate.Value = CDate(value)
                Case aj_44.aj_227("aj_1297")
                    dtEndDate.Value = CDate(value)
                Case aj_44.aj_227("aj_1298")
                    ' Clears every preset and then checks the one whose text matches, so at most
                    ' one preset is checked, as the date logic expects.
                    For i = 0 To Me.clstDateRange.Items.Count - 1
                        clstDateRange.SetItemCheckState(CInt(i), CheckState.Unchecked)
                    Next
                    For i = 0 To Me.clstDateRange.Items.Count - 1
                        If clstDateRange.Items(CInt(i)) = value Then
                            Me.clstDateRange.SetItemCheckState(CInt(i), CheckState.Checked)
                            Exit For
                        End If
                    Next


            End Select
            ' Setting controls fires handlers that mark the data changed, so the flag is cleared
            ' after each applied line.
            bDataChanged = False
        End While
        szCurrentOptionsFile = szOptFile
        Me.Text = aj_44.aj_227("aj_1282") & Aj_921(szOptFile)
        bDataChanged = False
        Return True
    End Function

    ''' <summary>
    ''' Removes the first line from szMsg and returns its key and value; returns False for a line it
    ''' cannot split.
    ''' </summary>
    Private Function ParseOptionFile(ByRef szMsg As String, ByRef Ky As String, ByRef kyValue As String) As Boolean
        Dim i As Integer
        Dim lCS As Integer

        ParseOptionFile = False
        szMsg = Trim(szMsg)
        ' A line starting with aj_904 is returned whole, including its line break, under key
        ' aj_1299; if no line break follows, it fails.
        If Mid(szMsg, 1, 1) = aj_44.aj_227("aj_904") Then
            lCS = InStr(szMsg, vbCrLf)
            If lCS <> 0 Then
                Ky = aj_44.aj_227("aj_1299")
                kyValue = Mid(szMsg, 1, lCS + 1)
                szMsg = Mid(szMsg, lCS + 2)
                Return True
            End If
            Exit Function
        End If
        ' A key line needs an aj_990 separator before the end of its line. The key is the text
        ' before the separator, and the value is the rest of the line passed through Aj_954 and
        ' trimmed.
        i = InStr(szMsg, aj_44.aj_227("aj_990"))
        lCS = InStr(szMsg, vbCrLf)
        If i <> 0 Then
            If lCS <> 0 Then
                If i <= lCS Then 'KeyValue is on one line
                    Ky = Mid(szMsg, 1, i - 1)
                    kyValue = Trim(Aj_954(Mid(szMsg, i + 1, lCS - (i) + 1)))
                    szMsg = Mid(szMsg, lCS + 2)

                    ' A table name must match an item in the combo exactly; otherwise the loop
                    ' runs past the end and the jump makes the result False.
                    Select Case Ky
                        Case aj_44.aj_227("aj_1227")
                            For i = 0 To cmbDbName.Items.Count - 1
                                If kyValue = cmbDbName.Items(i) Then
                                    Exit For
                                End If
                            Next
                            If i >= cmbDbName.Items.Count Then GoTo Badident

                        Case aj_44.aj_227("aj_1289"), aj_44.aj_227("aj_1290"), aj_44.aj_227("aj_1292") 'do nothing

                        Case aj_44.aj_227("aj_1190") 'do nothing

                    End Select


                    Return True
                End If
            End If
        End If
' Reached by the jump or by any line without a separator or line break, returning the False set at
' the start.
Badident:
    End Function

    Private Function DispCorruptMsg(ByVal szOptFile As String)
        Aj_1905.Aj_1937(aj_44.aj_227("aj_1257") & szOptFile & aj_44.aj_227("aj_1300"), PutMsgTypes.gblError, 0)
    End Function

#End Region
#Region "Housekeeping"

    Private Sub EnableControls()
        ' Enables every control, then replays the two handlers that disable dependent controls and
        ' the tab rules from CurDB; the replayed handlers also set bDataChanged.
        Dim obj As Control
        Dim e As System.EventArgs
        Dim sender As Object
        For Each obj In Controls
            obj.Enabled = True
        Next
        radioComma_CheckedChanged(sender, e)
        chkIncludeAll_CheckedChanged(sender, e)
        Me.TabControl1.TabPages(2).Enabled = CurDB.dbDateNeeded
        Me.TabControl1.TabPages(1).Enabled = CurDB.dbServerNeeded
    End Sub
    Private Sub DisableControls()
        Dim obj As Control
        Dim objname As String
        For Each obj In Controls
            objname = TypeName(obj)
            ' Disables every control whose type name differs from both aj_1301 and aj_1302.
            If objname <> aj_44.aj_227("aj_1301") AndAlso objname <> aj_44.aj_227("aj_1302") Then obj.Enabled = False
        Next
    End Sub

#End Region

    Private Sub txtExportFileName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtExportFileName.TextChanged
        ' These remaining handlers only mark the options as changed, so closing the window offers
        ' to save.
        bDataChanged = True
    End Sub

    Private Sub radioFixed_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radioFixed.CheckedChanged
        bDataChanged = True
    End Sub

    Private Sub chkIncludeFieldNames_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkIncludeFieldNames.CheckedChanged
        bDataChanged = True
    End Sub

    Private Sub clstFieldsToExport_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles clstFieldsToExport.SelectedIndexChanged
        bDataChanged = True
    End Sub
End Class
