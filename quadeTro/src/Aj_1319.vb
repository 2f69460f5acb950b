Option Strict Off
Option Explicit On

Public Class Aj_1319
    Implements IServerQuery

    ''' <summary>
    ''' Raised once per message that Lg sends through OnLog; handlers get this object as sender and
    ''' the message wrapped in an Aj_1618.
    ''' </summary>
    Public Event Log As LogEventHandler Implements IServerQuery.Log
    Private mServer As String
    Private mServerIPAddr As String
    ''' <summary>
    ''' Milliseconds from just before the connect to just after the final command is sent; only a
    ''' passing run updates it, so after a failure it still holds the previous pass's time.
    ''' </summary>
    Private mElapsedTime As Double
    ''' <summary>
    ''' Set to "P" or "F" by each run; before the first run it holds the default Char value, and it
    ''' is the only value the test methods read to decide what to return.
    ''' </summary>
    Private mStatus As Char
    ''' <summary>
    ''' This class only appends to the list, so messages from successive runs pile up unless the
    ''' caller clears the list that LogMsgs returns.
    ''' </summary>
    Private mLogMsgs As New System.Collections.ArrayList
    Private mrData As String
    Private mLogIdx As Short
    ''' <summary>
    ''' Zero means use Aj_714.g.DefTimeOut; the chosen value is applied as both the socket receive
    ''' and send timeout.
    ''' </summary>
    Private mMaxWaitTime As Integer
    Private mAttempts As Integer
    Private mVerbose As Boolean
    Private ThreadSeq As Short
    Private e As Aj_1618
    ''' <summary>
    ''' Zero means the default port 21; the direct test writes 21 back here, and the proxy test
    ''' overwrites this field with the Aj_378's port, so the value changes after a run.
    ''' </summary>
    Public Port As Integer
    Public LogonID As String
    Public Password As String
    ''' <summary>
    ''' Passed to Aj_309 at the start of every Aj_1335 call; the Addr value loaded from it decides
    ''' whether the direct or the proxy path runs.
    ''' </summary>
    Public ProxyID As Integer
    ''' <summary>
    ''' Replaced at the start of every Aj_1335 call; TestThruProxy and SubVars read this field, so
    ''' they are only valid after Aj_1335 has set it.
    ''' </summary>
    Private p As Aj_378

    ''' <summary>
    ''' Stores the thread number; Verbose starts off, so nothing is passed to Lg until a caller
    ''' turns it on.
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
    ''' Overridable so a subclass can intercept messages before the Log event is raised.
    ''' </summary>
    Protected Overridable Sub OnLog(ByVal e As Aj_1618)
        RaiseEvent Log(Me, e)
    End Sub

    ''' <summary>
    ''' Implements the interface's OnLog by forwarding to the overridable OnLog, so both paths raise
    ''' the same event.
    ''' </summary>
    Protected Sub Aj_1106_OnLog(ByVal e As quadeTro.Aj_1618) Implements IServerQuery.OnLog
        OnLog(e)
    End Sub

    ''' <summary>
    ''' Wraps the text in a new Aj_1618 and raises Log through OnLog; every verbose trace in this
    ''' class goes through here, while mLogMsgs is filled separately.
    ''' </summary>
    Private Function Lg(ByVal szMsg As String) As Boolean Implements IServerQuery.Lg
        Dim Emsg As quadeTro.Aj_1618
        Emsg = New quadeTro.Aj_1618(szMsg)
        OnLog(Emsg)
        Emsg = Nothing
    End Function

    ''' <summary>
    ''' Runs one availability test and returns True only if mStatus ends as "P"; it loads the Aj_378
    ''' settings, hands off to TestThruProxy when their Addr differs from the aj_46 value, and
    ''' otherwise runs the fixed login sequence itself.
    ''' </summary>
    Public Function Aj_1335() As Boolean Implements IServerQuery.Execute
        Dim localEndPoint As System.Net.IPEndPoint
        Dim hostinfo As System.Net.IPHostEntry
        Dim iTimeOut As Integer
        Dim sock As System.Net.Sockets.Socket
        Dim t0 As Double
        Dim t1 As Double

        ' A new Aj_378 is built on every call, so changes to ProxyID take effect on the next test.
        p = New Aj_378()
        p.Aj_309(ProxyID)
        If p.Addr <> aj_44.aj_227("aj_46") Then
            Return Me.TestThruProxy()
        End If

        If Verbose Then Lg(aj_44.aj_227("aj_1337"))
        Try
            ' A resolution failure records "F" and leaves through Exit Function, so the function
            ' returns the Boolean default False and no socket is ever created.
            hostinfo = System.Net.DNS.Resolve(Server)
        Catch ex As Exception
            mStatus = "F"
            mLogMsgs.Add(aj_44.aj_227("aj_1338"))
            mLogMsgs.Add(ex.Message.ToString)
            If Verbose Then
                Lg(aj_44.aj_227("aj_1339"))
                Lg(ex.Message.ToString)
            End If
            Exit Function
        End Try
        If Verbose Then Lg(aj_44.aj_227("aj_1340") & hostinfo.AddressList(0).ToString)

        If mMaxWaitTime = 0 Then
            iTimeOut = RegTools.g.DefTimeOut
            If Verbose Then Lg(aj_44.aj_227("aj_1343") & CStr(iTimeOut) & aj_44.aj_227("aj_1344"))
        Else
            iTimeOut = mMaxWaitTime
            If Verbose Then Lg(aj_44.aj_227("aj_1345") & CStr(iTimeOut) & aj_44.aj_227("aj_1344"))
        End If

        ' The default is written back into the public Port field, so a caller that sets Port to 0
        ' sees 21 after the run.
        If Port = 0 Then
            Port = 21
            If Verbose Then Lg(aj_44.aj_227("aj_1346"))
        Else
            If Verbose Then Lg(aj_44.aj_227("aj_1347") & CStr(Port))
        End If
        ' Only the first resolved address is tried; the socket below is IPv4, so that address must
        ' be IPv4 for the connect to work.
        localEndPoint = New System.Net.IPEndPoint(hostinfo.AddressList(0), Port)

        sock = New System.Net.Sockets.Socket(System.Net.Sockets.AddressFamily.InterNetwork, System.Net.Sockets.SocketType.Stream, System.Net.Sockets.ProtocolType.Tcp)
        ' Both timeouts are in milliseconds, so a blocked Receive or Send throws once iTimeOut
        ' elapses and the Catch below records "F".
        sock.SetSocketOption(System.Net.Sockets.SocketOptionLevel.Socket, System.Net.Sockets.SocketOptionName.ReceiveTimeout, iTimeOut)
        sock.SetSocketOption(System.Net.Sockets.SocketOptionLevel.Socket, System.Net.Sockets.SocketOptionName.SendTimeout, iTimeOut)
        Try
            If Verbose Then Lg(aj_44.aj_227("aj_1348"))
            ' Timer counts seconds since midnight, so t0 and t1 are fractional seconds of the day.
            t0 = Microsoft.VisualBasic.Timer
            sock.Connect(localEndPoint)
            ' Each step must succeed before the next: greeting, user command with LogonID, reply,
            ' password command, final reply; any mismatch sets "F" and skips to Finally without
            ' updating mElapsedTime.
            If Not ValidResponse(aj_44.aj_227("aj_1349"), sock) Then
                mStatus = "F"
                mLogMsgs.Add(aj_44.aj_227("aj_1350"))
                If Verbose Then Lg(aj_44.aj_227("aj_1350"))
                Exit Try
            End If
            If Not SendCommand(aj_44.aj_227("aj_1351") & LogonID, sock) Then
                mStatus = "F"
                Exit Try
            End If

            If Not ValidResponse(aj_44.aj_227("aj_1352"), sock) Then
                mStatus = "F"
                mLogMsgs.Add(aj_44.aj_227("aj_1353"))
                If Verbose Then Lg(aj_44.aj_227("aj_1353"))
                Exit Try
            End If
            If Not SendCommand(aj_44.aj_227("aj_1354") & Password, sock) Then
                mStatus = "F"
                mLogMsgs.Add(aj_44.aj_227("aj_1355"))
                If Verbose Then Lg(aj_44.aj_227("aj_1355"))
                Exit Try
            End If

            If Not ValidResponse(aj_44.aj_227("aj_1356"), sock) Then
                mStatus = "F"
                Exit Try
            End If
            ' The return value is ignored, so a failed send here does not stop the run from
            ' counting as a pass.
            SendCommand(aj_44.aj_227("aj_1357"), sock)

            t1 = Microsoft.VisualBasic.Timer
            ' For example, t0 = 100.25 and t1 = 100.5 gives 250 ms; if the run crosses midnight,
            ' t1 is smaller and the negative result is clamped to 0.
            mElapsedTime = (Math.Max((t1 * 1000 - t0 * 1000), 0))
            mStatus = "P"
            mLogMsgs.Add("Test Passed")
            If Verbose Then Lg(aj_44.aj_227("aj_1358") & CStr(CType(mElapsedTime, Long)) & aj_44.aj_227("aj_1344"))
        Catch Excep As Exception
            mStatus = "F"
            mLogMsgs.Add(Excep.Message.ToString)
            If Verbose Then Lg(aj_44.aj_227("aj_1359") & Excep.ToString)
        Finally
            ' Errors from shutting down an unconnected or already failed socket are swallowed so
            ' they cannot escape Finally and replace the recorded status; Close runs regardless.
            Try
                sock.Shutdown(System.Net.Sockets.SocketShutdown.Both)  ' Had problems with port numbers not being reused under rapid-fire client testing, don't seem to have them now
            Catch ex As Exception
            Finally
                sock.Close()
            End Try
        End Try
        If mStatus = "P" Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Runs the login as a list of script lines: each line is sent, checked against the reply, or
    ''' ends the loop, with the same timing, status and cleanup rules as the direct test.
    ''' </summary>
    Private Function TestThruProxy() As Boolean
        Dim localEndPoint As System.Net.IPEndPoint
        Dim hostinfo As System.Net.IPHostEntry
        Dim sock As System.Net.Sockets.Socket
        Dim t0 As Double
        Dim t1 As Double
        Dim i As Integer
        Dim iTimeOut As Integer
        Dim ProxyPort As Integer
        Dim Cmd As String
        Dim script() As String

        ' The script's port variable takes the caller's Port value, not the Aj_378's.
        script = LoadScript(p)
        If script Is Nothing Then
            If Verbose Then Lg(aj_44.aj_227("aj_1360"))
            mStatus = "F"
            Return False
        End If
        If script.Length = 0 Then
            If Verbose Then Lg(aj_44.aj_227("aj_1360"))
            mStatus = "F"
            Return False
        End If

        If Verbose Then Lg(aj_44.aj_227("aj_1361") & p.Addr)
        Try
            hostinfo = System.Net.DNS.Resolve(p.Addr)
        Catch ex As Exception
            mStatus = "F"
            mLogMsgs.Add(aj_44.aj_227("aj_1338"))
            mLogMsgs.Add(ex.Message.ToString)
            If Verbose Then
                Lg(aj_44.aj_227("aj_1362"))
                Lg(ex.Message.ToString)
            End If
            Exit Function
        End Try
        If Verbose Then Lg(aj_44.aj_227("aj_1363") & hostinfo.AddressList(0).ToString)

        If mMaxWaitTime = 0 Then
            iTimeOut = RegTools.g.DefTimeOut
            If Verbose Then Lg(aj_44.aj_227("aj_1343") & CStr(iTimeOut) & aj_44.aj_227("aj_1344"))
        Else
            iTimeOut = mMaxWaitTime
            If Verbose Then Lg(aj_44.aj_227("aj_1345") & CStr(iTimeOut) & aj_44.aj_227("aj_1344"))
        End If

        ' The Aj_378's port, or 21, goes to ProxyPort; the public Port field is left alone.
        If p.Port = 0 Then
            ProxyPort = 21
            If Verbose Then Lg(aj_44.aj_227("aj_1346"))
        Else
            ProxyPort = p.Port
            If Verbose Then Lg(aj_44.aj_227("aj_1347") & CStr(ProxyPort))
        End If
        localEndPoint = New System.Net.IPEndPoint(hostinfo.AddressList(0), ProxyPort)

        sock = New System.Net.Sockets.Socket(System.Net.Sockets.AddressFamily.InterNetwork, System.Net.Sockets.SocketType.Stream, System.Net.Sockets.ProtocolType.Tcp)
        sock.SetSocketOption(System.Net.Sockets.SocketOptionLevel.Socket, System.Net.Sockets.SocketOptionName.ReceiveTimeout, iTimeOut)
        sock.SetSocketOption(System.Net.Sockets.SocketOptionLevel.Socket, System.Net.Sockets.SocketOptionName.SendTimeout, iTimeOut)
        Try
            If Verbose Then Lg(aj_44.aj_227("aj_1364"))
            t0 = Microsoft.VisualBasic.Timer
            sock.Connect(localEndPoint)
            ' Lines whose command matches none of the branches are skipped, and a line whose check
            ' or send fails ends the run as "F" through Exit Try.
            For i = 0 To script.Length - 1
                Cmd = GetCmd(script(i))
                If Cmd = aj_44.aj_227("aj_916") Then
                    If Verbose Then Lg(script(i))
                ElseIf Cmd = aj_44.aj_227("aj_1365") Then
                    ' Mid from position 6 skips five characters, a four-letter command and its
                    ' separator, so "abcd 230" yields "230"; the check compares this text against
                    ' the start of the reply only.
                    If Not ValidResponse(Mid(script(i), 6).Trim, sock, True) Then
                        mStatus = "F"
                        Exit Try
                    End If
                ElseIf Cmd = aj_44.aj_227("aj_1366") Then
                    If Not SendCommand(Mid(script(i), 6).Trim, sock) Then
                        mStatus = "F"
                        Exit Try
                    End If
                ElseIf Cmd = aj_44.aj_227("aj_1367") Then
                    mStatus = "P"
                    Exit For
                ElseIf Cmd = aj_44.aj_227("aj_1368") Then
                    mStatus = "F"
                    Exit Try
                End If
            Next i
            SendCommand(aj_44.aj_227("aj_1357"), sock)

            t1 = Microsoft.VisualBasic.Timer
            mElapsedTime = (Math.Max((t1 * 1000 - t0 * 1000), 0))
            mStatus = "P"
            mLogMsgs.Add("Test Passed")
            If Verbose Then Lg(aj_44.aj_227("aj_1358") & CStr(CType(mElapsedTime, Long)) & aj_44.aj_227("aj_1344"))
        Catch Excep As Exception
            mStatus = "F"
            mLogMsgs.Add(Excep.Message.ToString)
            If Verbose Then Lg(aj_44.aj_227("aj_1359") & Excep.Message.ToString)
        Finally
            Try
                sock.Shutdown(System.Net.Sockets.SocketShutdown.Both)  ' Had problems with port numbers not being reused under rapid-fire client testing, don't seem to have them now
            Catch ex As Exception
            Finally
                sock.Close()
            End Try
        End Try
        If mStatus = "P" Then
            Return True
        Else
            Return False
        End If
    End Function ' TestThruProxy()

    ''' <summary>
    ''' Returns the script lines with variables substituted, or Nothing if the file cannot be opened
    ''' or read; TestThruProxy treats Nothing as a failure.
    ''' </summary>
    Private Function LoadScript(ByVal p As Aj_378) As String()
        ' Starts with one element so that ReDim Preserve can grow the array one slot per kept
        ' line; with none kept an empty array is returned.
        Dim Script(0) As String
        Dim Stream As System.IO.StreamReader
        Dim i As Integer
        Dim s As String

        If Verbose Then Lg(aj_44.aj_227("aj_1369") & p.Script)

        Try
            ' An open failure leaves through Exit Function, which returns Nothing because the
            ' return value was never assigned.
            Stream = New System.IO.StreamReader(p.Script)
        Catch Excep As Exception
            If Verbose Then Lg(aj_44.aj_227("aj_1370") & p.Script)
            Exit Function
        End Try

        Try
            s = Stream.ReadLine()
            Do While s IsNot Nothing
                ' Lines that start with the aj_916 value are dropped; all other lines, including
                ' empty ones, are kept.
                If Mid(s, 1, 1) <> aj_44.aj_227("aj_916") Then
                    ReDim Preserve Script(i)
                    Script(i) = s
                    i += 1
                End If
                s = Stream.ReadLine()
            Loop
        Catch Excep As Exception
            If Verbose Then Lg(aj_44.aj_227("aj_1371") & p.Script & aj_44.aj_227("aj_696") & Excep.Message)
            ' A read error discards any lines read so far, and Finally still closes the reader.
            Script = Nothing
            Exit Function
        Finally
            Stream.Close()
        End Try
        If i = 0 Then Return New String() {}

        For i = 0 To Script.Length - 1
            Script(i) = SubVars(Script(i))
        Next i
        Return Script
    End Function


    ''' <summary>
    ''' Cuts the line at the first aj_916 value, then replaces the first occurrence of each of the
    ''' six variable tokens with the matching server, port, logon or Aj_378 login value.
    ''' </summary>
    Private Function SubVars(ByVal sz As String) As String
        Dim Vars() As String = {aj_44.aj_227("aj_1372"), aj_44.aj_227("aj_1373"), aj_44.aj_227("aj_1374"), aj_44.aj_227("aj_1375"), aj_44.aj_227("aj_1376"), aj_44.aj_227("aj_1377")}
        Dim Subst As String
        Dim Pos As Integer
        Dim Ctr As Integer
        Dim Key As String
        Dim Find As String

        Pos = sz.IndexOf(aj_44.aj_227("aj_916"))
        If Pos > 0 Then
            ' Keeps Pos-1 characters, so with the marker at zero-based index 10 only the first 9
            ' characters survive, then the result is trimmed; a marker at index 0 leaves the whole
            ' line in place.
            Key = Mid(sz, 1, Pos - 1).Trim
        Else
            Key = sz.Trim
        End If

        For Ctr = 0 To Vars.Length - 1
            ' The search runs on an uppercased copy but splices into Key itself, and variables are
            ' tried in array order, so text substituted earlier can itself be matched by a later
            ' token.
            Pos = InStr(Key.ToUpper, aj_44.aj_227("aj_1379") & Vars(Ctr))
            If Pos Then
                Subst = aj_44.aj_227("aj_46")

                Find = Vars(Ctr)
                Select Case Find
                    Case aj_44.aj_227("aj_1372")
                        Subst = Server
                    Case aj_44.aj_227("aj_1373")
                        Subst = CStr(Port)
                    Case aj_44.aj_227("aj_1374")
                        Subst = LogonID
                    Case aj_44.aj_227("aj_1375")
                        Subst = Password
                    Case aj_44.aj_227("aj_1376")
                        Subst = p.Login
                    Case aj_44.aj_227("aj_1377")
                        Subst = p.Password
                End Select
                ' For a 6-character token found at position 5, characters 1 to 4 are kept, then
                ' Subst, then the rest from character 11.
                Key = Mid(Key, 1, Pos - 1) & Subst & Mid(Key, Pos + (aj_44.aj_227("aj_1379") & Vars(Ctr)).Length)
            End If
        Next Ctr
        Return Key
    End Function
    ''' <summary>
    ''' Returns the text before the first aj_137 value, or the whole line when that value is absent
    ''' or at index 0; lines starting with aj_916 map to that marker.
    ''' </summary>
    Private Function GetCmd(ByVal sz As String) As String
        Dim Rc As Integer
        If Mid(sz, 1, 1) = aj_44.aj_227("aj_916") Then Return aj_44.aj_227("aj_916")
        Rc = sz.IndexOf(aj_44.aj_227("aj_137"))
        If Rc > 0 Then
            Return Mid(sz, 1, Rc)
        Else
            Return sz
        End If
    End Function
    ''' <summary>
    ''' Reads one reply, keeps reading while it spans several chunks, then checks it for szResp;
    ''' nocheck makes szResp a required prefix, otherwise it may appear anywhere in the reply.
    ''' </summary>
    Private Function ValidResponse(ByVal szResp As String, ByVal s As System.Net.Sockets.Socket, Optional ByVal nocheck As Boolean = False) As Boolean

        Dim inbuff(4096) As Byte
        Dim charsReceived As Integer
        Dim netBuffer As String = aj_44.aj_227("aj_46")


        ' Receive blocks until data arrives or the socket timeout throws; only the first
        ' charsReceived characters of the buffer are meaningful.
        charsReceived = s.Receive(inbuff, 4096, 0)
        netBuffer = Left$(System.Text.Encoding.ASCII.GetChars(inbuff), charsReceived)


        If charsReceived > 3 Then
            ' When the fourth character is the aj_842 value, reading continues until the buffer
            ' holds CRLF, the same first three characters and the aj_137 value; for a reply
            ' starting 220 that is CRLF, then 220, then the aj_137 value.
            If Mid(netBuffer, 4, 1) = aj_44.aj_227("aj_842") Then
                Dim finalDelim As Object
                finalDelim = vbCrLf & Mid(netBuffer, 1, 3) & aj_44.aj_227("aj_137")
                Do While InStr(netBuffer, finalDelim) = 0
                    charsReceived = s.Receive(inbuff, 4096, 0)
                    If charsReceived = 0 Then Exit Do
                    netBuffer = netBuffer & Left$(System.Text.Encoding.ASCII.GetChars(inbuff), charsReceived)
                Loop
            End If
        End If

        If Verbose Then Lg(aj_44.aj_227("aj_1384") & RegTools.ReplaceCrLf(netBuffer))
        If nocheck Then
            If szResp <> Left$(netBuffer, Len(szResp)) Then
                mLogMsgs.Add(aj_44.aj_227("aj_1385") & szResp & aj_44.aj_227("aj_1386") & Left$(netBuffer, Len(szResp)))
                If Verbose Then Lg(aj_44.aj_227("aj_1385") & szResp & aj_44.aj_227("aj_1386") & Left$(netBuffer, Len(szResp)))
                Return False
            End If
        ElseIf InStr(netBuffer, szResp) = 0 Then
            mLogMsgs.Add(aj_44.aj_227("aj_1385") & szResp)
            If Verbose Then Lg(aj_44.aj_227("aj_1385") & szResp)
            Return False
        End If
        Return True
    End Function


    ''' <summary>
    ''' Sends one line terminated by CRLF as ASCII and returns False instead of throwing when the
    ''' send fails, so callers decide the status.
    ''' </summary>
    Private Function SendCommand(ByVal szCmd As String, ByVal s As System.Net.Sockets.Socket) As Boolean
        Dim outbuff As Byte()
        Dim Outlen As Integer

        szCmd = szCmd & vbCrLf
        Outlen = System.Text.Encoding.ASCII.GetByteCount(szCmd)
        ReDim outbuff(Outlen)
        outbuff = System.Text.Encoding.ASCII.GetBytes(szCmd)
        ' The logged copy passes through Ck4Password, so a matching command's argument is replaced
        ' before it is logged.
        If Verbose Then Lg(aj_44.aj_227("aj_1388") & RegTools.ReplaceCrLf(Ck4Password(szCmd)))
        Try
            s.Send(outbuff, Outlen, 0)
        Catch Excep As Exception
            If Verbose Then Lg(aj_44.aj_227("aj_1389") & Excep.ToString)
            If Verbose Then Lg(aj_44.aj_227("aj_1390") & Excep.Source.ToString)
            If Verbose Then Lg(aj_44.aj_227("aj_1391") & Excep.Message.ToString)
            ' The failure record also goes through Ck4Password, so mLogMsgs never holds the
            ' unmasked text of a matching command.
            mLogMsgs.Add(aj_44.aj_227("aj_1392") & Ck4Password(szCmd))
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Returns a fixed aj_1354 plus aj_1393 text whenever the first four characters equal the
    ''' aj_1367 value; every other message is returned unchanged.
    ''' </summary>
    Private Function Ck4Password(ByVal szMsg As String) As String
        If Left(szMsg, 4) = aj_44.aj_227("aj_1367") Then Return aj_44.aj_227("aj_1354") & aj_44.aj_227("aj_1393")
        Return szMsg
    End Function


End Class
