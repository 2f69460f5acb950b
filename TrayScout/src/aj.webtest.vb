Imports System.Net
Imports System.Net.Sockets

''' <summary>
''' Runs one page check against a web server per GetPage call and keeps the outcome in Status,
''' ElapsedTime, LogMsgs and rData for the caller to read afterward.
''' </summary>
Public Class Aj_713 : Implements Aj_533

    ''' <summary>
    ''' Picks both the default port and the URL prefix: Std means 80 and PREFIX_INSECURE, Secure
    ''' means 443 and PREFIX_SECURE.
    ''' </summary>
    Public Enum ConnectionTypeEnum
        [Std] = 1
        [Secure] = 2
    End Enum

    ''' <summary>
    ''' Raised through OnLog by Lg, so only verbose steps reach listeners; summary lines go to
    ''' mLogMsgs instead.
    ''' </summary>
    Public Event Log As LogEventHandler Implements Aj_533.Log

    Private mServer As String
    Private mServerIPAddr As String
    Private mElapsedTime As Double
    ''' <summary>
    ''' Holds "P" after a passing check or "F" after a failing one; GetPage returns True only when
    ''' it is "P".
    ''' </summary>
    Private mStatus As Char
    ''' <summary>
    ''' Summary lines are appended on each call and never cleared here, so they build up across
    ''' repeated calls on one instance.
    ''' </summary>
    Private mLogMsgs As New ArrayList
    ''' <summary>
    ''' The whole raw reply text, header and body, from the last GetHTTPResponse call.
    ''' </summary>
    Private mrData As String
    Private mLogIdx As Short

    ''' <summary>
    ''' A value of zero makes GetPage fall back to RegTools.g.DefTimeOut; either way the result is
    ''' applied in milliseconds as the socket send and receive timeouts.
    ''' </summary>
    Private mMaxWaitTime As Integer
    Private mAttempts As Integer
    Private mVerbose As Boolean
    Private ThreadSeq As Short
    Private ConnType As ConnectionTypeEnum
    Private e As Aj_838
    ''' <summary>
    ''' The port typed by the caller; zero asks GetPage for the default port of ConnType, and it is
    ''' ignored whenever a proxy is used.
    ''' </summary>
    Public Port As Integer
    Public LogonID As String
    Public Password As String
    Public WebPage As String
    ''' <summary>
    ''' Held as a string, so GetPage compares it to the reply status as text.
    ''' </summary>
    Public MaxReturnCode As String
    ''' <summary>
    ''' Handed to Aj_50.Aj_61 at the start of each GetPage call to pick the proxy settings.
    ''' </summary>
    Public ProxyID As Integer

    ''' <summary>
    ''' Set on each GetPage call from whether Aj_50 reports a non-empty proxy address; Normalize also
    ''' reads it, so it must be set before the request is built.
    ''' </summary>
    Private UseProxy As Boolean = False
    Private szHeader As String
    ''' <summary>
    ''' Filled by ParseHTTPHeader on each reply; GetPage reads its Status and AuthProxy reads its
    ''' ProxyAuthType.
    ''' </summary>
    Private H As udtHTTPHeader
    Private szHTML As String

    Private p As Aj_50

    ''' <summary>
    ''' Defaults to a Std connection with verbose logging off.
    ''' </summary>
    Public Sub New(ByVal sThreadID As Short)
        ThreadSeq = sThreadID
        mLogIdx = 0
        ConnType = ConnectionTypeEnum.Std
        Verbose = False
    End Sub

    Public Sub New(ByVal sThreadID As Short, ByVal sConnType As ConnectionTypeEnum)
        ThreadSeq = sThreadID
        mLogIdx = 0
        ConnType = sConnType
        Verbose = False
    End Sub

    Public Property Server() As String Implements Aj_533.Server
        Get
            Server = mServer
        End Get
        Set(ByVal Value As String)
            mServer = Value
        End Set
    End Property

    Public Property ServerIPAddr() As String Implements Aj_533.ServerIPAddr
        Get
            ServerIPAddr = mServerIPAddr
        End Get
        Set(ByVal Value As String)
            mServerIPAddr = Value
        End Set
    End Property

    Public ReadOnly Property ElapsedTime() As Double Implements Aj_533.ElapsedTime
        Get
            ElapsedTime = mElapsedTime
        End Get
    End Property

    Public ReadOnly Property Status() As Char Implements Aj_533.Status
        Get
            Status = mStatus
        End Get
    End Property

    Public ReadOnly Property LogMsgs() As ArrayList Implements Aj_533.LogMsgs
        Get
            LogMsgs = mLogMsgs
        End Get
    End Property

    Public ReadOnly Property rData() As String Implements Aj_533.rData
        Get
            rData = mrData
        End Get
    End Property

    Public Property MaxWaitTime() As Integer Implements Aj_533.MaxWaitTime
        Get
            MaxWaitTime = mMaxWaitTime
        End Get
        Set(ByVal Value As Integer)
            mMaxWaitTime = Value
        End Set
    End Property

    Public Property Attempts() As Integer Implements Aj_533.Attempts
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

    ''' <summary>
    ''' Overridable, so a subclass can intercept every log record before the Log event fires.
    ''' </summary>
    Protected Overridable Sub OnLog(ByVal e As Aj_838)
        RaiseEvent Log(Me, e)
    End Sub

    Private Sub OnLogEvent(ByVal e As Aj_838) Implements Aj_533.OnLog
        Me.OnLog(e)
    End Sub

    ''' <summary>
    ''' Wraps the text in an Aj_838 record and raises it through OnLog; every verbose trace in this
    ''' class goes through here.
    ''' </summary>
    Private Function Lg(ByVal szMsg As String) As Boolean Implements Aj_533.Lg
        Dim e As Object = New Aj_838(szMsg)
        OnLog(e)
        e = Nothing
    End Function

    ''' <summary>
    ''' Resolves either the proxy or the target, connects, sends one GET request, reads the reply
    ''' until the peer closes it, and passes or fails on the reply status. Every failure path sets
    ''' Status to "F" and returns False.
    ''' </summary>
    Public Function GetPage() As Boolean Implements Aj_533.Aj_551

        Dim StartTime As Double
        Dim EndTime As Double
        ' Shadows the public Port field, so the defaulting below never changes the value the
        ' caller set.
        Dim Port As Integer
        Dim Timeout As Integer
        Dim hp As IPHostEntry
        Dim slocal As Socket
        Dim ep As IPEndPoint
        Dim blnConnected As Boolean
        Dim nErr As Exception
        Dim iErr As Exception

        Port = Me.Port

        ' A new Aj_50 is made on every call, so proxy settings are reloaded from ProxyID each
        ' time.
        p = New Aj_50
        p.Aj_61(ProxyID)
        UseProxy = (p.Addr <> G_NULLSTRING)

        If UseProxy Then
            If Verbose Then Lg("Resolving proxy server: " & p.Addr)
            Try
                hp = Dns.Resolve(p.Addr)
            Catch nErr
                mStatus = "F"
                mLogMsgs.Add("Cannot resolve the server.")
                mLogMsgs.Add(nErr.Message.ToString)
                If Verbose Then
                    Lg("Cannot resolve proxy server address.")
                    Lg(nErr.Message.ToString)
                End If
                GoTo ExitFunction
            End Try
            ' Only the first resolved address is used, for both the log line and the connection.
            If Verbose Then Lg("Address of proxy server = " & hp.AddressList(0).ToString)
        Else
            ' Resolve server address
            If Verbose Then Lg("Resolving target Server address: " & Server)
            Try
                hp = Dns.Resolve(Server)
            Catch iErr
                mStatus = "F"
                mLogMsgs.Add("Cannot resolve the server.")
                mLogMsgs.Add(iErr.Message.ToString)
                If Verbose Then
                    Lg("Cannot resolve server address.")
                    Lg(iErr.Message.ToString)
                End If
                GoTo ExitFunction
            End Try
            If Verbose Then Lg("Address of server = " & hp.AddressList(0).ToString)
        End If

        ' Initialize the Timeout
        If mMaxWaitTime = 0 Then
            ' A MaxWaitTime of zero selects the shared default timeout.
            Timeout = RegTools.g.DefTimeOut
            If Verbose Then Lg("Timeout set to default, " & CStr(Timeout) & " ms")
        Else
            Timeout = mMaxWaitTime
            If Verbose Then Lg("Timeout set to " & CStr(Timeout) & " ms")
        End If

        ' Use default port
        If UseProxy Then
            ' A proxy always takes its own port, whatever Port or ConnType say.
            Port = p.Port
            If Verbose Then Lg("Using proxy port = " & Port.ToString)
        Else
            If Port = 0 Then
                ' For example, with Port 0 and ConnType Secure, the connection goes to 443.
                If Me.ConnType = ConnectionTypeEnum.Std Then Port = 80 Else Port = 443
                If Verbose Then Lg("Using default port = " & Port.ToString)
            Else
                If Verbose Then Lg("Using Port = " & Port.ToString)
            End If
        End If

        ep = New IPEndPoint(hp.AddressList(0), Port)

        ' Create the socket and connect
        slocal = New Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp)
        ' These timeouts make a blocked Connect, Send or Receive throw, and the Catch below turns
        ' that into a failed check.
        slocal.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReceiveTimeout, Timeout)
        slocal.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.SendTimeout, Timeout)

        blnConnected = False
        Try

            If Verbose Then Lg("Attempting to connect...")
            ' DateAndTime.Timer counts seconds since midnight, and it is read before Connect, so
            ' the measured time covers the connection, the send and the full reply.
            StartTime = DateAndTime.Timer
            slocal.Connect(ep)
            blnConnected = True

            Dim pge As String
            ' Normalize builds an absolute URL line. Through a proxy, extra header lines follow:
            ' proxy login, Host and proxy connection, each joined with G_CRLF.
            pge = "GET " & Normalize(WebPage)
            If UseProxy Then
                If p.Login.Trim() <> G_NULLSTRING Then
                    pge = pge & G_CRLF & COMMAND_AUTHORIZATION & RegTools.Aj_460(p.Login.Trim() & ":" & p.Password.Trim())
                End If
                pge = pge & G_CRLF & COMMAND_HOST & Server
                pge = pge & G_CRLF & COMMAND_PROXY_CONNECTION
            End If

            ' Send GET request
            If Not Me.SendHTTPCommand(pge, slocal) Then
                mStatus = "F"
                mLogMsgs.Add("Could not retrieve page.")
                If Verbose Then Lg("Could not retrieve page.")
            Else
                ' Get the response
                GetHTTPResponse(slocal)
                ' This is a string comparison, so with MaxReturnCode "399" a status of "404" fails
                ' because "4" sorts after "3".
                If H.Status = G_NULLSTRING OrElse H.Status > MaxReturnCode Then
                    mStatus = "F"
                    mLogMsgs.Add("Test Failed: Invalid status = " & H.Status)
                    If Verbose Then Lg("Test Failed: Invalid status.")
                Else
                    ' format the milliseconds
                    EndTime = DateAndTime.Timer
                    ' Both times are scaled to milliseconds. Max clamps to zero because Timer
                    ' restarts at midnight, which would make the end time smaller than the start.
                    mElapsedTime = Math.Max(EndTime * 1000 - StartTime * 1000, 0)
                    mStatus = "P"
                    mLogMsgs.Add("Test Passed")
                    If Verbose Then Lg("Time taken = " & CStr(CLng(mElapsedTime)) & " ms")
                End If
            End If
        Catch OperationException As Exception
            ' Catches connect, send and receive errors, including timeouts thrown by
            ' GetHTTPResponse. blnConnected tells the two cases apart in the log.
            mStatus = "F"
            mLogMsgs.Add(OperationException.Message.ToString)
            If Verbose Then
                Lg(OperationException.ToString)
                If Not blnConnected Then Lg("Unable to connect to the server.") Else Lg("Connected; error occurred in a send or receive operation.")
            End If
        Finally
            ' Shutdown can throw when the socket never connected; that error is swallowed so the
            ' result set above is kept.
            Try
                slocal.Shutdown(SocketShutdown.Both)
            Catch IgnoreException As Exception
            End Try
            slocal.Close()
        End Try

