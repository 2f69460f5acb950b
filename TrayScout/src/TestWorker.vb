Imports System.Data.OleDb

''' <summary>
''' Each worker is built with a sequence number that it passes to every test object it creates.
''' In a loop it takes one task at a time from the shared TaskQueueManager queue, runs the
''' matching test with retries and saves the task's new status. It then writes a Log row and
''' e-mails the contacts when the final result is a failure.
''' </summary>
Public Class TestWorker
    ''' <summary>
    ''' The connection and command are shared by PutLogMsg, GetNextExecDate, OnHoliday and
    ''' SendNotifications. Each of these opens the connection, sets Connection and closes it
    ''' before returning. GetNextExecDate closes it in its Finally before calling OnHoliday, so
    ''' these methods never hold it open at the same time.
    ''' </summary>
    Private connResources As New OleDbConnection
    Private sqlCommandResources As New OleDbCommand
    ''' <summary>
    ''' Holds one ContactMedia row: a flag for each medium the contact wants for this test, plus
    ''' the Contact loaded from the row's ContactID.
    ''' </summary>
    Public Structure ContactNotify
        Public email1 As Boolean
        Public email2 As Boolean
        Public hPhone As Boolean
        Public wPhone As Boolean
        Public cPhone As Boolean
        Public Pager1 As Boolean
        Public Pager2 As Boolean
        Public Pager3 As Boolean
        Public cont As Aj_486
    End Structure
    ''' <summary>
    ''' Set by UpdNotify from PutLogMsg's return value just before SendNotifications runs, and
    ''' read by ProcessEmail to link each TestNotification row to that Log row. Logging must
    ''' therefore come before notifying.
    ''' </summary>
    Private mLogID As Integer
    Private ThreadSeq As Short
    Public ReadOnly Property ThreadRunning() As Boolean
        Get
            Return Running
        End Get
    End Property
    ''' <summary>
    ''' True only while ProcessTask is running a task.
    ''' </summary>
    Private Running As Boolean = False
    Public Sub New(ByVal sThreadID As Short)
        ThreadSeq = sThreadID
    End Sub
    ''' <summary>
    ''' Runs until StopService is set, checking the flag only after a task finishes or a wait
    ''' ends. An interrupt, either while a task runs or while waiting, ends the loop. Any other
    ''' exception from a task is logged and the loop goes on.
    ''' </summary>
    Public Sub TaskWait()
        Dim nT As TestTask
        Dim ex As System.Threading.ThreadInterruptedException
        Dim exInvalidOperation As InvalidOperationException
        Dim exThreadInterrupt As System.Threading.ThreadInterruptedException

        Do
            Try
                ' The lock covers only the dequeue, so other workers can take tasks while this
                ' one runs a test.
                SyncLock (Aj_840.TaskQueue.SyncRoot)
                    nT = CType(Aj_840.TaskQueue.Dequeue(), TestTask)
                End SyncLock
                Try
                ProcessTask(nT)
                Catch exTask As Exception When Not TypeOf exTask Is System.Threading.ThreadInterruptedException
                    Running = False
                    Aj_840.CurTasks -= 1
                    RegTools.WriteLog("Error processing task: " & exTask.Message, "ERROR")
                End Try
            Catch ex
                Exit Do
            Catch exInvalidOperation
                Try
                    Aj_840.TaskQueued.WaitOne()
                Catch exThreadInterrupt
                    Exit Do
                End Try
            End Try
        Loop While Not Aj_840.StopService
    End Sub

    ''' <summary>
    ''' Chooses the test by an exact match on the Protocol text. An unknown protocol is only
    ''' written to the log, and the task's status and schedule stay unchanged. CurTasks counts
    ''' tasks in progress across all workers.
    ''' </summary>
    Private Sub ProcessTask(ByVal nT As TestTask)
        Running = True
        Aj_840.CurTasks += 1
        Select Case nT.Protocol
            Case "PING"
                doPing(nT)
            Case "SMTP"
                doSMTP(nT)
            Case "POP3"
                doPOP3(nT)
            Case "FTP"
                doFTP(nT)
            Case "HTTP"
                doHTTP(nT)
            Case "HTTPS"
                doHTTPS(nT)
            Case Else
                RegTools.WriteLog("Invalid Protocol Specified " & nT.Protocol, "INFO")
        End Select
        Running = False
        Aj_840.CurTasks -= 1

    End Sub
    Private Function doPing(ByVal nT As TestTask)
        Dim mTestPing As New Aj_1039(ThreadSeq)
        mTestPing.Server = nT.Server
        mTestPing.MaxWaitTime = CType(nT.TimeOut, Integer)
        mTestPing.Attempts = nT.Attempts
        ExecTest(nT, mTestPing)
    End Function
    ''' <summary>
    ''' The generic task fields map as follows: fld1 is the logon, fld2 the password, fld3 the
    ''' port, fld4 the recipient and fld5 the message text. Val reads the leading number of
    ''' fld3, so "25" and "25x" both give 25, and empty text gives 0.
    ''' </summary>
    Private Function doSMTP(ByVal nT As TestTask)
        Dim mTestSMTP As New MailService(ThreadSeq)
        mTestSMTP.Server = nT.Server
        mTestSMTP.MaxWaitTime = CType(nT.TimeOut, Integer)
        mTestSMTP.Attempts = nT.Attempts
        mTestSMTP.LogonID = nT.fld1
        mTestSMTP.Password = nT.fld2
        mTestSMTP.Port = Val(nT.fld3)
        mTestSMTP.ToAddress = nT.fld4
        mTestSMTP.MsgText = nT.fld5

        ExecTest(nT, mTestSMTP)
    End Function
    ''' <summary>
    ''' Uses the same fld1 to fld3 mapping as SMTP, with no further fields.
    ''' </summary>
    Private Function doPOP3(ByVal nT As TestTask)
        Dim mTestPOP3 As New Pop3Object(ThreadSeq)
        mTestPOP3.Server = nT.Server
        mTestPOP3.MaxWaitTime = CType(nT.TimeOut, Integer)
        mTestPOP3.Attempts = nT.Attempts
        mTestPOP3.LogonID = nT.fld1
        mTestPOP3.Password = nT.fld2
        mTestPOP3.Port = Val(nT.fld3)

        ExecTest(nT, mTestPOP3)
    End Function
    Private Function doFTP(ByVal nT As TestTask)
        Dim mTestFTP As New Aj_519(ThreadSeq)
        mTestFTP.Server = nT.Server
        mTestFTP.MaxWaitTime = CType(nT.TimeOut, Integer)
        mTestFTP.Attempts = nT.Attempts
        mTestFTP.LogonID = nT.fld1
        mTestFTP.Password = nT.fld2
        mTestFTP.Port = Val(nT.fld3)
        ' fld4 holds the proxy ID. CType throws if it is not numeric text.
        mTestFTP.ProxyID = CType(nT.fld4, Integer)
        ' fld5 is Boolean text such as "True" or "False"; numeric text also converts, with 0
        ' meaning False. When it is true, the anonymous logon and the configured password
        ' replace the values taken from fld1 and fld2.
        If CType(nT.fld5.Trim(), Boolean) Then
            mTestFTP.LogonID = "anonymous"
            mTestFTP.Password = RegTools.g.FTPAnonPW
        End If

        ExecTest(nT, mTestFTP)
    End Function

    ''' <summary>
    ''' Same mapping as SMTP for fld1 to fld3. After that, fld4 is the page, fld5 the highest
    ''' return code allowed, and fld6 the proxy ID.
    ''' </summary>
    Private Function doHTTP(ByVal nT As TestTask)
        Dim mTestHTTP As New Aj_697(ThreadSeq)
        mTestHTTP.Server = nT.Server
        mTestHTTP.MaxWaitTime = CType(nT.TimeOut, Integer)
        mTestHTTP.Attempts = nT.Attempts
        mTestHTTP.LogonID = nT.fld1
        mTestHTTP.Password = nT.fld2
        mTestHTTP.Port = Val(nT.fld3)
        mTestHTTP.WebPage = nT.fld4
        mTestHTTP.MaxReturnCode = nT.fld5
        mTestHTTP.ProxyID = CType(nT.fld6, Integer)

        ExecTest(nT, mTestHTTP)
    End Function
    ''' <summary>
    ''' Same field mapping as doHTTP; the only difference is the SecureHttpTest created with the
    ''' Secure connection type.
    ''' </summary>
    Private Function doHTTPS(ByVal nT As TestTask)
        Dim mTestHTTPS As New Aj_772(ThreadSeq, Aj_772.ConnectionTypeEnum.Secure)
        mTestHTTPS.Server = nT.Server
        mTestHTTPS.MaxWaitTime = CType(nT.TimeOut, Integer)
        mTestHTTPS.Attempts = nT.Attempts
        mTestHTTPS.LogonID = nT.fld1
        mTestHTTPS.Password = nT.fld2
        mTestHTTPS.Port = Val(nT.fld3)
        mTestHTTPS.WebPage = nT.fld4
        mTestHTTPS.MaxReturnCode = nT.fld5
        mTestHTTPS.ProxyID = CType(nT.fld6, Integer)

        ExecTest(nT, mTestHTTPS)
    End Function

    ''' <summary>
    ''' Runs the test at least once and stops at the first "P" status or after Attempts runs,
    ''' waiting 500 ms between runs but not before the first. For example, with Attempts 3 and
    ''' results fail, fail, pass there are three runs and two waits. Only the last run's state
    ''' reaches UpdNotify.
    ''' </summary>
    Private Function ExecTest(ByVal nT As TestTask, ByVal tEx As Aj_517)
        Dim i As Integer = 0
        Do
            If i > 0 Then
                System.Threading.Thread.Sleep(500)
            End If
            tEx.Aj_535()
            i += 1
        Loop Until tEx.Status = "P" Or i >= nT.Attempts
        UpdNotify(nT, tEx)
    End Function
    ''' <summary>
    ''' Joins the test's messages, one line each after CleanText, and inserts one Log row.
    ''' It then finds the new row again by the server (ResID) and the same dtCur text and returns its LogID.
    ''' It returns 0 if the insert or the lookup never succeeds.
    ''' </summary>
    Private Function PutLogMsg(ByVal nT As TestTask, ByVal tstObj As Aj_517) As Integer
        Dim tEnum As IEnumerator = tstObj.LogMsgs.GetEnumerator
        Dim sDetails As String = ""
        While tEnum.MoveNext
            sDetails &= RegTools.Aj_360(tEnum.Current.ToString) & vbCrLf
        End While
        RegTools.OpenDB(connResources)
        sqlCommandResources.Connection = connResources
        ' The same dtCur value is written in the INSERT and matched in the SELECT, which is
        ' how the new row's LogID is found.
        Dim dtCur As DateTime = Now
        Dim returnVal As Integer
        Dim sqlText As String = "INSERT INTO Log (ResID, CheckName, "
        sqlText &= "dtAdded, cType, ElapsedTime, CheckResult, Data) values ( "
        sqlText &= nT.ServerID & ",'" & RegTools.Aj_360(nT.TestName) & "','"
        sqlText &= dtCur & "','" & RegTools.Aj_360(tstObj.Status) & "'," & tstObj.ElapsedTime
        sqlText &= ",'" & RegTools.Aj_360(sDetails) & "','" & RegTools.Aj_360(tstObj.rData) & "')"
        sqlCommandResources.CommandText = sqlText
        ' After a successful insert, CommandText already holds the SELECT. A retry after a
        ' failed lookup therefore repeats only the lookup and never inserts a second row.
        For i As Integer = 1 To 4
            Try
                sqlCommandResources.ExecuteNonQuery()
                sqlCommandResources.CommandText = "Select LogID from Log Where ResID = " & nT.ServerID & " and dtAdded = '" & dtCur & "'"
                returnVal = CType(sqlCommandResources.ExecuteScalar(), Integer)
                Exit For
            Catch ex As Exception
                If i >= 4 Then
                    RegTools.WriteLog("Failed to insert Test Log Record: " & ex.Message, "SQLERROR")
                    Exit For
                End If
                'Retry log insert in 500 ms
                System.Threading.Thread.Sleep(500)
            End Try
        Next
        RegTools.CloseDB(connResources)
        Return returnVal
    End Function
    ''' <summary>
    ''' Works out the next run. A next run later than TestStopDate sets RunStatus "S" and leaves
    ''' NextTestTime unchanged; otherwise it sets "R". For a pass with CSTests 2 and CUTests 0,
    ''' the result is CSTests 3 and CUTests 0; a fail swaps these roles. A status other than P
    ''' or F changes only TestCount.
    ''' </summary>
    Private Function UpdNotify(ByVal nT As TestTask, ByVal tstObj As Aj_517) As Boolean
        Dim dtCur As DateTime = Now
        Dim dtNext As DateTime = GetNextExecDate(nT, dtCur)
        If dtNext > nT.TestStopDate Then
            nT.RunStatus = "S"
        Else
            nT.NextTestTime = dtNext
            nT.RunStatus = "R"
        End If
        nT.TestCount += 1
        Select Case tstObj.Status
            Case "P"
                nT.STests += 1
                nT.CSTests += 1
                nT.CUTests = 0
            Case "F"
                nT.UTests += 1
                nT.CUTests += 1
                nT.CSTests = 0
        End Select
        nT.LastTestStatus = tstObj.Status
        nT.StatusDate = dtCur
        ' The status is saved before logging and notifying, so the schedule moves on even if
        ' the log insert or the mail fails.
        nT.Aj_1010()
        mLogID = PutLogMsg(nT, tstObj)
        If tstObj.Status = "F" Then
            SendNotifications(tstObj, nT)
        Else
            nT = Nothing
        End If
    End Function

    ''' <summary>
    ''' The base time is dtE plus the larger of the task interval and the global minimum, in
    ''' minutes. For example, an interval of 5 with a minimum of 10 gives dtE plus 10 minutes. A
    ''' Schedule of 1 or less, a missing schedule row, a read error or ScheduleData not 672
    ''' characters long (7 days × 96 quarter-hours) all return that base time.
    ''' </summary>
    Private Function GetNextExecDate(ByVal nt As TestTask, ByVal dtE As DateTime) As DateTime
        Dim sWeekIdx As String, bGoHoliday As Boolean
        Dim dtNextTest As DateTime = DateAdd(DateInterval.Minute, Math.Max(nt.tInterval, RegTools.g.minInterval), dtE)
        If nt.Schedule <= 1 Then
            Return dtNextTest
        Else
            RegTools.OpenDB(connResources)
            sqlCommandResources.Connection = connResources
            Dim mysSchedule As OleDbDataReader
            Try
                sqlCommandResources.CommandText = "SELECT IdxMap AS ScheduleData, Holiday AS SkipHoliday FROM Schedules WHERE SchedulesPK=" & nt.Schedule
                mysSchedule = sqlCommandResources.ExecuteReader(CommandBehavior.SingleRow)
                If mysSchedule.Read Then
                    sWeekIdx = mysSchedule.Item("ScheduleData")
                    bGoHoliday = mysSchedule.Item("SkipHoliday")
                Else
                    Return dtNextTest
                End If
            Catch ex As Exception
                RegTools.WriteLog("Error retriving schedule data: " & ex.Message, "SQLERROR")
                Return dtNextTest
            Finally
                RegTools.CloseDB(connResources)
            End Try
            'Check for holidays and blackouts
            If sWeekIdx.Length <> 672 Then Return dtNextTest
        End If
' Repeats until the time falls on an open ("Y") quarter-hour slot and, when SkipHoliday is set,
' not on a holiday.
again:
        Dim NIdx As Integer = MapIndex(dtNextTest)
        ' Mid takes 1-based positions, which match MapIndex's 1 to 672 range.
        If Mid(sWeekIdx, NIdx, 1) <> "Y" Then
            ' IndexOf is 0-based, so starting at the 1-based NIdx begins the search at the
            ' slot after the current one. The 0-based result is the slot offset that
            ' NewMapDate expects. For example, a closed slot at 5 searches from 1-based slot
            ' 6.
            NIdx = sWeekIdx.IndexOf("Y", NIdx)
            ' With no open slot later in the week, the search wraps to the week's first open
            ' slot, which NewMapDate moves into the following week.
            If NIdx < 0 Then NIdx = sWeekIdx.IndexOf("Y") 'Start at beginning
            If NIdx < 0 Then Return CDate("1/1/1990") 'No open spot
            dtNextTest = NewMapDate(dtNextTest, NIdx)
        End If

        Dim bGoAgain As Boolean = False
        If (bGoHoliday) Then
            While OnHoliday(dtNextTest)
                bGoAgain = True
                ' Converting through ToShortDateString drops the time, so each skip lands on
                ' midnight of the next day. That midnight slot may be closed, which is why the
                ' slot check runs again.
                dtNextTest = CDate(dtNextTest.AddDays(1).ToShortDateString)
            End While
        End If
        'In cases where the non holiday slot falls on a Holiday
        If Not bGoAgain Then Return dtNextTest
        GoTo again


    End Function
    ''' <summary>
    ''' Takes midnight on the Sunday of dtN's week (Sunday's DayOfWeek is 0) and adds idx × 15
    ''' minutes. For example, with dtN Wednesday 14:07 and idx 40, the result is Sunday 10:00 of
    ''' that week; that is earlier than dtN, so the next Sunday 10:00 is returned.
    ''' </summary>
    Private Function NewMapDate(ByVal dtN As DateTime, ByVal idx As Integer) As DateTime
        Dim dtNew As DateTime = CDate(dtN.AddDays(dtN.DayOfWeek * -1).ToShortDateString)
        dtNew = dtNew.AddMinutes(idx * 15)
        If dtNew < dtN Then Return dtNew.AddDays(7)
        Return dtNew
    End Function
    ''' <summary>
    ''' A holiday is any tblHoliday row whose date text equals dt's short date. A query error
    ''' counts as not a holiday, which ends the holiday-skipping loop.
    ''' </summary>
    Private Function OnHoliday(ByVal dt As DateTime) As Boolean
        RegTools.OpenDB(connResources)
        sqlCommandResources.Connection = connResources

        Dim mySQLDa As OleDb.OleDbDataReader
        Try
            sqlCommandResources.CommandText = "SELECT ID FROM tblHoliday WHERE Holiday = '" & dt.ToShortDateString & "'"
            mySQLDa = sqlCommandResources.ExecuteReader(CommandBehavior.SingleRow)
            If mySQLDa.Read Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        Finally
            RegTools.CloseDB(connResources)
        End Try
    End Function

    ''' <summary>
    ''' Gives the 1-based quarter-hour slot of the week. Sunday 00:00 is slot 1 and Saturday
    ''' 23:45 is slot 672; Wednesday 14:07 gives 3×96 + 56 + 0 + 1 = 345.
    ''' </summary>
    Private Function MapIndex(ByVal dtN As DateTime) As Integer
        Return dtN.DayOfWeek * 96 + (dtN.Hour * 4) + (dtN.Minute \ 15) + 1
    End Function
    ''' <summary>
    ''' Loads the test's ContactMedia rows and keeps only contacts whose Status is true. If
    ''' reading fails, nothing is sent and the method returns False. It builds one contact
    ''' summary, added to every mail, then sends mail to each flagged address. The phone and
    ''' pager flags appear only in the summary text.
    ''' </summary>
    Private Function SendNotifications(ByVal tstobj As Aj_517, ByVal nT As TestTask) As Boolean
        ' ContactNotify is a structure, so each Add stores a copy, and filling tCont for the
        ' next row leaves earlier entries unchanged.
        Dim tCont As TestWorker.ContactNotify
        Dim mCol As New Collection
        Try
            RegTools.OpenDB(connResources)
            sqlCommandResources.Connection = connResources

            Dim SQLText As String = "SELECT ContactID, M1, Me, HP, WP, CP, P1, P2, P3 FROM ContactMedia WHERE "
            SQLText &= "TestID = " & nT.rID

            sqlCommandResources.CommandText = SQLText
            Dim SQLDR As OleDbDataReader
            'Loop thru selected contacts and make collection
            SQLDR = sqlCommandResources.ExecuteReader()
            Do While SQLDR.Read
                tCont.cont = New Aj_486(CType(SQLDR.Item("ContactID").ToString, Integer))
                If tCont.cont.Status Then

                    tCont.email1 = CType(SQLDR.Item("M1"), Boolean)
                    tCont.email2 = CType(SQLDR.Item("Me"), Boolean)
                    tCont.hPhone = CType(SQLDR.Item("HP"), Boolean)
                    tCont.wPhone = CType(SQLDR.Item("WP"), Boolean)
                    tCont.cPhone = CType(SQLDR.Item("CP"), Boolean)
                    tCont.Pager1 = CType(SQLDR.Item("P1"), Boolean)
                    tCont.Pager2 = CType(SQLDR.Item("P2"), Boolean)
                    tCont.Pager3 = CType(SQLDR.Item("P3"), Boolean)

                    mCol.Add(tCont)
                End If
            Loop
            SQLDR.Close()
        Catch ex As Exception
            RegTools.WriteLog("Error reading notification contacts: " & ex.Message, "SQLERROR")
            Return False
        Finally
            RegTools.CloseDB(connResources)
        End Try
        Dim sMsgDetails As String = "Contact Notification Delivery" & vbCrLf
        Dim tEnum As IEnumerator = mCol.GetEnumerator
        While tEnum.MoveNext
            tCont = CType(tEnum.Current, TestWorker.ContactNotify)
            sMsgDetails &= tCont.cont.cName & vbTab
            Dim sMeth As String = ""
            ' Names only the first medium in this order of priority. An e-mail medium counts
            ' only when its address is non-blank; phone and pager flags count without checking
            ' the number. A contact with no flag set is listed with no medium.
            If tCont.email1 And Not (tCont.cont.email1.Trim = "") Then
                sMsgDetails &= " via E-mail"
            ElseIf tCont.email2 And Not (tCont.cont.email2.Trim = "") Then
                sMsgDetails &= " via E-mail"
            ElseIf tCont.hPhone Then
                sMsgDetails &= " via Home Phone"
            ElseIf tCont.wPhone Then
                sMsgDetails &= " via Work Phone"
            ElseIf tCont.cPhone Then
                sMsgDetails &= " via Cell Phone"
            ElseIf tCont.Pager1 Then
                sMsgDetails &= " via Pager 1"
            ElseIf tCont.Pager2 Then
                sMsgDetails &= " via Pager 2"
            ElseIf tCont.Pager3 Then
                sMsgDetails &= " via Pager 3"
            End If
            ' Lists every non-blank phone and pager number of the contact, whichever medium
            ' was chosen above.
            sMeth = vbTab
            If Not tCont.cont.HomePhone.Trim = "" Then
                sMeth &= "HomePhone: " & tCont.cont.HomePhone.Trim & "; "
            End If
            If Not tCont.cont.WorkPhone.Trim = "" Then
                sMeth &= "WorkPhone: " & tCont.cont.WorkPhone.Trim & "; "
            End If
            If Not tCont.cont.CellPhone.Trim = "" Then
                sMeth &= "CellPhone: " & tCont.cont.CellPhone.Trim & "; "
            End If
            If Not tCont.cont.Pager1.Trim = "" Then
                sMeth &= "Pager 1: " & tCont.cont.Pager1.Trim & "; "
            End If
            If Not tCont.cont.Pager2.Trim = "" Then
                sMeth &= "Pager 2: " & tCont.cont.Pager2.Trim & "; "
            End If
            If Not tCont.cont.Pager3.Trim = "" Then
                sMeth &= "Pager 3: " & tCont.cont.Pager3.Trim & "; "
            End If
            sMeth &= vbCrLf
            sMsgDetails &= vbCrLf & sMeth
        End While
        tEnum.Reset()
        While tEnum.MoveNext
            tCont = CType(tEnum.Current, TestWorker.ContactNotify)
            ' Mail is sent for each set e-mail flag. ProcessEmail skips only an exactly empty
            ' address, so it sends no mail and writes no notification row for it.
            If tCont.email1 Then
                ProcessEmail(tstobj, tCont.cont, tCont.cont.email1, nT, sMsgDetails)
            End If
            If tCont.email2 Then
                ProcessEmail(tstobj, tCont.cont, tCont.cont.email2, nT, sMsgDetails)
            End If
        End While


        mCol = Nothing
        Return True
    End Function
    ''' <summary>
    ''' The body holds the status time, server, test name, type, comments, every test message
    ''' and the contact summary. After the send, one TestNotification row records the outcome
    ''' with the current mLogID, using its own connection. A failed insert is logged together
    ''' with its SQL and is not retried.
    ''' </summary>
    Private Function ProcessEmail(ByVal tstobj As Aj_517, ByVal cont As Aj_486, ByVal MailAddr As String, ByVal nt As TestTask, ByVal szMsgDetails As String) As Boolean
        If MailAddr = "" Then Return True

        Dim msgStatus As Boolean
        Dim rVal As Long
        Dim MailMsg As New Aj_1113
        ' Taken before sending and stored as TestDT, while Now after the send is stored as
        ' NotifyDT, so the two times bracket the send.
        Dim mTElapse As DateTime = Now
        MailMsg.MailFrom = RegTools.g.emAddr
        MailMsg.MailTo = MailAddr
        MailMsg.Subject = "TrayScout Alert for test - "
        Dim sM As String = nt.StatusDate.ToLongDateString & " " & nt.StatusDate.ToLongTimeString & vbCrLf
        sM &= "Server (Path)- " & nt.Server & vbCrLf
        sM &= "Test Name - " & RegTools.Aj_360(nt.TestName.Trim) & vbCrLf
        sM &= "Test Type - " & nt.Protocol & vbCrLf & vbCrLf
        sM &= nt.Comments & vbCrLf & vbCrLf
        sM &= "Test Details:" & vbCrLf
        Dim tEnum As IEnumerator
        tEnum = tstobj.LogMsgs.GetEnumerator
        While tEnum.MoveNext
            sM &= tEnum.Current.ToString & vbCrLf
        End While
        sM &= vbCrLf & szMsgDetails

        msgStatus = MailMsg.Aj_1118(sM)

        Dim connLogs As New OleDbConnection
        Dim sqlCommandLogging As New OleDbCommand
        Dim sqlText As String
        RegTools.OpenDB(connLogs)
        sqlCommandLogging.Connection = connLogs
        Try
            sqlText = "INSERT INTO TestNotification (TestID, LogID, ContactID, ContactMedia, "
            sqlText &= "Addressee, TestDT, NotifyDT, Status, ErrorMessage ) VALUES ("
            sqlText &= nt.rID & "," & mLogID & "," & cont.ID & "," & 1 & ",'" & RegTools.Aj_360(MailAddr) & "','"
            sqlText &= mTElapse & "','" & Now & "'," & msgStatus & ",'" & RegTools.Aj_360(MailMsg.ErrMsg) & "')"

            sqlCommandLogging.CommandText = sqlText

            rVal = CType(sqlCommandLogging.ExecuteNonQuery(), Long)

        Catch ex As Exception
            RegTools.WriteLog("Error inserting into TestNotificationLog: " & ex.Message & vbCrLf & sqlText, "SQLERROR")
        End Try
        MailMsg = Nothing
        RegTools.CloseDB(connLogs)
    End Function
    Private Function QueueCall(ByVal tstobj As Aj_517, ByVal nt As TestTask) As Boolean
        Return True
    End Function
End Class
