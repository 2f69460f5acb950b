' Checks whether an FTP server accepts a login and measures how long it takes, reporting through
' the Aj_1090 members. Aj_1319 loads proxy settings into p by ProxyID. With no proxy address, it
' connects straight to Server, expects 220, sends USER and PASS, expects 331 and 230, then sends
' QUIT. With a proxy address, it hands off to TestThruProxy, which reads a script file through
' LoadScript (dropping comment lines and filling %-variables via SubVars) and runs each line with
' GetCmd, ValidResponse and SendCommand. Both paths set a 'P' or 'F' status, append messages to
' LogMsgs, and raise Log for verbose output.
Imports System.IO
Imports System.Text
Imports System.Net
Imports System.Net.Sockets


Public Class Aj_1303
    Implements Aj_1090
    Public Event Log As LogEventHandler Implements Aj_1090.Log
    Private mServer As String
    Private mServerIPAddr As String
    Private mElapsedTime As Double
    ''' <summary>
    ''' Result of the last test: 'P' on pass, 'F' on failure. It is not reset when a run starts, but
    ''' every exit path of Aj_1319 sets it.
    ''' </summary>
    Private mStatus As Char
    ''' <summary>
    ''' Collects messages across every test run on this instance; nothing in this class clears it,
    ''' so callers also see entries from earlier runs.
    ''' </summary>
    Private mLogMsgs As New ArrayList
    Private mrData As String
    Private mLogIdx As Int16

    Private mMaxWaitTime As Int32
    Private mAttempts As Int32
    Private mVerbose As Boolean
    Private ThreadSeq As Int16
    Dim e As Aj_1602

    ''' <summary>
    ''' Target FTP port. On the direct path Aj_1319 replaces 0 with 21, so that default sticks for
    ''' later runs. The proxy path leaves it as is, so an unset port turns %PORT in a script into
    ''' "0".
    ''' </summary>
    Public Port As Int32
    Public LogonID As String
    Public Password As String
    Public ProxyID As Int32
    ''' <summary>
    ''' Proxy settings, loaded fresh on each Aj_1319 call and shared with TestThruProxy, LoadScript
    ''' and SubVars, which rely on it already being set.
    ''' </summary>
    Dim p As Aj_378


    Public Sub New(ByVal sThreadID As Int16)
        ThreadSeq = sThreadID
        mLogIdx = 0
        Verbose = False
    End Sub
    Public Property Server() As String Implements Aj_1090.Server
        Get
            Return mServer
        End Get
        Set(ByVal Value As String)
            mServer = Value
        End Set
    End Property
    Public Property ServerIPAddr() As String Implements Aj_1090.ServerIPAddr
        Get
            Return mServerIPAddr
        End Get
        Set(ByVal Value As String)
            mServerIPAddr = Value
        End Set
    End Property

    Public ReadOnly Property ElapsedTime() As Double Implements Aj_1090.ElapsedTime
        Get
            Return mElapsedTime
        End Get
    End Property

    Public ReadOnly Property Status() As Char Implements Aj_1090.Status
        Get
            Return mStatus
        End Get
    End Property

    Public ReadOnly Property LogMsgs() As ArrayList Implements Aj_1090.LogMsgs
        Get
            Return mLogMsgs
        End Get
    End Property

    Public ReadOnly Property rData() As String Implements Aj_1090.rData
        Get
            Return mrData
        End Get
    End Property

    Public Property MaxWaitTime() As Int32 Implements Aj_1090.MaxWaitTime
        Get
            Return mMaxWaitTime
        End Get
        Set(ByVal Value As Int32)
            mMaxWaitTime = Value
        End Set
    End Property

    Public Property Attempts() As Int32 Implements Aj_1090.Attempts
        Get
            Return mAttempts
        End Get
        Set(ByVal Value As Int32)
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

    Protected Overridable Sub OnLog(ByVal e As Aj_1602)
        RaiseEvent Log(Me, e)
    End Sub

    Private Sub OnLogImpl(ByVal e As Aj_1602) Implements Aj_1090.OnLog
        Me.OnLog(e)
    End Sub

    ''' <summary>
    ''' Raises Log with the message wrapped in Aj_1602; always returns False, and callers ignore the
    ''' result.
    ''' </summary>
    Private Function Lg(ByVal szMsg As String) As Boolean Implements Aj_1090.Lg
        Dim event1 As New Aj_1602(szMsg)
        OnLog(event1)
        event1 = Nothing
        Return False
    End Function


    ''' <summary>
    ''' Runs one login test and returns True only when mStatus ends as 'P'.
    ''' </summary>
    Public Function Aj_1319() As Boolean Implements Aj_1090.Aj_1319
        p = New Aj_378
        p.Aj_309(ProxyID)

        ' A non-empty proxy address switches to the script-driven proxy test, and none of the
        ' direct steps below run.
        If p.Addr <> "" Then Return TestThruProxy()

        If mVerbose = True Then Lg("Testing ftp connect directly")

        Dim e As IPEndPoint
        Dim h As IPHostEntry
        Dim Wait As Int32
        Dim soc As Socket
        Dim tStart As Double
        Dim tStop As Double
        Try
            ' A resolution failure ends the test before any socket exists, so there is nothing to
            ' close.
            h = Dns.Resolve(Server)
        Catch ex As Exception
            mStatus = "F"c
            mLogMsgs.Add("Failed during Dns.Resolve")
            mLogMsgs.Add(ex.Message.ToString)
            If mVerbose = True Then
                Lg("Failed during Dns.Resolve")
                Lg(ex.Message.ToString)
            End If
            Return False
        End Try

        If mVerbose = True Then Lg("Resolved server name to IP = " & h.AddressList(0).ToString)

        ' A MaxWaitTime of zero means unset and falls back to the shared default. The value is in
        ' milliseconds and bounds each send and receive, not the connect.
        If mMaxWaitTime = 0 Then
            Wait = Aj_714.g.DefTimeOut
            If mVerbose = True Then Lg("Using default timeout " & Wait & " ms")
        Else
            Wait = mMaxWaitTime
            If mVerbose = True Then Lg("Using specified timeour " & Wait & " ms")
        End If

        If Port = 0 Then
            Port = 21
            If mVerbose = True Then Lg("Using default FTP port 21")
        Else
            If mVerbose = True Then Lg("Using specified port of " & Port)
        End If
        ' Only the first resolved address is tried.
        e = New IPEndPoint(h.AddressList(0), Port)
        soc = New Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp)
        soc.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReceiveTimeout, Wait)
        soc.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.SendTimeout, Wait)
        Try
            If mVerbose = True Then Lg("Created socket, about to connect")
            ' Timer counts seconds since midnight, so times are scaled to ms below; e.g. a start
            ' of 100.25 and a stop of 100.75 give 500 ms. A run that crosses midnight gives a
            ' negative difference, which Math.Max clamps to 0.
            tStart = Microsoft.VisualBasic.DateAndTime.Timer
            soc.Connect(e)
            ' The dialogue runs greeting 220, then USER answered by 331, then PASS answered by
            ' 230. Any failed step jumps to Done, and the Finally block still shuts down and
            ' closes the socket on the way out.
            If Not ValidResponse("220", soc) Then
                mStatus = "F"c
                mLogMsgs.Add("Did not receive expected response")
                If mVerbose = True Then Lg("Did not receive expected response")
                GoTo Done
            End If
            If Not SendCommand("USER " & LogonID, soc) Then
                mStatus = "F"c
                GoTo Done
            End If
            If Not ValidResponse("331", soc) Then
                mStatus = "F"c
                mLogMsgs.Add("Incorrect username")
                If mVerbose = True Then Lg("Incorrect username")
                GoTo Done
            End If
            If Not SendCommand("PASS " & Password, soc) Then
                mStatus = "F"c
                mLogMsgs.Add("Incorrect passowrd")
                If mVerbose = True Then Lg("Incorrect passowrd")
                GoTo Done
            End If
            If Not ValidResponse("230", soc) Then
                mStatus = "F"c
                GoTo Done
            End If
            ' The result of QUIT is not checked. Elapsed time is only recorded on a pass, so after
            ' a failure ElapsedTime keeps its previous value.
            SendCommand("QUIT", soc)
            tStop = Microsoft.VisualBasic.DateAndTime.Timer
            mElapsedTime = Math.Max((tStop * 1000) - (tStart * 1000), 0)
            mStatus = "P"c
            mLogMsgs.Add("Test Passed")
            If mVerbose = True Then Lg("Test Passed in " & CLng(mElapsedTime) & " ms")
        Catch ex As System.Exception
            mStatus = "F"c
            mLogMsgs.Add(ex.Message.ToString)
            If mVerbose = True Then Lg("Failed - " & ex.ToString)
        Finally
            ' Shutdown can throw if the connection has already dropped; that error is swallowed so
            ' Close still runs.
            Try
                soc.Shutdown(SocketShutdown.Both)
            Catch eex As System.Exception
            Finally
                soc.Close()

            End Try
        End Try

