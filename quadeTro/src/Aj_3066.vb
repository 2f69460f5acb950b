' Probes an SMTP server by resolving its name, opening a TCP connection and walking a fixed
' command dialogue in which each reply must start with an expected code. Aj_1319 drives the test:
' it picks the timeout and port, waits for the greeting, then passes the socket to StdSMTP or
' AuthSMTP depending on whether a logon ID is set, and sends a message only when ToAddress is
' filled. Every exchange goes through SendCommand and ValidResponse, which add failures to the
' shared mLogMsgs list and, when Verbose is on, also raise the Log event through Lg. The result is
' left in mStatus as "P" or "F" along with mElapsedTime, so Status, LogMsgs and ElapsedTime should
' be read after Aj_1319 returns.
Option Strict Off
Option Explicit On

Imports System
Imports System.Threading
Imports System.IO
Imports System.Net.Sockets
Imports System.Text
Imports System.Net

Public Class Aj_3066
    Implements Aj_1090

' This class will test SMTP serivice against server name with or without
' specifying port number associated with the service.

    Public Event Log As LogEventHandler Implements Aj_1090.Log

    Private mServer As String
    Private mServerIPAddr As String
    Private mElapsedTime As Double

    ''' <summary>
    ''' Holds "P" after a completed run or "F" after any failure; the value is not cleared between
    ''' runs.
    ''' </summary>
    Private mStatus As Char
    ''' <summary>
    ''' Accumulates result and error text for every run of this instance; nothing here ever empties
    ''' it.
    ''' </summary>
    Private mLogMsgs As New ArrayList
    Private mrData As String
    Private mLogIdx As Short
    ''' <summary>
    ''' Zero means Aj_1319 falls back to Aj_714.g.DefTimeOut; the value is applied in milliseconds
    ''' to both socket send and receive timeouts.
    ''' </summary>
    Private mMaxWaitTime As Integer
    Private mAttempts As Integer
    Private mVerbose As Boolean
    Private ThreadSeq As Short
    Private e As Aj_1602
    ''' <summary>
    ''' When this is 0, Aj_1319 sets it to 25 before connecting, so later runs keep that value.
    ''' </summary>
    Public Port As Integer   ' SMTP service port number. Default 25
    ''' <summary>
    ''' A blank value (after trimming) selects the plain HELO path; any other text selects the AUTH
    ''' LOGIN path.
    ''' </summary>
    Public LogonID As String  ' SMTP server AUTH logon ID
    Public Password As String ' SMTP server AUTH password
    ''' <summary>
    ''' The sender address comes from Aj_714.g.emAddr when the instance is created and is used in
    ''' MAIL FROM and in the From header.
    ''' </summary>
    Private FromAddress As String = Aj_714.g.emAddr
    ''' <summary>
    ''' Leaving this blank ends the test after the greeting and handshake, with no message sent.
    ''' </summary>
    Public ToAddress As String = ""         ' optional for constructing mail with specified TO address.
    Public MsgText As String = ""           ' optional message text

    Sub New(ByVal sThreadID As Short)
        ThreadSeq = sThreadID
        mLogIdx = 0
        Verbose = False
    End Sub

    Public Property Server() As String Implements Aj_1090.Server
        Get
            Server = mServer
        End Get
        Set(ByVal Value As String)
            mServer = Value
        End Set
    End Property
    Public Property ServerIPAddr() As String Implements Aj_1090.ServerIPAddr
        Get
            ServerIPAddr = mServerIPAddr
        End Get
        Set(ByVal Value As String)
            mServerIPAddr = Value
        End Set
    End Property
    Public ReadOnly Property ElapsedTime() As Double Implements Aj_1090.ElapsedTime
        Get
            ElapsedTime = mElapsedTime
        End Get
    End Property
    Public ReadOnly Property Status() As Char Implements Aj_1090.Status
        Get
            Status = mStatus
        End Get
    End Property
    Public ReadOnly Property LogMsgs() As ArrayList Implements Aj_1090.LogMsgs
        Get
            LogMsgs = mLogMsgs
        End Get
    End Property
    Public ReadOnly Property rData() As String Implements Aj_1090.rData
        Get
            rData = mrData
        End Get
    End Property
    Public Property MaxWaitTime() As Integer Implements Aj_1090.MaxWaitTime
        Get
            MaxWaitTime = mMaxWaitTime
        End Get
        Set(ByVal Value As Integer)
            mMaxWaitTime = Value
        End Set
    End Property
    Public Property Attempts() As Integer Implements Aj_1090.Attempts
        Get
            Attempts = mAttempts
        End Get
        Set(ByVal Value As Integer)
            mAttempts = Value
        End Set
    End Property
    Public Property Verbose() As Boolean
        Get
            Verbose = mVerbose
        End Get
        Set(ByVal Value As Boolean)
            mVerbose = Value
        End Set
    End Property

    ' Raises the Log event declared by the Aj_1090 interface.

    Protected Overridable Sub OnLog(ByVal e As Aj_1602)

        RaiseEvent Log(Me, e)

    End Sub

    ''' <summary>
    ''' Explicit interface entry point that forwards to the overridable OnLog, so subclasses that
    ''' override OnLog also see calls made through Aj_1090.
    ''' </summary>
    Private Sub OnLogBase(ByVal e As Aj_1602) Implements Aj_1090.OnLog

        Me.OnLog(e)

    End Sub
    ''' <summary>
    ''' Wraps a message in an Aj_1602 and raises Log with it; the function never assigns a return
    ''' value.
    ''' </summary>
    Private Function Lg(ByVal szMsg As String) As Boolean Implements Aj_1090.Lg

        ' We must pass the correct argument to OnLog.

        Dim e As New Aj_1602(szMsg)
        OnLog(e)

        e = Nothing

    End Function

    ''' <summary>
    ''' Runs one full test and returns True only when mStatus ends as "P". Any exception inside the
    ''' main Try, including a receive timeout, is turned into status "F" with its message added to
    ''' mLogMsgs.
    ''' </summary>
    Public Function Aj_1319() As Boolean Implements Aj_1090.Aj_1319

        If Verbose Then Lg("Starting SMTP test ...")

        Dim localEndPoint As IPEndPoint
        Dim localIPHostEntry As IPHostEntry

        Try
            ' A failed lookup ends the test before any socket is created, so nothing needs to be
            ' closed here.
            localIPHostEntry = Dns.Resolve(Server)
        Catch e As Exception
            mStatus = "F"c
            mLogMsgs.Add("Unable to resolve SMTP server name.")
            mLogMsgs.Add(e.Message.ToString)

            If Verbose Then
                Lg("Unable to resolve SMTP server name.")
                Lg(e.Message.ToString)
            End If

            Exit Function
        End Try

        ' Only the first resolved address is used, both here and for the endpoint below.
        If Verbose Then Lg("SMTP service IP address:  " + localIPHostEntry.AddressList(0).ToString)

        Dim iMaxWaitTime As Integer
        If mMaxWaitTime = 0 Then
            iMaxWaitTime = Aj_714.g.DefTimeOut
            If Verbose Then
                Lg("timeout for send/receive: default wait time (" + CStr(iMaxWaitTime) + ") msecs")
            End If
        Else
            iMaxWaitTime = mMaxWaitTime
            If Verbose Then
                Lg("Timeout for send/receive: user-defined wait time (" + CStr(iMaxWaitTime) + ") msecs")
            End If
        End If


        ' Port is an Integer, so comparing it to Nothing tests for 0.
        If Port = Nothing Then
            Port = 25
            If Verbose Then Lg("SMTP service port:  using default port 25")
        Else
            If Verbose Then Lg("SMTP service port:  " + CStr(Port))
        End If

        localEndPoint = New IPEndPoint(localIPHostEntry.AddressList(0), Port)     ' Port for SMTP service
        Dim MySock As New Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp)

        ' set wait time for send and receive ops
        MySock.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReceiveTimeout, iMaxWaitTime)
        MySock.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.SendTimeout, iMaxWaitTime)

        Dim StartTime As Double
        Dim FinishTime As Double

        Try
            If Verbose Then Lg("Attempting to connect to SMTP service ...")

            ' Timer returns seconds since midnight, so the measured time runs from just before the
            ' connect through the QUIT.
            StartTime = Timer
            MySock.Connect(localEndPoint)                                   ' Connect to SMTP service

            ' The server must greet with a reply starting "220 " before any command is sent.
            If Not ValidResponse("220 ", MySock) Then
                mStatus = "F"c
                mLogMsgs.Add("SMTP service is not ready.")

                If Verbose Then Lg("SMTP service is not ready.")

                GoTo ExitFunc
            End If

            ' Returning from inside this Try still runs the Finally block, so the socket is shut
            ' down on these paths too.
            If (LogonID.Trim = "") Then     ' standard SMTP - no authentication needed
                If Not StdSMTP(MySock) Then
                    mStatus = "F"c
                    Return (False)
                End If
            Else                            ' service needs authentication
                If Not AuthSMTP(MySock) Then
                    mStatus = "F"c
                    Return (False)
                End If
            End If

            ' The transaction order is MAIL FROM (250), RCPT TO (250), DATA (354), then the
            ' message body (250). Each step waits for its reply before the next command is sent.
            If (Trim(ToAddress) <> "") Then
                If Not SendCommand("MAIL FROM: <" + FromAddress + ">", MySock) Then
                    mStatus = "F"c
                    GoTo ExitFunc
                End If
                If Not ValidResponse("250 ", MySock) Then
                    mStatus = "F"c
                    mLogMsgs.Add("specified TO address rejected.")

                    If Verbose Then Lg("specified TO address rejected.")

                    GoTo ExitFunc
                End If
                If Not SendCommand("RCPT TO: <" + ToAddress + ">", MySock) Then
                    mStatus = "F"c
                    GoTo ExitFunc
                End If
                If Not ValidResponse("250 ", MySock) Then
                    mStatus = "F"c
                    mLogMsgs.Add("specified TO address rejected.")

                    If Verbose Then Lg("specified TO address rejected.")

                    GoTo ExitFunc
                End If
                If Not SendCommand("DATA", MySock) Then
                    mStatus = "F"c
                    GoTo ExitFunc
                End If
                If Not ValidResponse("354 ", MySock) Then
                    mStatus = "F"c
                    mLogMsgs.Add("Constructing e-mail message failed.")

                    If Verbose Then Lg("Constructing e-mail message failed.")

                    GoTo ExitFunc
                End If

                ' The Subject header carries the current date and time, and a blank line separates
                ' the headers from MsgText.
                Dim sTestMsg As String = "DATE: " & Format(Now, "Short Date") & vbCrLf & _
                                    "From: " & FromAddress & vbCrLf & _
                                    "To: " & ToAddress & vbCrLf & _
                                    "Subject: " & Now() & vbCrLf & vbCrLf & MsgText

                If Not SendMail(sTestMsg, MySock) Then
                    mStatus = "F"c
                    GoTo ExitFunc
                End If
                If Not ValidResponse("250 ", MySock) Then
                    mStatus = "F"c
                    mLogMsgs.Add("specified TO address rejected.")

                    If Verbose Then Lg("specified TO address rejected.")

                    GoTo ExitFunc
                End If
            End If
            ' The result of QUIT is not checked and no reply is read, so the test passes once the
            ' earlier steps succeed.
            SendCommand(SMQUIT, MySock)

            FinishTime = Timer
            ' Both timestamps are in seconds and are converted to milliseconds. For example, start
            ' 3600.25 and finish 3600.75 give 500. A run that crosses midnight would give a
            ' negative value, which Math.Max clamps to 0.
            mElapsedTime = Math.Max(FinishTime * 1000 - StartTime * 1000, 0)
            mStatus = "P"c
            mLogMsgs.Add("Test Passed")

            If Verbose Then
                Lg("Successful connection to SMTP service took (" + CStr(CLng(mElapsedTime)) + ") msecs")
            End If

        Catch e As Exception
            mStatus = "F"c
            mLogMsgs.Add(e.Message.ToString)
            If Verbose Then Lg("SMTP service encountered a fatal error.")

        Finally
            ' Shutdown can throw on a socket that never connected; the inner Finally still closes
            ' it in that case.
            Try
                MySock.Shutdown(SocketShutdown.Both)
                MySock.Close()

            Catch e As Exception
                ' no orderly close available
                ' so ignore (and avoid) error trap.

            Finally
                MySock.Close()
            End Try
        End Try

ExitFunc:
        ' Reached both by falling through and by the GoTo jumps, so mStatus alone decides the
        ' return value.
        If mStatus = "P"c Then Return (True) Else Return (False)

    End Function

    ''' <summary>
    ''' Sends SMHELO and requires a "250 " reply. A failed reply is logged, but mStatus is left to
    ''' the caller to set.
    ''' </summary>
    Private Function StdSMTP(ByVal s As Socket) As Boolean

        If Not SendCommand(SMHELO, s) Then
            mStatus = "F"c
            mLogMsgs.Add("Unable to send Hello command.")

            If Verbose Then Lg("Unable to send Hello command.")

            Return (False)
        End If
        If Not ValidResponse("250 ", s) Then
            mLogMsgs.Add("SMTP service did not return correct OK response.")

            If Verbose Then Lg("SMTP service did not return correct OK response.")

            Return (False)
        End If
        Return (True)

    End Function

    ''' <summary>
    ''' Runs AUTH LOGIN: EHLO must return 250, AUTH LOGIN must return 334, the user ID (passed
    ''' through Aj_714.Aj_988) must return 334, and the password (passed through Aj_988 and masked
    ''' in logs) must return 235. The first step that fails stops the sequence.
    ''' </summary>
    Private Function AuthSMTP(ByVal s As Socket) As Boolean

        Dim sError As String

        If Not SendCommand(SMEHLO, s) Then
            mStatus = "F"c
            sError = "Unable to send EHLO command."
            mLogMsgs.Add(sError)
            If Verbose Then Lg(sError)

            Return (False)
        End If
        If Not ValidResponse("250 ", s) Then
            sError = "SMTP service did not return correct OK response."
            mLogMsgs.Add(sError)
            If Verbose Then Lg(sError)

            Return (False)
        End If
        If Not SendCommand("AUTH LOGIN", s) Then
            mStatus = "F"c
            sError = "Unable to send AUTH command."
            mLogMsgs.Add(sError)
            If Verbose Then Lg(sError)

            Return (False)
        End If
        If Not ValidResponse("334 ", s) Then
            sError = "SMTP service did not return correct OK response."
            mLogMsgs.Add(sError)
            If Verbose Then Lg(sError)

            Return (False)
        End If
        If Not SendCommand(Aj_714.Aj_988(LogonID.Trim), s) Then
            mStatus = "F"c
            sError = "Unable to send User ID."
            mLogMsgs.Add(sError)
            If Verbose Then Lg(sError)

            Return (False)
        End If
        If Not ValidResponse("334 ", s) Then
            sError = "SMTP did not respond to User ID."
            mLogMsgs.Add(sError)
            If Verbose Then Lg(sError)

            Return (False)
        End If
        If Not SendCommand(Aj_714.Aj_988(Password.Trim), s, True) Then
            mStatus = "F"c
            sError = "Unable to send password."
            mLogMsgs.Add(sError)
            If Verbose Then Lg(sError)

            Return (False)
        End If
        If Not ValidResponse("235 ", s) Then
            sError = "SMTP did not respond to User ID."
            mLogMsgs.Add(sError)
            If Verbose Then Lg(sError)

            Return (False)
        End If
        Return (True)

    End Function

    ''' <summary>
    ''' Reads one reply and checks that it starts with szResp, which includes the trailing space so
    ''' that a multiline "250-" line does not count as a final "250 ".
    ''' </summary>
    Private Function ValidResponse(ByVal szResp As String, ByVal s As Socket) As Boolean
        ' Declaring the upper bound as 1536 gives 1537 bytes; one Receive may return only part of
        ' a reply.
        Dim bytz(1536) As Byte
        Dim iRecvStrSize As Integer
        Dim sRecvStr As String
        Dim sSubStr As String

        iRecvStrSize = s.Receive(bytz, bytz.Length, 0)
        ' The whole buffer is decoded and then cut to the byte count just received, which drops
        ' stale bytes from earlier reads.
        sRecvStr = Left(System.Text.Encoding.ASCII.GetChars(bytz), iRecvStrSize)

        If iRecvStrSize > 3 Then

            ' A hyphen in the fourth position marks a multiline reply, which must be read until
            ' its final line arrives.
            If Mid(sRecvStr, 4, 1) = "-" Then

                ' The final line starts with CR LF followed by the same three-digit code and a
                ' space. For example, "250-host\r\n250-SIZE\r\n250 OK\r\n" ends only when "\r\n250
                ' " appears.
                sSubStr = Chr(13) + Chr(10) + Mid(sRecvStr, 1, 3) + " "

                While InStr(sRecvStr, sSubStr) = 0
                    iRecvStrSize = s.Receive(bytz, bytz.Length, 0)
                    ' A zero-byte receive means the peer closed the connection, so the loop stops
                    ' and the partial text is checked as it stands.
                    If iRecvStrSize = 0 Then Exit While
                    sRecvStr = sRecvStr + Left(System.Text.Encoding.ASCII.GetChars(bytz), iRecvStrSize)
                End While

            End If

        End If

        If Verbose Then Lg("Received: " + FormatServerStr(sRecvStr))

        ' Only the leading Len(szResp) characters are compared, so any text after the code is
        ' ignored.
        If szResp <> Left(sRecvStr, Len(szResp)) Then
            mLogMsgs.Add("SMTP response problem. Expecting: " + szResp + ", Actual: " + Left(sRecvStr, Len(szResp)))

            If Verbose Then Lg("SMTP response problem. Expecting: " + szResp + ", Actual: " + Left(sRecvStr, Len(szResp)))

            Return (False)
        End If
        Return (True)

    End Function

    ''' <summary>
    ''' Appends CR LF, encodes the command as ASCII and sends it. When bHide is True, the text is
    ''' replaced by asterisks in both the verbose log and the error message.
    ''' </summary>
    Private Function SendCommand(ByVal szCmd As String, ByVal s As Socket, Optional ByVal bHide As Boolean = False) As Boolean
        Dim bytz() As Byte
        Dim iSendCount As Integer
        Dim e As Exception
        Dim szMsg As String

        szCmd = szCmd + Chr(13) + Chr(10)
        iSendCount = ASCIIEncoding.ASCII.GetByteCount(szCmd)
        ' The byte array is replaced by GetBytes on the next line, so the count passed to Send
        ' comes from GetByteCount, which gives the same length.
        bytz = New Byte(iSendCount) {}
        bytz = System.Text.Encoding.ASCII.GetBytes(szCmd)


        If Verbose Then Lg("Send: " + If(bHide, "********", FormatServerStr(szCmd)))

        Try
            ' A send timeout or socket error is caught here, so the caller sees False instead of
            ' an exception.
            s.Send(bytz, iSendCount, 0)

        Catch e
            '   obtain detailed reason for the failure.

            If Verbose Then
                Lg("SEND: " + e.ToString)
                Lg("SEND source: " + e.Source.ToString)
                Lg("SEND Message: " + e.Message.ToString)
            End If

            szMsg = "Error on Send. Command issued was: " + If(bHide, "********", szCmd)
            mLogMsgs.Add(szMsg)
            Return False

        End Try

        Return True

    End Function

    Private Function SendMail(ByVal szMsg As String, ByVal s As Socket) As Boolean

        ' SMHELP follows the message text after CR LF, and SendCommand then adds another CR LF, so
        ' the whole body goes out in a single send.
        szMsg = szMsg & Chr(13) & Chr(10) & SMHELP

        Return (SendCommand(szMsg, s))

    End Function

    ''' <summary>
    ''' Makes server and command text fit on one log line by turning each CR LF into the two
    ''' characters "/n". For example, "250 OK\r\n" becomes "250 OK/n".
    ''' </summary>
    Private Function FormatServerStr(ByVal szMsg As String) As String

        Dim i As Integer
        Dim strData As String

        strData = szMsg
        i = InStr(strData, vbCrLf)

        While i > 0
            ' The Mid statement overwrites two characters with two, so the string length stays the
            ' same and the search starts again from the beginning.
            Mid(strData, i, 2) = "/n"
            i = InStr(strData, vbCrLf)
        End While
        FormatServerStr = strData

    End Function

End Class
