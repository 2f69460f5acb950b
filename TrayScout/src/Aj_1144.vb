Option Explicit On 

Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Runtime.InteropServices


''' <summary>
''' Runs a step-by-step SMTP conversation with Server, reading and checking the reply code after
''' each command. Set Server, Port, LogonID, Password, ToAddress, MsgText and MaxWaitTime, then call
''' Aj_551. The outcome is left in Status, ElapsedTime and LogMsgs. When Verbose is on, every
''' exchange is also raised through the Log event.
''' </summary>
Public Class Aj_1144
    Implements Aj_533

    ' Class variables
    Public Event Log As LogEventHandler Implements Aj_533.Log

    Private mServer As String
    Private mServerIPAddr As String
    ''' <summary>
    ''' Milliseconds from just before Connect until after QUIT is sent. It is assigned only when the
    ''' test passes.
    ''' </summary>
    Private mElapsedTime As Double
    ''' <summary>
    ''' Aj_551 sets this to "P" on success and to "F" on most failures. Until a run assigns it, it
    ''' holds the default Char.
    ''' </summary>
    Private mStatus As Char
    ''' <summary>
    ''' Created once per instance and only appended to in this class, so messages from repeated runs
    ''' accumulate.
    ''' </summary>
    Private mLogMsgs As New ArrayList
    Private mrData As String
    Private mLogIdx As Int16
    ''' <summary>
    ''' In milliseconds. Zero makes Aj_551 fall back to g.DefTimeOut.
    ''' </summary>
    Private mMaxWaitTime As Integer
    Private mAttempts As Integer
    Private mVerbose As Boolean

#Region "Fields"      ' Public accessible variables

    ''' <summary>
    ''' Zero means port 25. Aj_551 writes 25 back into this field, so later runs see 25 as if it had
    ''' been set.
    ''' </summary>
    Public Port As Integer
    ''' <summary>
    ''' Must not be Nothing, because Aj_551 trims it. Empty or blank selects the plain HELO
    ''' greeting; anything else selects the AUTH LOGIN sequence.
    ''' </summary>
    Public LogonID As String
    Public Password As String
    ''' <summary>
    ''' Taken from g.emAddr when the object is constructed, and private, so every test from this
    ''' instance uses that sender.
    ''' </summary>
    Private FromAddress As String = g.emAddr
    ''' <summary>
    ''' When left empty, only the greeting and logon are tested and no message is sent.
    ''' </summary>
    Public ToAddress As String = ""
    Public MsgText As String = ""

    ' Thread sequence is an ID usedd for debug and for locking shared resources
    Private ThreadSeq As Int16
    Private e As Aj_838

#End Region


    ''' <summary>
    ''' The thread sequence ID is only stored. Verbose starts off, so no Log events are raised
    ''' unless a caller turns it on.
    ''' </summary>
    Public Sub New(ByVal sThreadID As Int16)
        MyBase.New()

        ' Save passed thread sequence ID.
        ThreadSeq = sThreadID

        ' Initialize object
        mLogIdx = 0
        Verbose = False
    End Sub

#Region "Properties"

    Public Property Server() As String Implements Aj_533.Server
        Get
            Return mServer
        End Get
        Set(ByVal Value As String)
            mServer = Value
        End Set
    End Property

    Public Property ServerIPAddr() As String Implements Aj_533.ServerIPAddr
        Get
            Return mServerIPAddr
        End Get
        Set(ByVal Value As String)
            mServerIPAddr = Value
        End Set
    End Property

    ' Gets the elapsed time for this test case
    Public ReadOnly Property ElapsedTime() As Double Implements Aj_533.ElapsedTime
        Get
            Return mElapsedTime
        End Get
    End Property

    ' Return Test Status (P=Pass, F=Fail, I=Incomplete, A=aborted, K=Killed)
    Public ReadOnly Property Status() As Char Implements Aj_533.Status
        Get
            Return mStatus
        End Get
    End Property

    ' Gets the log messages added from Test Case Event
    Public ReadOnly Property LogMsgs() As ArrayList Implements Aj_533.LogMsgs
        Get
            ' Returns the internal list itself, so callers see later additions and any change they
            ' make affects it.
            Return mLogMsgs
        End Get
    End Property

    Public ReadOnly Property rData() As String Implements Aj_533.rData
        Get
            Return mrData
        End Get
    End Property

    ' Gets or sets maximum wait time
    Public Property MaxWaitTime() As Integer Implements Aj_533.MaxWaitTime
        Get
            Return mMaxWaitTime
        End Get
        Set(ByVal Value As Integer)
            mMaxWaitTime = Value
        End Set
    End Property

    ' Gets or sets attempts
    Public Property Attempts() As Integer Implements Aj_533.Attempts
        Get
            Return mAttempts
        End Get
        Set(ByVal Value As Integer)
            mAttempts = Value
        End Set
    End Property

    ' Gets or sets verbose 
    Public Property Verbose() As Boolean
        Get
            Return mVerbose
        End Get
        Set(ByVal Value As Boolean)
            mVerbose = Value
        End Set
    End Property