ExitFunction:
        ' The name-resolution failures jump straight here, skipping the socket work.
        If mStatus = "P" Then GetPage = True
        Exit Function

    End Function

    ''' <summary>
    ''' Resends szMsg with a proxy authorization line, but only when a proxy login exists and the
    ''' last reply's ProxyAuthType begins with the basic scheme. It returns False only when there is
    ''' no login or the send fails.
    ''' </summary>
    Private Function AuthProxy(ByVal s As Socket, ByVal szMsg As String) As Boolean
        If p.Login.Trim() = G_NULLSTRING Then Return False
        ' Only the first five characters of the challenge are compared, after uppercasing.
        If Mid(H.ProxyAuthType, 1, 5).ToUpper = PROXY_AUTH_PROXY_AUTHENTICATE_BASIC Then
            szMsg = szMsg & _
                    G_CRLF & _
                    COMMAND_AUTHORIZATION & _
                    RegTools.Aj_460(p.Login.Trim() & ":" & p.Password.Trim()) & _
                    G_CRLF & G_CRLF
            ' A successful send is followed by a new read, which replaces H with the proxy's
            ' second reply.
            If Not SendHTTPCommand(szMsg, s) Then
                mStatus = "F"
                mLogMsgs.Add("Unable to login to proxy server")
                If Verbose Then Lg("Unable to login to proxy server")
                Return False
            Else
                GetHTTPResponse(s)
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Reads in chunks until Receive returns zero, which happens once the peer closes the
    ''' connection. It then splits the text into header and body and parses the header into H.
    ''' </summary>
    Private Function GetHTTPResponse(ByVal s As Socket) As Boolean

        Dim DataBuffer() As Byte
        Dim ReceiveBytes As Integer
        Dim data As String = G_NULLSTRING
        ' ReDim takes an upper bound, so the buffer holds &H601 bytes, but each Receive fills at
        ' most &H600.
        ReDim DataBuffer(&H600)
        ReceiveBytes = s.Receive(DataBuffer, &H600, 0)
        While ReceiveBytes > 0
            ' Caps the accumulated text at SHRT_MAX characters; once that is reached, later chunks
            ' add nothing but are still read until the connection closes.
            ReceiveBytes = Math.Min(ReceiveBytes, SHRT_MAX - Len(data))
            ' The whole buffer is decoded, and Left keeps only the bytes this Receive actually
            ' delivered, dropping stale bytes left over from an earlier, longer chunk.
            data = data & Left(New String(System.Text.ASCIIEncoding.ASCII.GetChars(DataBuffer)), ReceiveBytes)
            ReceiveBytes = s.Receive(DataBuffer, &H600, 0)
        End While

        mrData = data
        ' A reply with no blank line becomes all header and no body.
        szHeader = GetHeader(data)
        szHTML = GetHTML(data)

        ParseHTTPHeader(H, szHeader)

        If Verbose Then

            Dim nEOL As Short
            Dim szHead As String
            szHead = szHeader
            ' Logs the header one line at a time. Left takes nEOL+1 characters so that each logged
            ' piece keeps its CR LF, and Right then drops exactly those characters.
            While Len(szHead) > 0
                nEOL = InStr(szHead, G_CRLF)
                If nEOL = 0 Then
                    Lg("Header: " & szHead)
                    szHead = G_NULLSTRING
                Else
                    Lg("Header: " & RegTools.Aj_421(Left(szHead, nEOL + 1)))
                    szHead = Right(szHead, Len(szHead) - (nEOL + 1))
                End If
            End While
        End If

        Return True

    End Function

    ''' <summary>
    ''' Ends the request with two CRLF pairs, sends it as ASCII bytes, and reports False instead of
    ''' throwing when Send fails.
    ''' </summary>
    Private Function SendHTTPCommand(ByVal szCmd As String, ByVal s As Socket) As Boolean

        Dim nLen As Integer
        Dim buffer() As Byte
        Dim nErr As Exception
        ' The blank line that ends the header block, so callers pass their lines without a
        ' terminator.
        szCmd = szCmd & G_CRLF & G_CRLF

        ' ASCII encoding turns any non-ASCII character into '?', so one byte is sent per
        ' character.
        nLen = System.Text.ASCIIEncoding.ASCII.GetByteCount(szCmd)
        ReDim buffer(nLen)
        buffer = System.Text.ASCIIEncoding.ASCII.GetBytes(szCmd)
        ' Ck4Password masks credentials before the command reaches the log.
        If Verbose Then Lg("Sending command to server: " & RegTools.Aj_421(Ck4Password(szCmd)))

        Try
            s.Send(buffer, nLen, 0)
        Catch nErr
            If Verbose Then
                Lg("Could not send the command to the server due to this error:" & nErr.ToString)
                Lg("Source of exception = " & nErr.Source.ToString)
                Lg("Message = " & nErr.Message.ToString)
            End If
            ' The stored failure line carries the masked command, not the raw one.
            mLogMsgs.Add("Could not write command to server: " & Ck4Password(szCmd))
            Return False
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Masks credentials in text meant for logs. Each Authorization value is cut to the end of its
    ''' line, and the instance password is masked inside GET or connect-check commands. Any message
    ''' starting with COMMAND_STATUS is replaced entirely.
    ''' </summary>
    Private Function Ck4Password(ByVal szMsg As String) As String
        Dim nAuth As Integer
        Dim nEnd As Integer
        ' Matching ignores case. For "GET /" & CRLF & "Authorization: xyz", nAuth is 8, so Mid
        ' keeps the first 21 characters, through the colon, and COMMAND_REMOVED replaces " xyz".
        nAuth = InStr(1, szMsg, "Authorization:", CompareMethod.Text)
        While nAuth > 0
            nEnd = InStr(nAuth, szMsg, G_CRLF)
            If nEnd = 0 Then nEnd = Len(szMsg) + 1
            szMsg = Mid(szMsg, 1, nAuth + 13) & COMMAND_REMOVED & Mid(szMsg, nEnd)
            ' The search restarts past the 14-character key just written, so the inserted marker
            ' is never rescanned as a match.
            nAuth = InStr(nAuth + 14, szMsg, "Authorization:", CompareMethod.Text)
        End While
        If Trim(Me.Password) <> G_NULLSTRING Then
            ' Only the first occurrence of the password is masked, and only when characters 6
            ' onward match one of the two command constants.
            If Mid(szMsg, 6, 7).ToUpper = COMMAND_GET_CAPS Or Mid(szMsg, 6, 8).ToUpper = COMMAND_CONNECT_CHECK Then
                Dim ipos As Integer
                ipos = InStr(szMsg, Me.Password)
                If ipos > 0 Then
                    Return Mid(szMsg, 1, ipos - 1) & COMMAND_REMOVED & Mid(szMsg, ipos + Me.Password.Length)
                End If
            End If
        End If
        If Left(szMsg, 4) = COMMAND_STATUS Then Return COMMAND_BUSY & COMMAND_REMOVED
        Return szMsg
    End Function

    ''' <summary>
    ''' Builds the request target as prefix, then Server, then the escaped path, then VERSION and a
    ''' user-agent line. The target's login line is added when LogonID is non-empty.
    ''' </summary>
    Private Function Normalize(ByVal szMsg As String) As String
        Dim nPort As Integer
        Dim szExtra As String
        Dim s As String

        If ConnType = ConnectionTypeEnum.Secure Then
            s = PREFIX_SECURE
            nPort = 443
        Else
            s = PREFIX_INSECURE
            nPort = 80
        End If

        s = s & Server
        If UseProxy Then
            ' Through a proxy, a non-default port goes into the URL. For example, Secure with Port
            ' 8443 gives the prefix, Server, COL and "8443". Port 443 adds nothing.
            If Me.Port <> 0 And Me.Port <> nPort Then
                s = s & COL & Me.Port.ToString
            End If
        End If

        ' Get rid of any leading or trailing white spaces
        szMsg = Trim(szMsg)
        ' If empty string, default to slash
        If szMsg = G_NULLSTRING Then
            ' Making the empty path a single slash keeps the Substring call below from failing on
            ' an empty string.
            szMsg = SLASH & szMsg
        End If
        ' If the first char is not a slash, then add it
        If szMsg.Substring(0, 1) <> SLASH Then szMsg = SLASH & szMsg
        ' Replace the special characters as necessary
        szMsg = ReplSpecialChars(szMsg)

        szExtra = G_NULLSTRING
        If Trim(LogonID) <> G_NULLSTRING Then
            szExtra = G_CRLF & _
                    aj_44.aj_227("aj_759") & _
                    RegTools.Aj_460(LogonID.Trim() & COL & Password.Trim())
        End If

        ' The caller puts "GET " in front, and SendHTTPCommand later adds the closing CRLF pairs.
        Return s & szMsg & _
                VERSION & _
                G_CRLF & _
                _USER_AGENT_ & _
                RegTools.g.Version & _
                szExtra

    End Function

    ''' <summary>
    ''' For each character in SPEC_CHARS, replaces every occurrence with PERCENT followed by its
    ''' character code in hex. A space, code 32, would become PERCENT &amp; "20".
    ''' </summary>
    Private Function ReplSpecialChars(ByVal szMsg As String) As String

        Dim szChars As String
        Dim i As Integer
        Dim szChar As String
        Dim nPos As Integer

        ' Http request characters with special meaning
        szChars = SPEC_CHARS

        For i = 1 To Len(szChars)
            szChar = Mid(szChars, i, 1)
            nPos = InStr(szMsg, szChar)
            While nPos <> 0
                szMsg = Left(szMsg, nPos - 1) & PERCENT & Hex(Asc(szChar)) & Right(szMsg, Len(szMsg) - nPos)
                ' The search restarts from the start of the string after each replacement, because
                ' the string length has changed.
                nPos = InStr(szMsg, szChar)
            End While
        Next i

        Return szMsg

    End Function

    ''' <summary>
    ''' Returns the text before the first crlfcrlf, or all of it if there is none.
    ''' </summary>
    Private Function GetHeader(ByVal szData As String) As String
        Dim nEOH As Integer
        nEOH = InStr(szData, crlfcrlf)
        If nEOH = 0 Then
            Return szData
        Else
            Return Left(szData, nEOH - 1)
        End If
    End Function

    Private Function GetHTML(ByVal szData As String) As String
        Dim nEOH As Integer
        nEOH = InStr(szData, crlfcrlf)
        ' Mid starts at the blank line itself, so the body keeps the leading crlfcrlf; with no
        ' blank line the body is empty.
        If nEOH = 0 Then Return G_NULLSTRING Else Return Mid(szData, nEOH)
    End Function

    ''' <summary>
    ''' Fills every field of H from the header text; a key that is not found yields an empty string,
    ''' and Val turns a missing length into 0.
    ''' </summary>
    Private Function ParseHTTPHeader(ByRef H As udtHTTPHeader, ByVal szHead As String) As Boolean

        With H
            .Version = ExtractHeaderData(HTTP_VERSION, szHead)
            .Status = ExtractHeaderData(STATUS_CODE, szHead)
            .Explanation = ExtractHeaderData(EXPLANATION, szHead)
            .TransmissionDate = ExtractHeaderData(TRANSMISSION_DATE, szHead)
            .Server = ExtractHeaderData(SERVER_INFO, szHead)
            .MIMEVersion = ExtractHeaderData(MIME_VERSION, szHead)
            .ContentType = ExtractHeaderData(CONTENT_TYPE, szHead)
            .LastModified = ExtractHeaderData(LAST_MODIFIED_DATE, szHead)
            .AcceptRanges = ExtractHeaderData(ACCEPT_RANGES, szHead)
            .Connection = ExtractHeaderData(CONNECTION, szHead)
            .ETag = ExtractHeaderData(ETAG, szHead)
            .ContentLength = CLng(Val(ExtractHeaderData(CONTENT_LENGTH, szHead)))
            .ProxyAuthType = ExtractHeaderData(PROX_AUTH_TYPE, szHead)
        End With

        Return True

    End Function

    ''' <summary>
    ''' The three status-line keys are matched against strings from aj_44.aj_227 after uppercasing.
    ''' Every other key is found, ignoring case, as the key text followed by COL.
    ''' </summary>
    Private Function ExtractHeaderData(ByVal hKey As String, ByVal szHead As String) As String
        ' Given the Key, extract the required data and return it

        Dim nPos As Integer
        Dim szHKey As String

        ' make the key uppercase
        szHKey = UCase(hKey)

        Select Case szHKey
            ' Check explicitly for the first 3 keys, no colon (:)
            Case aj_44.aj_227("aj_782")
                ' The server version is the first token of the Status Line
                Return ParseStatusLine(szHead, 1)
            Case aj_44.aj_227("aj_783")
                ' The second token of the status line
                Return ParseStatusLine(szHead, 2)
            Case aj_44.aj_227("aj_784")
                ' The third token of the status line
                Return ParseStatusLine(szHead, 3)
            Case Else
                ' For all other returns
                ' Get the position of the key
                nPos = InStr(UCase(szHead), szHKey & COL)
                If nPos = 0 Then
                    Return G_NULLSTRING
                Else
                    ' Starts just past the colon and takes the rest of the text up to the next
                    ' CRLF, or to the end when there is none, then trims the spaces.
                    Dim szRest As String = Mid(szHead, nPos + Len(szHKey) + 1)
                    If InStr(szRest, G_CRLF) > 0 Then szRest = Left(szRest, InStr(szRest, G_CRLF) - 1)
                    Return Trim(szRest)
                End If
        End Select

    End Function

    ''' <summary>
    ''' Splits the first header line at spaces. For "HTTP/1.1 404 Not Found", index 1 gives
    ''' "HTTP/1.1", index 2 gives "404" and index 3 gives "Not Found".
    ''' </summary>
    Private Function ParseStatusLine(ByVal szHead As String, ByVal index As Integer)

        Dim nEOL As Short
        Dim szStatusline As String
        Dim nEOT As Short
        Dim szToken As String

        ' Find the end of the status line
        nEOL = InStr(szHead, G_CRLF)
        If nEOL = 0 Then
            szStatusline = szHead
        Else
            szStatusline = Left(szHead, nEOL - 1)
        End If

        ' Parse the first token
        nEOT = InStr(szStatusline, SPACE)
        If nEOT = 0 Then
            szToken = szStatusline
            szStatusline = G_NULLSTRING
        Else
            szToken = Left(szStatusline, nEOT - 1)
            szStatusline = Right(szStatusline, Len(szStatusline) - nEOT)
        End If
        ' With no space in the line, the whole line is token 1 and tokens 2 and 3 come back empty.
        If index = 1 Then Return szToken

        ' Parse the second token
        nEOT = InStr(szStatusline, SPACE)
        If nEOT = 0 Then
            szToken = szStatusline
            szStatusline = G_NULLSTRING
        Else
            szToken = Left(szStatusline, nEOT - 1)
            szStatusline = Right(szStatusline, Len(szStatusline) - nEOT)
        End If
        If index = 2 Then Return szToken

        ' Anything else is the third token
        Return szStatusline

    End Function

    ''' <summary>
    ''' One parsed reply header. Status stays text, and ContentLength is the only numeric field.
    ''' </summary>
    Public Structure udtHTTPHeader
        Public Version As String
        Public Status As String
        Public Explanation As String
        Public TransmissionDate As String
        Public Server As String
        Public MIMEVersion As String
        Public ContentType As String
        Public LastModified As String
        Public AcceptRanges As String
        Public Connection As String
        Public ETag As String
        Public ContentLength As Long
        Public ProxyAuthType As String
    End Structure

End Class
