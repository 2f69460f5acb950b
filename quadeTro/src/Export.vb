Imports System.Data.OleDb
Imports System.IO


Public Class Export
    ''' <summary>
    ''' Set by almost every option-change handler and cleared only after a successful save or load;
    ''' Export_Closing checks it to decide whether to offer a save.
    ''' </summary>
    Dim bDataChanged As Boolean
    ''' <summary>
    ''' Raised only while clstDateRange_SelectedIndexChanged writes the pickers, so the pickers'
    ''' ValueChanged handlers can tell their own edits apart from the user's.
    ''' </summary>
    Dim bUpdatingDates As Boolean
    ' 
    ' options file, filename with options
    ' 
    Dim szCurrentOptionsFile As String = aj_44.aj_227("aj_46")
    ''' <summary>
    ''' Shared by LoadDB, LoadServer and DoExport. Each one opens it through RegTools.OpenDB
    ''' and closes it in its own Finally block, so it is never held open between calls.
    ''' </summary>
    Dim conn As New OleDbConnection
    Dim sqlcommand As New OleDbCommand
    ''' <summary>
    ''' Used only as the starting folder for the options-file dialogs. When it equals the aj_46
    ''' value, the dialogs fall back to a folder derived from the database location.
    ''' </summary>
    Dim szLastDir As String = aj_44.aj_227("aj_46")

    ''' <summary>
    ''' Snapshot of the export checkboxes and radios, taken at the start of DoExport.
    ''' BuildExportSql, BuildServerlist and WriteExportFile read these fields rather than the
    ''' controls, so DoExport must run before any of them.
    ''' </summary>
    Dim bComma, bIncludeFieldNames, bIncludeAll, bInclude As Boolean

    ''' <summary>
    ''' One row of the table list loaded by LoadDB. The two flags decide whether the Servers and
    ''' Dates tabs are enabled and whether their clauses go into the export query.
    ''' </summary>
    Private Structure dbVar
        Dim dbDispName As String
        Dim dbTblName As String
        Dim dbDateNeeded As Boolean
        Dim dbServerNeeded As Boolean
    End Structure
    ''' <summary>
    ''' Entry for the table currently chosen in cmbDbName. Every query and option save reads it, and
    ''' cmbDbName_SelectedIndexChanged refreshes it.
    ''' </summary>
    Dim CurDB As dbVar
    ''' <summary>
    ''' 1-based VB Collection of dbVar values, in the same order as cmbDbName's items, so item N
    ''' here matches combo index N-1.
    ''' </summary>
    Dim fDB As New Collection

    ''' <summary>
    ''' Column metadata taken from the schema table. ftype is compared as text against the codes in
    ''' sized, and flength supplies the width for variable-size columns.
    ''' </summary>
    Private Structure fldDescriptor
        Dim fname As String
        Dim ftype As String
        Dim flength As Integer
    End Structure
    ''' <summary>
    ''' Starts with one element so UBound is valid in GetFieldDescriptor before any table's fields
    ''' are loaded; LoadFieldNames resizes it per table.
    ''' </summary>
    Dim fDesc() As fldDescriptor = New fldDescriptor(0) {}

    Public Sub New()
        '
        ' required by design
        ' 
        MyBase.New()
        ' 
        ' required by design
        ' 
        InitializeComponent()


    End Sub

    Private Sub cmdClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Close()
    End Sub

    ''' <summary>
    ''' Fills the table and server lists, then sets default choices. Those assignments fire change
    ''' handlers that set bDataChanged, which is why the flag is reset only after all defaults are
    ''' in place.
    ''' </summary>
    Private Sub Export_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call Prologue(Me)
        ' 
        LoadDB(cmbDbName)
        Call LoadServer(lstServers)
        radioComma.Checked = True
        chkIncludeAll.Checked = True
        radioInclude.Checked = True
        ' 
        clstDateRange.Items.Clear()
        ' Item 0 is checked by default. clstDateRange_SelectedIndexChanged treats this aj_1217
        ' entry as the one choice that leaves the date pickers alone.
        clstDateRange.Items.Add(aj_44.aj_227("aj_1217"))
        clstDateRange.SetItemChecked(0, True)
        clstDateRange.Items.Add(aj_44.aj_227("aj_1218"))
        clstDateRange.Items.Add(aj_44.aj_227("aj_1219"))
        clstDateRange.Items.Add(aj_44.aj_227("aj_1220"))
        clstDateRange.Items.Add(aj_44.aj_227("aj_1221"))
        clstDateRange.Items.Add(aj_44.aj_227("aj_1222"))
        clstDateRange.Items.Add(aj_44.aj_227("aj_1223"))
        clstDateRange.Items.Add(aj_44.aj_227("aj_1224"))
        clstDateRange.Items.Add(aj_44.aj_227("aj_1225"))
        ' 
        bDataChanged = False

        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Closing can be cancelled in two ways: the user picks Cancel, or the user picks Yes but then
    ''' dismisses the save dialog or the save fails. Epilogue runs only when the form really closes.
    ''' </summary>
    Private Sub Export_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' if data changed ask to save 
        ' 
        If bDataChanged = True Then
            Select Case Aj_1921.Aj_1953(aj_44.aj_227("aj_1103"), RegTools.PutMsgTypes.gblCancelOk, vbYesNoCancel)
                Case vbYes
                    ' AndAlso means SaveOptions is called only after a file name was accepted.
                    ' Either failure keeps the form open so unsaved settings are not lost.
                    If Not (PutOptFilename(SaveFileDialog1) = DialogResult.OK _
                    AndAlso SaveOptions(SaveFileDialog1.FileName.ToString.Trim)) Then
                        e.Cancel = True
                        Exit Sub
                    End If
                Case vbNo
                Case vbCancel
                    e.Cancel = True
                    Exit Sub
            End Select
        End If
        Call Epilogue(Me)
    End Sub

    Private Sub cmbDbName_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbDbName.SelectedIndexChanged
        ' The field CurDB serves as the loop variable, so on a match it is left holding the chosen
        ' entry. LoadFieldNames, ValidateInput, BuildExportSql and SaveOptions all read that entry
        ' afterwards.
        For Each CurDB In fDB
            If CurDB.dbDispName = cmbDbName.Text Then
                LoadFieldNames(clstFieldsToExport)
                Exit For
            End If
        Next
        bDataChanged = True
    End Sub

    Private Sub radioInclude_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles radioInclude.CheckedChanged
        If radioInclude.Checked Then
            lblServerIncExc.Text = aj_44.aj_227("aj_1184")
        End If
        bDataChanged = True
    End Sub
    Private Sub radioExclude_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles radioExclude.CheckedChanged
        If radioExclude.Checked Then
            lblServerIncExc.Text = aj_44.aj_227("aj_1226")
        End If
        bDataChanged = True
    End Sub

    ' 
    ' Don't allow users to blithely mixt' it up
    ' 
    Private Sub dtStartDate_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtStartDate.ValueChanged
        ' A manual edit of either picker unchecks every preset range. The export then uses the
        ' pickers' values as a custom range, because BuildExportSql passes the checked preset, if
        ' any, to Aj_2961.Aj_2970.
        Dim pos As Object
        ' 
        ' Ignore events raised by my code
        If bUpdatingDates Then Exit Sub
        ' 
        For Each pos In clstDateRange.CheckedIndices
            clstDateRange.SetItemChecked(CInt(pos), False)
        Next
        bDataChanged = True
        ' 
    End Sub

    ' 
    Private Sub dtEndDate_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtEndDate.ValueChanged
        ' Shares the start-date logic, so editing the end date clears any preset as well.
        Call dtStartDate_ValueChanged(sender, e)
    End Sub

    ''' <summary>
    ''' Makes the checked list behave as a single choice: every checked item other than the selected
    ''' one is unchecked. For example, with item 2 checked, clicking item 5 leaves only item 5
    ''' checked.
    ''' </summary>
    Private Sub clstDateRange_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles clstDateRange.SelectedIndexChanged
        Dim pos As Object
        Dim i As Integer
        Dim startd, endd As Date

        For Each pos In clstDateRange.CheckedIndices
            i = CInt(pos)
            If (i <> clstDateRange.SelectedIndex) Then
                clstDateRange.SetItemChecked(i, False)
            End If
        Next
        ' For any checked preset except aj_1217, Aj_2961.Aj_2980 supplies the start and
        ' end dates. The pickers are then updated under bUpdatingDates so their handlers do not
        ' uncheck the preset that was just chosen.
        If (clstDateRange.CheckedItems.Count > 0) AndAlso clstDateRange.CheckedItems(0) <> aj_44.aj_227("aj_1217") Then
            Call Aj_2961.Aj_2980(CStr(clstDateRange.CheckedItems(0)), startd, endd)
            ' 
            ' Prevent firing of this indirectly from dateTime.ValueChanged event
            bUpdatingDates = True
            dtStartDate.Value = startd
            dtEndDate.Value = endd
            bUpdatingDates = False
            ' 
        End If
        bDataChanged = True
    End Sub

    ' 
    Private Sub cmdSaveopt_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSaveopt.Click
        ' The return value of SaveOptions is ignored here, because SaveOptions reports its own
        ' failure with a message.
        If PutOptFilename(SaveFileDialog1) = DialogResult.OK Then
            SaveOptions(SaveFileDialog1.FileName.ToString.Trim)
        End If
    End Sub

    ' 
    Private Sub cmdLoadOpt_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdLoadOpt.Click
        If GetOptFilename(OpenFileDialog1) = DialogResult.OK Then
            LoadOptions(OpenFileDialog1.FileName.ToString.Trim)
        End If
    End Sub

    ' 
    Private Sub cmdAddAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAddAll.Click
        ' Moves every server to the chosen list. Both lists are Sorted, so items fall into
        ' alphabetical order wherever they land.
        Dim i As Integer
        For i = 0 To (lstServers.Items.Count - 1)
            lstIncludeServers.Items.Add(lstServers.Items(i))
        Next
        lstServers.Items.Clear()
    End Sub


    ' 
    Private Sub cmdAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAdd.Click
        Dim i As Integer
        ' 
        For i = 0 To (lstServers.SelectedItems.Count - 1)
            lstIncludeServers.Items.Add(lstServers.SelectedItems(i))
        Next
        ' Removes SelectedItems(0) once for each item that was selected. The loop bound is fixed
        ' when the loop starts, and each removal shifts the remaining selection down to index 0.
        ' With 3 selected, index 0 is removed three times.
        For i = 0 To (lstServers.SelectedItems.Count - 1)
            lstServers.Items.Remove(lstServers.SelectedItems(0))
        Next
    End Sub

    ''' <summary>
    ''' Mirror of cmdAdd_Click: copies the selected items back first, then removes SelectedItems(0)
    ''' repeatedly.
    ''' </summary>
    Private Sub cmdRemove_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdRemove.Click
        Dim i As Integer
        ' 
        For i = 0 To (lstIncludeServers.SelectedItems.Count - 1)
            lstServers.Items.Add(lstIncludeServers.SelectedItems(i))
        Next
        For i = 0 To (lstIncludeServers.SelectedItems.Count - 1)
            lstIncludeServers.Items.Remove(lstIncludeServers.SelectedItems(0))
        Next
        ' 
    End Sub

    Private Sub cmdRemoveAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdRemoveAll.Click
        Dim i As Integer
        ' 
        For i = 0 To (lstIncludeServers.Items.Count - 1)
            lstServers.Items.Add(lstIncludeServers.Items(i))
        Next
        lstIncludeServers.Items.Clear()
        ' 
    End Sub

    Private Sub radioComma_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles radioComma.CheckedChanged
        ' The field-name header line is written only in quoted mode, so the checkbox is disabled
        ' in the other mode.
        chkIncludeFieldNames.Enabled = radioComma.Checked
        bDataChanged = True
    End Sub
    Private Sub chkIncludeAll_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkIncludeAll.CheckedChanged
        ' With all servers included, manual server picking and the include/exclude choice have no
        ' effect, so those controls are disabled.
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
    Private Sub cmdFileLookup_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdFileLookup.Click
        ' 
        If GetFileName(OpenFileDialog1) = DialogResult.OK Then
            ' Keeps the current text when the dialog returns the aj_46 value as its file name.
            If OpenFileDialog1.FileName.ToString.Trim <> aj_44.aj_227("aj_46") Then
                txtExportFileName.Text = OpenFileDialog1.FileName.ToString.Trim
            End If
        End If
    End Sub

    ' 
    Private Function GetFileName(ByVal obj As OpenFileDialog) As DialogResult
        ' Uses an OpenFileDialog with CheckFileExists off, so a file that does not exist yet can
        ' be named as the export target. The default extension and filter follow the chosen output
        ' mode.
        With obj
            .AddExtension = True

            If radioComma.Checked Then
                .DefaultExt = aj_44.aj_227("aj_1230")
                .Filter = aj_44.aj_227("aj_1231")
            Else
                .DefaultExt = aj_44.aj_227("aj_1232")
                .Filter = aj_44.aj_227("aj_1233")
            End If

            .Title = aj_44.aj_227("aj_1234")
            .CheckFileExists = False
            .CheckPathExists = True
            .ValidateNames = True
            .RestoreDirectory = True
            If txtExportFileName.Text.ToString.Trim <> aj_44.aj_227("aj_46") Then
                .FileName = txtExportFileName.Text.ToString.Trim
            Else
                .FileName = aj_44.aj_227("aj_46")
            End If
            Return .ShowDialog()
        End With
    End Function


    ''' <summary>
    ''' The parameter is typed Object, so every member below is late-bound; that is why lower-case
    ''' .initialdirectory also resolves. The caller passes OpenFileDialog1.
    ''' </summary>
    Private Function GetOptFilename(ByVal obj As Object) As DialogResult
        With obj
            .AddExtension = True
            .DefaultExt = aj_44.aj_227("aj_1235")
            .Filter = aj_44.aj_227("aj_1236")
            .Title = aj_44.aj_227("aj_1237")
            .CheckFileExists = False
            .CheckPathExists = True

            If szLastDir <> aj_44.aj_227("aj_46") Then
                .InitialDirectory = szLastDir
            Else
                ' The fallback folder is the directory of RegTools.g.dbLocation, with a trailing
                ' slash added, plus the aj_1160 subfolder.
                .initialdirectory = RegTools.AddSlash(RegTools.GetFolderName(RegTools.g.dbLocation)) & aj_44.aj_227("aj_1160")
            End If

            .ValidateNames = True
            .RestoreDirectory = True
            Return .ShowDialog()
        End With
    End Function
    Private Function PutOptFilename(ByVal obj As SaveFileDialog) As DialogResult
        With obj
            .AddExtension = True
            .DefaultExt = aj_44.aj_227("aj_1235")
            .Filter = aj_44.aj_227("aj_1236")
            .Title = aj_44.aj_227("aj_1237")
            .CheckFileExists = False
            .CheckPathExists = True

            If szLastDir <> aj_44.aj_227("aj_46") Then
                .InitialDirectory = szLastDir
            Else
                .initialdirectory = RegTools.AddSlash(RegTools.GetFolderName(RegTools.g.dbLocation)) & aj_44.aj_227("aj_1160")
            End If

            ' Pre-fills the name of the options file last loaded, or the aj_19 default name when
            ' none has been loaded.
            If szCurrentOptionsFile <> aj_44.aj_227("aj_46") Then
                .FileName = szCurrentOptionsFile
            Else
                .FileName = aj_44.aj_227("aj_19")
            End If

            .ValidateNames = True
            .RestoreDirectory = True
            Return .ShowDialog()
        End With
    End Function

    ' 
    ' validate the user selections on the form and export the selected table
    Private Sub cmdExport_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdExport.Click
        ' Shows the wait cursor only after validation passes. The success message appears only
        ' when DoExport returns True; its own failures are reported inside it.
        If Me.ValidateInput() Then
            Me.Cursor = Cursors.WaitCursor
            If DoExport() Then
                Call Aj_1921.Aj_1953(aj_44.aj_227("aj_1238"), RegTools.PutMsgTypes.gblInfo, vbOKOnly)
            End If
            Me.Cursor = Cursors.Default
        End If
    End Sub


    ' <summary>
    ' purpose: loads the names of the dbs (to be exported)
    ' </summary>
    ' <remarks></remarks>
    Private Function LoadDB(ByVal cmb As ComboBox, Optional ByVal szText As String = "") As Boolean
        ' The return value starts False, and nothing in this function sets it to True.
        LoadDB = False ' assume error condition
        Dim NewDb As dbVar
        ' If the connection cannot be opened, the combo and fDB stay untouched.
        If Not RegTools.OpenDB(conn) Then Exit Function
        ' 
        Try
            ' 
            sqlcommand.CommandText = aj_44.aj_227("aj_1241")
            sqlcommand.Connection = conn
            ' Each row supplies a display name, a table name and the two need-flags. NewDb is a
            ' Structure, so each fDB.Add stores its own copy, and reusing NewDb for the next row
            ' does not change earlier entries.
            Dim sqlDR As OleDbDataReader = sqlcommand.ExecuteReader()
            ' 
            cmb.Items.Clear()
            Do While sqlDR.Read()
                ' 
                cmb.Items.Add(sqlDR(aj_44.aj_227("aj_1242")))
                NewDb.dbDispName = CStr(sqlDR(aj_44.aj_227("aj_1242")))
                NewDb.dbTblName = CStr(sqlDR(aj_44.aj_227("aj_1243")))
                NewDb.dbDateNeeded = CBool(sqlDR(aj_44.aj_227("aj_1244")))
                NewDb.dbServerNeeded = CBool(sqlDR(aj_44.aj_227("aj_1245")))
                ' 
                fDB.Add(NewDb)
                ' 
            Loop
            sqlDR.Close()
            ' 
            If szText = "" Then
                ' With no text requested, the first table is selected: fDB(1) pairs with combo
                ' item 0 because the Collection is 1-based. Setting cmb.Text raises
                ' SelectedIndexChanged, which loads that table's fields while conn is still open.
                CurDB = fDB(1)
                cmb.Text = cmb.Items.Item(0).ToString
            Else
                ' Selecting by text also raises SelectedIndexChanged, but only when the text
                ' matches an item.
                cmb.Text = szText
            End If

        Catch ex As Exception
            Call Aj_1921.Aj_1957(ex, Name.ToString, False)
        Finally
            Call RegTools.CloseDB(conn)
        End Try
    End Function

    ''' <summary>
    ''' Fills the available-server list from the aj_1247 query, one item per row from column aj_514.
    ''' On failure the stack is reported and the list keeps whatever the clear left in it.
    ''' </summary>
    Private Function LoadServer(ByVal lst As ListBox) As Boolean
        LoadServer = False
        ' 
        If Not RegTools.OpenDB(conn) Then Exit Function
        Try
            sqlcommand.CommandText = aj_44.aj_227("aj_1247")
            sqlcommand.Connection = conn
            Dim sqlDr As OleDbDataReader = sqlcommand.ExecuteReader()
            lst.Items.Clear()
            ' 
            Do While sqlDr.Read()
                ' 
                lst.Items.Add(sqlDr(aj_44.aj_227("aj_514")))
            Loop
            sqlDr.Close()
            ' 
        Catch ex As Exception
            Call Aj_1921.Aj_1957(ex, Name.ToString, False)
        Finally
            Call RegTools.CloseDB(conn)
        End Try
    End Function

    ''' <summary>
    ''' Opens its own connection, existConn, instead of conn, and points the shared sqlcommand at
    ''' it. The call from LoadDB comes while conn is still open.
    ''' </summary>
    Private Function LoadFieldNames(ByVal clst As CheckedListBox)
        Dim dr As OleDbDataReader
        Dim existConn As New OleDbConnection
        Dim i As Integer
        ' 
        If Not RegTools.OpenDB(existConn) Then Exit Function

        Try
            ' The query is the aj_1250 text followed by the raw table name.
            Dim szSql As String = aj_44.aj_227("aj_1250") & CurDB.dbTblName
            sqlcommand.CommandText = szSql
            sqlcommand.Connection = existConn
            ' SchemaOnly returns column metadata without rows, so this works the same on empty and
            ' large tables.
            dr = sqlcommand.ExecuteReader(CommandBehavior.SchemaOnly)
            '
            ' To Get table info 
            ' 
            Dim myTable As DataTable = dr.GetSchemaTable
            ' One descriptor per column, in schema order. Every column starts checked for export.
            ReDim fDesc(myTable.Rows.Count - 1)
            clst.Items.Clear()
            For i = 0 To myTable.Rows.Count - 1
                Dim myRow As DataRow = myTable.Rows(i)
                ' The schema row is read by position: column 0 as the name, 2 as the size, and 6
                ' as the type code that sized switches on.
                fDesc(i).fname = myRow(0).ToString
                fDesc(i).flength = CInt(myRow(2).ToString)
                fDesc(i).ftype = myRow(6).ToString
                clst.Items.Add(myRow(0).ToString, CheckState.Checked)
            Next
            dr.Close()
        Catch ex As Exception
            Call Aj_1921.Aj_1957(ex, Name.ToString, False)
        Finally
            Call RegTools.CloseDB(existConn)
        End Try

        ' 
        ' check for validity of setting tab options
        TabControl1.TabPages(2).Enabled = CurDB.dbDateNeeded
        ' Runs after the Finally block, so the tabs follow CurDB even when the schema read failed.
        ' Index 1 is the Servers page and index 2 the Dates page, matching the order set in the
        ' designer.
        TabControl1.TabPages(1).Enabled = CurDB.dbServerNeeded

    End Function

    ''' <summary>
    ''' Checks run in tab order: database name, servers, dates, fields. The first failure shows a
    ''' message, switches to the tab holding the bad input, focuses it and returns False.
    ''' </summary>
    Private Function ValidateInput() As Boolean
        If Trim(cmbDbName.Text) = aj_44.aj_227("aj_46") Then
            Call Aj_1921.Aj_1953(aj_44.aj_227("aj_1253"), RegTools.PutMsgTypes.gblError, vbOKOnly)
            TabControl1.SelectedIndex = 0
            cmbDbName.Focus()
            Return False
        End If
        ' 
        If CurDB.dbServerNeeded Then
            ' Server checks apply only when this table needs a server and not all servers are
            ' included.
            If Not chkIncludeAll.Checked Then
                '
                'If user wants to supress the selected servers, then they need
                'selected some servers to exclude else we have a problem here
                '
                If ((radioExclude.Checked) And (lstServers.Items.Count = 0)) Then
                    Call Aj_1921.Aj_1953(aj_44.aj_227("aj_1254"), RegTools.PutMsgTypes.gblError, vbOKOnly)
                    TabControl1.SelectedIndex = 1
                    lstServers.Focus()
                    Return False
                ElseIf ((radioInclude.Checked) And (lstIncludeServers.Items.Count = 0)) Then
                    Call Aj_1921.Aj_1953(aj_44.aj_227("aj_1254"), RegTools.PutMsgTypes.gblError, vbOKOnly)
                    TabControl1.SelectedIndex = 1
                    lstIncludeServers.Focus()
                    Return False
                End If
            End If
        End If
        '
        'Make Sure that something has been selected for the date
        '
        If CurDB.dbDateNeeded Then
            ' The date checks run only when no preset is checked. They reject a start date later
            ' than Now, and an end date earlier than the start date.
            If clstDateRange.CheckedItems.Count = 0 Then
                ' 
                If dtStartDate.Value > Now Then
                    Call Aj_1921.Aj_1953(aj_44.aj_227("aj_1255"), RegTools.PutMsgTypes.gblError, vbOKOnly)
                    TabControl1.SelectedIndex = 2
                    dtStartDate.Focus()
                    Return False
                    ' 
                ElseIf dtEndDate.Value < dtStartDate.Value Then
                    Call Aj_1921.Aj_1953(aj_44.aj_227("aj_1256"), RegTools.PutMsgTypes.gblError, vbOKOnly)
                    TabControl1.SelectedIndex = 2
                    dtEndDate.Focus()
                    Return False
                End If
                ' 
            End If
        End If

        ' At least one field must be checked, because BuildExportSql joins the checked names into
        ' the column list.
        If clstFieldsToExport.CheckedItems.Count = 0 Then
            Call Aj_1921.Aj_1953(aj_44.aj_227("aj_1257"), RegTools.PutMsgTypes.gblError, vbOKOnly)
            TabControl1.SelectedIndex = 3
            clstFieldsToExport.Focus()
            Return False
        End If
        ' 
        Return True
        '
    End Function


    ' 
    ' Build the String for Exporting File
    '
    Private Function BuildExportSql() As String
        ' Builds the export statement from snapshot fields, so DoExport must set bIncludeAll
        ' first. Despite their names, WhereString accumulates the whole statement and SelectString
        ' holds the joining word for the date clause.
        Dim i As Integer
        Dim SelectString, WhereString, SelectSrvStatement As String
        Dim Servers As Object
        Dim Field As Integer
        SelectString = aj_44.aj_227("aj_46")
        WhereString = aj_44.aj_227("aj_1261")

        ' Field counts the names added so far, so the aj_335 separator goes before every name
        ' except the first. Names are passed through RegTools.BracketName, and their order is the
        ' checked-list order, the same order WriteExportHeaders uses.
        For i = 0 To (clstFieldsToExport.CheckedItems.Count - 1)
            Field += 1
            If Field <> 1 Then
                WhereString = WhereString & aj_44.aj_227("aj_335")
            End If
            WhereString = WhereString & RegTools.BracketName(CType((clstFieldsToExport.CheckedItems(i)), String))
        Next i

        SelectString = aj_44.aj_227("aj_1262")

        ' Appends aj_1263 and the bracketed table name after the column list.
        WhereString = WhereString & aj_44.aj_227("aj_1263") & RegTools.BracketName(CurDB.dbTblName)
        '
        ' Does string include servers
        If CurDB.dbServerNeeded Then
            ' The server clause is added only when the server list is non-empty. Once it is added,
            ' the date clause is joined with aj_1264 instead of aj_1262.
            If Not bIncludeAll Then
                Servers = BuildServerlist()
                If Servers <> aj_44.aj_227("aj_46") Then
                    WhereString = WhereString & aj_44.aj_227("aj_1262") & BuildServerlist()
                    SelectString = aj_44.aj_227("aj_1264")
                End If
            End If
        End If

        If CurDB.dbDateNeeded Then
            ' With no preset checked, BuildDateClause receives the aj_46 value and works from the
            ' pickers alone. A blank result adds no date clause.
            Dim cs As Object = aj_44.aj_227("aj_46")
            '
            If clstDateRange.CheckedItems.Count > 0 Then cs = clstDateRange.CheckedItems(0)
            '
            SelectSrvStatement = Aj_2961.Aj_2970(CType(cs, String), dtStartDate.Value, dtEndDate.Value)
            ' 
            If SelectSrvStatement.Trim <> aj_44.aj_227("aj_46") _
            Then WhereString = WhereString & SelectString & SelectSrvStatement
        End If
        Return WhereString
    End Function


    ''' <summary>
    ''' Builds the server filter from lstIncludeServers in both modes: bInclude picks the aj_1266 or
    ''' aj_1267 wording. An empty list returns the aj_46 value, which BuildExportSql uses to skip
    ''' the clause.
    ''' </summary>
    Private Function BuildServerlist() As String
        Dim i As Integer
        Dim szRetVal, NotStr As String
        ' 
        NotStr = aj_44.aj_227("aj_1266")
        If Not bInclude Then NotStr = aj_44.aj_227("aj_1267")
        ' 
        If lstIncludeServers.Items.Count = 0 Then
            Return aj_44.aj_227("aj_46")
        Else
            ' With servers A and B, the result is aj_1268, the chosen wording, aj_1269, quoted A,
            ' aj_335, quoted B, then aj_578.
            szRetVal = aj_44.aj_227("aj_1268") _
                       & NotStr & aj_44.aj_227("aj_1269") & RegTools.QuoteText(lstIncludeServers.Items(0))

            For i = 1 To lstIncludeServers.Items.Count - 1
                szRetVal = szRetVal & aj_44.aj_227("aj_335") & RegTools.QuoteText(lstIncludeServers.Items(i))
            Next
            szRetVal = szRetVal & aj_44.aj_227("aj_578")
        End If
        Return szRetVal
    End Function


    ' <summary>
    ' purpose: export the selected table to the export file
    ' returns: true if export successful
    ' </summary>
    ' <remarks></remarks>
    Private Function DoExport() As Boolean
        ' Returns True only when every row was written. Returning False without a message means
        ' the user cancelled a file dialog or the connection could not be opened.
        DoExport = False
        Dim dr As OleDbDataReader
        Dim fs As StreamWriter
        Dim szSql As String
        Dim ls As Long = 0
        ' 
        bComma = radioComma.Checked
        bIncludeFieldNames = chkIncludeFieldNames.Checked
        bIncludeAll = chkIncludeAll.Checked
        bInclude = radioInclude.Checked
        ' 
        ' Make sure we have something to export to
        If Trim(txtExportFileName.Text) = aj_44.aj_227("aj_46") Then
            ' An empty file name opens the picker. Cancelling it aborts the export.
            If GetFileName(OpenFileDialog1) = DialogResult.OK Then
                If OpenFileDialog1.FileName.ToString.Trim <> aj_44.aj_227("aj_46") Then
                    txtExportFileName.Text = OpenFileDialog1.FileName.ToString.Trim
                End If
            Else
                Exit Function
            End If
        End If
        ' Repeats while the file exists and the overwrite warning is not answered OK. Each pass
        ' offers the picker again, so the loop ends on a new name, on confirming the overwrite, or
        ' on cancelling.
        While File.Exists(Trim(txtExportFileName.Text)) _
            AndAlso Aj_1921.Aj_1953(aj_44.aj_227("aj_1273") & Trim(txtExportFileName.Text) _
                           & aj_44.aj_227("aj_1274") & vbCrLf & aj_44.aj_227("aj_1275"), RegTools.PutMsgTypes.gblWarning, vbOKCancel) <> vbOK
            If GetFileName(OpenFileDialog1) = DialogResult.OK Then
                If OpenFileDialog1.FileName.ToString.Trim <> aj_44.aj_227("aj_46") Then
                    txtExportFileName.Text = OpenFileDialog1.FileName.ToString.Trim
                End If
            Else
                Exit Function
            End If
        End While
        ' 
        If Not RegTools.OpenDB(conn) Then Exit Function
        ' 
        Try
            ' Opened with append False, so an existing file is replaced. If opening fails, the
            ' connection opened just above is closed before returning.
            fs = New StreamWriter(txtExportFileName.Text.ToString, False, System.Text.Encoding.Default)
        Catch ex As Exception
            Call Aj_1921.Aj_1953(aj_44.aj_227("aj_1276") & txtExportFileName.Text.ToString & aj_44.aj_227("aj_851") & vbCrLf & ex.Message, RegTools.PutMsgTypes.gblError, vbOKOnly)
            Call RegTools.CloseDB(conn)
            Exit Function
        End Try
        ' 
        Try
            szSql = BuildExportSql()
            '
            sqlcommand.CommandText = szSql
            sqlcommand.Connection = conn
            dr = sqlcommand.ExecuteReader()

            ' The header line needs both field names turned on and quoted mode.
            If bIncludeFieldNames And bComma Then
                Call WriteExportHeaders(fs)
            End If
            While dr.Read()
                ' 
                Call WriteExportFile(dr, fs)
                ls += 1
            End While
            dr.Close()
            DoExport = True
        Catch ex As Exception
            Call Aj_1921.Aj_1957(ex, Name.ToString, False)
            DoExport = False
        Finally
            ' Runs on success and on failure, so the writer and the connection are closed even
            ' when the query or a row write throws.
            fs.Close()
            Call RegTools.CloseDB(conn)
        End Try
    End Function


    ''' <summary>
    ''' Writes one data row. Quoted mode wraps each value in double quotes with an aj_128 separator
    ''' after it; the other mode joins fixed-width cells from sized with no separator.
    ''' </summary>
    Private Function WriteExportFile(ByVal dr As OleDbDataReader, ByVal fs As StreamWriter)
        Dim szRet As String = aj_44.aj_227("aj_46")
        Dim i As Integer
        If bComma Then
            For i = 0 To dr.FieldCount - 1
                szRet = szRet & """" & dr(i).ToString.Replace("""", """""") & """" & aj_44.aj_227("aj_128")
            Next
            ' Drops only the final character, the trailing separator. For values a and b, with the
            ' separator written as S, "a"S"b"S becomes "a"S"b".
            szRet = szRet.Substring(0, szRet.Length - 1)
        Else
            For i = 0 To (dr.FieldCount - 1)
                szRet = szRet & sized(dr, i)
            Next
        End If
        fs.WriteLine(szRet)
    End Function


    ''' <summary>
    ''' Pads or cuts one cell to a width chosen from the column's type code in fDesc. Some codes use
    ''' the schema length, most use fixed widths, and unlisted codes fall back to 24.
    ''' </summary>
    Private Function sized(ByVal dr As OleDbDataReader, ByVal i As Integer) As String
        Dim fd As fldDescriptor = GetFieldDescriptor(dr, i)
        Dim retStr As String = aj_44.aj_227("aj_46")
        Dim fillength As Integer
        ' 
        ' fd.ftype holds the provider type number of the column
        Select Case fd.ftype
            ' For example, a code that maps to fd.flength with flength 10 turns "abc" into "abc"
            ' plus 7 spaces, and turns "abcdefghijkl" into "abcdefghij".
            Case "0"
                fillength = 1
            Case "1"
                fillength = 1
            Case "2"
                fillength = 8
            Case "3"
                fillength = 24
            Case "4"
                fillength = 24
            Case "5"
                fillength = 24
            Case "6"
                fillength = 24
            Case "7"
                fillength = 24
            Case "8"
                fillength = fd.flength
            Case "9"
                fillength = 1
            Case "10"
                fillength = 1
            Case "11" ' Boolean
                fillength = 5
                ' Boolean cells become the aj_1279 or aj_1280 text instead of the value's own
                ' ToString, and the padding step below does not touch them.
                If dr(i) Then
                    retStr = aj_44.aj_227("aj_1279")
                Else
                    retStr = aj_44.aj_227("aj_1280")

                End If
            Case "12"
                fillength = fd.flength
            Case "13"
                fillength = 1
            Case "14"
                fillength = 24
            Case "17"
                fillength = 1
            Case "8192"
                fillength = 1
            Case "16384"
                fillength = 1
            Case "16"
                fillength = 2
            Case "18"
                fillength = 6
            Case "19"
                fillength = 24
            Case "20"
                fillength = 24
            Case "21"
                fillength = 24
            Case "72"
                fillength = 1
            Case "4096"
                fillength = 1
            Case "32768"
                fillength = 1
            Case "128"
                fillength = fd.flength
            Case "129"
                fillength = fd.flength
            Case "130"
                fillength = fd.flength
            Case "131"
                fillength = 24
            Case "132"
                fillength = fd.flength
            Case "133"
                fillength = 24
            Case "134"
                fillength = 24
            Case "135"
                fillength = 24
            Case "200"
                fillength = fd.flength
            Case "201"
                fillength = fd.flength
            Case "202"
                fillength = fd.flength
            Case "203"
                fillength = 1024
            Case "204"
                fillength = 1024
            Case "205"
                fillength = 1024
            Case Else
                fillength = 24
        End Select
        If retStr = aj_44.aj_227("aj_46") Then
            ' Appends fillength spaces and keeps the first fillength characters, so every cell
            ' comes out exactly fillength wide.
            retStr = Mid(dr(i).ToString & Space(fillength), 1, fillength)
        End If
        Return retStr
    End Function

    ''' <summary>
    ''' Matches the reader's column name against the names LoadFieldNames stored, scanning linearly.
    ''' This only works while fDesc still describes the table being exported.
    ''' </summary>
    Private Function GetFieldDescriptor(ByVal dr As OleDbDataReader, ByVal i As Integer) As fldDescriptor
        Dim a As Integer
        For a = 0 To UBound(fDesc)
            If dr.GetName(i) = fDesc(a).fname Then
                Return fDesc(a)
            End If
        Next
    End Function
    Private Function WriteExportHeaders(ByVal fs As StreamWriter)
        Dim szRet As String = aj_44.aj_227("aj_46")
        Dim i As Integer
        ' Uses the checked-list order, the same order BuildExportSql put into the query, so the
        ' headers line up with the data columns. The last character, the trailing separator, is
        ' then removed, as in WriteExportFile.
        For i = 0 To (clstFieldsToExport.CheckedItems.Count - 1)
            szRet = szRet & """" & clstFieldsToExport.CheckedItems(i) & """" & aj_44.aj_227("aj_128")
        Next
        szRet = szRet.Substring(0, szRet.Length - 1)
        fs.WriteLine(szRet)
    End Function

    ''' <summary>
    ''' Writes one key/value line per setting, then a checksum of everything above it. LoadOptions
    ''' recomputes the checksum before applying anything. The database name is written before the
    ''' field list because loading it reloads and re-checks the fields.
    ''' </summary>
    Private Function SaveOptions(ByVal szOptFile As String) As Boolean
        Dim swOpts As StreamWriter
        Dim optString, tmpStr As String
        Dim Ky As Long
        ' 
        ' save header
        optString = aj_44.aj_227("aj_916") & vbCrLf
        optString = optString & aj_44.aj_227("aj_1283") & vbCrLf
        optString = optString & aj_44.aj_227("aj_1284") & vbCrLf
        optString = optString & aj_44.aj_227("aj_916") & vbCrLf
        ' 
        ' save db name
        optString = optString & aj_44.aj_227("aj_1285") & cmbDbName.Text & vbCrLf
        ' 
        ' save Export File Name
        optString = optString & aj_44.aj_227("aj_1286") & txtExportFileName.Text & vbCrLf
        ' 
        ' Save radio comma checked or not
        If radioComma.Checked Then
            optString = optString & aj_44.aj_227("aj_1287") & vbCrLf
            ' 
            ' save Include Field Names in Header box
            optString = optString & aj_44.aj_227("aj_1288") & CStr(chkIncludeFieldNames.Checked) & vbCrLf
        Else
            optString = optString & aj_44.aj_227("aj_1289") & vbCrLf
        End If
        ' 
        ' save fields to be exported list
        tmpStr = aj_44.aj_227("aj_46")
        ' Only checked fields are saved. LoadOptions clears every check and re-checks just these
        ' names.
        For Ky = 0 To (clstFieldsToExport.CheckedItems.Count - 1)
            tmpStr = tmpStr & clstFieldsToExport.CheckedItems(Ky) & aj_44.aj_227("aj_128")
        Next Ky
        ' Strips the trailing separator. When no field is checked, the whole line is left out.
        If tmpStr <> aj_44.aj_227("aj_46") Then tmpStr = aj_44.aj_227("aj_1290") & Mid(tmpStr, 1, Len(tmpStr) - 1) & vbCrLf
        optString = optString & tmpStr
        ' 
        ' save radio servers checked or not
        ' 
        If CurDB.dbServerNeeded Then
            ' The server section is written only when the current table needs servers. With all
            ' servers included, the list itself is left out.
            optString = optString & aj_44.aj_227("aj_1291")
            ' 
            ' If we are doing all servers don't bother to save the list.
            If chkIncludeAll.Checked Then
                optString = optString & aj_44.aj_227("aj_1292") & vbCrLf
            Else
                ' radioServersClick save type of servers to be harvested
                If radioExclude.Checked Then
                    optString = optString & aj_44.aj_227("aj_1178") & vbCrLf
                Else
                    optString = optString & aj_44.aj_227("aj_1180") & vbCrLf
                End If
                ' save the servers to be selected
                tmpStr = aj_44.aj_227("aj_46")
                For Ky = 0 To (lstIncludeServers.Items.Count - 1)
                    tmpStr = tmpStr & lstIncludeServers.Items(Ky) & aj_44.aj_227("aj_128")
                Next
                If tmpStr <> aj_44.aj_227("aj_46") Then tmpStr = aj_44.aj_227("aj_1293") & Mid(tmpStr, 1, Len(tmpStr) - 1) & vbCrLf
                optString = optString & tmpStr
            End If
        End If
        ' 
        ' Save times
        If CurDB.dbDateNeeded Then
            ' With no preset checked, the two picker dates are saved; otherwise only the preset's
            ' name is saved.
            If clstDateRange.CheckedItems.Count = 0 Then
                optString = optString & aj_44.aj_227("aj_1294") & dtStartDate.Value.Date.ToString & vbCrLf
                optString = optString & aj_44.aj_227("aj_1295") & dtEndDate.Value.Date.ToString & vbCrLf
            Else
                optString = optString & aj_44.aj_227("aj_1296") & clstDateRange.CheckedItems(0) & vbCrLf
            End If
        End If
        ' The checksum covers every character before this line. LoadOptions splits on the aj_1297
        ' marker and sums the same prefix, so editing any earlier line by hand makes the file load
        ' as corrupt.
        optString = optString & aj_44.aj_227("aj_1297") & RegTools.Crc32(optString).ToString & vbCrLf
        Try
            swOpts = New StreamWriter(szOptFile, False, System.Text.Encoding.Default)
            swOpts.Write(optString)
            swOpts.Close()
            ' Cleared only after a successful write. The form title then shows the options file
            ' name.
            bDataChanged = False
            Me.Text = aj_44.aj_227("aj_1298") & RegTools.GetFileName(szOptFile)
            obnetoMainref.StatusBar1.Panels(0).Text = aj_44.aj_227("aj_1299")
            Return True
        Catch ex As Exception
            Call Aj_1921.Aj_1953(aj_44.aj_227("aj_1300") & szOptFile & vbCrLf & ex.Message, RegTools.PutMsgTypes.gblWarning, vbOKOnly)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Rejects the file if the checksum marker is missing, the sum does not match, or a line fails
    ''' to parse. Lines are applied one at a time, so a failure partway through leaves the settings
    ''' before it already applied.
    ''' </summary>
    Private Function LoadOptions(ByVal szOptFile As String) As Boolean
        Dim srdOpts As StreamReader
        Dim srOpts, szMsg As String
        Dim iPos As Long

        ' 
        Try
            ' On an open failure, the title and szCurrentOptionsFile still switch to this path, so
            ' the next save dialog offers it.
            srdOpts = New StreamReader(szOptFile, System.Text.Encoding.Default)
        Catch ex As Exception
            Me.Text = aj_44.aj_227("aj_1304") & szOptFile
            szCurrentOptionsFile = szOptFile
            Return False
        End Try

        srOpts = srdOpts.ReadToEnd
        srdOpts.Close()
        ' 
        ' check for corrupt file
        iPos = InStr(srOpts, aj_44.aj_227("aj_1297"))
        ' InStr is 1-based and returns 0 when the marker is absent.
        If iPos = 0 Then
            Call DispCorruptMsg(szOptFile)
            Return False
        End If
        ' The checksum text starts four characters after the start of the marker, with line breaks
        ' stripped.
        szMsg = RegTools.ReplaceCrLf(Mid(srOpts, iPos + 4))
        ' Keeps everything before the marker, which is exactly the text SaveOptions summed. It
        ' also ends with a line break, so the last setting line parses.
        srOpts = Mid(srOpts, 1, iPos - 1)
        If RegTools.Crc32(srOpts) <> CLng(szMsg) Then
            Call DispCorruptMsg(szOptFile)
            Return False
        End If
        ' 
        'read header lines 
        ' rest of lines will be one Keyword,value pair per line
        '
        Dim Ky, kyValue, tmpstr, tmpSName As String
        Dim pos, kypos As Long
        Dim indx As Object
        Dim e As System.EventArgs
        ' ParseOptionFile takes srOpts ByRef and removes one line per call, so the loop ends once
        ' it has consumed everything and srOpts equals the aj_46 value.
        While Not srOpts = aj_44.aj_227("aj_46")
            ' 
            If Not ParseOptionFile(srOpts, Ky, kyValue) Then
                Call DispCorruptMsg(szOptFile)
                Return False
            End If
            Select Case Ky

                Case aj_44.aj_227("aj_1243")
                    ' Setting the name reloads the field list through
                    ' cmbDbName_SelectedIndexChanged, so this key must come before the field key,
                    ' as SaveOptions writes it.
                    cmbDbName.Text = kyValue

                Case aj_44.aj_227("aj_1305")
                    txtExportFileName.Text = kyValue

                Case aj_44.aj_227("aj_1306")
                    If kyValue = aj_44.aj_227("aj_1307") Then radioComma.Checked = True Else radioFixed.Checked = True
                    chkIncludeFieldNames.Enabled = radioComma.Checked

                Case aj_44.aj_227("aj_1308")
                    chkIncludeFieldNames.Checked = CBool(kyValue)

                Case aj_44.aj_227("aj_1206")
                    ' clear the field check marks
                    For kypos = 0 To (clstFieldsToExport.Items.Count - 1)
                        ' Unchecks every field first, so only names listed in the file end up
                        ' checked. Listed names the table no longer has are skipped.
                        clstFieldsToExport.SetItemCheckState(CInt(kypos), CheckState.Unchecked)
                    Next
                    'load fields from optFile
                    pos = 1
                    ' RegTools.szParseString is called with an increasing pos until it returns the
                    ' aj_46 value, which ends the list.
                    tmpSName = RegTools.szParseString(kyValue, aj_44.aj_227("aj_128"), pos)
                    While tmpSName <> aj_44.aj_227("aj_46")
                        For kypos = 0 To (clstFieldsToExport.Items.Count - 1)
                            If clstFieldsToExport.Items.Item(CInt(kypos)) = tmpSName Then
                                clstFieldsToExport.SetItemCheckState(CInt(kypos), CheckState.Checked)
                                Exit For
                            End If
                        Next
                        pos = pos + 1
                        tmpSName = RegTools.szParseString(kyValue, aj_44.aj_227("aj_128"), pos)
                    End While

                Case aj_44.aj_227("aj_1309")             ' which servers to export checked value
                    tmpstr = kyValue
                    Select Case tmpstr
                        Case aj_44.aj_227("aj_1310")
                            chkIncludeAll.Checked = True
                        Case aj_44.aj_227("aj_1180")
                            radioInclude.Checked = True
                            chkIncludeAll.Checked = False
                        Case aj_44.aj_227("aj_1178")
                            radioExclude.Checked = True
                            chkIncludeAll.Checked = False
                    End Select
                Case aj_44.aj_227("aj_1311")
                    ' Moves every server back to the available list, selects the saved names
                    ' there, then lets cmdAdd_Click move the selection across. Names not in
                    ' lstServers are dropped.
                    Call cmdRemoveAll_Click(indx, e)
                    '  
                    'load servers to get exported
                    pos = 1
                    tmpSName = RegTools.szParseString(kyValue, aj_44.aj_227("aj_128"), pos)
                    While tmpSName <> aj_44.aj_227("aj_46")
                        For kypos = 0 To (lstServers.Items.Count - 1)
                            If lstServers.Items.Item(CInt(kypos)) = tmpSName Then
                                lstServers.SetSelected(CInt(kypos), True)
                                Exit For
                            End If
                        Next
                        pos = pos + 1
                        tmpSName = RegTools.szParseString(kyValue, aj_44.aj_227("aj_128"), pos)
                    End While
                    '  
                    Call cmdAdd_Click(indx, e)
                    '
                Case aj_44.aj_227("aj_1312")
                    ' The CDate conversion uses the current culture, the same one Date.ToString
                    ' used in SaveOptions.
                    dtStartDate.Value = CDate(kyValue)
                Case aj_44.aj_227("aj_1313")
                    dtEndDate.Value = CDate(kyValue)
                Case aj_44.aj_227("aj_1314")
                    ' clear all the ones that might be selected
                    For kypos = 0 To (clstDateRange.Items.Count - 1)
                        clstDateRange.SetItemCheckState(CInt(kypos), CheckState.Unchecked)
                    Next
                    ' Checking one item does not raise SelectedIndexChanged, so the pickers keep
                    ' whatever dates are already set.
                    For kypos = 0 To (clstDateRange.Items.Count - 1)
                        If clstDateRange.Items.Item(CInt(kypos)) = kyValue Then
                            '
                            clstDateRange.SetItemCheckState(CInt(kypos), CheckState.Checked)
                            Exit For
                        End If
                    Next
            End Select
            ' The control assignments above fire handlers that set the flag, so it is cleared
            ' after every line to leave a just-loaded file marked unchanged.
            bDataChanged = False
            ' 
        End While
        ' 
        szCurrentOptionsFile = szOptFile
        Me.Text = aj_44.aj_227("aj_1298") & RegTools.GetFileName(szOptFile)
        bDataChanged = False
        ' 
        Return True
        ' 

    End Function
    ''' <summary>
    ''' Removes one line from szMsg and returns its key and value. Lines starting with the aj_916
    ''' text come back whole under the aj_1315 key, which LoadOptions matches no case for. Any other
    ''' line needs a separator before its line break.
    ''' </summary>
    Private Function ParseOptionFile(ByRef szMsg As String, ByRef Ky As String, ByRef kyValue As String) As Boolean
        Dim pos As Integer
        Dim posKy As Integer
        Dim bRetVal As Boolean

        bRetVal = False
        ' VB Trim removes spaces only, so line breaks still mark the line ends below.
        szMsg = Trim(szMsg)
        ' 
        If Mid(szMsg, 1, 1) = aj_44.aj_227("aj_916") Then
            posKy = InStr(szMsg, vbCrLf)
            If posKy <> 0 Then
                Ky = aj_44.aj_227("aj_1315")
                ' Returns the header line including its line break, and the remaining text starts
                ' just past that break.
                kyValue = Mid(szMsg, 1, posKy + 1)
                szMsg = Mid(szMsg, posKy + 2)
                Return True
            End If
        Else
            ' 
            pos = InStr(szMsg, aj_44.aj_227("aj_1002"))
            posKy = InStr(szMsg, vbCrLf)
            '
            If pos <> 0 Then
                If posKy <> 0 Then
                    ' The separator must sit on the current line; otherwise the function returns
                    ' False and the file is reported corrupt.
                    If pos <= posKy Then
                        Ky = Mid(szMsg, 1, pos - 1)
                        ' With a one-character key, the separator at 2 and the line break at 4,
                        ' the key is character 1 and the value is characters 3 to 5 with the break
                        ' stripped.
                        kyValue = Trim(RegTools.ReplaceCrLf(Mid(szMsg, pos + 1, posKy - pos + 1)))
                        szMsg = Mid(szMsg, posKy + 2)
                        ' 
                        Dim i As Integer
                        Select Case Ky
                            ' verify db name matches one in list 
                            Case aj_44.aj_227("aj_1243")
                                For i = 0 To cmbDbName.Items.Count - 1
                                    If (CStr(kyValue) = cmbDbName.Items(i)) Then Exit For
                                Next i
                                ' A saved database name that is not in the combo falls out of the
                                ' loop with i equal to Items.Count. Exit Function then returns
                                ' False, so LoadOptions reports the file as corrupt.
                                If i >= cmbDbName.Items.Count Then
                                    Exit Function
                                End If
                            Case aj_44.aj_227("aj_1305"), aj_44.aj_227("aj_1306"), aj_44.aj_227("aj_1308")
                            Case aj_44.aj_227("aj_1206")
                            Case Else
                                ' Don't destroy unknowns
                                ' 
                        End Select
                        bRetVal = True
                    End If
                End If
            End If
        End If
        '
        Return bRetVal
        ' 
    End Function

    ''' <summary>
    ''' Shows the standard corrupt-file error, naming the file, between the aj_1273 and aj_1316
    ''' texts.
    ''' </summary>
    Private Function DispCorruptMsg(ByVal szOptFile As String)
        Call Aj_1921.Aj_1953(aj_44.aj_227("aj_1273") & szOptFile & aj_44.aj_227("aj_1316"), RegTools.PutMsgTypes.gblError, vbOKOnly)
    End Function

    ''' <summary>
    ''' Enables only the form's top-level controls, then replays the two handlers with Nothing
    ''' arguments to restore their dependent states. Those handlers also set bDataChanged.
    ''' </summary>
    Private Sub EnableControls()
        '
        ' Enable all controls on the page
        ' 
        Dim Ctl As Control
        Dim sender As Object
        Dim e As System.EventArgs

        For Each Ctl In Me.Controls
            Ctl.Enabled = True
        Next
        ' 
        ' Reset to exceptions
        Me.radioComma_CheckedChanged(sender, e)
        Me.chkIncludeAll_CheckedChanged(sender, e)
        ' 
        ' check for validity of tab options
        TabControl1.TabPages(2).Enabled = CurDB.dbDateNeeded
        TabControl1.TabPages(1).Enabled = CurDB.dbServerNeeded

        ' 
    End Sub

    ''' <summary>
    ''' Disables every top-level control except those whose type name matches aj_1317 or aj_1318.
    ''' </summary>
    Private Sub DisableControls()
        Dim Ctl As Control
        Dim typ As String
        For Each Ctl In Me.Controls
            typ = TypeName(Ctl)
            If (typ <> aj_44.aj_227("aj_1317")) AndAlso (typ <> aj_44.aj_227("aj_1318")) _
            Then Ctl.Enabled = False
        Next
    End Sub

    ''' <summary>
    ''' Typing in the export path counts as an unsaved change.
    ''' </summary>
    Private Sub txtExportFileName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtExportFileName.TextChanged
        bDataChanged = True
    End Sub

    Private Sub radioFixed_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles radioFixed.CheckedChanged
        bDataChanged = True
    End Sub


    Private Sub chkIncludeFieldNames_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkIncludeFieldNames.CheckedChanged
        bDataChanged = True
    End Sub

    Private Sub clstFieldsToExport_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles clstFieldsToExport.SelectedIndexChanged
        bDataChanged = True
    End Sub
End Class
