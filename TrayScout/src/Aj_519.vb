Option Strict On
Imports System.Net
Imports System.Net.Sockets
Imports System.Text.Encoding
Imports System.IO

''' <summary>
''' Runs one login test against a server, either directly or through the proxy script. Results are
''' Status (P or F), ElapsedTime in milliseconds and LogMsgs. LogMsgs is always appended to, while
''' Log events fire only when Verbose is set.
''' </summary>
Public Class Aj_519
    Implements Aj_517   'Log interface
    Public Event Log As LogEventHandler Implements Aj_517.Log 'Log event required by the interface
    Private mServer As String  'Server name/address to test
    Private mServerIPAddr As String   'Server ipaddress after lookup
    Private mElapsedTime As Double  'Elapsed time of last pass for this obj
    Private mStatus As Char   'P=Pass;F=Fail
    Public Port As Int32
    Private mLogMsgs As New ArrayList
    Private mrData As String 'Last recv data
    Public LogonID As String
    Public Password As String
    Private mLogIdx As Int16
    Private ThreadSeq As Int16 'Thread sequence
    Private mMaxWaitTime As Int32 'maximum timeout
    Private mAttempts As Int32 'Number of attempts before failing
    Private e As Aj_822
    Private mVerbose As Boolean
    Public ProxyID As Int32                 'which proxy to connect to (if any) or 0 if none
    Private p As Aj_50                      'The proxy object if used

    Public Sub New(ByVal sThreadID As Int16)
        ThreadSeq = sThreadID           'the thread ID this class is assigned to
        mLogIdx = 0
        mVerbose = False
    End Sub

    Public Property Server() As String Implements Aj_517.Server      'The server object for this test
        Get
            Server = mServer
        End Get
        Set(ByVal Value As String)
            mServer = Value
        End Set
    End Property

    Public Property ServerIPAddr() As String Implements Aj_517.ServerIPAddr    'The IP address of the server
        Get
            ServerIPAddr = mServerIPAddr
        End Get
        Set(ByVal Value As String)
            mServerIPAddr = Value
        End Set
    End Property

    Public ReadOnly Property ElapsedTime() As Double Implements Aj_517.ElapsedTime    'Can read the elapsed time from this object
        Get
            ElapsedTime = mElapsedTime
        End Get
    End Property

    Public ReadOnly Property Status() As Char Implements Aj_517.Status 'Can read the status from this object
        Get
            Status = mStatus
        End Get
    End Property

    Public ReadOnly Property LogMsgs() As ArrayList Implements Aj_517.LogMsgs
        Get
            LogMsgs = mLogMsgs
        End Get
    End Property

    Public ReadOnly Property rData() As String Implements Aj_517.rData 'Can read the last received data from this object
        Get
            rData = mrData
        End Get
    End Property

    Public Property MaxWaitTime() As Int32 Implements Aj_517.MaxWaitTime
        Get
            MaxWaitTime = mMaxWaitTime
        End Get
        Set(ByVal Value As Int32)
            mMaxWaitTime = Value
        End Set
    End Property

    Public Property Attempts() As Int32 Implements Aj_517.Attempts
        Get
            Attempts = mAttempts
        End Get
        Set(ByVal Value As Int32)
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

    Protected Overridable Sub OnLog(ByVal e As Aj_822) Implements Aj_517.OnLog
        RaiseEvent Log(Me, e)
    End Sub

    Private Function Lg(ByVal szMsg As String) As Boolean Implements Aj_517.Lg
        Dim logArgs As New Aj_822(szMsg)
        Call OnLog(logArgs)
        logArgs = Nothing
    End Function

    ''' <summary>
    ''' The proxy is reloaded on every call. A non-empty proxy Addr hands the whole test to
    ''' TestThruProxy. Returns True only when the status ends as P; the early exits return False.
    ''' </summary>
    Public Function Aj_535() As Boolean Implements Aj_517.Aj_535 'Test method if using thread class
        'First turn this into a proxy test if necessary
        p = New Aj_50
        p.Aj_61(ProxyID)
        If Not p.Addr = aj_44.aj_227("aj_48") Then
            Return TestThruProxy()
        End If
        If Verbose Then Lg(aj_44.aj_227("aj_537"))
        Dim ep As IPEndPoint
        Dim ipHost As IPHostEntry
        Dim nPort As Int32
        Try 'Lookup the server
            ipHost = Dns.Resolve(Server)
        Catch ex As Exception
            mStatus = "F"c
            mLogMsgs.Add(aj_44.aj_227("aj_538"))
            mLogMsgs.Add(ex.Message.ToString)
            If Verbose Then
                Lg(aj_44.aj_227("aj_539"))
                Lg(ex.Message.ToString)
            End If
            Exit Function
        End Try
        If Verbose Then Lg(aj_44.aj_227("aj_540") & ipHost.AddressList(0).ToString)
        ' nPort holds the socket timeout in milliseconds here, not a port. A MaxWaitTime of zero
        ' falls back to RegTools.g.DefTimeOut.
        If mMaxWaitTime = 0 Then
            nPort = RegTools.g.DefTimeOut
            If Verbose Then Lg(aj_44.aj_227("aj_543") & CStr(nPort) & aj_44.aj_227("aj_544"))
        Else
            nPort = mMaxWaitTime
            If Verbose Then Lg(aj_44.aj_227("aj_545") & CStr(nPort) & aj_44.aj_227("aj_544"))
        End If
        ' For an Int32, Nothing is 0. Port is written back as 21, so later calls on this object
        ' keep 21.
        If Port = Nothing Then
            Port = 21
            If Verbose Then Lg(aj_44.aj_227("aj_546"))
        Else
            If Verbose Then Lg(aj_44.aj_227("aj_547") & CStr(Port))
        End If
        ' Only the first resolved address is tried.
        ep = New IPEndPoint(ipHost.AddressList(0), Port)
        Dim s As New Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp)
        s.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReceiveTimeout, nPort)
        s.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.SendTimeout, nPort)

        Try
            If Verbose Then Lg(aj_44.aj_227("aj_548"))
            ' Timer gives seconds since midnight. For example, a start of 10.250 and an end of
            ' 10.731 give 481 ms. Math.Max turns the negative result from a run that crosses
            ' midnight into 0.
            Dim dts As Double = DateAndTime.Timer
            s.Connect(CType(ep, EndPoint))
            ' Each step must succeed before the next is sent. On failure the status is set to F
            ' and Exit Try skips the timing, while Finally still closes the socket.
            If Not ValidResponse(aj_44.aj_227("aj_549"), s) Then
                mStatus = "F"c
                mLogMsgs.Add(aj_44.aj_227("aj_550"))
                If Verbose Then Lg(aj_44.aj_227("aj_550"))
                Exit Try
            End If
            If Not SendCommand(aj_44.aj_227("aj_551") & LogonID, s) Then
                mStatus = "F"c
                Exit Try
            End If
            If Not ValidResponse(aj_44.aj_227("aj_552"), s) Then
                mStatus = "F"c
                mLogMsgs.Add(aj_44.aj_227("aj_553"))
                If Verbose Then Lg(aj_44.aj_227("aj_553"))
                Exit Try
            End If
            If Not SendCommand(aj_44.aj_227("aj_554") & Password, s) Then
                mStatus = "F"c
                mLogMsgs.Add(aj_44.aj_227("aj_555"))
                If Verbose Then Lg(aj_44.aj_227("aj_555"))
                Exit Try
            End If
            If Not ValidResponse(aj_44.aj_227("aj_556"), s) Then
                mStatus = "F"c
                Exit Try
            End If
            ' The elapsed time is taken after this send, so it includes the closing command.
            SendCommand(aj_44.aj_227("aj_557"), s) 'Ignore anything we get back
            Dim dte As Double = DateAndTime.Timer
            mElapsedTime = Math.Max((dte * 1000) - (dts * 1000), 0)
            mStatus = "P"c
            mLogMsgs.Add("Test Passed")
            If Verbose Then Lg(aj_44.aj_227("aj_558") & CStr(CLng(mElapsedTime)) & aj_44.aj_227("aj_544"))
        Catch ex As Exception
            mStatus = "F"c
            mLogMsgs.Add(ex.Message.ToString)
            If Verbose Then Lg(aj_44.aj_227("aj_559") & ex.ToString)
        Finally
            ' Errors raised while closing are swallowed so they cannot change the recorded status.
            Try
                s.Shutdown(SocketShutdown.Both)
            Catch ex As Exception

            End Try
            s.Close()
        End Try
        If mStatus = "P"c Then Return True Else Return False
    End Function

    ''' <summary>
    ''' Replays the proxy script line by line. A missing or empty script returns False before any
    ''' connection is made.
    ''' </summary>
    Private Function TestThruProxy() As Boolean
        Dim sScript() As String
        Dim ep As IPEndPoint
        Dim ipHost As IPHostEntry
        Dim nPort As Int32
        ' SubVars runs inside LoadScript, before Port is replaced by the proxy port below. Port
        ' substitutions therefore use the value Port held on entry.
        sScript = LoadScript(p)
        If sScript Is Nothing Then
            If Verbose Then Lg(aj_44.aj_227("aj_560"))
            mStatus = "F"c
            Return False           'failed, no path to proxy so error
        End If
        If sScript.Length = 0 Then
            If Verbose Then Lg(aj_44.aj_227("aj_560"))
            mStatus = "F"c
            Return False
        End If
        If Verbose Then Lg(aj_44.aj_227("aj_561") & p.Addr)
        Try
            ipHost = Dns.Resolve(p.Addr)
        Catch ex As Exception
            mStatus = "F"c
            mLogMsgs.Add(aj_44.aj_227("aj_538"))
            mLogMsgs.Add(ex.Message.ToString)
            If Verbose Then
                Lg(aj_44.aj_227("aj_562"))
                Lg(ex.Message.ToString)
            End If
            Exit Function
        End Try
        If Verbose Then Lg(aj_44.aj_227("aj_563") & ipHost.AddressList(0).ToString)
        If mMaxWaitTime = 0 Then
            nPort = RegTools.g.DefTimeOut
            If Verbose Then Lg(aj_44.aj_227("aj_543") & CStr(nPort) & aj_44.aj_227("aj_544"))
        Else
            nPort = mMaxWaitTime
            If Verbose Then Lg(aj_44.aj_227("aj_545") & CStr(nPort) & aj_44.aj_227("aj_544"))
        End If
        ' Overwrites the public Port with the proxy's port. A proxy port of 0 becomes 21.
        If p.Port = 0 Then
            Port = 21
            If Verbose Then Lg(aj_44.aj_227("aj_546"))
        Else
            Port = p.Port
            If Verbose Then Lg(aj_44.aj_227("aj_547") & CStr(Port))
        End If
        ep = New IPEndPoint(ipHost.AddressList(0), Port)
        Dim s As New Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp)
        s.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReceiveTimeout, nPort)
        s.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.SendTimeout, nPort)
        Try
            If Verbose Then Lg(aj_44.aj_227("aj_564"))
            Dim dts As Double = DateAndTime.Timer
            s.Connect(CType(ep, EndPoint))
            Dim cmd As String
            Dim i As Int32
            ' Lines are dispatched on their first word, and unknown words are skipped. The
            ' argument is everything from the sixth character on, so it assumes a four-character
            ' command and one separator.
            For i = 0 To sScript.Length - 1
                cmd = GetCmd(sScript(i))
                Select Case cmd
                    Case aj_44.aj_227("aj_349")
                        If Verbose Then Lg(sScript(i))
                    Case aj_44.aj_227("aj_565")
                        ' nocheck True makes this an exact prefix match against the reply rather
                        ' than a substring search.
                        If Not ValidResponse(Mid(sScript(i), 6).Trim, s, True) Then
                            mStatus = "F"c
                            Exit Try
                        End If
                    Case aj_44.aj_227("aj_566")
                        If Not SendCommand(Mid(sScript(i), 6).Trim, s) Then
                            mStatus = "F"c
                            Exit Try
                        End If
                    ' This only leaves the loop. Running off the end of the script without a fail
                    ' line also ends with status P after the closing command.
                    Case aj_44.aj_227("aj_567")
                        mStatus = "P"c
                        Exit For
                    Case aj_44.aj_227("aj_568")
                        mStatus = "F"c
                        Exit Try
                End Select
            Next
            SendCommand(aj_44.aj_227("aj_557"), s) 'Ignore anything we get back
            Dim dte As Double = DateAndTime.Timer
            mElapsedTime = Math.Max((dte * 1000) - (dts * 1000), 0)
            mStatus = "P"c
            mLogMsgs.Add("Test Passed")
            If Verbose Then Lg(aj_44.aj_227("aj_558") & CStr(CLng(mElapsedTime)) & aj_44.aj_227("aj_544"))
        Catch ex As Exception
            mStatus = "F"c
            mLogMsgs.Add(ex.Message.ToString)
            If Verbose Then Lg(aj_44.aj_227("aj_559") & ex.Message.ToString)
        Finally
            Try
                s.Shutdown(SocketShutdown.Both)
            Catch ex As Exception

            End Try
            s.Close()
        End Try
        If mStatus = "P"c Then Return True Else Return False
    End Function

    ''' <summary>
    ''' Returns Nothing when the file cannot be opened or read, and an empty array when no lines are
    ''' kept. Lines starting with the aj_349 marker are dropped. z grows by one slot per kept line.
    ''' </summary>
    Private Function LoadScript(ByVal p As Aj_50) As String()
        Dim FS As StreamReader
        Dim x As String
        Dim z(0) As String
        Dim i As Int32
        If Verbose Then Lg(aj_44.aj_227("aj_569") & p.Script)
        Try
            FS = New StreamReader(p.Script)
        Catch ex As Exception
            If Verbose Then Lg(aj_44.aj_227("aj_570") & p.Script)
            Return Nothing
        End Try
        Try
            x = FS.ReadLine
            While Not x Is Nothing
                If Mid(x, 1, 1) <> aj_44.aj_227("aj_349") Then 'A line to process
                    ReDim Preserve z(i)
                    z(i) = x
                    i += 1
                End If
                x = FS.ReadLine()
            End While
        Catch ex As Exception
            If Verbose Then Lg(aj_44.aj_227("aj_571") & p.Script & aj_44.aj_227("aj_572") & ex.Message)
            Return Nothing
        Finally
            FS.Close()
        End Try
        ' z starts with one slot, so without this check a file with no kept lines would return a
        ' single Nothing element.
        If i = 0 Then Return New String() {}
        For i = 0 To z.Length - 1
            z(i) = SubVars(z(i))
        Next
        Return z
    End Function

    ''' <summary>
    ''' Removes a trailing aj_349 comment, then replaces the first occurrence of each variable.
    ''' Matching ignores case because it searches an upper-cased copy, but inserted values keep
    ''' their own case.
    ''' </summary>
    Private Function SubVars(ByVal sz As String) As String
        'Check for script variables to substitute
        Dim sVar() As String = {aj_44.aj_227("aj_573"), aj_44.aj_227("aj_574"), aj_44.aj_227("aj_575"), aj_44.aj_227("aj_576"), aj_44.aj_227("aj_577"), aj_44.aj_227("aj_578")}
        Dim sz1 As String
        Dim sz2 As String
        Dim nLoc, starLoc As Int32
        'Create and update command string
        starLoc = sz.IndexOf(aj_44.aj_227("aj_349"))
        ' IndexOf is zero-based and Mid is one-based. For example, "ABC *x" has the marker at
        ' index 4 and keeps "ABC". A marker at index 0 is not stripped here.
        If starLoc > 0 Then
            'Strip off comments
            sz2 = Mid(sz, 1, starLoc - 1).Trim
        Else
            sz2 = sz.Trim
        End If
        Dim i As Int32
        For i = 0 To sVar.Length - 1
            nLoc = InStr(sz2.ToUpper, aj_44.aj_227("aj_580") & sVar(i))
            If nLoc <> 0 Then
                sz1 = aj_44.aj_227("aj_48")
                Select Case sVar(i)
                    Case aj_44.aj_227("aj_573")
                        sz1 = Server
                    Case aj_44.aj_227("aj_574")
                        sz1 = CStr(Port)
                    Case aj_44.aj_227("aj_575")
                        sz1 = LogonID
                    Case aj_44.aj_227("aj_576")
                        sz1 = Password
                    Case aj_44.aj_227("aj_577")
                        sz1 = p.Login
                    Case aj_44.aj_227("aj_578")
                        sz1 = p.Password
                End Select
                ' nLoc is one-based. With a token of length 5 at position 6, characters 1 to 5 are
                ' kept, the value is inserted, and the text resumes at character 11.
                sz2 = Mid(sz2, 1, nLoc - 1) & sz1 & Mid(sz2, nLoc + (aj_44.aj_227("aj_580") & sVar(i)).Length)
            End If
        Next
        Return sz2
    End Function

    ''' <summary>
    ''' A marker line yields the marker itself. A line with no separator, or one starting with it,
    ''' yields the whole line. For example, "ABCD x" has the separator at index 4 and yields "ABCD".
    ''' </summary>
    Private Function GetCmd(ByVal sz As String) As String
        'Extract command as left part of string (e.g CONNECT <parameter>)
        Dim nLoc As Int32
        If Mid(sz, 1, 1) = aj_44.aj_227("aj_349") Then
            Return aj_44.aj_227("aj_349")
        End If
        nLoc = sz.IndexOf(aj_44.aj_227("aj_361"))
        If nLoc <= 0 Then
            Return sz
        Else
            Return Mid(sz, 1, nLoc)
        End If
    End Function

    ''' <summary>
    ''' Reads one reply. If the fourth character is aj_278, it keeps receiving until a line of CRLF
    ''' plus the same three-character code plus aj_361 arrives, or 0 bytes come. Receive blocks
    ''' up to the socket's receive timeout and then throws to the caller.
    ''' </summary>
    Private Function ValidResponse(ByVal szResp As String, ByVal s As Socket, Optional ByVal nocheck As Boolean = False) As Boolean
        Dim c() As Byte = New Byte(4096) {}
        Dim strX As String
        Dim countX As Int32
        Dim strTmp As String = aj_44.aj_227("aj_48")
        countX = s.Receive(c, 4096, SocketFlags.None)
        ' The whole buffer is decoded, and Left trims it to the bytes received this time. This
        ' drops stale bytes left over from a longer earlier read.
        strTmp = Left(New String(ASCII.GetChars(c)), countX)
        If countX > 3 Then
            If Mid(strTmp, 4, 1) = aj_44.aj_227("aj_278") Then 'Could be a multiline message, wait for closing line
                strX = ControlChars.CrLf & Mid(strTmp, 1, 3) & aj_44.aj_227("aj_361")
                Do While InStr(strTmp, strX) = 0
                    countX = s.Receive(c, 4096, SocketFlags.None)
                    If countX = 0 Then Exit Do
                    strTmp = strTmp & Left(New String(ASCII.GetChars(c)), countX)
                Loop
            End If
        End If
        If Verbose Then Lg(aj_44.aj_227("aj_585") & RegTools.ReplaceCrLf(strTmp))
        If nocheck Then 'Just exact match on response
            If Not szResp = Microsoft.VisualBasic.Left(strTmp, Microsoft.VisualBasic.Len(szResp)) Then 'Got a bad response, log it
                mLogMsgs.Add(aj_44.aj_227("aj_586") & szResp & aj_44.aj_227("aj_587") & Microsoft.VisualBasic.Left(strTmp, Microsoft.VisualBasic.Len(szResp)))
                If Verbose Then Lg(aj_44.aj_227("aj_586") & szResp & aj_44.aj_227("aj_587") & Microsoft.VisualBasic.Left(strTmp, Microsoft.VisualBasic.Len(szResp)))
                Return False
            End If
        Else 'Just 3 charact codes to check for
            ' The expected text may appear anywhere in the reply, including later lines of a
            ' multiline reply.
            If InStr(strTmp, szResp) = 0 Then 'Got a bad response, log it
                mLogMsgs.Add(aj_44.aj_227("aj_586") & szResp)
                If Verbose Then Lg(aj_44.aj_227("aj_586") & szResp)
                Return False
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Appends CRLF. ASCII encoding replaces non-ASCII characters with "?", so such logon IDs or
    ''' passwords are sent altered.
    ''' </summary>
    Private Function SendCommand(ByVal szCmd As String, ByVal s As Socket) As Boolean
        szCmd = szCmd & ControlChars.CrLf
        Dim nBytes As Int32
        Dim strTmp() As Byte
        nBytes = ASCII.GetByteCount(szCmd)
        ReDim strTmp(nBytes)
        strTmp = ASCII.GetBytes(szCmd)
        If Verbose Then Lg(aj_44.aj_227("aj_589") & RegTools.ReplaceCrLf(Ck4Password(szCmd)))
        Try
            s.Send(strTmp, nBytes, SocketFlags.None)
        Catch ex As Exception
            If Verbose Then
                Lg(aj_44.aj_227("aj_590") & ex.ToString)
                Lg(aj_44.aj_227("aj_591") & ex.Source.ToString)
                Lg(aj_44.aj_227("aj_592") & ex.Message.ToString)
            End If
            mLogMsgs.Add(aj_44.aj_227("aj_593") & Ck4Password(szCmd))
            Return False
        End Try
        Return True
    End Function

    Private Function Ck4Password(ByVal szMsg As String) As String
        ' Every logged copy of a sent command passes through here. A command whose first four
        ' characters equal aj_567 is logged as aj_554 plus aj_594 instead of its own text.
        If Microsoft.VisualBasic.Left(szMsg, 4) = aj_44.aj_227("aj_567") Then Return aj_44.aj_227("aj_554") & aj_44.aj_227("aj_594") Else Return szMsg
    End Function

End Class
