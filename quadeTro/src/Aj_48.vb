#Region " Class Archive,   "

''' <summary>
''' Purge Messages from the Resource File and Main Event Log
''' </summary>
Public Class Aj_48

#Region " Class Declarations "

#Region " Private Constants "

#End Region

#Region " Private Variables "

    ''' <summary>
    ''' Exports old event records to a comma-separated text file and then deletes them from the
    ''' database, working from two sources: resource rows from wksource and history rows from
    ''' wksourcehistory. cmdStart_Click validates the form, asks for confirmation and runs
    ''' DoArchive. DoArchive writes resource rows first into a new file. History rows are then
    ''' appended to the same file. Each purge step reopens the file and reads ids back from it,
    ''' using RecsOut and ResTestPurged as line offsets. conn, sqlCommand, fs and txtfs are shared
    ''' by every step, each of which opens and closes them in turn, and ApproxCount scales every
    ''' progress-bar update.
    ''' </summary>
    Private conn As New OleDb.OleDbConnection
    Private sqlCommand As New OleDb.OleDbCommand

    Private fs As System.IO.FileStream
    Private txtfs As System.IO.StreamWriter

    ''' <summary>
    ''' Counts data lines written to the archive across both sections, not counting the header line.
    ''' </summary>
    Private RecsOut As Integer
    ''' <summary>
    ''' Number of resource lines in the file; the history purge skips this many lines to reach its
    ''' own rows.
    ''' </summary>
    Private ResTestPurged As Integer
    ''' <summary>
    ''' Total rows expected from the count queries; IncPBar divides by it, and zero means the bar
    ''' shows 100.
    ''' </summary>
    Private ApproxCount As Integer
    ''' <summary>
    ''' While True, Archive_Closing cancels any close request, because the DoEvents calls during the
    ''' run let form events fire.
    ''' </summary>
    Private PurgeRunning As Boolean = False
#End Region

#Region " Public Events "

#End Region

#Region " Public Handlers "

#End Region

#End Region

#Region " Public Properties "

#End Region