#End Region

#Region "Test Case Methods"

    ' This method is used by the test case to log messages
    ' If Logging is enabled, this event calls a form level method to write the
    ' log to a file or database
    Protected Overridable Sub OnLog(ByVal e As Aj_838)
        ' Handlers attached to Log run synchronously on the thread that called Aj_551 and receive
        ' this object as sender.
        RaiseEvent Log(Me, e)
    End Sub

    ''' <summary>
    ''' Interface calls are routed through the overridable OnLog, so a subclass override also sees
    ''' them.
    ''' </summary>
    Private Sub Aj_533_OnLog(ByVal e As Aj_838) Implements Aj_533.OnLog
        Me.OnLog(e)
    End Sub

    ' This is a helper function for quickly logging messages
    Private Function Lg(ByVal szMsg As String) As Boolean Implements Aj_533.Lg
        ' Never assigns a return value, so it always returns False; callers ignore the result.
        Dim e As Aj_838 = New Aj_838(szMsg)
        OnLog(e)
        e = Nothing
    End Function

#End Region

#Region "Test Case Logic"

    ''' <summary>
    ''' The steps run in this order: resolve the name; connect and expect 220; greet with HELO or
    ''' log on; run MAIL FROM, RCPT TO and DATA when ToAddress is set; send QUIT; then record the
    ''' time and the pass. Returns True only when mStatus ends as "P"; every other path reaches the
    ''' end of the function and returns False.
    ''' </summary>
    Public Function Aj_551() As Boolean Implements Aj_533.Aj_551

        If Verbose Then
            Lg("Intializing Test Case")
        End If

        ' Look up the server
        Dim hServerEntry As IPHostEntry
        Try
            ' A lookup failure marks the test failed and jumps straight to the end, before any
            ' socket exists.
            hServerEntry = Dns.Resolve(Server)
        Catch ex As Exception
            mStatus = "F"
            mLogMsgs.Add("TEST FAILED")
            mLogMsgs.Add(ex.Message.ToString())
            If Verbose Then
                Lg("TEST FAILED")
                Lg(ex.Message.ToString())
            End If
            GoTo skip
        End Try

        ' If we get here, lookup succeeded
        If Verbose Then
            Lg("IP Address: " & hServerEntry.AddressList(0).ToString())
        End If

        ' Determine how long to wait before giving up on a lookup attempt
        ' Note that NT 4.0 ignores any attempts to change timeout, so 
        ' the value set here will be ignored.
        Dim iMilliSecTimeOut As Integer
        ' For example, MaxWaitTime 0 with g.DefTimeOut 5000 gives 5000 ms for each send and
        ' receive, while MaxWaitTime 8000 gives 8000 ms.
        If MaxWaitTime = 0 Then
            ' Revised to use common parameters set in admin
            iMilliSecTimeOut = g.DefTimeOut
            If Verbose Then
                Lg("MaxWaitTime not defined. Default to Global Parameter: " & CStr(iMilliSecTimeOut) & " milliseconds")
            End If
        Else
            iMilliSecTimeOut = MaxWaitTime
            If Verbose Then
                Lg("Using Max WaitTime: " & CStr(iMilliSecTimeOut) & " milliseconds")
            End If
        End If

        ' Determine which port to use
        If Port = 0 Then
            ' If port not specified, use the IANA defined service port for SMTP
            Port = 25
            If Verbose Then
                Lg("SMTP Port not specified. Default = 25 will be used.")
            End If
        Else
            If Verbose Then
                Lg("Using Port: " & CStr(Port))
            End If
        End If

        ' Define the end point of the server
        Dim hServer As New IPEndPoint(hServerEntry.AddressList(0), Port)

        ' Open a Socket
        Dim s As New System.Net.Sockets.Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp)

        ' Set the Time Out timeout period
        s.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReceiveTimeout, iMilliSecTimeOut)
        s.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.SendTimeout, iMilliSecTimeOut)

        ' Remember that in NT 4.0 This socket option gets ignored. 

        Try

            ' start connection
            If Verbose Then
                Lg("Trying to connect to SMTP server")
            End If
            ' DateAndTime.Timer is seconds since midnight with a fractional part. Starting it
            ' before Connect puts the connection time into the result.
            Dim tmrStart As Double = DateAndTime.Timer
            s.Connect(hServer)

            ' After connect, we should receive a confirmation of connection
            ' (assuming that the server supports SMTP command interface)
            ' Expect 220 <ServerName> Microsoft ESMTP MAIL Service
            If Not ValidResponse("220", s) Then
                ' Leaving the Try by GoTo still runs the Finally below, so the socket is closed on
                ' every exit.
                mStatus = "F"
                mLogMsgs.Add("Server failed to respond properly")
                If Verbose Then
                    Lg("Server failed to respond properly")
                End If
                GoTo skip
            End If

            ' If we get here, SMTP server is operational.
            ' Log on to the mail server if a logon ID is given, otherwise use the standard greeting
            If Trim(LogonID) = "" Then
                ' A Return from inside the Try also runs the Finally. The reason for the failure
                ' is already in mLogMsgs.
                If Not StdSMTP(s) Then Return False
            Else
                If Not AuthSMTP(s) Then Return False
            End If

            ' Skip all this if there is no recipient
            If Trim(ToAddress) <> "" Then ' Send a test email

                ' Change email from
                If Not SendCommand("MAIL FROM: <" & FromAddress & ">", s) Then
                    mStatus = "F"
                    GoTo skip
                End If

                ' The replies to MAIL FROM and RCPT TO must start with 250.
                If Not ValidResponse("250", s) Then
                    mStatus = "F"
                    mLogMsgs.Add("Server failed to respond with Mail From command")
                    If Verbose Then
                        Lg("Server failed to respond with Mail From command")
                    End If
                    GoTo skip
                End If

                If Not SendCommand("RCPT TO: <" & ToAddress & ">", s) Then
                    mStatus = "F"
                    GoTo skip
                End If

                If Not ValidResponse("250", s) Then
                    mStatus = "F"
                    mLogMsgs.Add("Server failed to respond with destination mailbox command")
                    If Verbose Then
                        Lg("Server failed to respond with destination mailbox command")
                    End If
                    GoTo skip
                End If

                If Not SendCommand("DATA", s) Then
                    mStatus = "F"
                    GoTo skip
                End If

                If Not ValidResponse("354", s) Then
                    mStatus = "F"
                    mLogMsgs.Add("Server failed to accept start of data command")
                    If Verbose Then
                        Lg("Server failed to accept start of data command")
                    End If
                    GoTo skip
                End If

                ' Build the message header and body
                Dim vtext As String = "Date: " & Format(Now, "ddd, d MMM yyyy HH:mm:ss") & vbCrLf & _
                  "From: " & FromAddress & vbCrLf & _
                  "To: " & ToAddress & vbCrLf & _
                  "Subject: SMTP test message sent " & Now & vbCrLf & vbCrLf & MsgText

                ' Send test email 
                If Not SendMain(vtext, s) Then
                    ' SendMain ends the body with CRLF, a line holding only a dot, and
                    ' SendCommand's own CRLF. This tells the server the message data is complete,
                    ' after which it sends its 250.
                    mStatus = "F"
                    GoTo skip
                End If

                ' Return a response
                If Not ValidResponse("250", s) Then
                    mStatus = "F"
                    mLogMsgs.Add("Server failed to accept message body")
                    If Verbose Then
                        Lg("Server failed to accept message body")
                    End If
                    GoTo skip
                End If

            End If

            ' The reply to QUIT is never read. A failed send only adds a line to mLogMsgs, and the
            ' test still passes.
            SendCommand("QUIT", s)

            ' ElapsedTime is (stop - start) x 1000, so 100.25 s and 100.40 s give 150 ms. Timer
            ' restarts at midnight, so a run that crosses it would come out negative, and Math.Max
            ' clamps that to 0.
            Dim tmrStop As Double = DateAndTime.Timer

            ' At this point we got through SMTP protocol handshake and were able to send a message
            mElapsedTime = System.Math.Max(((tmrStop * 1000) - (tmrStart * 1000)), 0)
            mStatus = "P"
            mLogMsgs.Add("Test Passed")
            If Verbose Then
                Lg("SMTP success in " & CStr(CLng(mElapsedTime)) & " milliseconds")
            End If

        Catch ex As Exception
            ' Socket exceptions fail the test with the exception text. These include a refused
            ' connection and a receive timeout inside ValidResponse.
            mStatus = "F"
            mLogMsgs.Add(ex.Message.ToString())
            If Verbose Then
                Lg("SMTP Failure")
            End If
        Finally

            ' Shutdown can throw when the socket never connected. That error is ignored, and Close
            ' runs either way.
            Try
                s.Shutdown(SocketShutdown.Both)
                s.Close()
            Catch ex2 As Exception
            Finally
                s.Close()
            End Try
        End Try

