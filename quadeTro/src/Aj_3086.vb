Option Strict Off
Option Explicit On 
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
''' <summary>
''' Runs one mail-server check through Aj_1335. It resolves Server, opens a TCP socket to the first
''' address on Port with send and receive timeouts, and reads the opening banner. It then greets the
''' server either plainly (StdSMTP) or with a login (AuthSMTP), depending on LogonID. If ToAddress
''' is set, it walks the sender, recipient and data exchange and sends a short dated message through
''' SendMail before quitting. All commands go through SendCommand and all replies through
''' ValidResponse; both share the socket and write to mLogMsgs and, when Verbose, to the Log event
''' via Lg. The outcome is left in Status, ElapsedTime and LogMsgs for the caller.
''' </summary>
Public Class Aj_3086
        Implements IServerQuery

    ''' <summary>
    ''' Raised for every message passed to Lg. Handlers receive this instance as sender and the
    ''' Aj_1618 that wraps the text.
    ''' </summary>
    Public Event Log As LogEventHandler Implements IServerQuery.Log

    Private mServer As String
    Private mServerIPAddr As String
    Private mElapsedTime As Double
    ''' <summary>
    ''' Holds 'P' after a completed run and 'F' after most failures. Aj_1335 does not reset it at
    ''' the start, and it derives its return value from this field at ExitTheTest.
    ''' </summary>
    Private mStatus As Char
    ''' <summary>
    ''' Messages from every run are appended and never cleared in this class, so the list grows
    ''' across repeated calls to Aj_1335. LogMsgs hands out this same list.
    ''' </summary>
    Private mLogMsgs As New ArrayList
    Private mrData As String
    Private mLogIdx As Short
    ''' <summary>
    ''' Milliseconds for the socket send and receive timeouts. Zero makes Aj_1335 use
    ''' Aj_714.g.DefTimeOut for that run without changing this field.
    ''' </summary>
    Private mMaxWaitTime As Integer
    Private mAttempts As Integer
    Private mVerbose As Boolean
    Private ThreadSeq As Short
    Private e As Aj_1618
    ''' <summary>
    ''' Aj_1335 replaces zero with 25 and keeps the change, so later runs log it as an explicitly
    ''' chosen port.
    ''' </summary>
    Public Port As Integer
    ''' <summary>
    ''' Its trimmed value, compared with the aj_46 lookup, decides whether Aj_1335 uses StdSMTP or
    ''' AuthSMTP.
    ''' </summary>
    Public LogonID As String
    Public Password As String
    Private FromAddress As String = RegTools.g.emAddr
    ''' <summary>
    ''' When its trimmed value differs from the aj_46 lookup, Aj_1335 also sends a test message to
    ''' this address. Otherwise the run ends after the greeting or login.
    ''' </summary>
    Public ToAddress As String = aj_44.aj_227("aj_46")
    Public MsgText As String = aj_44.aj_227("aj_46")

    ''' <summary>
    ''' Stores the caller's thread sequence number and starts with verbose logging off. Server, Port
    ''' and the other settings are assigned afterwards through the public members.
    ''' </summary>
    Public Sub New(ByVal sThreadID As Short)
        ThreadSeq = sThreadID
        mLogIdx = 0
        Verbose = False
    End Sub

    Public Property Server() As String Implements IServerQuery.Server
        Get
            Server = mServer
        End Get
        Set(ByVal Value As String)
            mServer = Value
        End Set
    End Property

    Public Property ServerIPAddr() As String Implements IServerQuery.ServerIPAddr
        Get
            ServerIPAddr = mServerIPAddr
        End Get
        Set(ByVal Value As String)
            mServerIPAddr = Value
        End Set
    End Property

    Public ReadOnly Property ElapsedTime() As Double Implements IServerQuery.ElapsedTime
        Get
            ElapsedTime = mElapsedTime
        End Get
    End Property

    Public ReadOnly Property Status() As Char Implements IServerQuery.Status
        Get
            Status = mStatus
        End Get
    End Property

    Public ReadOnly Property LogMsgs() As ArrayList Implements IServerQuery.LogMsgs
        Get
            LogMsgs = mLogMsgs
        End Get
    End Property

    Public ReadOnly Property rData() As String Implements IServerQuery.rData
        Get
            rData = mrData
        End Get
    End Property

    Public Property MaxWaitTime() As Integer Implements IServerQuery.MaxWaitTime
        Get
            MaxWaitTime = mMaxWaitTime
        End Get
        Set(ByVal Value As Integer)
            mMaxWaitTime = Value
        End Set
    End Property

    Public Property Attempts() As Integer Implements IServerQuery.Attempts
        Get
            Attempts = mAttempts
        End Get
        Set(ByVal Value As Integer)
            mAttempts = Value
        End Set
    End Property

    Public Property Verbose() As Boolean Implements IServerQuery.Verbose
        Get
            Verbose = mVerbose
        End Get
        Set(ByVal Value As Boolean)
            mVerbose = Value
        End Set
    End Property

    ''' <summary>
    ''' Derived classes can override this to intercept log events; calling the base version still
    ''' raises Log.
    ''' </summary>
    Protected Overridable Sub OnLog(ByVal e As Aj_1618)
        RaiseEvent Log(Me, e)
    End Sub

    ''' <summary>
    ''' Routes the interface's OnLog through the overridable OnLog, so overrides see
    ''' interface-raised events as well.
    ''' </summary>
    Private Sub Aj_1106_OnLog(ByVal e As Aj_1618) Implements IServerQuery.OnLog
        Me.OnLog(e)
    End Sub

    ''' <summary>
    ''' Wraps the text in a new Aj_1618 and raises it through OnLog. Callers check Verbose
    ''' themselves before calling.
    ''' </summary>
    Private Function Lg(ByVal szMsg As String) As Boolean Implements IServerQuery.Lg
        Dim e As Aj_1618

        e = New Aj_1618(szMsg)
        Me.OnLog(e)
        e = Nothing
    End Function

    ''' <summary>
    ''' Runs the whole check once and returns True only when mStatus is 'P' at ExitTheTest. The
    ''' early Return False paths after the greeting helpers still pass through the Finally block
    ''' that closes the socket.
    ''' </summary>
    Public Function Aj_1335() As Boolean Implements IServerQuery.Execute
        If Verbose Then
            Lg(aj_44.aj_227("aj_3090")) 'Beginning Test.
        End If

        Dim ipEP As IPEndPoint
        Dim ipHE As IPHostEntry
        Dim lMaxWaitTime As Integer
        Dim sckTestSocket As Socket
        Dim strRspn As String
        Dim StartTime As Double
        Dim EndTime As Double
        Dim ex As Exception

        Try
            ' A failed lookup ends the run before any socket exists. Exit Function then returns
            ' False, because the function value was never assigned.
            ipHE = Dns.Resolve(Server)
        Catch ex
            mStatus = "F"
            mLogMsgs.Add(aj_44.aj_227("aj_1338")) 'Could not establish TCP connection
            mLogMsgs.Add(ex.Message.ToString) 'ex.ToString
            If Verbose Then Lg(aj_44.aj_227("aj_1339")) 'Could not establish TCP connection to server
            If Verbose Then Lg(ex.Message.ToString)
            Exit Function
        End Try

        If Verbose Then Lg(aj_44.aj_227("aj_1340") & ipHE.AddressList(0).ToString) 'Using IP = 

        ' For example, a MaxWaitTime of 5000 gives both socket timeouts 5000 ms. A silent server
        ' then makes Receive throw after five seconds, and the outer Catch marks the run 'F'.
        If mMaxWaitTime = 0 Then
            lMaxWaitTime = RegTools.g.DefTimeOut
            If Verbose Then Lg(aj_44.aj_227("aj_1343") & lMaxWaitTime & aj_44.aj_227("aj_1344")) '"Using default Timeout of  " & lMaxWaitTime & " ms."
        Else
            lMaxWaitTime = mMaxWaitTime
            If Verbose Then Lg(aj_44.aj_227("aj_1345") & lMaxWaitTime & aj_44.aj_227("aj_1344")) 'Using Timeout of 
        End If

        If Port = 0 Then
            Port = 25
            If Verbose Then Lg(aj_44.aj_227("aj_3091")) 'Using Default Port = 25
        Else
            If Verbose Then Lg(aj_44.aj_227("aj_1347") & Port) 'Using Port = 
        End If

        ' Only the first resolved address is tried; any other entries in AddressList are ignored.
        ipEP = New IPEndPoint(ipHE.AddressList(0), Port)

        sckTestSocket = New Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp)
        sckTestSocket.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReceiveTimeout, lMaxWaitTime)
        sckTestSocket.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.SendTimeout, lMaxWaitTime)

        Try
            If Verbose Then Lg(aj_44.aj_227("aj_1348")) 'Connecting...
            ' Timing starts before Connect. ElapsedTime therefore covers connecting, the banner,
            ' the greeting or login, the optional message and the quit command.
            StartTime = Microsoft.VisualBasic.DateAndTime.Timer

            sckTestSocket.Connect(ipEP)

            ' The server's banner must begin with the aj_1349 lookup before any command is sent.
            If Not ValidResponse(aj_44.aj_227("aj_1349"), sckTestSocket) Then '220
                mStatus = "F"
                mLogMsgs.Add(aj_44.aj_227("aj_1350")) 'No Valid response from Server
                If Verbose Then Lg(aj_44.aj_227("aj_1350")) 'No Valid response from Server
                GoTo ExitTheTest
            End If

            If Trim(LogonID) = aj_44.aj_227("aj_46") Then
                If Not StdSMTP(sckTestSocket) Then
                    'just return the status to indicate failure.
                    mStatus = "F"
                    Return False
                End If
            Else
                If Not AuthSMTP(sckTestSocket) Then
                    'just return the status to indicate failure.
                    mStatus = "F"
                    Return False
                End If
            End If

            ' The message exchange runs strictly in order. Each command's reply is read before the
            ' next command, and any mismatch jumps to ExitTheTest through the Finally block.
            If Trim(ToAddress) <> aj_44.aj_227("aj_46") Then
                'now send sub test data
                If Not SendCommand(aj_44.aj_227("aj_3093") & FromAddress, sckTestSocket) Then 'MAIL FROM: 
                    mStatus = "F"
                    GoTo ExitTheTest
                End If

                If Not ValidResponse(aj_44.aj_227("aj_2420"), sckTestSocket) Then '250 Message Ok
                    mStatus = "F"
                    mLogMsgs.Add(aj_44.aj_227("aj_3094")) 'MailFrom formatting error.
                    If Verbose Then Lg(aj_44.aj_227("aj_3094")) 'MailFrom formatting error.
                    GoTo ExitTheTest
                End If

                If Not SendCommand(aj_44.aj_227("aj_3095") & ToAddress, sckTestSocket) Then ''RCPT TO: 
                    mStatus = "F"
                    GoTo ExitTheTest
                End If

                If Not ValidResponse(aj_44.aj_227("aj_2420"), sckTestSocket) Then '250 Message Ok
                    mStatus = "F"
                    mLogMsgs.Add(aj_44.aj_227("aj_3096")) 'Rcpt To formatting error.
                    If Verbose Then Lg(aj_44.aj_227("aj_3096")) 'Rcpt To formatting error.
                    GoTo ExitTheTest
                End If

                If Not SendCommand(aj_44.aj_227("aj_2410"), sckTestSocket) Then 'DATA
                    mStatus = "F"
                    GoTo ExitTheTest
                End If

                If Not ValidResponse(aj_44.aj_227("aj_3097"), sckTestSocket) Then '354 Start mail input; end with <CRLF>.<CRLF>
                    mStatus = "F"
                    mLogMsgs.Add(aj_44.aj_227("aj_3098")) 'After Data command, we got invalid response.
                    If Verbose Then Lg(aj_44.aj_227("aj_3098")) 'After Data command, we got invalid response.
                    GoTo ExitTheTest
                End If

                ' Builds the header lines from lookups, the current time formatted with aj_3099
                ' and both addresses, each line ended by CRLF. A blank line then separates the
                ' headers from MsgText.
                strRspn = aj_44.aj_227("aj_2411") & Format(Now, aj_44.aj_227("aj_3099")) & vbCrLf & aj_44.aj_227("aj_2412") & FromAddress & vbCrLf & aj_44.aj_227("aj_2413") & ToAddress & vbCrLf & aj_44.aj_227("aj_3100") & Now 'Date & vbCrLf & From & vbCrLf & To & VbCrLf & Subject
                strRspn = strRspn & vbCrLf & vbCrLf & MsgText
                If Not SendMail(strRspn, sckTestSocket) Then 'msg body.
                    mStatus = "F"
                    GoTo ExitTheTest
                End If

                If Not ValidResponse(aj_44.aj_227("aj_2420"), sckTestSocket) Then '250 Message Ok
                    mStatus = "F"
                    mLogMsgs.Add(aj_44.aj_227("aj_3101")) 'Error in sending mail.
                    If Verbose Then Lg(aj_44.aj_227("aj_3101")) 'Error in sending mail.
                    GoTo ExitTheTest
                End If
            End If

            'Disconnect, Bye-Bye 
            SendCommand(aj_44.aj_227("aj_1357"), sckTestSocket)

            ' Timer counts seconds since midnight, so the difference is scaled to milliseconds. A
            ' start of 36000.5 and an end of 36000.75 give 250 ms. A run that crosses midnight
            ' yields a negative difference, which Math.Max clamps to 0.
            EndTime = Microsoft.VisualBasic.DateAndTime.Timer
            mElapsedTime = Math.Max(EndTime * 1000 - StartTime * 1000, 0)

            ' Reached only when every checked reply matched. The result of the quit command is not
            ' checked.
            mStatus = "P"
            mLogMsgs.Add("Test Passed")

            If Verbose Then Lg(aj_44.aj_227("aj_1358") & CLng(mElapsedTime) & aj_44.aj_227("aj_1344")) ' Test Successful (TN3270) Time: """

        Catch ex
            ' Socket errors land here, including Receive or Send timeouts thrown inside
            ' ValidResponse. The exception message is logged, and the run fails.
            mStatus = "F"
            mLogMsgs.Add(ex.Message.ToString) 'ex.ToString

            If Verbose Then Lg(aj_44.aj_227("aj_3102")) 'Catch (Exit Try)
        Finally
            ' Shutdown can throw on a socket that never connected, so it is wrapped, and the inner
            ' Finally calls Close regardless.
            Try
                'Gracefully close, clean up connection
                sckTestSocket.Shutdown(SocketShutdown.Both)
                sckTestSocket.Close()
            Catch
            Finally
                sckTestSocket.Close()
            End Try
        End Try

