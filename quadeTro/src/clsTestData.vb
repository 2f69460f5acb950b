Public Class clsTestData
    ''' <summary>
    ''' The connection and command are shared by every method here. Each public method opens the
    ''' connection, points the command at it, sets new command text and closes the connection again
    ''' before it returns, so no call leaves the connection open for the next one.
    ''' </summary>
    Private connResources As New System.Data.OleDb.OleDbConnection
    Private sqlCommandResources As New System.Data.OleDb.OleDbCommand
    Private nT As RegTools.TestInfo
    ''' <summary>
    ''' Key of the loaded record. Only LoadTest sets it, and it becomes 0 when no row is found.
    ''' SetRunning and UpdateTest append it to their statements, so both write back to whatever row
    ''' LoadTest last read.
    ''' </summary>
    Private ID As Integer
    Public ReadOnly Property rID() As Integer
        Get
            rID = ID
        End Get
    End Property

    Public Status As Boolean
    Public Notify As Boolean
    Public TestName As String
    Public Server As String
    Public ServerID As Long
    Public TimeOut As String
    Public Protocol As String
    Public Attempts As Integer
    Public Comments As String
    Public RunStatus As String
    ''' <summary>
    ''' LoadTest never fills StatusDate. A caller must set it before UpdateTest, or the update
    ''' writes this object's default Date value.
    ''' </summary>
    Public StatusDate, TestStartDate, TestStopDate As Date
    Public Schedule As Long
    Public tInterval As Long
    Public LastTestStatus As String
    Public NextTestTime As Date
    Public TestCount As Long
    Public UTests As Long
    Public STests As Long
    Public CUTests As Long
    Public CSTests As Long


    'these fields (so far) only used when a schedule is used to launch scans
    Public fld1 As String ' hex or decimal ranges (split up to launch as test)
    Public fld2 As String ' subnet masks to match the above address ranges
    Public fld3 As String ' flag to ensure unique addresses 
    Public fld4 As String ' start order for ip, mac, and snmp scans
    Public fld5 As String ' end order for ip, mac, and snmp scans
    Public fld6 As String ' package flag for ip scans
    Public fld7 As String ' execution flag for ip scans
    Public fld8 As String ' auto-d connections flag for ip scans
    Public fld9 As String ' tier level for ip scans
    Public fld10 As String ' to support specified subnets flag
    Public fld11 As String ' size of the subnet for manual subnets
    Public fld12 As String ' background cache flag for ip jobs
    Public fld13 As String ' 0 = get user id from commline, 1 = assign user test id
    Public fld14 As String ' user id for test if assigned
    Public fld15 As String ' server id of server to run on when specified (no scheduled tests on rc jobs)
    Public fld16 As String ' selected agent1 for rc jobs
    Public fld17 As String ' selected agent2 for rc jobs (file transfers)
    Public fld18 As String ' CCV flag jobs
    Public fld19 As String ' what to distribute as a package, remote uninstall and stop agent or what not
    Public fld20 As String ' Agent code
    Public fld21 As String ' host:user:pass:DCfoldername
    Public fld22 As String ' plugin_id
    Public fld23 As String ' distribution point
    Public fld24 As String ' distribution point
    Public fld25 As String ' forD tests this fields stores the follow up test for a conditional test
    Public fld26 As String ' forD tests this fields stores the condition to check for instead of returning the recordset
    'these fields (so far) only used when a schedule is used to launch scans
    Public fld27 As String ' scanner
    Public fld28 As String ' Scan Name
    Public fld29 As String ' Exec Name
    Public fld30 As String ' Replacement for { fld30 } exec name

    ''' <summary>
    ''' Reads at most one row for lngID and returns whether one was found. When found, every column
    ''' is copied into the public fields. When not found, the fields are reset to defaults. Column
    ''' names come from string-table lookups, so the field-to-column mapping lives in those entries.
    ''' </summary>
    Public Function LoadTest(ByVal lngID As Integer) As Boolean
        OpenDB(connResources)
        sqlCommandResources.CommandText = ResourceStrings.GetString("aj_513") & CStr(lngID)
        sqlCommandResources.Connection = connResources
        ' Only one Read is made, so if several rows matched, only the first would be loaded.
        Dim myReader As System.Data.OleDb.OleDbDataReader = sqlCommandResources.ExecuteReader(System.Data.CommandBehavior.SingleRow)
        If myReader.Read() Then
            LoadTest = True
            ' Numeric columns are converted through their text form. A null column turns into an
            ' empty string, which CInt and CLng cannot convert, so the call throws out of LoadTest
            ' instead of defaulting to 0.
            ID = CInt(myReader.Item(ResourceStrings.GetString("aj_308")).ToString)
            TestName = myReader.Item(ResourceStrings.GetString("aj_1997")).ToString
            ServerID = CLng(myReader.Item(ResourceStrings.GetString("aj_465")).ToString)
            TimeOut = myReader.Item(ResourceStrings.GetString("aj_466")).ToString
            Protocol = myReader.Item(ResourceStrings.GetString("aj_467")).ToString
            ' Attempts alone goes through Val, which reads leading digits and gives 0 for text it
            ' cannot parse. For example, "3" gives 3 and an empty value gives 0, so this column
            ' never throws.
            Attempts = CInt(Val(myReader.Item(ResourceStrings.GetString("aj_468")).ToString))
            Comments = myReader.Item(ResourceStrings.GetString("aj_469")).ToString
            RunStatus = myReader.Item(ResourceStrings.GetString("aj_470")).ToString
            LastTestStatus = myReader.Item(ResourceStrings.GetString("aj_471")).ToString
            ' Each date is assigned only when its value parses as a date. Otherwise the field
            ' keeps whatever it held before this call, which may be a value left from an earlier
            ' LoadTest on the same object.
            If IsDate(myReader.Item(ResourceStrings.GetString("aj_473"))) = True Then
                TestStartDate = CDate(myReader.Item(ResourceStrings.GetString("aj_473")).ToString)
            End If
            If IsDate(myReader.Item(ResourceStrings.GetString("aj_474"))) = True Then
                TestStopDate = CDate(myReader.Item(ResourceStrings.GetString("aj_474")).ToString)
            End If
            tInterval = CLng(myReader.Item(ResourceStrings.GetString("aj_475")).ToString)
            Schedule = CLng(myReader.Item(ResourceStrings.GetString("aj_476")).ToString)
            If IsDate(myReader.Item(ResourceStrings.GetString("aj_477"))) = True Then
                NextTestTime = CDate(myReader.Item(ResourceStrings.GetString("aj_477")).ToString)
            End If
            TestCount = CLng(myReader.Item(ResourceStrings.GetString("aj_478")).ToString)
            UTests = CLng(myReader.Item(ResourceStrings.GetString("aj_479")).ToString)
            STests = CLng(myReader.Item(ResourceStrings.GetString("aj_480")).ToString)
            CUTests = CLng(myReader.Item(ResourceStrings.GetString("aj_481")).ToString)
            CSTests = CLng(myReader.Item(ResourceStrings.GetString("aj_482")).ToString)
            fld1 = myReader.Item(ResourceStrings.GetString("aj_483")).ToString
            fld2 = myReader.Item(ResourceStrings.GetString("aj_484")).ToString
            fld3 = myReader.Item(ResourceStrings.GetString("aj_485")).ToString
            fld4 = myReader.Item(ResourceStrings.GetString("aj_486")).ToString
            fld5 = myReader.Item(ResourceStrings.GetString("aj_487")).ToString
            fld6 = myReader.Item(ResourceStrings.GetString("aj_488")).ToString
            fld7 = myReader.Item(ResourceStrings.GetString("aj_489")).ToString
            fld8 = myReader.Item(ResourceStrings.GetString("aj_490")).ToString
            fld9 = myReader.Item(ResourceStrings.GetString("aj_491")).ToString
            fld10 = myReader.Item(ResourceStrings.GetString("aj_492")).ToString
            fld11 = myReader.Item(ResourceStrings.GetString("aj_493")).ToString
            fld12 = myReader.Item(ResourceStrings.GetString("aj_494")).ToString
            fld13 = myReader.Item(ResourceStrings.GetString("aj_495")).ToString
            fld14 = myReader.Item(ResourceStrings.GetString("aj_496")).ToString
            fld15 = myReader.Item(ResourceStrings.GetString("aj_497")).ToString
            fld16 = myReader.Item(ResourceStrings.GetString("aj_498")).ToString
            fld17 = myReader.Item(ResourceStrings.GetString("aj_499")).ToString
            fld18 = myReader.Item(ResourceStrings.GetString("aj_500")).ToString
            fld19 = myReader.Item(ResourceStrings.GetString("aj_501")).ToString
            fld20 = myReader.Item(ResourceStrings.GetString("aj_502")).ToString
            fld21 = myReader.Item(ResourceStrings.GetString("aj_503")).ToString
            fld22 = myReader.Item(ResourceStrings.GetString("aj_504")).ToString
            fld23 = myReader.Item(ResourceStrings.GetString("aj_505")).ToString
            fld24 = myReader.Item(ResourceStrings.GetString("aj_506")).ToString
            fld25 = myReader.Item(ResourceStrings.GetString("aj_507")).ToString
            fld26 = myReader.Item(ResourceStrings.GetString("aj_508")).ToString
            fld27 = myReader.Item(ResourceStrings.GetString("aj_509")).ToString
            fld28 = myReader.Item(ResourceStrings.GetString("aj_510")).ToString
            fld29 = myReader.Item(ResourceStrings.GetString("aj_511")).ToString
            fld30 = myReader.Item(ResourceStrings.GetString("aj_512")).ToString
            Server = myReader.Item(ResourceStrings.GetString("aj_514")).ToString
            ' Notify is cleared on every load, whether or not the row was found.
            Notify = False
        Else
            ' Not-found branch: text fields get the aj_46 string, numeric fields become 0 through
            ' Nothing, and the dates get fresh values so the object still holds a usable time
            ' window.
            LoadTest = False
            Notify = False
            ' Nothing on an Integer is 0, so any later SetRunning or UpdateTest on this object
            ' will append key 0.
            ID = Nothing
            TestName = ResourceStrings.GetString("aj_46")
            Server = ResourceStrings.GetString("aj_46")
            ServerID = Nothing
            TimeOut = ResourceStrings.GetString("aj_46")
            Protocol = ResourceStrings.GetString("aj_46")
            Comments = ResourceStrings.GetString("aj_46")
            RunStatus = ResourceStrings.GetString("aj_46")
            TestStartDate = Now()
            ' The stop time is 30 minutes after the call. A call at 10:00 gives a start of 10:00
            ' and a stop of 10:30. Each Now is read separately, so the three dates can differ by a
            ' few ticks.
            TestStopDate = DateAdd(DateInterval.Minute, 30, Now)
            tInterval = Nothing
            Schedule = Nothing
            LastTestStatus = ResourceStrings.GetString("aj_46")
            NextTestTime = Now()
            TestCount = Nothing
            UTests = Nothing
            STests = Nothing
            CUTests = Nothing
            CSTests = Nothing
            fld1 = ResourceStrings.GetString("aj_46")
            fld2 = ResourceStrings.GetString("aj_46")
            fld3 = ResourceStrings.GetString("aj_46")
            fld4 = ResourceStrings.GetString("aj_46")
            fld5 = ResourceStrings.GetString("aj_46")
            fld6 = ResourceStrings.GetString("aj_46")
            fld7 = ResourceStrings.GetString("aj_46")
            fld8 = ResourceStrings.GetString("aj_46")
            fld9 = ResourceStrings.GetString("aj_46")
            fld10 = ResourceStrings.GetString("aj_46")
            fld11 = ResourceStrings.GetString("aj_46")
            fld12 = ResourceStrings.GetString("aj_46")
            fld13 = ResourceStrings.GetString("aj_46")
            fld14 = ResourceStrings.GetString("aj_46")
            fld15 = ResourceStrings.GetString("aj_46")
            fld16 = ResourceStrings.GetString("aj_46")
            fld17 = ResourceStrings.GetString("aj_46")
            fld18 = ResourceStrings.GetString("aj_46")
            fld19 = ResourceStrings.GetString("aj_46")
            fld20 = ResourceStrings.GetString("aj_46")
            fld21 = ResourceStrings.GetString("aj_46")
            fld22 = ResourceStrings.GetString("aj_46")
            fld23 = ResourceStrings.GetString("aj_46")
            fld24 = ResourceStrings.GetString("aj_46")
            fld25 = ResourceStrings.GetString("aj_46")
            fld26 = ResourceStrings.GetString("aj_46")
            fld27 = ResourceStrings.GetString("aj_46")
            fld28 = ResourceStrings.GetString("aj_46")
            fld29 = ResourceStrings.GetString("aj_46")
            fld30 = ResourceStrings.GetString("aj_46")
            Server = ResourceStrings.GetString("aj_46")
        End If
        ' The reader is closed before the connection is handed back to CloseConnection.
        myReader.Close()
        CloseDB(connResources)
        Return LoadTest
    End Function
    ''' <summary>
    ''' Marks the loaded record as "I" and stamps the current time. Returns True only when UpdateRec
    ''' reports at least one affected row. A missing row, a logged error or exhausted retries all
    ''' give 0 and so return False.
    ''' </summary>
    Public Function SetRunning() As Boolean
        Dim lngRecordsLoaded As Integer
        OpenDB(connResources)
        sqlCommandResources.Connection = connResources
        Dim varSQL As String = ResourceStrings.GetString("aj_528")
        varSQL = varSQL & ResourceStrings.GetString("aj_535") & QuoteText("I") & ResourceStrings.GetString("aj_335")
        ' CStr(Now) formats the date with the current culture settings, so the text placed in the
        ' statement follows the machine's date format.
        varSQL = varSQL & ResourceStrings.GetString("aj_1999") & CStr(Now) & ResourceStrings.GetString("aj_117")
        ' The key comes last, so this method relies on an earlier successful LoadTest. After a
        ' not-found load, ID is 0.
        varSQL = varSQL & ResourceStrings.GetString("aj_572") & CStr(ID)
        sqlCommandResources.CommandText = varSQL
        lngRecordsLoaded = UpdateRec(sqlCommandResources)
        CloseDB(connResources)
        If lngRecordsLoaded = 0 Then
            Return False
        Else
            Return True
        End If
    End Function
    ''' <summary>
    ''' Writes the status, dates, last status and the five counters from the public fields back to
    ''' the record with key ID. The caller sets those fields first; this method reads them as they
    ''' stand. It uses the same True/False rule as SetRunning.
    ''' </summary>
    Public Function UpdateTest() As Boolean
        Dim lngRecordsLoaded As Integer
        OpenDB(connResources)
        sqlCommandResources.Connection = connResources
        Dim varSQL As String = ResourceStrings.GetString("aj_528")
        ' Only RunStatus and LastTestStatus pass through SqlQuote. Dates and counters are placed
        ' in the statement with CStr.
        varSQL = varSQL & ResourceStrings.GetString("aj_535") & QuoteText(RunStatus) & ResourceStrings.GetString("aj_335")
        ' StatusDate, TestStopDate and NextTestTime use the same culture-dependent CStr formatting
        ' as SetRunning.
        varSQL = varSQL & ResourceStrings.GetString("aj_1999") & CStr(StatusDate) & ResourceStrings.GetString("aj_537")
        varSQL = varSQL & ResourceStrings.GetString("aj_538") & CStr(TestStopDate) & ResourceStrings.GetString("aj_537")
        varSQL = varSQL & ResourceStrings.GetString("aj_2001") & QuoteText(LastTestStatus) & ResourceStrings.GetString("aj_335")
        varSQL = varSQL & ResourceStrings.GetString("aj_541") & CStr(NextTestTime) & ResourceStrings.GetString("aj_537")
        ' The five counters are written in a fixed order, with the aj_128 text between each pair
        ' and none after CSTests, which is followed directly by the key clause.
        varSQL = varSQL & ResourceStrings.GetString("aj_2002") & CStr(TestCount) & ResourceStrings.GetString("aj_128")
        varSQL = varSQL & ResourceStrings.GetString("aj_2003") & CStr(UTests) & ResourceStrings.GetString("aj_128")
        varSQL = varSQL & ResourceStrings.GetString("aj_2004") & CStr(STests) & ResourceStrings.GetString("aj_128")
        varSQL = varSQL & ResourceStrings.GetString("aj_2005") & CStr(CUTests) & ResourceStrings.GetString("aj_128")
        varSQL = varSQL & ResourceStrings.GetString("aj_2006") & CStr(CSTests)
        varSQL = varSQL & ResourceStrings.GetString("aj_572") & CStr(ID)
        sqlCommandResources.CommandText = varSQL
        lngRecordsLoaded = UpdateRec(sqlCommandResources)
        CloseDB(connResources)
        If lngRecordsLoaded = 0 Then
            Return False
        Else
            Return True
        End If
    End Function
    ''' <summary>
    ''' Runs the caller's update up to four times and returns the number of affected rows. A failure
    ''' whose first SQLState matches aj_2009 waits 500 ms and tries again. Any other OleDb error, or
    ''' any other exception, is logged as critical with TestName and ends the loop. The result stays
    ''' 0 when no attempt succeeds.
    ''' </summary>
    Private Function UpdateRec(ByVal sqlC As System.Data.OleDb.OleDbCommand) As Integer
        For i As Integer = 1 To 4
            Try
                ' Executes the shared command whose text SetRunning or UpdateTest has just set on
                ' the open connection.
                UpdateRec = sqlCommandResources.ExecuteNonQuery()
            Catch ex As System.Data.OleDb.OleDbException
                ' Only the first entry in the provider's error list is checked. For example, two
                ' matching failures and then a success make three attempts, wait 1 second in total
                ' and return the row count. Four matching failures wait four times, end the loop
                ' without a log entry and return 0.
                If i <= 4 AndAlso ex.Errors(0).SQLState = ResourceStrings.GetString("aj_2009") Then Threading.Thread.Sleep(500) : Continue For
                ' The message combines the aj_2010 text, the job name and the OleDb error details
                ' from FormatOleDbError on a new line.
                Aj_1921.Aj_1953(ResourceStrings.GetString("aj_2010") & TestName & vbCrLf & FormatOleDbError(ex), PutMsgTypes.gblCriticalError, 0)
            Catch ex As Exception
                ' Non-OleDb failures log only the exception message after the aj_696 separator and
                ' are never retried.
                Aj_1921.Aj_1953(ResourceStrings.GetString("aj_2010") & TestName & ResourceStrings.GetString("aj_696") & ex.Message, PutMsgTypes.gblCriticalError, 0)
            End Try
            ' Reached after a success or a logged error. Only the matching SQLState skips this
            ' line and causes another attempt.
            Exit For
        Next
    End Function

End Class