skip:

        ' Any other status reaches the end of the function, which returns the default False.
        If mStatus = "P" Then
            Return True
        End If

    End Function

    ''' <summary>
    ''' HELO with the local host name gets CRLF added in SendCommand. A 250 reply is required.
    ''' </summary>
    Private Function StdSMTP(ByVal s As Sockets.Socket) As Boolean

        If Not SendCommand("HELO " & Dns.GetHostName(), s) Then
            mStatus = "F"
            mLogMsgs.Add("Server failed to accept standard SMTP command")
            If Verbose Then
                Lg("Server failed to accept standard SMTP command")
            End If
            Return False
        End If

        If Not ValidResponse("250", s) Then ' Error
            mStatus = "F"
            mLogMsgs.Add("Server failed to acknowledge standard command")
            If Verbose Then
                Lg("Server failed to acknowledge standard command")
            End If
            Return False
        End If                                     ' No error

        Return True

    End Function

    ''' <summary>
    ''' The expected codes, in order, are 250 after EHLO, 334 after AUTH LOGIN, 334 after the user
    ''' name and 235 after the password. The user name and password are trimmed and passed through
    ''' Aj_460. The password is sent with bHide, so it never appears in the logs.
    ''' </summary>
    Private Function AuthSMTP(ByVal s As Sockets.Socket) As Boolean

        Dim error_msg As String
        If Not SendCommand("EHLO " & Dns.GetHostName(), s) Then
            mStatus = "F"
            error_msg = "server failed to accept LOGON command (HELO)"
            mLogMsgs.Add(error_msg)
            If Verbose Then
                Lg(error_msg)
            End If
            Return False
        End If

        If Not ValidResponse("250", s) Then ' Error
            mStatus = "F"
            error_msg = "Server failed to acknowledge standard command"
            mLogMsgs.Add(error_msg)
            If Verbose Then
                Lg(error_msg)
            End If
            Return False
        End If

        ' Request the LOGIN authentication mechanism after the greeting
        If Not SendCommand("AUTH LOGIN", s) Then
            mStatus = "F"
            error_msg = "server failed to accept authentication string"
            mLogMsgs.Add(error_msg)
            If Verbose Then
                Lg(error_msg)
            End If
            Return False
        End If

        If Not ValidResponse("334", s) Then ' Error
            mStatus = "F"
            error_msg = "Server failed to acknowledge standard command"
            mLogMsgs.Add(error_msg)
            If Verbose Then
                Lg(error_msg)
            End If
            Return False
        End If                                     ' No error

        ' Send user
        If Not SendCommand(Aj_460(LogonID.Trim()), s) Then
            mStatus = "F"
            error_msg = "server failed to accept LOGON id command"
            mLogMsgs.Add(error_msg)
            If Verbose Then
                Lg(error_msg)
            End If
            Return False
        End If

        If Not ValidResponse("334", s) Then ' Error
            mStatus = "F"
            error_msg = "server failed to respond with LOGON ID. Check logon id to be used in sending email."
            mLogMsgs.Add(error_msg)
            If Verbose Then
                Lg(error_msg)
            End If
            Return False
        End If                                  ' No error

        ' Send password
        If Not SendCommand(Aj_460(Password.Trim()), s, True) Then
            mStatus = "F"
            error_msg = "Server failed to accept PASSWORD command"
            mLogMsgs.Add(error_msg)
            If Verbose Then
                Lg(error_msg)
            End If
            Return False
        End If

        If Not ValidResponse("235", s) Then
            mStatus = "F"
            error_msg = "server failed to respond with LOGON ID. Check logon id to be used in sending email."
            mLogMsgs.Add(error_msg)
            If Verbose Then
                Lg(error_msg)
            End If
            Return False
        End If                                     ' No error

        Return True

    End Function

    ''' <summary>
    ''' Reads one block of up to 1537 bytes. A reply whose fourth character is "-" is multi-line, so
    ''' reading continues until CRLF, the same three-digit code and a space appear; for "250-a" CRLF
    ''' "250 OK" CRLF the search text is CRLF "250 ". Exceptions from Receive, including timeouts,
    ''' pass to the caller.
    ''' </summary>
    Private Function ValidResponse(ByVal szResp As String, ByVal s As Sockets.Socket) As Boolean
        Dim Buffer() As Byte
        Dim cBytes As Integer
        Dim szTemp As String

        ReDim Buffer(1536)
        cBytes = s.Receive(Buffer, Buffer.Length, Sockets.SocketFlags.None)

        ' If the last line in a multiline response is given it ends with a space not continued flag
        szTemp = Left$(System.Text.Encoding.ASCII.GetChars(Buffer), cBytes)

        ' Check for continued characters
        If cBytes > 3 Then
            If Mid$(szTemp, 4, 1) = "-" Then ' This is a continued line
                Dim szCont As Object = vbCrLf & Mid$(szTemp, 1, 3) & " "
                Do While CType(InStr(szTemp, szCont), Integer) = 0
                    ' If the position is 0, then the szCont string is not in the szTemp string.
                    ' We will continue reading from the buffer until the search return > 0
                    cBytes = s.Receive(Buffer, Buffer.Length, Sockets.SocketFlags.None)
                    If cBytes = 0 Then Exit Do
                    szTemp = szTemp & Left$(System.Text.Encoding.ASCII.GetChars(Buffer), cBytes)
                Loop
            End If
        End If

        Dim szMsg As String
        If Verbose Then
            szMsg = "<-- " & ConvEOL(szTemp)
            Lg(szMsg)
        End If

        ' Only the first Len(szResp) characters are compared, which is the first line's code. When
        ' expecting "250", "250 OK" passes, while "550 denied" logs "Expected 250 but got: 550".
        ' Zero bytes leave szTemp empty, which also fails.
        If szResp <> Left$(szTemp, Len(szResp)) Then      ' Error
            szMsg = "Unexpected server response. Expected " & szResp & " but got: " & Left$(szTemp, Len(szResp))
            mLogMsgs.Add(szMsg)
            If Verbose Then
                Lg(szMsg)
            End If
            Return False
        End If                              ' No Error

        Return True
    End Function

    ''' <summary>
    ''' Appends CRLF and ASCII-encodes the text, so non-ASCII characters go out as "?". Send errors
    ''' are logged and turned into False rather than thrown. No reply is read here.
    ''' </summary>
    Private Function SendCommand(ByVal szCmd As String, ByVal s As Sockets.Socket, Optional ByVal bHide As Boolean = False) As Boolean
        Dim Buffer() As Byte
        Dim cBytes As Integer

        ' Message complete it - New line and clear end of message
        szCmd = szCmd & vbCrLf

        ' Send command (encoding to avoid unicode chars)
        cBytes = System.Text.Encoding.ASCII.GetByteCount(szCmd)
        ReDim Buffer(cBytes)
        Buffer = System.Text.Encoding.ASCII.GetBytes(CStr(szCmd))
        If Verbose Then
            If bHide Then
                Lg("--> ********")
            Else
                Lg("--> " & ConvEOL(szCmd))
            End If
        End If

        Try
            s.Send(Buffer, cBytes, Sockets.SocketFlags.None)
        Catch ex As Exception
            If Verbose Then
                Lg("ERROR: " & ex.ToString())
                Lg("Source: " & ex.Source.ToString())
                Lg("Message: " & ex.Message.ToString())
            End If
            ' With bHide set, the command text is masked in mLogMsgs as well as in the verbose
            ' log.
            If bHide Then
                mLogMsgs.Add("Error while sending ********")
            Else
                mLogMsgs.Add("Error while sending " & szCmd)
            End If
            Return False
        End Try

        Return True

    End Function

    ''' <summary>
    ''' For body "Hi", the bytes sent are "Hi" CRLF "." CRLF.
    ''' </summary>
    Private Function SendMain(ByVal szMsg As String, ByVal s As Sockets.Socket) As Boolean

        szMsg = Replace(szMsg, vbLf & ".", vbLf & "..")
        szMsg = szMsg & vbCrLf & "."
        Return SendCommand(szMsg, s)

    End Function

    ' Helper function to prevent double CR on plain strings
    Private Function ConvEOL(ByVal szMsg As String) As String
        Dim intPos As Integer
        Dim szBuff As String

        ' The Mid statement overwrites only as many characters as vbLf has, so each CR becomes LF
        ' and the length stays the same: "A" CRLF "B" becomes "A", LF, LF, "B". The loop stops
        ' when no CRLF remains.
        szBuff = szMsg
        intPos = InStr(szBuff, vbCrLf)
        Do While intPos > 0
            Mid(szBuff, intPos, 2) = vbLf
            intPos = InStr(szBuff, vbCrLf)
        Loop

        Return szBuff
    End Function

#End Region

End Class
