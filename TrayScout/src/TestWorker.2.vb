' Runs queued server tests on a worker thread, retries them, records the results, reschedules each
' task and emails its contacts when a test fails. TaskWait takes tasks from the shared
' MonitorService.TaskQueue and hands each one to ProcessTask. ProcessTask picks a do* method by
' protocol; that method builds and configures a ServerTest and passes it to ExecTest. After the
' retries, UpdNotify computes the next run time with GetNextExecDate, updates the task, writes a
' log row through PutLogMsg and calls SendNotifications on failure. The log row id is kept in
' mLogID so ProcessEmail can link each email record to it.
Option Explicit On 

Imports System.Data.OleDb
Imports System.Threading

Public Class TestWorker
    ''' <summary>
    ''' PutLogMsg, GetNextExecDate, OnHoliday and SendNotifications all use this connection and
    ''' command pair, and each opens and closes it around its own work. The calls therefore run one
    ''' after another and are never nested; GetNextExecDate closes it before it calls OnHoliday.
    ''' </summary>
    Private connResources As New OleDb.OleDbConnection
    Private sqlCommandResources As New OleDbCommand()
    ''' <summary>
    ''' Set by UpdNotify from PutLogMsg before SendNotifications runs, and read by ProcessEmail for
    ''' every email row it inserts; it stays 0 when the log insert fails.
    ''' </summary>
    Private mLogID As Integer
    ''' <summary>
    ''' Passed to the constructor of every test object this worker creates.
    ''' </summary>
    Private ThreadSeq As Short
    ''' <summary>
    ''' True only while ProcessTask is running; TaskWait also clears it when a task throws.
    ''' </summary>
    Private Running As Boolean = False

    Public ReadOnly Property ThreadRunning() As Boolean
        Get
            Return Running
        End Get
    End Property

    Public Sub New(ByVal sThreadID As Short)
        ThreadSeq = sThreadID
    End Sub

    ''' <summary>
    ''' Works until StopService is set or the thread is interrupted. An empty queue makes Dequeue
    ''' throw InvalidOperationException, and the worker then blocks on TaskQueued until a producer
    ''' signals. Stop is checked only after a task finishes or a wait ends.
    ''' </summary>
    Public Sub TaskWait()
        Dim ct As TestTask

        Do
            Try
                ' The lock covers only the Dequeue, so other workers can take tasks while this one
                ' runs a test.
                SyncLock MonitorService.TaskQueue.SyncRoot
                    ct = MonitorService.TaskQueue.Dequeue()
                End SyncLock
                Try
                    ProcessTask(ct)
                Catch ex As Exception When Not TypeOf ex Is ThreadInterruptedException
                    Running = False
                    Common.LogError(ex.Message, ResourceText.GetText("aj_886"))
                End Try
            Catch f As ThreadInterruptedException
                Exit Do 'stop was called
            Catch e As InvalidOperationException
                Try
                    MonitorService.TaskQueued.WaitOne()
                Catch f As ThreadInterruptedException
                    Exit Do 'stop was called
                End Try
            End Try
        Loop Until MonitorService.StopService
    End Sub

    Private Sub ProcessTask(ByVal nT As TestTask)
        Running = True
        ' A protocol that matches none of these texts runs no test, so the task is neither
        ' rescheduled nor logged.
        Select Case nT.Protocol
            Case ResourceText.GetText("aj_866") : doPing(nT)
            Case ResourceText.GetText("aj_867") : doSMTP(nT)
            Case ResourceText.GetText("aj_868") : doPOP3(nT)
            Case ResourceText.GetText("aj_869") : doFTP(nT)
            Case ResourceText.GetText("aj_870") : doHTTP(nT)
            Case ResourceText.GetText("aj_871") : doHTTPS(nT)
        End Select
        Running = False
    End Sub

    ''' <summary>
    ''' Fills only the fields every test shares and delegates to ExecTest; returns no value.
    ''' </summary>
    Private Function doPing(ByVal nT As TestTask)
        Dim tstObj As New PingTest(ThreadSeq)

        tstObj.Server = nT.Server
        tstObj.MaxWaitTime = CInt(nT.TimeOut)
        tstObj.Attempts = nT.Attempts
        ExecTest(nT, tstObj)
    End Function

    ''' <summary>
    ''' The generic fld1 to fld5 fields of the task carry logon, password, port, recipient and
    ''' message text for SMTP.
    ''' </summary>
    Private Function doSMTP(ByVal nT As TestTask)
        Dim tstObj As New SmtpTest(ThreadSeq)

        tstObj.Server = nT.Server
        tstObj.MaxWaitTime = CInt(nT.TimeOut)
        tstObj.Attempts = nT.Attempts
        tstObj.LogonID = nT.fld1
        tstObj.Password = nT.fld2
        ' Val reads leading digits and yields 0 for non-numeric text, so "25x" gives port 25
        ' instead of an exception.
        tstObj.Port = CInt(Val(nT.fld3))
        tstObj.ToAddress = nT.fld4
        tstObj.MsgText = nT.fld5
        ExecTest(nT, tstObj)
    End Function

    Private Function doPOP3(ByVal nT As TestTask)
        Dim tstObj As New Pop3Test(ThreadSeq)

        tstObj.Server = nT.Server
        tstObj.MaxWaitTime = CInt(nT.TimeOut)
        tstObj.Attempts = nT.Attempts
        tstObj.LogonID = nT.fld1
        tstObj.Password = nT.fld2
        tstObj.Port = CInt(Val(nT.fld3))
        ExecTest(nT, tstObj)
    End Function

    ''' <summary>
    ''' ProxyID uses CInt without Val, so a non-numeric fld4 throws; the exception is logged by
    ''' TaskWait and the task is skipped.
    ''' </summary>
    Private Function doFTP(ByVal nT As TestTask)
        Dim tstObj As New FtpTest(ThreadSeq)

        tstObj.Server = nT.Server
        tstObj.MaxWaitTime = CInt(nT.TimeOut)
        tstObj.Attempts = nT.Attempts
        tstObj.LogonID = nT.fld1
        tstObj.Password = nT.fld2
        tstObj.Port = CInt(Val(nT.fld3))
        tstObj.ProxyID = CInt(nT.fld4)
        ' fld5 holds a boolean as text ("True" or a nonzero number). When it is true, the
        ' configured logon and password are replaced with the anonymous pair.
        If CBool(nT.fld5.Trim()) Then 'anonymous logon
            tstObj.LogonID = ResourceText.GetText("aj_873") : tstObj.Password = Common.g.FTPAnonPW
        End If
        ExecTest(nT, tstObj)
    End Function

    ''' <summary>
    ''' fld4 holds the page, fld5 the highest acceptable return code and fld6 the proxy id.
    ''' </summary>
    Private Function doHTTP(ByVal nT As TestTask)
        Dim tstObj As New HttpTest(ThreadSeq)

        tstObj.Server = nT.Server
        tstObj.MaxWaitTime = CInt(nT.TimeOut)
        tstObj.Attempts = nT.Attempts
        tstObj.LogonID = nT.fld1
        tstObj.Password = nT.fld2
        tstObj.Port = CInt(Val(nT.fld3))
        tstObj.WebPage = nT.fld4
        tstObj.MaxReturnCode = nT.fld5
        tstObj.ProxyID = CInt(nT.fld6)
        ExecTest(nT, tstObj)
    End Function

    Private Function doHTTPS(ByVal nT As TestTask)
        ' Same field mapping as doHTTP; the only difference is the HttpsTest object, which is
        ' built with the Secure connection type.
        Dim tstObj As New HttpsTest(ThreadSeq, HttpsTest.ConnectionTypeEnum.Secure)

        tstObj.Server = nT.Server
        tstObj.MaxWaitTime = CInt(nT.TimeOut)
        tstObj.Attempts = nT.Attempts
        tstObj.LogonID = nT.fld1
        tstObj.Password = nT.fld2
        tstObj.Port = CInt(Val(nT.fld3))
        tstObj.WebPage = nT.fld4
        tstObj.MaxReturnCode = nT.fld5
        tstObj.ProxyID = CInt(nT.fld6)
        ExecTest(nT, tstObj)
    End Function

    ''' <summary>
    ''' Runs the test at least once and at most Attempts times, waiting 500 ms between runs and
    ''' stopping at the first "P". For example, with Attempts=3 and three failures there are three
    ''' runs and two pauses. With Attempts of 0 there is still one run, because the condition is
    ''' checked after the body. UpdNotify sees only the final status.
    ''' </summary>
    Private Function ExecTest(ByVal nT As TestTask, ByVal tEx As ServerTest)
        Dim intLoopCount As Integer = 0

        Do
            If intLoopCount > 0 Then Threading.Thread.Sleep(500) 'wait to try again
            tEx.RunTest()
            intLoopCount += 1
        Loop Until (tEx.Status = "P"c Or (intLoopCount) >= nT.Attempts)

        UpdNotify(nT, tEx)
    End Function

    ''' <summary>
    ''' Joins the test's messages into one text and inserts a log row. It then reads the new row's
    ''' id back by task id and timestamp and returns it; it returns 0 if either statement fails.
    ''' </summary>
    Private Function PutLogMsg(ByVal nT As TestTask, ByVal tstObj As ServerTest) As Integer
        Dim docStr As String
        Dim sMsg As String
        Dim k As IEnumerator

        k = tstObj.LogMsgs.GetEnumerator
        sMsg = ResourceText.GetText("aj_48")

        Do While k.MoveNext
            ' Each message is stripped of quotes and ends with CRLF, so the stored text keeps one
            ' message per line.
            sMsg = sMsg & Common.StripQuotes(k.Current.ToString) & vbCrLf           'remove any single quotes in message
        Loop

        Common.OpenConnection(connResources)
        sqlCommandResources.Connection = connResources
        Try
            ' The same captured timestamp is used in the insert and in the lookup, so the query
            ' finds the row that was just written.
            Dim SQLDateString As DateTime = Now
            docStr = ResourceText.GetText("aj_877") & ResourceText.GetText("aj_878")
            docStr += ResourceText.GetText("aj_879") & CStr(nT.rID) & ResourceText.GetText("aj_88") & Common.SqlQuote(nT.Server.ToString) & ResourceText.GetText("aj_880") & Common.SqlQuote(nT.Protocol.ToString) & ResourceText.GetText("aj_880") & CStr(nT.Attempts) & ResourceText.GetText("aj_881") & SQLDateString & ResourceText.GetText("aj_85") & Common.SqlQuote(CStr(tstObj.Status)) & ResourceText.GetText("aj_88") & CStr(tstObj.ElapsedTime) & ResourceText.GetText("aj_88") & Common.SqlQuote(sMsg) & ResourceText.GetText("aj_88") & Common.SqlQuote(tstObj.rData) & ResourceText.GetText("aj_882")
            sqlCommandResources.CommandText = docStr
            sqlCommandResources.ExecuteNonQuery()
            docStr = ResourceText.GetText("aj_883") & CStr(nT.rID) & ResourceText.GetText("aj_884") & SQLDateString & ResourceText.GetText("aj_353")
            sqlCommandResources.CommandText = docStr
            PutLogMsg = CInt(sqlCommandResources.ExecuteScalar())
        Catch ex As Exception
            Common.LogError(ResourceText.GetText("aj_885") & ex.Message, ResourceText.GetText("aj_886"))
        End Try

        ' Runs after success and after a logged failure alike, because the Catch does not rethrow.
        Common.CloseConnection(connResources)
    End Function

    ''' <summary>
    ''' The order matters. The task record is saved first, then the log row is written and mLogID is
    ''' set. Only then are notifications sent, because ProcessEmail stores mLogID.
    ''' </summary>
    Private Function UpdNotify(ByVal nT As TestTask, ByVal tstObj As ServerTest) As Boolean
        Dim LastRunDate As DateTime = Now()
        Dim NextTestTime As DateTime

        NextTestTime = GetNextExecDate(nT, LastRunDate)     'calculates next execution date/time
        ' Past the stop date the task is marked "S" and keeps its old NextTestTime; otherwise it
        ' gets the new time and "R".
        If NextTestTime > nT.TestStopDate Then 'schedule is completed
            nT.RunStatus = "S"
        Else
            nT.NextTestTime = NextTestTime : nT.RunStatus = "R"
        End If
        nT.TestCount += 1

        Select Case tstObj.Status
            ' The consecutive counters reset each other: a pass clears the consecutive failure
            ' count, and a failure clears the consecutive pass count. A status other than "P" or
            ' "F" changes neither, but TestCount still rises.
            Case "P"c : nT.STests += 1 : nT.CSTests += 1 : nT.CUTests = 0 'test was successful increment success test count
            Case "F"c : nT.UTests += 1 : nT.CUTests += 1 : nT.CSTests = 0 'test was unsuccessful -- increment unsuccessful test count
        End Select

        'update test record to reflect test execution
        nT.LastTestStatus = CStr(tstObj.Status) : nT.StatusDate = LastRunDate
        nT.UpdateRecord()
        'log test details in db and get msglog id to pass to notification processing
        mLogID = PutLogMsg(nT, tstObj)                        'put test results in log msg table and get id of last record inserted

        If tstObj.Status = "F"c Then 'send notifications
            SendNotifications(tstObj, nT)
        Else
            nT = Nothing
        End If
    End Function

    ''' <summary>
    ''' The base time is the last run plus the larger of the task interval and the global minimum,
    ''' in minutes. For example, an interval of 5 with a minimum of 10 adds 10 minutes. When a
    ''' weekly slot map applies, that base is moved to the next enabled slot and past holidays.
    ''' </summary>
    Private Function GetNextExecDate(ByVal nt As TestTask, ByVal dtE As DateTime) As DateTime
        Dim TestTime As DateTime = DateAdd(DateInterval.Minute, Math.Max(nt.tInterval, Common.g.minInterval), dtE)      'test now on addl interval

        ' The base time is also returned when the schedule row is missing, the read fails or the
        ' map has the wrong length.
        If nt.Schedule <= 1 Then Return TestTime 'schedule 1 or less means no schedule date record
        Dim bCheckHolidays As Boolean
        Dim rdrSched As OleDb.OleDbDataReader
        Dim sSchedule As String
        Dim Mapidx As Integer

        Common.OpenConnection(connResources)
        sqlCommandResources.Connection = connResources 'use connection set up during correlation
        Try
            sqlCommandResources.CommandText = ResourceText.GetText("aj_894") & CStr(nt.Schedule)
            rdrSched = sqlCommandResources.ExecuteReader(CommandBehavior.SingleRow)
            If rdrSched.Read Then
                sSchedule = CStr(rdrSched.Item(ResourceText.GetText("aj_895")))                    'mapped schedule string
                bCheckHolidays = CBool(rdrSched.Item(ResourceText.GetText("aj_896")))              'check for holiday variable => whether-or-not to check for a holiday
            Else 'invalid schedule id 
                Return TestTime
            End If
        Catch ex As Exception
            Common.LogError(ResourceText.GetText("aj_897") & ex.Message, ResourceText.GetText("aj_886"))
            Return TestTime
        Finally
            Common.CloseConnection(connResources)
        End Try

        ' 672 = 7 days × 96 quarter-hour slots, indexed from Sunday 00:00.
        If sSchedule.Length <> 672 Then Return TestTime 'invalid length
MapHoliday:
        ' A 1-based position, matching Mid. Because IndexOf is 0-based, searching from Mapidx
        ' starts at the slot after the current one. Its result i is the 0-based slot that begins
        ' i*15 minutes after Sunday 00:00.
        Mapidx = MapIndex(TestTime)
        If Mid(sSchedule, Mapidx, 1) <> ResourceText.GetText("aj_899") Then 'no execution slot in mapped schedule
            ' Example: Monday 09:07 gives MapIndex 133. If the next enabled slot is found at 140,
            ' NewMapDate gives Sunday + 2100 minutes = Monday 11:00. The result is the slot start,
            ' not the original minute.
            Mapidx = sSchedule.IndexOf(ResourceText.GetText("aj_899"), Mapidx)
            ' A search from the start finds next week's earliest slot; NewMapDate then adds 7 days
            ' because that time is before TestTime.
            If Mapidx < 0 Then Mapidx = sSchedule.IndexOf(ResourceText.GetText("aj_899")) 'wrap back to sun morning

            If Mapidx < 0 Then Return CDate(ResourceText.GetText("aj_900")) 'shouldn't happen for a valid schedule - invalid if no slots mapped
            TestTime = NewMapDate(TestTime, Mapidx)
        End If

        Dim bHoliday As Boolean = False
        If bCheckHolidays Then 'check for holiday
            ' Each holiday moves TestTime to midnight of the next day; ToShortDateString drops the
            ' time before the implicit conversion back to DateTime.
            While OnHoliday(TestTime)
                bHoliday = True
                TestTime = TestTime.AddDays(1).ToShortDateString
            End While
        End If

        ' A holiday shift can land outside an enabled slot, so mapping is redone until a mapped
        ' time is not a holiday.
        If bHoliday Then GoTo MapHoliday 'recheck date mapping until all conditions met
        Return TestTime
    End Function

    ''' <summary>
    ''' Subtracting DayOfWeek days (Sunday = 0) and cutting to the date gives Sunday 00:00 of dtN's
    ''' week. The slot offset is added to that, and a result earlier than dtN is pushed one week
    ''' ahead.
    ''' </summary>
    Private Function NewMapDate(ByVal dtN As DateTime, ByVal idx As Integer) As DateTime
        Dim dtNew As DateTime

        dtNew = dtN.AddDays((dtN.DayOfWeek() * -1)).ToShortDateString
        dtNew = dtNew.AddMinutes(idx * 15)
        If dtNew < dtN Then Return dtNew.AddDays(7)
        Return dtNew
    End Function

    ''' <summary>
    ''' Any row returned for the date counts as a holiday; a query error counts as not a holiday.
    ''' </summary>
    Private Function OnHoliday(ByVal dt As DateTime) As Boolean
        Common.OpenConnection(connResources)
        sqlCommandResources.Connection = connResources 'use connection set up during correlation
        Try
            sqlCommandResources.CommandText = ResourceText.GetText("aj_903") & dt.ToShortDateString & ResourceText.GetText("aj_353")
            Dim drHldr As OleDbDataReader
            drHldr = sqlCommandResources.ExecuteReader(CommandBehavior.SingleRow)
            If drHldr.Read Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        Finally
            Common.CloseConnection(connResources)
        End Try
    End Function

    ''' <summary>
    ''' Sunday 00:00 gives 1 and Saturday 23:59 gives 6*96 + 23*4 + 3 + 1 = 672, covering the whole
    ''' map.
    ''' </summary>
    Private Function MapIndex(ByVal dtN As DateTime) As Integer
        Return dtN.DayOfWeek * 96 + dtN.Hour * 4 + (dtN.Minute \ 15 + 1) 'calc pos in schedule sched string is 1 based
    End Function

    ''' <summary>
    ''' One contact's channel flags from the notification row, together with the loaded Contact.
    ''' </summary>
    Public Structure NotifyContact
        Dim email1 As Boolean
        Dim email2 As Boolean
        Dim hPhone As Boolean
        Dim wPhone As Boolean
        Dim cPhone As Boolean
        Dim Pager1 As Boolean
        Dim Pager2 As Boolean
        Dim Pager3 As Boolean
        Dim cont As Contact
    End Structure

    ''' <summary>
    ''' Reads the task's notification rows and keeps only contacts whose Status is true. It builds
    ''' one summary naming each contact's first flagged channel and listing all their numbers, then
    ''' emails every flagged email address. Phone and pager flags only change the summary text. A
    ''' read failure logs, returns False and sends nothing.
    ''' </summary>
    Private Function SendNotifications(ByVal tstobj As ServerTest, ByVal nT As TestTask) As Boolean
        Dim ct As NotifyContact
        Dim contacts As New Collection
        Dim k As IEnumerator

        Try
            Common.OpenConnection(connResources)
            sqlCommandResources.Connection = connResources
            Dim docStr As String = ResourceText.GetText("aj_913") & nT.rID
            sqlCommandResources.CommandText = docStr
            Dim drCont As OleDbDataReader = sqlCommandResources.ExecuteReader
            While drCont.Read()
                ct.cont = New Contact(CInt(drCont(ResourceText.GetText("aj_914")).ToString))
                If ct.cont.Status Then
                    ct.email1 = CBool(drCont(ResourceText.GetText("aj_915")))
                    ct.email2 = CBool(drCont(ResourceText.GetText("aj_916")))
                    ct.hPhone = CBool(drCont(ResourceText.GetText("aj_508")))
                    ct.wPhone = CBool(drCont(ResourceText.GetText("aj_509")))
                    ct.cPhone = CBool(drCont(ResourceText.GetText("aj_510")))
                    ct.Pager1 = CBool(drCont(ResourceText.GetText("aj_511")))
                    ct.Pager2 = CBool(drCont(ResourceText.GetText("aj_512")))
                    ct.Pager3 = CBool(drCont(ResourceText.GetText("aj_513")))
                    ' ct is a structure, so Add stores a boxed copy and reusing ct for the next
                    ' row does not change earlier entries.
                    contacts.Add(ct)
                End If
            End While
            drCont.Close()

        Catch ex As Exception
            Common.LogError(ResourceText.GetText("aj_917") & ex.Message, ResourceText.GetText("aj_918"))
            Return False
        Finally
            Common.CloseConnection(connResources)
        End Try

        Dim szMsgDetails As String
        Dim strCont As String

        szMsgDetails = ResourceText.GetText("aj_920") & vbCrLf
        k = contacts.GetEnumerator

        Do While k.MoveNext
            ct = CType(k.Current, TestWorker.NotifyContact)
            szMsgDetails += ct.cont.cName & ResourceText.GetText("aj_572")
            strCont = ResourceText.GetText("aj_48")

            ' An email flag counts only when its address is non-blank; phone and pager flags are
            ' taken without checking the number.
            If ct.email1 And Not ct.cont.email1.Trim = ResourceText.GetText("aj_48") Then 'contact has email1 addr
                szMsgDetails += ResourceText.GetText("aj_922")
            ElseIf ct.email2 And Not ct.cont.email2.Trim = ResourceText.GetText("aj_48") Then 'contact has email2 addr
                szMsgDetails += ResourceText.GetText("aj_922")
            ElseIf ct.hPhone Then 'contact has home phone
                szMsgDetails += ResourceText.GetText("aj_923")
            ElseIf ct.wPhone Then 'contact has work phone
                szMsgDetails += ResourceText.GetText("aj_924")
            ElseIf ct.cPhone Then 'contact has cell phone
                szMsgDetails += ResourceText.GetText("aj_925")
            ElseIf ct.Pager1 Then 'contact has pager 1 phone
                szMsgDetails += ResourceText.GetText("aj_926")
            ElseIf ct.Pager2 Then 'contact has pager 2 phone
                szMsgDetails += ResourceText.GetText("aj_927")
            ElseIf ct.Pager3 Then 'contact has pager 3 phone
                szMsgDetails += ResourceText.GetText("aj_928")
            End If

            ' Lists every non-blank number of the contact, whatever its flags say.
            strCont = vbTab
            If Not ct.cont.HomePhone.Trim = ResourceText.GetText("aj_48") Then strCont += ResourceText.GetText("aj_929") & ct.cont.HomePhone.Trim & ResourceText.GetText("aj_411")
            If Not ct.cont.WorkPhone.Trim = ResourceText.GetText("aj_48") Then strCont += ResourceText.GetText("aj_930") & ct.cont.WorkPhone.Trim & ResourceText.GetText("aj_411")
            If Not ct.cont.CellPhone.Trim = ResourceText.GetText("aj_48") Then strCont += ResourceText.GetText("aj_931") & ct.cont.CellPhone.Trim & ResourceText.GetText("aj_411")
            If Not ct.cont.Pager1.Trim = ResourceText.GetText("aj_48") Then strCont += ResourceText.GetText("aj_932") & ct.cont.Pager1.Trim & ResourceText.GetText("aj_411")
            If Not ct.cont.Pager2.Trim = ResourceText.GetText("aj_48") Then strCont += ResourceText.GetText("aj_933") & ct.cont.Pager2.Trim & ResourceText.GetText("aj_411")
            If Not ct.cont.Pager3.Trim = ResourceText.GetText("aj_48") Then strCont += ResourceText.GetText("aj_934") & ct.cont.Pager3.Trim & ResourceText.GetText("aj_411")
            strCont += vbCrLf
            szMsgDetails += vbCrLf & strCont
        Loop

        ' Rewinds the same enumerator for the sending pass over the same contacts.
        k.Reset()
        Do While k.MoveNext
            ct = CType(k.Current, TestWorker.NotifyContact)
            If ct.email1 Then
                ' Flagged but blank addresses are skipped inside ProcessEmail.
                ProcessEmail(tstobj, ct.cont, ct.cont.email1, nT, szMsgDetails)
            End If
            If ct.email2 Then
                ProcessEmail(tstobj, ct.cont, ct.cont.email2, nT, szMsgDetails)
            End If
        Loop

        contacts = Nothing
        Return True
    End Function

    ''' <summary>
    ''' The body holds the status time, server, test name, protocol, comments and test messages,
    ''' followed by the shared contact summary. After sending, one row records the task, mLogID,
    ''' contact, address, start and end times, send result and mailer error text.
    ''' </summary>
    Private Function ProcessEmail(ByVal tstobj As ServerTest _
                                    , ByVal cont As Contact _
                                    , ByVal MailAddr As String _
                                    , ByVal nt As TestTask _
                                    , ByVal szMsgDetails As String _
                                    ) As Boolean
        ' A blank address sends nothing and writes no record.
        If MailAddr = ResourceText.GetText("aj_48") Then Return True
        Dim RunTime As DateTime = Now()
        Dim qCall As New MailSender
        qCall.MailFrom = Common.g.emAddr
        qCall.MailTo = MailAddr
        qCall.Subject = ResourceText.GetText("aj_940")
        Dim szMsg As String = nt.StatusDate.ToLongDateString & ResourceText.GetText("aj_361") & nt.StatusDate.ToLongTimeString & vbCrLf
        szMsg = szMsg & ResourceText.GetText("aj_941") & nt.Server & ResourceText.GetText("aj_942") & Common.SqlQuote(nt.TestName.Trim) & ResourceText.GetText("aj_943") & nt.Protocol & ResourceText.GetText("aj_288") & vbCrLf
        szMsg = szMsg & nt.Comments & vbCrLf & vbCrLf
        szMsg = szMsg & ResourceText.GetText("aj_944")
        Dim errs As IEnumerator
        errs = tstobj.LogMsgs.GetEnumerator()
        Do While errs.MoveNext()
            szMsg = szMsg & errs.Current.ToString & vbCrLf
        Loop
        szMsg = szMsg & vbCrLf & szMsgDetails

        Dim bSendResult As Boolean = False
        bSendResult = qCall.SendMail(szMsg)
        Dim numrows As Long
        ' Uses its own connection and command instead of the shared pair; the connection is opened
        ' here and closed at the end.
        Dim cn As New OleDbConnection
        Dim sqlcmd As New OleDbCommand
        Common.OpenConnection(cn)
        sqlcmd.Connection = cn
        Dim docStr As String

        Try
            docStr = ResourceText.GetText("aj_947") & ResourceText.GetText("aj_948")
            ' RunTime is taken before SendMail and Now after it, so the row holds the start and
            ' end of the send.
            docStr += ResourceText.GetText("aj_879") & CStr(nt.rID) & ResourceText.GetText("aj_88") & CStr(mLogID) & ResourceText.GetText("aj_880") & CStr(cont.ID) & ResourceText.GetText("aj_88") & CStr(1) & ResourceText.GetText("aj_88") & Common.SqlQuote(MailAddr) & ResourceText.GetText("aj_881") & RunTime & ResourceText.GetText("aj_949") & Now() & ResourceText.GetText("aj_85") & CStr(bSendResult) & ResourceText.GetText("aj_88") & Common.SqlQuote(qCall.ErrMsg) & ResourceText.GetText("aj_882")
            sqlcmd.CommandText = docStr
            numrows = sqlcmd.ExecuteNonQuery()
        Catch ex As Exception
            Common.LogError(ResourceText.GetText("aj_950") & ex.Message & vbCrLf & docStr, ResourceText.GetText("aj_918"))
        End Try
        qCall = Nothing

        Common.CloseConnection(cn)
    End Function

    Private Function QueueCall(ByVal tstobj As ServerTest _
                                , ByVal nt As TestTask _
                                ) As Boolean
        Return True
    End Function

End Class