#Region " Private Procedures "

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click

        Me.Close()

    End Sub

    ''' <summary>
    ''' Pre-fills the dialog with the current name, and only replaces the text box when the user
    ''' presses OK and the chosen name is not blank.
    ''' </summary>
    Private Sub cmdFileLookup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFileLookup.Click

        With Me.SaveFileDialog1
            .AddExtension = True
            .DefaultExt = ".txt"
            .Filter = "Text Files | *.txt"
            .Title = "Archive File"
            .ValidateNames = True
            .RestoreDirectory = True
            If Me.txtArchiveFileName.Text.ToString.Trim <> "" Then .FileName = Me.txtArchiveFileName.Text.ToString.Trim
            If .ShowDialog = Windows.Forms.DialogResult.OK Then
                If .FileName.ToString.Trim <> "" Then
                    Me.txtArchiveFileName.Text = .FileName.ToString.Trim
                End If
            End If

        End With

    End Sub

    ''' <summary>
    ''' Each gate exits early, so nothing is opened or deleted unless the form is valid and the user
    ''' confirmed.
    ''' </summary>
    Private Sub cmdStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdStart.Click

        If Not ValidateData() Then Exit Sub
        If Not AckArchive() Then Exit Sub
        Me.Cursor = Cursors.WaitCursor
        DoArchive()
        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Requires at least one source checkbox and a non-blank file name, moving focus to the
    ''' offending control.
    ''' </summary>
    Private Function ValidateData() As Boolean

        If Me.chkHistory.Checked = False And Me.chkResource.Checked = False Then
            Aj_1921.Aj_1953("You must enable at East one event file selection.", RegTools.PutMsgTypes.gblInfo, 0)
            Me.chkHistory.Focus()
            Return False
        End If

        If Me.txtArchiveFileName.Text.ToString.Trim = "" Then
            Aj_1921.Aj_1953("You must enter an archive file.", RegTools.PutMsgTypes.gblInfo, 0)
            Me.txtArchiveFileName.Focus()
            Return False
        End If
        Return True

    End Function

    ''' <summary>
    ''' Returns True only when the Ok button is chosen in the Cancel/Ok prompt.
    ''' </summary>
    Private Function AckArchive() As Boolean

        Dim msg As String = "This Utility will export Event Log Messages" & _
        Chr(13) + Chr(10)

        msg += "to the selected file, then remove them from the database." + Chr(13) + Chr(10)

        msg += "This function cannot be Undone!  Be Sure File does not already exist!  Continue?"


        If Aj_1921.Aj_1953(msg, RegTools.PutMsgTypes.gblCancelOk, 0) <> MsgBoxResult.Ok Then Return False
        Return True

    End Function

    ''' <summary>
    ''' Resource runs before history because DoArchiveHistory decides between creating and appending
    ''' the file from RecsOut, and the history purge skips the first ResTestPurged lines.
    ''' </summary>
    Private Function DoArchive() As Boolean

        Me.RecsOut = 0
        Me.ResTestPurged = 0
        Me.SetupProgressBar()
        MarkControls(False)
        Me.PurgeRunning = True
        Try
            If Me.chkResource.Checked Then
                If Not Me.DoArchiveResource() Then
                    Return False
                End If
            End If

            If Me.chkHistory.Checked Then
                If Not Me.DoArchiveHistory() Then
                    Return False
                End If
            End If
        Catch exc As Exception
            Aj_1921.Aj_1953(exc.Message, RegTools.PutMsgTypes.gblError, 0)
            Return False
        Finally
            Me.IncPBar(Me.ApproxCount)
            Application.DoEvents()
            Me.MarkControls(True)
            ' MarkControls(True) enables chkInclFail unconditionally, so this line restores its
            ' dependency on chkHistory.
            Me.chkInclFail.Enabled = chkHistory.Checked
            Me.PurgeRunning = False
            Me.PrgFrame.Visible = False

        End Try

        ' The log reload and completion message are reached only when no step returned False.
        If Me.RecsOut > 0 Then 'Reload 
            Me.ReloadLog()
        End If
        Aj_1921.Aj_1953("Purge Complete, " & Me.RecsOut & " Resource Event Log records archived.", RegTools.PutMsgTypes.gblInfo, 0)


        Return True

    End Function

    Private Function DoArchiveResource() As Boolean

        Try
            ' FileMode.Create truncates an existing file, so this section always starts the
            ' archive fresh.
            fs = New System.IO.FileStream(Me.txtArchiveFileName.Text.ToString, System.IO.FileMode.Create, System.IO.FileAccess.Write)
            txtfs = New System.IO.StreamWriter(fs)
        Catch exc As Exception
            Aj_1921.Aj_1953("Unable to initialize file system, " & exc.Message, RegTools.PutMsgTypes.gblError, 0)
            Return False
        End Try

        If Not RegTools.OpenDB(Me.conn) Then Return False
        Dim dr As OleDb.OleDbDataReader
        ' The spin value is negated to go back in time: a value of 30 gives a cutoff 30 days
        ' before now, and only rows with wksordate strictly earlier are selected.
        Dim dtRetire As Date = DateAdd(DateInterval.Day, Convert.ToDouble(Me.spinResourceAge.Value * -1), Now)
        Dim sql As String = "select * from wksource where wksource.wksrctypeid <> " & RegTools.QuoteText("S") & " and wksordate < ?"
        Try
            'submit query to OLEDB data source
            Me.sqlCommand.CommandText = sql
            Me.sqlCommand.Connection = Me.conn
            Me.sqlCommand.Parameters.Clear()
            Me.sqlCommand.Parameters.Add("wksordate", OleDb.OleDbType.Date).Value = dtRetire

            'get result data into a returning dataReader
            dr = sqlCommand.ExecuteReader()

            ' read each row of dataReader ad show
            'the requested values
            Do While dr.Read()
                ' An export failure returns here, and the Finally below still closes the reader,
                ' connection and file.
                If Not ExportRecord(dr) Then Return False
            Loop

        Catch exc As Exception
            ' catch all other exceptions
            Aj_1921.Aj_1953(exc.Message, RegTools.PutMsgTypes.gblError, 0)
            Return False

        Finally

            If dr IsNot Nothing AndAlso Not dr.IsClosed Then
                dr.Close()
            End If

            RegTools.CloseDB(Me.conn)
            Me.txtfs.Close()
            Me.fs.Close()

        End Try

        ' Taken after the resource export, so it equals the number of resource lines written;
        ' later history exports raise only RecsOut.
        Me.ResTestPurged = Me.RecsOut 'remember total output if combined again w/ history

        DoArchiveResource = True
        If Me.RecsOut > 0 Then
            'Need to purge exported records so event ids are used only once
            If Not Me.PurgeTestRecords Then
                DoArchiveResource = False
            End If
        End If

    End Function

    ''' <summary>
    ''' Reopens the finished archive and walks the resource lines after the header, taking each
    ''' Evthid value from the column found in the header.
    ''' </summary>
    Private Function PurgeTestRecords() As Boolean

        Dim cLast As Integer = 0
        Dim objTstEvt As New clsTests_Active(Aj_1921.gblTree, "A")
        Dim rtfs As IO.StreamReader

        Try
            Me.fs = New IO.FileStream(Me.txtArchiveFileName.Text.ToString, IO.FileMode.Open, IO.FileAccess.Read)
            rtfs = New IO.StreamReader(Me.fs)

            Dim cTest As Integer
            Dim cID As Integer
            Dim szLine As String
            Dim acols() As String

            szLine = rtfs.ReadLine
            cTest = LocatePos(szLine, "Evthid") 'id
            cID = LocatePos(szLine, "wksourceid") 'id

            For i As Integer = 0 To Me.ResTestPurged - 1
                szLine = rtfs.ReadLine()
                ' The limit of cTest+2 keeps the wanted field whole and leaves the rest of the
                ' line unsplit: with cTest = 1, "a,7,b,c" becomes {"a","7","b,c"}.
                acols = Split(szLine, ",", cTest + 2, CompareMethod.Text)
                ' DeleteTest is called only when the Evthid changes from the previous line, so
                ' consecutive rows with the same id are passed once; Val gives 0 for text that
                ' is not a number.
                If Val(acols(cTest)) <> cLast Then
                    objTstEvt.DeleteTest(Val(acols(cTest)))
                    cLast = Val(acols(cTest))
                End If
                ' Progress runs from half of ResTestPurged up to ResTestPurged, continuing the
                ' range the export left: with 100 resource rows, i = 0 gives 50 and i = 99 gives
                ' 100.
                Me.IncPBar((Me.ResTestPurged + (i + 1)) \ 2)
            Next

            Return True

        Catch exc As Exception
            ' The error is reported and the function ends without Return True, so the caller sees
            ' False.
            Aj_1921.Aj_1953(exc.Message, RegTools.PutMsgTypes.gblError, 0)
        Finally
            rtfs.Close()
            Me.fs.Close()
        End Try
    End Function
    Private Function DoArchiveHistory() As Boolean

        Try
            ' If no resource lines were written, a new file is created, and ExportRecord will
            ' write the header for history fields instead.
            If Me.RecsOut = 0 Then 'Only happens if no resource event files archived
                Me.fs = New System.IO.FileStream(Me.txtArchiveFileName.Text.ToString, System.IO.FileMode.Create, System.IO.FileAccess.Write)
            Else 'Append
                Me.fs = New System.IO.FileStream(Me.txtArchiveFileName.Text.ToString, System.IO.FileMode.Append, System.IO.FileAccess.Write)
            End If
            Me.txtfs = New System.IO.StreamWriter(fs)
        Catch exc As Exception
            Aj_1921.Aj_1953("Unable to initialize file system, " & exc.Message, RegTools.PutMsgTypes.gblError, 0)
            Return False
        End Try

        If Not RegTools.OpenDB(Me.conn) Then Return False
        Dim dr As OleDb.OleDbDataReader
        Dim dtRetire As Date = DateAdd(DateInterval.Day, Convert.ToDouble(Me.spinHistAge.Value * -1), Now)

        Dim sql As String = "select * from wksourcehistory where wksordate < ?"
        ' Rows of type "P" are archived only when chkInclFail is checked; SetupProgressBar builds
        ' the same filter so the counts match.
        If Not chkInclFail.Checked Then _
            sql &= " and wksrctypeid <> " & RegTools.QuoteText("P")  'Only successes

        Try
            'submit query to OLEDB data source
            Me.sqlCommand.CommandText = sql
            Me.sqlCommand.Connection = Me.conn
            Me.sqlCommand.Parameters.Clear()
            Me.sqlCommand.Parameters.Add("wksordate", OleDb.OleDbType.Date).Value = dtRetire

            'get result data into a returning dataReader
            dr = sqlCommand.ExecuteReader()

            ' read each row of dataReader ad show
            ' the request values
            Do While dr.Read()
                If Not ExportRecord(dr) Then Return False
            Loop

        Catch exc As Exception
            ' catch all other exceptions
            Aj_1921.Aj_1953(exc.Message, RegTools.PutMsgTypes.gblError, 0)
            Return False

        Finally

            If dr IsNot Nothing AndAlso Not dr.IsClosed Then
                dr.Close()
            End If

            RegTools.CloseDB(Me.conn)
            Me.txtfs.Close()
            Me.fs.Close()

        End Try

        DoArchiveHistory = True
        ' History rows exist in the file only when RecsOut grew past the resource count.
        If Me.RecsOut > Me.ResTestPurged Then 'Remove exported records so event ids are used only once
            If Not Me.PurgeHistoryRecords Then
                DoArchiveHistory = False
            End If
        End If

    End Function
    ''' <summary>
    ''' Deletes history rows by wksourceid, read from the file lines that follow the resource
    ''' section.
    ''' </summary>
    Private Function PurgeHistoryRecords() As Boolean

        Dim objTstEvt As New Aj_373
        Dim rtfs As IO.StreamReader

        Try

            Me.fs = New IO.FileStream(Me.txtArchiveFileName.Text.ToString, IO.FileMode.Open, IO.FileAccess.Read)
            rtfs = New IO.StreamReader(Me.fs)

            Dim cTest As Integer
            Dim cID As Integer
            Dim szLine As String
            Dim acols() As String
            Dim i As Integer

            szLine = rtfs.ReadLine
            ' Column positions come from the file's first line, which is the only header written.
            cTest = LocatePos(szLine, "Evthid") 'id
            cID = LocatePos(szLine, "wksourceid") 'id

            ' After this loop i equals ResTestPurged: if there were no resource lines, the loop
            ' never runs and i stays 0.
            For i = 0 To Me.ResTestPurged - 1
                szLine = rtfs.ReadLine() 'read remaining resource event file lines
            Next

            ' Runs RecsOut − ResTestPurged times, once per history line: with 100 resource and 40
            ' history rows, i1 goes from 100 to 139.
            For i1 As Integer = i To Me.RecsOut - 1
                szLine = rtfs.ReadLine
                acols = Split(szLine, ",", cID + 2, CompareMethod.Text)
                objTstEvt.Delete(Val(acols(cID)))
                Me.IncPBar((Me.ResTestPurged + Me.RecsOut + (i1 + 1)) \ 2)
            Next

            Return True

        Catch exc As Exception
            Aj_1921.Aj_1953(exc.Message, RegTools.PutMsgTypes.gblError, 0)
        Finally
            rtfs.Close()
            Me.fs.Close()
        End Try
    End Function
    ''' <summary>
    ''' Writes the column names first, but only when nothing has been written yet, then one
    ''' comma-joined line of field values.
    ''' </summary>
    Private Function ExportRecord(ByVal dr As OleDb.OleDbDataReader) As Boolean

        Dim output As String = ""
        Dim i As Integer
        'do we need to write field names?
        If Me.RecsOut = 0 Then
            For i = 0 To dr.FieldCount - 2
                output &= dr.GetName(i) & ","
            Next
            output &= dr.GetName(dr.FieldCount - 1)
            Me.txtfs.WriteLine(output)
            output = ""
        End If

        Try
            'write the data
            For i = 0 To dr.FieldCount - 2
                ' Commas, LFs and CRs in values become spaces, so each record stays on one line
                ' with as many fields as the header.
                output &= Me.StripComma(RegTools.DbText(dr(i).ToString())) & ","
            Next
            output &= Me.StripComma(RegTools.DbText(dr(dr.FieldCount - 1).ToString()))
            Me.txtfs.WriteLine(RegTools.ReplaceCrLf(output))

            Me.RecsOut += 1
            ' For resource rows ResTestPurged is 0 and this gives RecsOut\2, the first half of the
            ' resource range; e.g. 100 rows then 40 history rows give (200 + 140)\2 = 170.
            Me.IncPBar(((Me.ResTestPurged * 2) + Me.RecsOut) \ 2)
        Catch exc As Exception
            Aj_1921.Aj_1953("Export Failed:" & exc.Message, RegTools.PutMsgTypes.gblError, 0)
            Return False
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Replaces each comma with a space, then hands the result to StripLF and StripCR; e.g. "a,b"
    ''' &amp; vbCrLf becomes "a b" followed by two spaces.
    ''' </summary>
    Private Function StripComma(ByVal s As String) As String
        Dim idx As Integer
        Dim s1 As String = s

        idx = InStr(s1, ",")
        Do While idx > 0
            Mid(s1, idx, 1) = " "
            idx = InStr(s1, ",")
        Loop

        Return Me.StripLF(s1)

    End Function
    Private Function StripLF(ByVal s As String) As String
        Dim idx As Integer
        Dim s1 As String = s

        idx = InStr(s1, vbLf)
        Do While idx > 0
            Mid(s1, idx, 1) = " "
            idx = InStr(s1, vbLf)
        Loop

        Return Me.StripCR(s1)

    End Function
    Private Function StripCR(ByVal s As String) As String
        Dim idx As Integer
        Dim s1 As String = s

        idx = InStr(s1, vbCr)
        Do While idx > 0
            Mid(s1, idx, 1) = " "
            idx = InStr(s1, vbCr)
        Loop

        Return s1

    End Function
    ''' <summary>
    ''' Compares header names case-insensitively and returns the zero-based column index, or -1 if
    ''' no name matches.
    ''' </summary>
    Private Function LocatePos(ByVal szStr As String, ByVal strtok As String) As Integer

        Dim colstr() As String
        Dim elem As Integer

        colstr = Split(szStr, ",", -1, CompareMethod.Text)

        For elem = 0 To UBound(colstr)
            If UCase(colstr(elem)) = UCase(strtok) Then
                Return elem
            End If
        Next

        Return -1

    End Function
    ''' <summary>
    ''' Opens its own connection and runs count queries using the same filters and cutoffs as the
    ''' export queries. If OpenDB fails it returns early with ApproxCount left at 0.
    ''' </summary>
    Private Function SetupProgressBar()
        Me.ApproxCount = 0
        Me.PrgFrame.Visible = True
        Me.lblProgress.Text = "Preparing Database and Files..."
        Application.DoEvents()
        If Not RegTools.OpenDB(Me.conn) Then Return False
        If Me.chkResource.Checked Then
            Dim dtRetire As DateTime = DateAdd(DateInterval.Day, Convert.ToDouble(Me.spinResourceAge.Value * -1), Now)
            Dim SelectSQL As String = "select count(*) from wksource where wksource.wksrctypeid <> " & RegTools.QuoteText("S") & " and wksordate < ?"
            Me.sqlCommand.CommandText = SelectSQL
            Me.sqlCommand.Connection = Me.conn
            Me.sqlCommand.Parameters.Clear()
            Me.sqlCommand.Parameters.Add("wksordate", OleDb.OleDbType.Date).Value = dtRetire
            Me.ApproxCount = CType(Me.sqlCommand.ExecuteScalar(), Integer)
        End If
        If Me.chkHistory.Checked Then
            Dim dtRetire As DateTime = DateAdd(DateInterval.Day, Convert.ToDouble(Me.spinHistAge.Value * -1), Now)
            Dim SelectSQL As String = "select count(*) from wksourcehistory where wksordate < ?"
            If Not Me.chkInclFail.Checked Then SelectSQL &= " and wksrctypeid <> " & RegTools.QuoteText("P")
            Me.sqlCommand.CommandText = SelectSQL
            Me.sqlCommand.Connection = Me.conn
            Me.sqlCommand.Parameters.Clear()
            Me.sqlCommand.Parameters.Add("wksordate", OleDb.OleDbType.Date).Value = dtRetire
            ' Adds the history count to any resource count, so ApproxCount covers both sections.
            Me.ApproxCount += Me.sqlCommand.ExecuteScalar()
        End If
        RegTools.CloseDB(Me.conn)
    End Function

    ''' <summary>
    ''' Converts a step count to a percentage capped at 100: with ApproxCount = 200, a count of 50
    ''' shows 25 %.
    ''' </summary>
    Private Sub IncPBar(ByVal cCount As Integer)
        Dim dSngl As Double
        Dim dDiv As Double

        dSngl = Me.ApproxCount
        If dSngl = 0 Then
            Me.ProgressBar1.Value = 100
        Else
            dDiv = cCount / dSngl * 100
            If dDiv > 100 Then dDiv = 100
            Me.ProgressBar1.Value = dDiv
        End If

        Me.lblProgress.Text = Me.ProgressBar1.Value & " %"
        Application.DoEvents()

    End Sub

    ''' <summary>
    ''' Epilogue runs only when the close is allowed to proceed.
    ''' </summary>
    Private Sub Archive_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

        If Me.PurgeRunning Then e.Cancel = True Else Aj_1921.Epilogue(Me)

    End Sub

    Private Sub chkHistory_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkHistory.CheckedChanged

        Me.chkInclFail.Enabled = Me.chkHistory.Checked

    End Sub
    ''' <summary>
    ''' Disables every input during a run and re-enables them afterwards, so settings cannot change
    ''' while the shared fields are in use.
    ''' </summary>
    Private Sub MarkControls(ByVal b As Boolean)

        Me.cmdStart.Enabled = b
        Me.cmdClose.Enabled = b
        Me.cmdFileLookup.Enabled = b
        Me.txtArchiveFileName.Enabled = b
        Me.chkHistory.Enabled = b
        Me.chkInclFail.Enabled = b
        Me.chkResource.Enabled = b
        Me.spinHistAge.Enabled = b
        Me.spinResourceAge.Enabled = b

    End Sub

#End Region

#Region " Protected Procedures "

    Private Sub Archive_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Aj_1921.Prologue(Me)

        ' Builds a default name from the current year, month and day with no zero padding, so
        ' single-digit months and days give shorter names.
        Me.txtArchiveFileName.Text = "RESARCHIVE" & Now.Year & Now.Month & Now.Day


    End Sub

    ''' <summary>
    ''' Processes pending events first, then asks the main form to reload its message log after the
    ''' deletions.
    ''' </summary>
    Private Sub ReloadLog()
        Application.DoEvents()
        Aj_1921.obnetoMainref.LoadLog(True)   'do reload of message log after deletion completes
    End Sub
#End Region

#Region " Private Functions "

#End Region

#Region " Protected Functions "

#End Region

End Class

#End Region
