Option Strict Off
Option Explicit On 
Imports System.Web.Mail
Imports System.Net
Imports System.Net.Sockets
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.ComponentModel
Imports System.Threading
Imports System.Data.OleDb
Imports Microsoft.Win32
#Region " StatusChangeEventArgs "
Public Enum ServiceStatus
    Running = 1
    Stopped = 2
    Abend = 3
End Enum
#End Region
#Region " StatusChangeEventHandler "
Public Delegate Sub StatusChangeEventHandler(ByVal sender As Object, ByVal e As StatusChangeEventArgs)
#End Region
#Region " Mail Class"
Public Class MailService
    Implements Aj_517
#Region "Variables and Properties"
    Public Event Log As LogEventHandler Implements Aj_517.Log
    Private mServer As String 'Name of server to check
    Private mServerIPAddr As String
    Private mElapsedTime As Double 'Elapsed time for successful server call
    Private mStatus As Char 'Ping status
    Private mLogMsgs As New ArrayList() 'Include all messages pertaining to checking and loading of records
    Private mrData As String 'Response from server
    Private mLogIdx As Short 'Pointer for Log collection
    Private mMaxWaitTime As Integer 'Max length of time to wait for Response for an server
    Private mAttempts As Integer
    Private mVerbose As Boolean 'Setting to show verbose messaging while testing
    Private ThreadSeq As Short
    Private e As Aj_822
    Public Port As Integer
    Public LogonID As String
    Public Password As String
    Private FromAddress As String = RegTools.g.emAddr
    Public ToAddress As String = ""
    Public MsgText As String = ""