Done:
        If mStatus = "P"c Then Return True Else Return False
    End Function

    ''' <summary>
    ''' Uses the same connect, timeouts and timing as the direct test, but connects to the proxy
    ''' address and port, and the dialogue comes from the proxy's script file instead of the fixed
    ''' USER/PASS sequence.
    ''' </summary>
    Private Function TestThruProxy() As Boolean
        Dim saScript() As String = LoadScript(p)
        ' Nothing means the script could not be opened or read; an empty array means it held only
        ' comment lines. Both fail the test.
        If saScript Is Nothing Then
            If mVerbose = True Then Lg("No script specified")
            mStatus = "F"c
            Return False
        End If
        If saScript.Length = 0 Then
            If mVerbose = True Then Lg("No script specified")
            mStatus = "F"c
            Return False
        End If

        If mVerbose = True Then Lg("Attempting to connect to proxy at " & p.Addr)

        Dim e As IPEndPoint
        Dim h As IPHostEntry
        Dim Wait As Int32
        Dim ProxyPort As Int32
        Dim i As Int32
        Dim soc As Socket
        Dim tStart As Double
        Dim tStop As Double
        Try
            h = Dns.Resolve(p.Addr)
        Catch ex As Exception
            mStatus = "F"c
            mLogMsgs.Add("Failed during Dns.Resolve")
            mLogMsgs.Add(ex.Message.ToString)
            If mVerbose = True Then
                Lg("Failed during Dns.Resolve")
                Lg(ex.Message.ToString)
            End If
            Return False
        End Try

        If mVerbose = True Then Lg("Resolved server name to IP = " & h.AddressList(0).ToString)

        If mMaxWaitTime = 0 Then
            Wait = Aj_714.g.DefTimeOut
            If mVerbose = True Then Lg("Using default timeout " & Wait & " ms")
        Else
            Wait = mMaxWaitTime
            If mVerbose = True Then Lg("Using specified timeour " & Wait & " ms")
        End If
        If p.Port = 0 Then
            ProxyPort = 21
            If mVerbose = True Then Lg("Using default FTP port 21")
        Else
            ProxyPort = p.Port
            If mVerbose = True Then Lg("Using specified port of " & ProxyPort)
        End If

        e = New IPEndPoint(h.AddressList(0), ProxyPort)
        soc = New Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp)
        soc.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReceiveTimeout, Wait)
        soc.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.SendTimeout, Wait)
        Try
            If mVerbose = True Then Lg("Created socket, about to connect")
            tStart = Microsoft.VisualBasic.DateAndTime.Timer
            soc.Connect(e)

            ' The first word of each line picks the action, and its argument is the text from the
            ' sixth character on, trimmed. Lines whose first word matches no case, including blank
            ' lines, are skipped.
            For i = 0 To saScript.Length - 1
                Dim sCmd As String = GetCmd(saScript(i))
                Select Case sCmd
                    Case Aj_1439.Comment
                        If mVerbose = True Then Lg(saScript(i))
                    Case Aj_1439.WaitFor
                        ' WaitFor uses prefix matching (nocheck True), so the reply must begin
                        ' with the expected text, unlike the substring match used by the direct
                        ' test.
                        If Not ValidResponse(Mid(saScript(i), 6).Trim, soc, True) Then
                            mStatus = "F"c
                            GoTo Done
                        End If
                    Case Aj_1439.SendCommand
                        If Not SendCommand(Mid(saScript(i), 6).Trim, soc) Then
                            mStatus = "F"c
                            GoTo Done
                        End If
                    Case Aj_1439.Pass
                        ' Pass stops the script early; the code after the loop then sends QUIT and
                        ' records the time just as when the script runs to its end.
                        mStatus = "P"c
                        Exit For
                    Case Aj_1439.Fail
                        mStatus = "F"c
                        GoTo Done
                End Select
            Next
            ' Reaching the end of the script without a Fail line or a failed step counts as a
            ' pass.
            SendCommand("QUIT", soc)
            tStop = Microsoft.VisualBasic.DateAndTime.Timer
            mElapsedTime = Math.Max((tStop * 1000) - (tStart * 1000), 0)
            mStatus = "P"c
            mLogMsgs.Add("Test Passed")
            If mVerbose = True Then Lg("Test Passed in " & CLng(mElapsedTime) & " ms")
        Catch ex As System.Exception
            mStatus = "F"c
            mLogMsgs.Add(ex.Message.ToString)
            If mVerbose = True Then Lg("Failed - " & ex.Message.ToString)
        Finally
            Try
                soc.Shutdown(SocketShutdown.Both)
            Catch eex As System.Exception
            Finally
                soc.Close()

            End Try
        End Try

Done:
        If mStatus = "P"c Then Return True Else Return False

    End Function


    ''' <summary>
    ''' Reads the script file line by line into a growing array, keeping every line whose first
    ''' character is not the comment marker (blank lines are kept), then substitutes variables in
    ''' each kept line.
    ''' </summary>
    Private Function LoadScript(ByVal p As Aj_378) As String()
        If mVerbose = True Then Lg("Loading " & p.Script)
        Dim sa(0) As String
        Dim CmdIdx As Int32
        Dim sr As StreamReader
        Try
            ' An open failure returns Nothing before the second Try, so its Finally never runs on
            ' an unassigned reader.
            sr = New StreamReader(p.Script)
        Catch ex As System.Exception
            If mVerbose = True Then Lg("Failed to open " & p.Script)
            Return Nothing
        End Try
        Try
            Dim Curline As String = sr.ReadLine()
            While Not Curline Is Nothing
                If Mid(Curline, 1, 1) <> Aj_1439.Comment Then
                    ReDim Preserve sa(CmdIdx)
                    sa(CmdIdx) = Curline
                    CmdIdx = CmdIdx + 1
                End If
                Curline = sr.ReadLine()
            End While
        Catch ex As System.Exception
            If mVerbose = True Then Lg("Problem reading " & p.Script & ": " & ex.Message)
            sa = Nothing
            Return Nothing
        Finally
            sr.Close()
        End Try

        ' CmdIdx counts the kept lines. Zero means sa still holds only its initial empty slot, so
        ' an empty array is returned instead.
        If CmdIdx = 0 Then Return New String() {}

        For CmdIdx = 0 To sa.Length - 1
            sa(CmdIdx) = SubVars(sa(CmdIdx))
        Next
        Return sa

    End Function

    ''' <summary>
    ''' Replaces %SERVER, %PORT, %LOGONID, %PASSWORD, %PROXYLOGON and %PROXYPASSWORD with this
    ''' test's values, matching case-insensitively and replacing only the first occurrence of each.
    ''' Example: for "USER %logonid" with LogonID "u1", InStr finds j = 6. The result is the first 5
    ''' characters "USER ", plus "u1", plus the text from position 6 + 8 = 14 on, which is empty,
    ''' giving "USER u1".
    ''' </summary>
    Private Function SubVars(ByVal sz As String) As String
        Const VarName As String = "%"
        Dim Vars(5) As String
        Vars(0) = "SERVER"
        Vars(1) = "PORT"
        Vars(2) = "LOGONID"
        Vars(3) = "PASSWORD"
        Vars(4) = "PROXYLOGON"
        Vars(5) = "PROXYPASSWORD"
        Dim i, j As Int32
        Dim s1, s2, sVar As String
        ' An inline comment marker found after the first character cuts the line short before
        ' substitution; the kept text is trimmed either way.
        i = sz.IndexOf(Aj_1439.Comment)
        If i > 0 Then
            s1 = Mid(sz, 1, i - 1).Trim
        Else
            s1 = sz.Trim
        End If
        For i = 0 To Vars.Length - 1
            ' Only the search copy is uppercased; its positions match s1, so j indexes s1
            ' directly.
            j = InStr(s1.ToUpper, VarName & Vars(i))
            If j <> 0 Then
                s2 = ""
                sVar = Vars(i)
                Select Case sVar
                    Case "SERVER"
                        s2 = Server
                    Case "PORT"
                        s2 = Port
                    Case "LOGONID"
                        s2 = LogonID
                    Case "PASSWORD"
                        s2 = Password
                    Case "PROXYLOGON"
                        s2 = p.Login
                    Case "PROXYPASSWORD"
                        s2 = p.Password
                End Select
                s1 = Mid(s1, 1, j - 1) & s2 & Mid(s1, j + (VarName & Vars(i)).Length)
            End If
        Next
        Return s1
    End Function


    ''' <summary>
    ''' Returns the first word of a line. IndexOf is zero-based and Mid is one-based, so Mid(sz, 1,
    ''' i) yields exactly the i characters before the first space; e.g. "ABCD x" gives i = 4 and
    ''' "ABCD". A line with no space, or one that starts with a space, comes back whole.
    ''' </summary>
    Private Function GetCmd(ByVal sz As String) As String
        If Mid(sz, 1, 1) = Aj_1439.Comment Then Return Aj_1439.Comment
        Dim i As Int32 = sz.IndexOf(" ")
        If i > 0 Then
            Return Mid(sz, 1, i)
        Else
            Return sz
        End If
    End Function
    ''' <summary>
    ''' Reads one reply and checks that it contains szResp; with nocheck True the reply must start
    ''' with szResp instead. A mismatch is logged and returns False, while socket errors such as a
    ''' receive timeout propagate to the caller's Catch.
    ''' </summary>
    Private Function ValidResponse(ByVal szResp As String, ByVal s As Socket, Optional ByVal nocheck As Boolean = False) As Boolean
        Dim sMsg(4096) As Byte
        Dim bytes As Int32
        Dim strResponse As String = ""

        ' Receive blocks up to the socket's ReceiveTimeout. The decoded text is cut to the byte
        ' count because the buffer still holds stale bytes from earlier reads.
        bytes = s.Receive(sMsg, 4096, 0)
        strResponse = Left(New String(System.Text.Encoding.ASCII.GetChars(sMsg)), bytes)

        If bytes > 3 Then
            ' Replies of three bytes or fewer skip the multi-line check. The extra reads also stop
            ' early if the peer closes and Receive returns 0.
            If Mid(strResponse, 4, 1) = "-" Then
                ' Multi-line response... keep reading until the code is repeated at the start of a line
                Dim sLookFor = Chr(13) & Chr(10) & Mid(strResponse, 1, 3) & " "
                Do While InStr(strResponse, sLookFor) = 0
                    bytes = s.Receive(sMsg, 4096, 0)
                    If bytes = 0 Then Exit Do
                    strResponse = strResponse & Left(New String(System.Text.Encoding.ASCII.GetChars(sMsg)), bytes)
                Loop
            End If
        End If

        If mVerbose = True Then Lg("Received " & Aj_714.Aj_954(strResponse))

        If nocheck Then
            If szResp <> Left(strResponse, Len(szResp)) Then
                mLogMsgs.Add("Expected response of " & szResp & " but received: " & Left(strResponse, Len(szResp)))
                If mVerbose = True Then Lg("Expected response of " & szResp & " but received: " & Left(strResponse, Len(szResp)))
                Return False
            End If
        Else
            ' Substring match anywhere in the reply, so the expected code need not be at the
            ' start.
            If InStr(strResponse, szResp) = 0 Then
                mLogMsgs.Add("Expected response of " & szResp)
                If mVerbose = True Then Lg("Expected response of " & szResp)
                Return False
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Appends CR LF and sends the command as ASCII. Returns False only when Send throws, and then
    ''' logs a masked copy of the command.
    ''' </summary>
    Private Function SendCommand(ByVal szCmd As String, ByVal s As Socket) As Boolean
        szCmd = szCmd & ControlChars.NewLine
        Dim BytsToSend As Int32 = System.Text.Encoding.ASCII.GetByteCount(szCmd)
        Dim cmdBuffer(BytsToSend) As Byte
        cmdBuffer = System.Text.Encoding.ASCII.GetBytes(szCmd)
        If mVerbose = True Then Lg("Sending " & Aj_714.Aj_954(Ck4Password(szCmd)))
        Try
            s.Send(cmdBuffer, BytsToSend, 0)
        Catch ex As System.Exception
            If mVerbose = True Then
                Lg("Failed during Socket.Send - " & ex.ToString)
                Lg("Source: " & ex.Source.ToString)
                Lg("Message: " & ex.Message.ToString)
            End If
            mLogMsgs.Add("Failed during Socket.Send of command " & Ck4Password(szCmd))
            Return False
        End Try
        Return True
    End Function
    ''' <summary>
    ''' When the first four characters equal Aj_1439.Pass, the logged text becomes a fixed masked
    ''' PASS line so the password is not written to the log; any other text is returned unchanged.
    ''' </summary>
    Private Function Ck4Password(ByVal szMsg As String) As String
        If Left(szMsg, 4) = Aj_1439.Pass Then
            Return "PASS " & "xxxxxxxxxxxxx"
        Else
            Return szMsg
        End If
    End Function



End Class