' Reached by falling out of the Try or by the GoTo jumps above; the jumps run the Finally block
' first.
ExitTheTest:
        If mStatus = "P" Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Sends the plain greeting command and expects a reply beginning with the aj_2420 lookup. A
    ''' failed send or a mismatch returns False, and Aj_1335 passes that on.
    ''' </summary>
    Private Function StdSMTP(ByVal s As Socket) As Boolean
        If Not SendCommand(aj_44.aj_227("aj_3103"), s) Then 'HELO 127.0.0.1
            mStatus = "F"
            mLogMsgs.Add(aj_44.aj_227("aj_3104")) 'Helo failed.
            If Verbose Then Lg(aj_44.aj_227("aj_3104")) 'Helo failed.
            Return False
        End If

        If Not ValidResponse(aj_44.aj_227("aj_2420"), s) Then
            mLogMsgs.Add(aj_44.aj_227("aj_3105")) 'No Valid response from Server
            If Verbose Then Lg(aj_44.aj_227("aj_3105")) 'No Valid response from Server
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Logs in as a fixed chain of command and reply pairs. The extended greeting expects aj_2420,
    ''' and the login command expects aj_3109. LogonID and then Password are each passed through
    ''' Aj_714.Aj_1000 and sent, expecting aj_3109 and finally aj_3113. The first send failure or
    ''' mismatch stops the chain with False. Each reply is read straight after its command, so the
    ''' order must follow the server's prompts.
    ''' </summary>
    Private Function AuthSMTP(ByVal s As Socket) As Boolean

        Dim strMsgText As String

        If Not SendCommand(aj_44.aj_227("aj_3106"), s) Then 'EHLO 127.0.0.1
            mStatus = "F"
            strMsgText = aj_44.aj_227("aj_3107") 'EHlo failed.
            mLogMsgs.Add(strMsgText)
            If Verbose Then Lg(strMsgText)
            Return False
        End If

        If Not ValidResponse(aj_44.aj_227("aj_2420"), s) Then
            strMsgText = aj_44.aj_227("aj_3105") 'No valid response from server.
            mLogMsgs.Add(strMsgText)
            If Verbose Then Lg(strMsgText)
            Return False
        End If

        If Not SendCommand(aj_44.aj_227("aj_2406"), s) Then 'AUTH LOGIN
            mStatus = "F"
            strMsgText = aj_44.aj_227("aj_3108") 'Login command failed.
            mLogMsgs.Add(strMsgText)
            If Verbose Then Lg(strMsgText)
            Return False
        End If

        If Not ValidResponse(aj_44.aj_227("aj_3109"), s) Then 'Valid response = 334
            strMsgText = aj_44.aj_227("aj_3105") 'No valid response from server.
            mLogMsgs.Add(strMsgText)
            If Verbose Then Lg(strMsgText)
            Return False
        End If

        If Not SendCommand(RegTools.Base64Encode(LogonID.Trim()), s) Then
            mStatus = "F"
            strMsgText = aj_44.aj_227("aj_3110") 'Logon ID transmission failed.
            mLogMsgs.Add(strMsgText)
            If Verbose Then Lg(strMsgText)
            Return False
        End If

        If Not ValidResponse(aj_44.aj_227("aj_3109"), s) Then 'Valid response = 334
            strMsgText = aj_44.aj_227("aj_3111") 'No valid response from server for Logon ID.
            mLogMsgs.Add(strMsgText)
            If Verbose Then Lg(strMsgText)
            Return False
        End If

        ' The True flag masks the password in the verbose log, and in mLogMsgs if the send fails.
        If Not SendCommand(RegTools.Base64Encode(Password.Trim()), s, True) Then
            mStatus = "F"
            strMsgText = aj_44.aj_227("aj_3112") 'Logon password transmission failed.
            mLogMsgs.Add(strMsgText)
            If Verbose Then Lg(strMsgText)
            Return False
        End If

        If Not ValidResponse(aj_44.aj_227("aj_3113"), s) Then '235 Authentication successful
            strMsgText = aj_44.aj_227("aj_3111") 'No valid response from server for Logon ID.
            mLogMsgs.Add(strMsgText)
            If Verbose Then Lg(strMsgText)
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Reads one reply and checks that it begins with szResp. A multi-line reply is read to its
    ''' final line before the check, so leftover lines are not mistaken for the reply to the next
    ''' command.
    ''' </summary>
    Private Function ValidResponse(ByVal szResp As String, ByVal s As Socket) As Boolean
        ' Bounds 0 to 1536 give a 1537-byte buffer, the most a single Receive here can return.
        Dim inbuf(1536) As Byte
        Dim iRcvd As Integer
        Dim strBuff As String

        'Retrieve received bytes from SUT
        iRcvd = s.Receive(inbuf, inbuf.Length, 0)
        ' The whole buffer is converted and cut to iRcvd characters; ASCII maps one byte to one
        ' character, so the counts line up. If the peer has closed, iRcvd is 0 and strBuff is
        ' empty.
        strBuff = Left(New String(Encoding.ASCII.GetChars(inbuf)), iRcvd)

        If iRcvd > 3 Then
            ' A fourth character equal to the aj_842 lookup marks a reply line that has more lines
            ' after it.
            If Mid(strBuff, 4, 1) = aj_44.aj_227("aj_842") Then ' - is continuation 
                Dim szRcvEndCond As Object ' expected ending response (NNN ....<CR><LF>)

                ' The end condition is CRLF, the same three-character code and the aj_137 lookup.
                ' For a reply beginning with 250, receiving continues until CRLF, 250 and that
                ' lookup appear in the accumulated text.
                szRcvEndCond = vbCrLf & Mid(strBuff, 1, 3) & aj_44.aj_227("aj_137")
                While InStr(strBuff, szRcvEndCond) = 0
                    iRcvd = s.Receive(inbuf, inbuf.Length, 0)
                    If iRcvd = 0 Then Exit While
                    strBuff = strBuff & Left(New String(Encoding.ASCII.GetChars(inbuf)), iRcvd)
                End While
            End If
        End If


        If Verbose Then Lg(aj_44.aj_227("aj_1384") & ReplaceCrLf(strBuff)) '" Rcvd Data: """ 

        ' Only the first Len(szResp) characters are compared, so a three-character szResp accepts
        ' any text after the code.
        If szResp <> Left(strBuff, Len(szResp)) Then
            mLogMsgs.Add(aj_44.aj_227("aj_1385") & szResp & aj_44.aj_227("aj_1386") & Left(strBuff, Len(szResp))) 'Expected Resp = A and Received Resp = B
            If Verbose Then Lg(aj_44.aj_227("aj_1385") & szResp & aj_44.aj_227("aj_1386") & Left(strBuff, Len(szResp))) 'Expected Resp = A and Received Resp = B
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Appends CRLF, encodes the text as ASCII (characters outside ASCII become '?') and sends it.
    ''' Send failures, including a send timeout, are caught here and turned into False plus a log
    ''' entry, so callers never see the exception.
    ''' </summary>
    Private Function SendCommand(ByVal szCmd As String, ByVal s As Socket, Optional ByVal bSecret As Boolean = False) As Boolean

        Dim outbuf() As Byte
        Dim iLen As Integer

        szCmd = szCmd & vbCrLf
        iLen = System.Text.Encoding.ASCII.GetByteCount(szCmd)

        ReDim outbuf(iLen)
        outbuf = System.Text.Encoding.ASCII.GetBytes(szCmd)

        If Verbose Then
            If bSecret Then
                Lg(aj_44.aj_227("aj_1388") & "********") 'Xmit Data: 
            Else
                Lg(aj_44.aj_227("aj_1388") & ReplaceCrLf(szCmd)) 'Xmit Data: 
            End If
        End If

        Try
            ' The byte count comes from GetByteCount, which matches the length of the array
            ' GetBytes returned.
            s.Send(outbuf, iLen, 0)
        Catch otherEx As Exception
            If Verbose Then
                Lg(aj_44.aj_227("aj_1389") & otherEx.ToString) 'Caught: 
                Lg(aj_44.aj_227("aj_1390") & otherEx.Source.ToString) 'Source of Exception: 
                Lg(aj_44.aj_227("aj_1391") & otherEx.Message.ToString) 'XmitMsg:
            End If
            If bSecret Then
                mLogMsgs.Add(aj_44.aj_227("aj_1392") & "********")
            Else
                mLogMsgs.Add(aj_44.aj_227("aj_1392") & szCmd) 'Could Not Send data on Socket. Cmd = """ & szCmd & """"
            End If
            SendCommand = False
            Exit Function
        End Try

        SendCommand = True

    End Function

    ''' <summary>
    ''' Appends CRLF and the aj_851 lookup, and SendCommand then adds another CRLF. The body thus
    ''' ends with CRLF, that terminator line and CRLF, all in one send.
    ''' </summary>
    Private Function SendMail(ByVal szMsg As String, ByVal s As Socket) As Boolean

        szMsg = szMsg & vbCrLf & aj_44.aj_227("aj_851") '. as last line of the mail denotes end of mail.
        SendMail = SendCommand(szMsg, s)

    End Function

    ''' <summary>
    ''' Makes sent and received text fit on one log line. The search restarts from the beginning on
    ''' each pass.
    ''' </summary>
    Private Function ReplaceCrLf(ByVal szMsg As String) As String

        'Replace all occurences of <CR><LF> with <..>
        Dim iFound As Integer
        Dim strT1 As String

        strT1 = szMsg
        iFound = InStr(strT1, vbCrLf)
        Do While iFound > 0
            ' The two CRLF characters are cut out and the replacement put in their place, which ends
            ' the loop also when the replacement is empty.
            strT1 = Left(strT1, iFound - 1) & aj_44.aj_227("aj_967") & Mid(strT1, iFound + 2) 'If Byte <CR> <LF> is found, then replace.
            iFound = InStr(strT1, vbCrLf)
        Loop

        ReplaceCrLf = strT1
    End Function
End Class