#End Region
    Public Sub New(ByVal sThreadID As Short)
        ThreadSeq = sThreadID
        mLogIdx = 0
        Verbose = False
    End Sub
    Public Property Server() As String Implements Aj_517.Server
        Get
            Return mServer
        End Get
        Set(ByVal Value As String)
            mServer = Value
        End Set
    End Property
    Public Property ServerIPAddr() As String Implements Aj_517.ServerIPAddr
        Get
            Return mServerIPAddr
        End Get
        Set(ByVal Value As String)
            mServerIPAddr = Value
        End Set
    End Property
    Public ReadOnly Property ElapsedTime() As Double Implements Aj_517.ElapsedTime
        Get
            Return mElapsedTime
        End Get
    End Property
    Public ReadOnly Property Status() As Char Implements Aj_517.Status
        Get
            Return mStatus
        End Get
    End Property
    Public ReadOnly Property LogMsgs() As System.Collections.ArrayList Implements Aj_517.LogMsgs
        Get
            Return mLogMsgs
        End Get
    End Property
    Public ReadOnly Property rData() As String Implements Aj_517.rData
        Get
            Return mrData
        End Get
    End Property
    Public Property MaxWaitTime() As Integer Implements Aj_517.MaxWaitTime
        Get
            Return mMaxWaitTime
        End Get
        Set(ByVal Value As Integer)
            mMaxWaitTime = Value
        End Set
    End Property
    Public Property Attempts() As Integer Implements Aj_517.Attempts
        Get
            Return mAttempts
        End Get
        Set(ByVal Value As Integer)
            mAttempts = Value
        End Set
    End Property
    Public Property Verbose() As Boolean
        Get
            Return mVerbose
        End Get
        Set(ByVal Value As Boolean)
            mVerbose = Value
        End Set
    End Property
    'Class Log Event
    Protected Overridable Sub OnLog(ByVal e As Aj_822)
        RaiseEvent Log(Me, e)
    End Sub
    'Log Event Handler
    Private Sub I_Service_OnLog(ByVal e As Aj_822) Implements Aj_517.OnLog
        Me.OnLog(e)
    End Sub
    'Log Entry Wrapper
    Private Function Lg(ByVal szMsg As String) As Boolean Implements Aj_517.Lg
        Dim e As Object = New Aj_822(szMsg)
        OnLog(e)
        e = Nothing
    End Function
    ''' <summary>
    ''' Connects to the first resolved address of Server and walks the SMTP exchange step by step.
    ''' It returns True only when mStatus ends as "P". A name that cannot be resolved exits with
    ''' False before any socket is opened.
    ''' </summary>
    Public Function ChkMail() As Boolean Implements Aj_517.Aj_535
        If Verbose Then Lg("Initiating mail test")
        Dim ipHostEntry As IPHostEntry
        ' Try to resolve server name by passing a string containing server name
        Try
            ipHostEntry = Dns.Resolve(Server)
        Catch exc As Exception
            mStatus = "F"c
            mLogMsgs.Add("Server Name not Valid")
            mLogMsgs.Add(exc.Message.ToString())
            If Verbose Then
                Lg("Server Name not Valid")
                Lg(exc.Message.ToString())
            End If
            Exit Function
        End Try
        If Verbose Then
            Lg("Resolved server name " & ipHostEntry.AddressList(0).ToString)
        End If
        Dim iMaxWait As Integer
        ' A MaxWaitTime of 0 means use the application default. The value is in milliseconds and
        ' applies to both sending and receiving.
        If mMaxWaitTime = 0 Then
            iMaxWait = RegTools.g.DefTimeOut
            If Verbose Then
                Lg("Setting timeout to (default):  " & CStr(iMaxWait) & " milliseconds.")
            End If
        Else
            iMaxWait = mMaxWaitTime
            If Verbose Then
                Lg("Setting timeout to (user-specified):  " & CStr(iMaxWait) & " milliseconds.")
            End If
        End If
        ' Port is written back here, so after one run an unset port stays at 25 on this object.
        If Port = 0 Then
            Port = 25
            If Verbose Then
                Lg("Port value not defined ... defaulting to SMTP port 25.")
            End If
        Else
            If Verbose Then
                Lg("Checking port " & CStr(Port))
            End If
        End If
        Dim endPoint As New IPEndPoint(ipHostEntry.AddressList(0), Port)
        Dim s As New Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp)
        ' Receive and Send throw once this timeout passes. The outer Catch turns that into a
        ' failed test.
        s.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReceiveTimeout, iMaxWait)
        s.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.SendTimeout, iMaxWait)
        Dim dStartTime As Double
        Dim dEndTime As Double
        Try
            If Verbose Then Lg("Connecting")
            dStartTime = DateAndTime.Timer
            s.Connect(endPoint)
            ' Send SMTP commands
            If Not ValidResponse("220", s) Then
                mStatus = "F"c
                mLogMsgs.Add("Connection Refused")
                If Verbose Then
                    Lg("Connection Refused")
                End If
                GoTo t
            End If
            ' With no LogonID the session only sends EHLO. With a LogonID it runs AUTH LOGIN.
            ' Either failure returns at once, and the Finally block still closes the socket.
            If Trim(LogonID) = vbNullString Then
                If Not StdSMTP(s) Then
                    mStatus = "F"c
                    Return False
                End If
            Else
                If Not AuthSMTP(s) Then
                    mStatus = "F"c
                    Return False
                End If
            End If
            ' When ToAddress is blank the test ends after the greeting and login. No message is
            ' sent.
            If Not Trim(ToAddress) = vbNullString Then
                If Not SendCommand("MAIL FROM:" & FromAddress, s) Then
                    mStatus = "F"c
                    GoTo t
                End If
                If Not ValidResponse("250", s) Then
                    mStatus = "F"c
                    mLogMsgs.Add("Mailbox Command Rejected")
                    If Verbose Then
                        Lg("Mailbox Command Rejected")
                    End If
                    GoTo t
                End If
                If Not SendCommand("RCPT TO:" & ToAddress, s) Then
                    mStatus = "F"c
                    GoTo t
                End If
                If Not ValidResponse("250", s) Then
                    mStatus = "F"c
                    mLogMsgs.Add("Recipient Rejected")
                    If Verbose Then
                        Lg("Recipient Rejected")
                    End If
                    GoTo t
                End If
                ' Send the mail body
                If Not SendCommand("DATA", s) Then
                    mStatus = "F"c
                    GoTo t
                End If
                If Not ValidResponse("354", s) Then
                    mStatus = "F"c
                    mLogMsgs.Add("DATA statement rejected")
                    If Verbose Then
                        Lg("DATA statement rejected")
                    End If
                    GoTo t
                End If
                Dim szMailBuff As String
                szMailBuff = "Subject: " & Format(Now(), "yyyyMMddHHmmss") & vbCrLf & _
                    "From: " & FromAddress & vbCrLf & _
                    "To: " & ToAddress & vbCrLf & _
                    "Date: " & Now() & vbCrLf & _
                    vbCrLf & _
                    MsgText
                ' SendMsg appends the lone dot line that ends the DATA section. The server's 250
                ' reply after it confirms that the message was accepted.
                If Not SendMsg(szMailBuff, s) Then
                    mStatus = "F"c
                    GoTo t
                End If
                If Not ValidResponse("250", s) Then
                    mStatus = "F"c
                    mLogMsgs.Add("DATA body rejected")
                    If Verbose Then
                        Lg("DATA body rejected")
                    End If
                    GoTo t
                End If
            End If
            ' The reply to QUIT is not read. The elapsed time covers the connect through the last
            ' checked reply.
            SendCommand("QUIT", s)
            dEndTime = DateAndTime.Timer
            ' Timer counts seconds since midnight, so a test that spans midnight would give a
            ' negative value. For example, 86399.5 s to 0.2 s gives -86399300 ms, which is clamped
            ' to 0.
            mElapsedTime = Math.Max((dEndTime * 1000) - (dStartTime * 1000), 0)
            ' We have gotten this far so we are good to go
            mStatus = "P"c
            mLogMsgs.Add("Test Passed")
            If Verbose Then
                Lg("Call successful after " & CStr(CLng(mElapsedTime)) & " milliseconds.")
            End If
        Catch exc As Exception
            mStatus = "F"c
            mLogMsgs.Add(exc.Message.ToString())
            If Verbose Then
                Lg("Error downloading response.")
            End If
        Finally
            Try
                s.Shutdown(SocketShutdown.Both)
                s.Close()
            Catch exc2 As Exception
            Finally
                s.Close()
            End Try
        End Try
' Every GoTo t lands here with mStatus "F". Only the full pass sets "P".
t:
        If mStatus = "P"c Then Return True
        Return False
    End Function
    Private Function StdSMTP(ByVal s As Socket) As Boolean
        '   Connection accepted, send EHLO
        If Not SendCommand("EHLO localhost", s) Then
            mStatus = "F"c
            mLogMsgs.Add("EHLO Command Failed")
            If Verbose Then
                Lg("EHLO Command Failed")
            End If
            Return False
        End If
        If Not ValidResponse("250", s) Then
            mLogMsgs.Add("250 Server Response for Standard EHLO Login Failed")
            If Verbose Then
                Lg("250 Server Response for Standard EHLO Login Failed")
            End If
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' AUTH LOGIN sequence: 334 asks for the user name, 334 again asks for the password, and 235
    ''' means authenticated. Both values are Base64 encoded and trimmed before sending.
    ''' </summary>
    Private Function AuthSMTP(ByVal s As Socket) As Boolean
        Dim szMsg As String
        '   Connection accepted, send EHLO
        If Not SendCommand("EHLO smtpcheck", s) Then
            mStatus = "F"c
            szMsg = "EHLO Command Failed for AUTH Login"
            mLogMsgs.Add(szMsg)
            If Verbose Then
                Lg(szMsg)
            End If
            Return False
        End If
        If Not ValidResponse("250", s) Then
            szMsg = "250 Server Response for Standard EHLO Login Failed"
            mLogMsgs.Add(szMsg)
            If Verbose Then
                Lg(szMsg)
            End If
            Return False
        End If
        ' Request the login
        If Not SendCommand("AUTH LOGIN", s) Then
            mStatus = "F"c
            szMsg = "AUTH Command Failed"
            mLogMsgs.Add(szMsg)
            If Verbose Then
                Lg(szMsg)
            End If
            Return False
        End If
        If Not ValidResponse("334", s) Then
            szMsg = "250 Server Response for Standard EHLO Login Failed"
            mLogMsgs.Add(szMsg)
            If Verbose Then
                Lg(szMsg)
            End If
            Return False
        End If
        ' Send the email logon id
        If Not SendCommand(RegTools.Base64Encode(LogonID.Trim), s) Then
            mStatus = "F"c
            szMsg = "EMail LogonID Encoding Failed"
            mLogMsgs.Add(szMsg)
            If Verbose Then
                Lg(szMsg)
            End If
            Return False
        End If
        If Not ValidResponse("334", s) Then
            szMsg = "EMail LogonID Encoding Failed"
            mLogMsgs.Add(szMsg)
            If Verbose Then
                Lg(szMsg)
            End If
            Return False
        End If
        ' Send the email password
        If Not SendCommand(RegTools.Base64Encode(Password.Trim), s, True) Then
            mStatus = "F"c
            szMsg = "EMail Password Encoding Failed"
            mLogMsgs.Add(szMsg)
            If Verbose Then
                Lg(szMsg)
            End If
            Return False
        End If
        If Not ValidResponse("235", s) Then
            szMsg = "EMail LogonID Encoding Failed"
            mLogMsgs.Add(szMsg)
            If Verbose Then
                Lg(szMsg)
            End If
            Return False
        End If
        Return True
    End Function

    ' Check to validate a response from the server
    Private Function ValidResponse(ByVal szResp As String, ByVal s As Socket) As Boolean
        ' Receive the SMTP response
        Dim bytesReceived(1536) As Byte
        Dim iBytes As Integer
        ' A VB array declared (1536) holds 1537 bytes. Only the first iBytes received characters
        ' are kept.
        iBytes = s.Receive(bytesReceived, bytesReceived.Length, 0)
        Dim szRcvd As String = Left(Encoding.ASCII.GetChars(bytesReceived), iBytes)
        ' Need to check if there is a multiple line response here. In that case the length will be at least 4, with a '-' coming at 4'th location
        If iBytes > 3 Then
            ' A dash after the three-digit code marks a multi-line reply. Reading continues until
            ' a line starting with the same code and a space arrives after a CRLF.
            If Mid(szRcvd, 4, 1) = "-" Then
                Dim szEndOfResponse As Object = vbCrLf & Mid(szRcvd, 1, 3) & " "
                Do While InStr(szRcvd, szEndOfResponse) = 0
                    iBytes = s.Receive(bytesReceived, bytesReceived.Length, 0)
                    ' A zero-byte receive means the server closed the connection. The loop stops,
                    ' and the text gathered so far is checked.
                    If iBytes = 0 Then Exit Do
                    szRcvd += Left(Encoding.ASCII.GetChars(bytesReceived), iBytes)
                Loop
            End If
        End If
        If Verbose Then
            Lg("Server currently connected: " & mdebug(szRcvd))
        End If
        If Not szResp = Left(szRcvd, Len(szResp)) Then
            mLogMsgs.Add("Server returns invalid response: " & szResp & "Server Returns:" & Left(szRcvd, Len(szResp)))
            If Verbose Then
                Lg("Server returns invalid response: " & szResp & "Server Returns:" & Left(szRcvd, Len(szResp)))
            End If
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' Appends CRLF, so callers pass the bare command. Returns False instead of throwing when the
    ''' send fails, and records the command in LogMsgs.
    ''' </summary>
    Private Function SendCommand(ByVal szCmd As String, ByVal s As Socket, Optional ByVal bHide As Boolean = False) As Boolean
        Dim iByteCount As Integer
        Dim Bytes() As Byte
        ' Convert command string to byte array and send it
        szCmd += vbCrLf
        iByteCount = Encoding.ASCII.GetByteCount(szCmd)
        ReDim Bytes(iByteCount)
        Bytes = Encoding.ASCII.GetBytes(szCmd)
        ' Keep secrets out of the log
        Dim szShown As String = szCmd
        ' Secrets are masked in both the verbose log and the failure message.
        If bHide Then szShown = "********"
        If Verbose Then
            Lg("New command being sent: " & mdebug(szShown))
        End If
        Try
            s.Send(Bytes, iByteCount, 0)
        Catch exc As Exception
            If Verbose Then
                Lg("Socket error in SendCommand:" & exc.ToString)
                Lg("Source error in SendCommand:" & exc.Source.ToString)
                Lg("Message error in SendCommand:" & exc.Message.ToString)
            End If
            mLogMsgs.Add("Unable to Send Command:" & szShown)
            Return False
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Together with the CRLF that SendCommand adds, the body ends in CRLF, dot, CRLF, the SMTP
    ''' end-of-data marker.
    ''' </summary>
    Private Function SendMsg(ByVal szMsg As String, ByVal s As Socket) As Boolean
        szMsg = Replace(szMsg, vbLf & ".", vbLf & "..")
        szMsg = szMsg & vbCrLf & "."
        Return SendCommand(szMsg, s)
    End Function
    ''' <summary>
    ''' Replaces each CRLF with two spaces, so the length stays the same and a multi-line reply logs
    ''' as one line.
    ''' </summary>
    Private Function mdebug(ByVal szMsg As String) As String
        Dim i As Integer
        mdebug = szMsg
        i = InStr(mdebug, vbCrLf)
        Do While i > 0
            Mid$(mdebug, i, 2) = "  "
            i = InStr(mdebug, vbCrLf)
        Loop
    End Function

End Class
#End Region
#Region " Tray Monitor Class "
Public Class TrayMonitor

    ' This object holds the monitor service objects and their threads.
    Private ServiceObjs(5) As TestWorker
    Private Threads(5) As System.Threading.Thread
    Private CallObj As Aj_1019
    Private CallThread As System.Threading.Thread
    Private connResources As New OleDbConnection
    Private sqlCommandResources As New OleDbCommand

    ' This method starts the worker threads and queues the tests that are ready to run until
    ' the service stops; then it wakes the waiting workers and waits for them to end.
    Public Sub SvcStart()
        Dim i As Integer
        For i = 0 To Aj_840.Aj_842
            ServiceObjs(i) = New TestWorker(CShort(i))
            Threads(i) = New System.Threading.Thread(AddressOf ServiceObjs(i).TaskWait)
            Threads(i).Start()
        Next
        CallObj = New Aj_1019
        CallThread = New System.Threading.Thread(AddressOf CallObj.TaskWait)
        CallThread.Start()
        Do Until Aj_840.StopService
            Try
                QueueWaitingTasks()
            Catch exc As Exception
                RegTools.WriteLog("Error queueing tasks: " & exc.Message, "ERROR")
                RegTools.CloseDB(connResources)
            End Try
            System.Threading.Thread.Sleep(RegTools.g.PollingInterval)
        Loop
        For i = 0 To Aj_840.Aj_842
            Threads(i).Interrupt()
            Threads(i).Join()
        Next
        CallThread.Interrupt()
        CallThread.Join()
    End Sub

    ' This method stops the service monitor service.
    Public Sub SvcStop()
        ' Do nothing.
        ' Perform any logic that must be executed when the service is
        ' stopping.

    End Sub

    ' This method pause the service monitor service.
    Public Sub SvcPause()
        ' A halted service queues no tests.
        Aj_840.ServiceStat = "H"c

    End Sub

    ' This method shut down the service.
    Public Sub SvcShutDown()
        ' Do nothing.
        ' Perform any logic that must be executed when the service is
        ' shutting down.

    End Sub

    ' This method continue service.
    Public Sub SvcContinue()
        ' Queueing resumes on the next pass.
        Aj_840.ServiceStat = "R"c

    End Sub

    ' This method queues the unit tests that are ready to run. A test is
    ' ready to run it it has not been run before or if the test has been
    ' run before but the time to run it again has expired.
    Private Function QueueWaitingTasks() As Boolean
        'Stop queue from proceeding if service is halting
        Dim szSql As String
        Dim oTmpTask As Object
        Dim dr As OleDbDataReader
        ' When the service is halting nothing is queued, and the function returns its default of
        ' False.
        If Not (Aj_840.ServiceStat = "H"c) Then

            'Open SQL connection and setup SQL statement
            RegTools.OpenDB(connResources)

            szSql = "SELECT JOBID, JOBSTAT, CALLID, TYPECD, VARCHAR, SNDCNT, EVALDATE, LASTRUN, NEXTDATE"
            szSql = szSql & " FROM ajm_svcall where nextdate <= ?" & _
                    " ORDER BY NEXTDATE DESC"
            sqlCommandResources.CommandText = szSql
            sqlCommandResources.Connection = connResources
            sqlCommandResources.Parameters.Clear()
            ' OleDb matches the ? placeholder by position, not by the parameter name.
            sqlCommandResources.Parameters.Add("@NEXTDATE", OleDbType.Date).Value = Now

            ' execute the query
            dr = sqlCommandResources.ExecuteReader()

            Do While dr.Read()
                Try
                'Open the task, check to verify status.  If status = runnable add to queue to be run.
                oTmpTask = New TestTask
                ' Only calls for which Aj_61 returns true are queued. Aj_1005 runs before the task
                ' becomes visible to the queue.
                If CBool(oTmpTask.Aj_61(CType(dr.Item("callid").ToString, Long))) Then

                    'Valid task, add it to the queue
                    oTmpTask.Aj_1005()
                    ' The queue is shared with the worker threads. The event is set after the lock
                    ' is released, so a woken worker finds the task already there.
                    SyncLock Aj_840.TaskQueue.SyncRoot
                        Aj_840.TaskQueue.Enqueue(oTmpTask)
                    End SyncLock
                    'Signal queue should be checked
                    Aj_840.TaskQueued.Set()
                End If
                Catch exc As Exception
                    RegTools.WriteLog("Error queueing tasks: " & exc.Message, "ERROR")
                End Try
            Loop
            'close the data harness
            dr.Close()
            'close the connection
            RegTools.CloseDB(connResources)
            Return True

        End If

    End Function

End Class
#End Region
#Region "Ping & ICMP Structure Definitions"
'IP Header -RFC 791
Friend Structure IPHeader
    Dim h_len As Short ' Length of the header (4 nibble)
    Dim version As Short ' Version of IP (1 nibble)
    Dim Tos As Byte ' Type of Service (8 bits)
    Dim total_len As Short ' Length of IP Datagram (16-bit)
    Dim ident As Short ' unique identifier (16-bit)
    Dim frag_and_flags As Short ' Fragment offset (13-bits)
    'and flags (3-bits)
    Dim TTL As Byte ' Time to Live (8-bits)
    Dim proto As Byte ' Protocol (8 bits, 1=ICMP
    ' 2=IGMP, 6=TCP, 17=UDP, etc)
    Dim Checksum As Short ' IP checksum (16-bit)
    Dim sourceIP As Long ' Source IP Address (32-Bit)
    Dim destIP As Long ' Destination IP Address (32-bit)
End Structure
'ICMP Header -RFC 792
Friend Structure ICMPHeader
    Dim i_type As Byte ' ICMP packet type (8-bits)
    Dim i_code As Byte ' Type subcode (8-bits)
    Dim i_cksum As Short ' Checksum of the packet (16-bit)
    Dim i_id As Short ' Unique Id (2-Byte)
    Dim i_seq As Short ' Packet Sequence number (2-Byte)
    Dim Data() As Byte ' Optional Data
End Structure
#End Region
