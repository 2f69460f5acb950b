Imports System.Net
Imports System.IO
Imports System.Threading
Imports System.Net.Sockets
Imports System.Security.Cryptography.X509Certificates
Imports System.Security.Cryptography

''' <summary>
''' Runs one web availability check per call to Aj_1335 and reports the outcome through Status,
''' ElapsedTime, LogMsgs and rData. Server, Port, WebPage, MaxReturnCode, LogonID, Password and
''' ProxyID must be set before that call.
''' </summary>
Public Class Aj_1568
    Implements IServerQuery ' implements the Interface IAJLog (basic logging)
    ''' <summary>
    ''' OnLog raises this for every message passed to Lg. Aj_1335 calls Lg only when Verbose is
    ''' True, so with Verbose off listeners receive nothing.
    ''' </summary>
    Public Event Log As LogEventHandler Implements IServerQuery.Log
    Enum ConnectionTypeEnum
        Std = 1
        Secure = 2
    End Enum
    Dim mServer As String
    Dim mServerIPAddr As String
    Dim mElapsedTime As Double
    ''' <summary>
    ''' Holds vbNullChar while a check runs, "F" after any failure and "P" after a pass. Aj_1335
    ''' returns True only when it ends as "P".
    ''' </summary>
    Dim mStatus As Char
    ''' <summary>
    ''' Receives the summary messages of each check whether or not Verbose is set. Nothing in this
    ''' class empties it, so an instance used for several checks keeps appending.
    ''' </summary>
    Dim mLogMsgs As New ArrayList
    ''' <summary>
    ''' Set to the rebuilt status line and response headers once a response arrives. It keeps its
    ''' earlier value when a check fails before that point.
    ''' </summary>
    Dim mrData As String
    Dim mLogIdx As Int16
    Private ThreadSeq As Int16
    Private ConnType As quadeTro.Aj_1568.ConnectionTypeEnum
    Dim mMaxWaitTime As Integer ' in seconds
    Dim mAttempts As Integer ' amt of time to attempt connect
    Dim mVerbose As Boolean
    Public Port As Integer
    Private e As Aj_1618
    Public LogonID As String
    Public Password As String
    Public WebPage As String
    ''' <summary>
    ''' Kept as a string. It is converted with CDbl to decide on redirects and later compared with
    ''' the status code taken from the response.
    ''' </summary>
    Public MaxReturnCode As String
    ''' <summary>
    ''' Passed to p.Aj_309 at the start of every check. Afterwards p.Addr and p.Port decide whether
    ''' the proxy is used and where.
    ''' </summary>
    Public ProxyID As Integer
    ''' <summary>
    ''' This class only ever sets it to True, so once a check on an instance has used a proxy, later
    ''' checks on that instance keep the proxy route.
    ''' </summary>
    Private UseProxy As Boolean = False

    ''' <summary>
    ''' Builds a checker with the standard connection type and Verbose off, and stores sThreadID in
    ''' ThreadSeq.
    ''' </summary>
    Public Sub New(ByVal sThreadID As Int16)
        ThreadSeq = sThreadID
        mLogIdx = 0
        ConnType = ConnectionTypeEnum.Std
        Verbose = False
    End Sub

    Public Sub New(ByVal sThreadID As Int16, ByVal sConnType As ConnectionTypeEnum)
        ThreadSeq = sThreadID
        mLogIdx = 0
        ConnType = sConnType
        Verbose = False
    End Sub

    Property Server() As String Implements IServerQuery.Server
        Get
            Return mServer
        End Get
        Set(ByVal Value As String)
            mServer = Value
        End Set
    End Property

    Property ServerIPAddr() As String Implements IServerQuery.ServerIPAddr
        Get
            Return mServerIPAddr
        End Get
        Set(ByVal Value As String)
            mServerIPAddr = Value
        End Set
    End Property

    Property MaxWaitTime() As Integer Implements IServerQuery.MaxWaitTime
        Get
            Return mMaxWaitTime
        End Get
        Set(ByVal Value As Integer)
            mMaxWaitTime = Value
        End Set
    End Property

    Property Attempts() As Integer Implements IServerQuery.Attempts
        Get
            Return mAttempts
        End Get
        Set(ByVal Value As Integer)
            mAttempts = Value
        End Set
    End Property

    Property Verbose() As Boolean Implements IServerQuery.Verbose
        Get
            Return mVerbose
        End Get
        Set(ByVal Value As Boolean)
            mVerbose = Value
        End Set
    End Property

    ReadOnly Property ElapsedTime() As Double Implements IServerQuery.ElapsedTime
        Get
            Return mElapsedTime
        End Get
    End Property


    ReadOnly Property Status() As Char Implements IServerQuery.Status
        ' a read only property
        Get
            Return mStatus
        End Get
    End Property

    ReadOnly Property LogMsgs() As ArrayList Implements IServerQuery.LogMsgs
        ' a read only property
        Get
            Return mLogMsgs
        End Get
    End Property

    ReadOnly Property rData() As String Implements IServerQuery.rData
        ' read only, contains raw data
        Get
            Return mrData
        End Get
    End Property


    Protected Overridable Sub OnLog(ByVal e As Aj_1618)
        RaiseEvent Log(Me, e)
    End Sub

    Private Sub Interface_OnLog(ByVal e As Aj_1618) Implements IServerQuery.OnLog
        OnLog(e)
    End Sub

    ''' <summary>
    ''' Wraps the message in an Aj_1618 and raises Log through OnLog. No value is assigned, so the
    ''' Boolean result is always False.
    ''' </summary>
    Private Function Lg(ByVal szMsg As String) As Boolean Implements IServerQuery.Lg
        Dim eArgs As New Aj_1618(szMsg)
        OnLog(eArgs)
        eArgs = Nothing
    End Function
    ''' <summary>
    ''' Runs one full check: a DNS lookup, a plain TCP connect to prove the port answers, then a GET
    ''' whose status code is compared with MaxReturnCode. Every Exit Function before the end leaves
    ''' the result at its default of False.
    ''' </summary>
    Public Function Aj_1335() As Boolean Implements IServerQuery.Execute
        ' a pared down version that doesn't mess with the BuildGETRequest() junk we were using before
        ' and is far less awkward to implement
        Dim iPort As Integer = Me.Port
        ' Reset first so that the "F" test after the connect step reflects only this run.
        mStatus = CChar(vbNullChar)
        p = New Aj_378
        p.Aj_309(Me.ProxyID)
        ' A proxy record whose Addr is vbNullChar means no proxy, and the host in Server is
        ' resolved instead.
        UseProxy = (p.Addr <> vbNullChar)
        Dim IPHE As System.Net.IPHostEntry
        If UseProxy Then
            If Verbose = True Then Call Lg("Resolving " & p.Addr)
            Try
                ' show the 1st IP of each in IPHostEntry.AddressList(0).AddressString
                IPHE = System.Net.Dns.Resolve(p.Addr)
            Catch ex As Exception
                ' A failed lookup ends the check at once, because there is no address to connect
                ' to.
                mStatus = "F"
                mLogMsgs.Add("Error during DNS Lookup:")
                mLogMsgs.Add(ex.Message.ToString)
                If Verbose = True Then
                    Lg("Error during DNS Lookup:")
                    Lg(ex.Message.ToString)
                End If
                Exit Function
            End Try
            ' Only the first address in the list is used, and that same entry becomes the connect
            ' endpoint below.
            If Verbose = True Then Lg("Resolved To " & IPHE.AddressList(0).ToString)
        Else
            If Verbose = True Then Lg("Resolving " & Server)
            Try
                ' show the 1st IP of each in IPHostEntry.AddressList(0).AddressString
                IPHE = System.Net.Dns.Resolve(Server)
            Catch ex As Exception
                mStatus = "F"
                mLogMsgs.Add("Error during DNS Lookup:")
                mLogMsgs.Add(ex.Message.ToString)
                If Verbose = True Then
                    Lg("Error during DNS Lookup:")
                    Lg(ex.Message.ToString)
                End If
                Exit Function
            End Try
            If Verbose = True Then Lg("Resolved To " & IPHE.AddressList(0).ToString)
        End If

        Dim TimeOut As Integer
        ' Zero means unset, so the application-wide default from Aj_714.g is used instead.
        If MaxWaitTime = 0 Then
            TimeOut = RegTools.g.DefTimeOut
            If Verbose = True Then
                Lg("Setting Max Wait Time to " & TimeOut & " seconds")
            End If
        Else
            ' This value is passed unchanged to the socket options and to Wreq.Timeout below.
            TimeOut = MaxWaitTime
            If Verbose = True Then
                Lg("Maximum Wait Time is set to: " & TimeOut & " seconds")
            End If
        End If
        If UseProxy = True Then
            ' Through a proxy the TCP test targets the proxy's own port. Port then only affects
            ' the URL that Normalize builds.
            iPort = p.Port
            If Verbose = True Then Lg("Proxy Connection, connecting on port " & iPort.ToString)
        Else
            ' Zero means unset. 443 matches the https prefix that Normalize always uses, so both
            ' steps agree on the default port.
            If iPort = 0 Then
                iPort = 443
                If Verbose = True Then
                    Lg("Using default port " & iPort.ToString)
                End If
            Else
                If Verbose = True Then
                    Lg("Use port " & iPort.ToString)
                End If
            End If
        End If

        ' Built from the first resolved address. The socket below is created for the InterNetwork
        ' address family.
        Dim IPEP As New System.Net.IPEndPoint(IPHE.AddressList(0), iPort)


        Dim Sock As New System.Net.Sockets.Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp)
        Sock.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReceiveTimeout, TimeOut)
        Sock.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.SendTimeout, TimeOut)
        Sock.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.Debug, TimeOut)
        Dim bConnectOK As Boolean = False
        Dim StartTime As Double
        ' Only proves that the TCP port accepts a connection. Nothing is sent, and Finally shuts
        ' down and closes the socket whether or not Connect succeeded.
        Try
            If Verbose = True Then
                Call Lg("Attempting connect")
            End If
            ' Timer counts seconds since midnight. The start is taken before Connect, so
            ' ElapsedTime covers the TCP connect plus the whole HTTP request.
            StartTime = DateAndTime.Timer
            Sock.Connect(IPEP)
            bConnectOK = True
        Catch ex As Exception
            mStatus = "F"
            mLogMsgs.Add(ex.Message.ToString)
            If Verbose = True Then
                Call Lg(ex.ToString)
                ' bConnectOK is still False whenever Connect itself threw, because nothing after
                ' it in the Try can fail.
                If bConnectOK = False Then
                    ' connect failed recorded
                    Call Lg("Connect failed")
                Else
                    ' error occurred after connect
                    Call Lg("Error while connected")
                End If
            End If
        Finally
            ' Errors from shutting down a socket that never connected are swallowed so they cannot
            ' replace the original failure; Close runs regardless.
            Try
                Sock.Shutdown(SocketShutdown.Both)
            Catch ei As Exception
            Finally
                Sock.Close()
            End Try
        End Try


        ' A failed connect skips the HTTP step entirely and returns False through the skipend
        ' label.
        If mStatus = "F" Then
            ' we were unable to connect so exit
            Aj_1335 = False
            GoTo skipend
        End If
        Dim u As Object = Normalize(WebPage)

        'Create the web request.  WebPage does not contain the Protocol at this point.
        Wreq = WebRequest.Create(u)
        Wreq.Method = "GET"
        Wreq.UserAgent = "FenriTor On-Demand Scout Version " & RegTools.g.Version
        ' With a limit above 300 a redirect status can count as a pass, so redirects are not
        ' followed and the 3xx code itself is compared.
        If CDbl(MaxReturnCode) > 300 Then 'don't allow auto redirect
            Wreq.AllowAutoRedirect = False
        End If
        Wreq.Timeout = TimeOut ' Defaults to 100 seconds

        Dim Creds As New CredentialCache
        ' Comparing with Nothing treats Nothing as an empty string, so credentials are added only
        ' when LogonID is non-blank after trimming. The same credential answers both Basic and
        ' Negotiate challenges for the page URI.
        If LogonID.Trim <> Nothing Then
            Dim myNetworkCredential As New NetworkCredential(LogonID.Trim, Password.Trim)
            Creds.Add(New Uri(u), "Basic", myNetworkCredential)
            Creds.Add(New Uri(u), "Negotiate", myNetworkCredential)
            Wreq.Credentials = Creds
        End If

        If UseProxy = True Then
            ' The proxy URL always uses http and p.Port. Proxy credentials follow the same
            ' non-blank login rule as the page credentials.
            Dim wProxy As New WebProxy("http://" & p.Addr & ":" & p.Port)
            Dim Creds2 As New CredentialCache
            If p.Login.Trim <> Nothing Then
                Dim myProxyCredential As New NetworkCredential(p.Login.Trim, p.Password.Trim)
                Creds2.Add(New Uri("http://" & p.Addr), "Basic", myProxyCredential)
                Creds2.Add(New Uri("http://" & p.Addr), "Negotiate", myProxyCredential)
                wProxy.Credentials = Creds2
            End If

            Wreq.Proxy = wProxy
        Else
            ' The empty proxy sends the request straight to the server rather than through any
            ' default proxy setting.
            Wreq.Proxy = GlobalProxySelection.GetEmptyWebProxy
        End If

        ' Cleared before the request so that rData and header parsing never see a header from an
        ' earlier run.
        szHeader = vbNullChar
        ' Setting this process-wide policy routes certificate checks into CertPolicy, which fills
        ' the shared Certs and CertErrs collections read in the TrustFailure branch.
        ServicePointManager.CertificatePolicy = New CertPolicy
        ' A string literal is interned, so every instance in the process locks the same object.
        ' This serializes each request together with the reading and clearing of the shared
        ' certificate collections.
        SyncLock "soCerts"
            Dim Wresp As HttpWebResponse
            Try
                If Verbose = True Then
                    Lg("Getting Response From " & Wreq.RequestUri.ToString)
                End If
                Try
                    Wresp = Wreq.GetResponse
                Catch wex As Net.WebException When wex.Status = WebExceptionStatus.ProtocolError AndAlso Not wex.Response Is Nothing
                    Wresp = wex.Response
                End Try
                ' Rebuilds a status line in the form ParseStatusLine expects. For example,
                ' protocol version 1.1 and code 200 give HTTP/1.1 200 OK.
                Me.szHeader = "HTTP/" & Wresp.ProtocolVersion.ToString.Trim & " " & CInt(Wresp.StatusCode) & " " & Wresp.StatusDescription
                If Verbose = True Then
                    Lg("Got header: " & szHeader)
                End If
                szHeader += ControlChars.CrLf
                ' Each header is appended as a "name: value" line ending in CRLF. The extra CRLF
                ' after the loop closes the block with an empty line.
                Dim Sc As IEnumerator = Wresp.Headers.GetEnumerator
                While Sc.MoveNext
                    Me.szHeader = szHeader & Sc.Current.ToString & ": " & Wresp.Headers.Item(Sc.Current.ToString).Trim & ControlChars.CrLf
                    If Verbose = True Then
                        Lg("Got header: " & Sc.Current.ToString & ": " & Wresp.Headers.Item(Sc.Current.ToString).Trim)
                    End If
                End While
                szHeader += ControlChars.CrLf
                mrData = szHeader
                ' Fills the private field H. Only H.Status is read afterwards.
                Call ParseHTTPHeader(H, szHeader)
                ' A status above the limit is a failure even though the server answered. Exit
                ' Function leaves ElapsedTime unchanged and the result False.
                If H.Status > MaxReturnCode Then
                    ' The result was an error
                    mStatus = "F"
                    mLogMsgs.Add("Report Max Return Code received: " & H.Status)
                    If Verbose = True Then
                        Lg("Report Max Return Code received")
                    End If
                    Exit Function
                End If
                Dim stTime As Double = DateAndTime.Timer
                ' Both Timer readings are scaled by 1000, so the value is in milliseconds: a start
                ' of 10.25 and an end of 10.75 give 500. A run that crosses midnight makes the
                ' difference negative, and Max turns it into 0.
                mElapsedTime = Math.Max(((stTime * 1000)) - (StartTime * 1000), 0)
                mStatus = "P"
                mLogMsgs.Add("Test Passed")
                If Verbose = True Then
                    Lg("Elapsed Time: " & CLng(ElapsedTime) & " seconds")
                End If
            Catch we As Net.WebException
                mStatus = "F"
                ' The request reports this status when CertPolicy rejects the certificate, so the
                ' collected problems and certificates explain the failure.
                If we.Status = WebExceptionStatus.TrustFailure Then
                    ' Error had something to do with the SSL Certificate
                    ' we want to inform the user more about this
                    ' (CL does not have a provision for storing or discarding the SSL certificate)
                    ' We capture that info in our static CertErrs and Certs
                    ' Use that as the error message
                    mLogMsgs.Add(we.Message)
                    If Verbose = True Then
                        Lg(we.Message)
                    End If
                    ' Each CErr holds a distinct problem code that CertPolicy stored once, with
                    ' its enum member name as the text.
                    Dim enm As IEnumerator = CertErrs.GetEnumerator
                    Dim aCert As CErr
                    While enm.MoveNext
                        aCert = enm.Current()
                        mLogMsgs.Add(aCert.ErrMsg & "   Problem Number " & Format(aCert.ErrNum, "0x0"))
                        If Verbose = True Then
                            Lg(aCert.ErrMsg & "   Problem Number " & Format(aCert.ErrNum, "0x0"))
                        End If
                    End While
                    ' Certs holds every distinct certificate seen during validation, keyed by
                    ' subject name, not only the ones with problems.
                    enm = Certs.GetEnumerator
                    Dim aGoodCert As X509Certificate
                    While enm.MoveNext
                        aGoodCert = enm.Current
                        mLogMsgs.Add("   A good Cert was Returned")
                        If Verbose = True Then
                            Lg("   A good Cert was Returned")
                        End If
                        mLogMsgs.Add("      Name:   " & aGoodCert.GetName())
                        If Verbose = True Then
                            Lg("      Name:   " & aGoodCert.GetName())
                        End If
                        mLogMsgs.Add("      Issuer: " & aGoodCert.GetIssuerName())
                        If Verbose = True Then
                            Lg("      Issuer: " & aGoodCert.GetIssuerName())
                        End If
                        mLogMsgs.Add("      Effective: " & aGoodCert.GetEffectiveDateString() & " Expiration: " & aGoodCert.GetExpirationDateString())
                        If Verbose = True Then
                            Lg("      Effective: " & aGoodCert.GetEffectiveDateString() & " Expiration: " & aGoodCert.GetExpirationDateString())
                        End If
                    End While
                    ' The Collection is 1-based, so removing item 1 repeatedly empties it. Both
                    ' collections are cleared so the next rejected request reports only its own
                    ' certificates.
                    While CertErrs.Count > 0
                        CertErrs.Remove(1)
                    End While
                    Certs.Clear()
                Else
                    ' Other web errors, such as timeouts, are reported by their
                    ' message alone.
                    mLogMsgs.Add(we.Message)
                    If Verbose = True Then
                        Lg(we.Message)
                    End If
                End If

                Exit Function
            Catch ed As Exception
                ' who knows
                mStatus = "F"
                mLogMsgs.Add(ed.Message)
                If Verbose = True Then
                    Lg(ed.Message)
                End If
                Exit Function
            Finally
                Try
                    ' Wresp is Nothing when no response was received, so any error from Close is
                    ' swallowed here.
                    Wresp.Close()
                Catch efinal As Exception
                End Try
            End Try
        End SyncLock
        If mStatus = "P" Then
            Aj_1335 = True
        Else
            Aj_1335 = False
        End If
        Exit Function
skipend:
    End Function

    ''' <summary>
    ''' Builds the request URL from Server, Port and the page path. The path is trimmed, given a
    ''' leading slash and escaped by ReplSpecialChars.
    ''' </summary>
    Private Function Normalize(ByVal szMsg As String) As String
        Dim DefPort As Integer = 443
        Dim Prefix As String = "https://"
        Dim retStr As String
        retStr = Prefix
        retStr = retStr & Server
        ' The port is written only when it is nonzero and not 443, because https implies 443.
        If Port <> 0 And Port <> DefPort Then
            retStr = retStr & ":" & Port.ToString
        End If

        'first, make sure it starts with a "/"
        szMsg = Trim(szMsg)
        If szMsg = "" Then
            szMsg = "/" & szMsg
        Else
            If szMsg.Substring(0, 1) <> "/" Then
                szMsg = "/" & szMsg
            End If
        End If

        szMsg = ReplSpecialChars(szMsg)
        Return retStr & szMsg

    End Function

    ''' <summary>
    ''' Replaces each sSpec character in the path with a percent sign followed by the hex of its
    ''' character code. For example, a space (code 32) becomes %20 and a pipe (code 124) becomes
    ''' %7C.
    ''' </summary>
    Private Function ReplSpecialChars(ByVal szMsg As String) As String
        Dim sSpec As String = """<>" & vbTab & "#%{}|\^   "
        Dim i As Integer = 1
        Dim l As Integer
        Dim ch As String
        '   &HnnH
        For i = 1 To Len(sSpec)
            ch = Mid$(sSpec, i, 1)
            l = InStr(szMsg, ch)
            While l
                szMsg = Left$(szMsg, l - 1) & "%" & Hex$(Asc(ch)) _
                    & Right$(szMsg, Len(szMsg) - l)
                ' The search resumes just after the inserted percent sign, so the same character
                ' is not matched again inside its own replacement.
                l = InStr(l + 1, szMsg, ch)
            End While
        Next i
        Return szMsg
    End Function

    ''' <summary>
    ''' Always returns True. Keys that are not found leave their field as an empty string, and
    ''' ContentLength is 0 when its value is missing or not numeric.
    ''' </summary>
    Private Function ParseHTTPHeader(ByRef H As HTTPHeader, ByVal szHead As String) As Boolean
        'This subroutine extracts all the information
        'from an incoming header and puts it in the
        'correct variables.
        'Look in the HTTPHeader for the different
        'keys and values
        H.Version = ExtractHeaderData("HTTP_VERSION", szHead)
        H.Status = ExtractHeaderData("HTTP_STATUS", szHead)
        H.Explanation = ExtractHeaderData("HTTP_EXPLANATION", szHead)
        H.TransmissionDate = ExtractHeaderData("DATE", szHead)
        H.Server = ExtractHeaderData("SERVER", szHead)
        H.MIMEVersion = ExtractHeaderData("MIME_VERSION", szHead)
        H.ContentType = ExtractHeaderData("CONTENT_TYPE", szHead)
        H.LastModified = ExtractHeaderData("LAST_MODIFIED", szHead)
        H.AcceptRanges = ExtractHeaderData("ACCEPT_RANGES", szHead)
        H.Connection = ExtractHeaderData("CONNECTION", szHead)
        H.ETag = ExtractHeaderData("ETAG", szHead)
        H.ContentLength = Val(ExtractHeaderData("CONTENT_LENGTH", szHead))
        H.ProxyAuthType = ExtractHeaderData("PROXY_AUTHENICATION_TYPE", szHead)


        Return True


    End Function

    ''' <summary>
    ''' ParseStatusLine answers the three status-line keys. Any other key is searched
    ''' case-insensitively as the key followed by a colon, and the text after the colon up to the
    ''' next line break is returned; an absent key gives an empty string.
    ''' </summary>
    Private Function ExtractHeaderData(ByVal hKey As String, ByVal szHead As String) As String
        Dim l As Integer
        Dim tc As String = UCase$(hKey)
        Select Case tc
            Case "HTTP_VERSION"
                Return ParseStatusLine(szHead, 1)
            Case "HTTP_STATUS"
                Return ParseStatusLine(szHead, 2)
            Case "HTTP_EXPLANATION"
                Return ParseStatusLine(szHead, 3)
        End Select
        Dim i As Integer
        l = InStr(UCase$(szHead), tc & ":")
        If l = 0 Then
            Return ""
        Else
            i = InStr(Mid(szHead, l + Len(tc) + 1), vbNewLine)
            Return Trim(Mid(szHead, l + Len(tc) + 1, i))
        End If
    End Function

    ''' <summary>
    ''' Looks only at the text before the first CRLF. Index 1 returns the text before the first
    ''' space, index 2 the text between the first and second spaces, and any other index the rest.
    ''' So "HTTP/1.1 404 Not Found" gives "HTTP/1.1", "404" and "Not Found".
    ''' </summary>
    Private Function ParseStatusLine(ByVal szHead As String, ByVal index As Integer)
        ' Apparently in the terms of the protocol, the status line is composed as follows:
        ' HTTP-Version SP Status-Code SP Reason-Phrase
        ' There are 3 possible values to return, which are separated by SPs
        Dim i As Int16
        Dim l As String
        i = InStr(szHead, vbCrLf)
        If i = 0 Then
            l = szHead
        Else
            l = Left(szHead, i - 1)
        End If
        i = InStr(l, " ")
        Dim r As String
        Dim v As String
        ' A line with no space yields the whole line as the version and empty strings for the code
        ' and the phrase.
        If i = 0 Then
            v = l
            l = ""
        Else
            v = Left(l, i - 1)
            l = Right(l, Len(l) - i)
        End If
        If index = 1 Then Return v

        i = InStr(l, " ")
        If i = 0 Then
            r = l
            l = ""
        Else
            r = Left(l, i - 1)
            l = Right(l, Len(l) - i)
        End If
        If index = 2 Then Return r
        Return l
    End Function

    ''' <summary>
    ''' All instances share these collections, and CertPolicy fills them during any request in the
    ''' process. Only the TrustFailure branch of Aj_1335 reads and clears them.
    ''' </summary>
    Private Shared Certs As New X509CertificateCollection
    Private Shared CertErrs As New Collection
    ''' <summary>
    ''' Handles every certificate check the framework routes to it, records what it sees, and
    ''' decides whether the connection may go ahead.
    ''' </summary>
    Public Class CertPolicy
        Implements ICertificatePolicy
        ''' <summary>
        ''' When True, certificates with problems are accepted while their problems are still
        ''' recorded.
        ''' </summary>
        Public Shared DefaultValidate As Boolean = False

        ''' <summary>
        ''' Stores each problem code once, however often it occurs, and skips code 0, which means no
        ''' problem. It then stores the certificate unless one with the same subject name is already
        ''' held. Returning False makes the request fail with TrustFailure.
        ''' </summary>
        Function CheckValidationResult(ByVal srvPoint As System.Net.ServicePoint, ByVal cert As System.Security.Cryptography.X509Certificates.X509Certificate, ByVal request As System.Net.WebRequest, ByVal problem As Integer) As Boolean Implements System.Net.ICertificatePolicy.CheckValidationResult
            Dim aCert As X509Certificate
            Dim aCE As CErr
            Dim enm As IEnumerator
            Dim IsFound As Boolean = False
            enm = CertErrs.GetEnumerator
            While enm.MoveNext
                aCE = enm.Current
                ' look for that error number. We only want to store each type of error once
                If aCE.ErrNum = problem Then
                    ' we are already storing it, so we don't want to save it again
                    IsFound = True
                    Exit While
                End If
            End While
            If IsFound = False And problem <> 0 Then
                ' aCE is a structure, so both fields are overwritten here before the copy is
                ' added.
                aCE.ErrNum = problem
                aCE.ErrMsg = GetProblemMessage(problem)
                CertErrs.Add(aCE)
            End If
            IsFound = False
            enm = Certs.GetEnumerator
            While enm.MoveNext
                aCert = enm.Current
                If aCert.GetName = cert.GetName Then
                    IsFound = True
                    Exit While
                End If
            End While
            If IsFound = False Then
                Certs.Add(cert)
            End If
            Return problem = 0 OrElse DefaultValidate

        End Function

        ''' <summary>
        ''' Looks the code up by name in CertificateProblem. A code that is not a member gives
        ''' "Unknown Problem Number".
        ''' </summary>
        Private Function GetProblemMessage(ByVal Problem As CertificateProblem) As String
            Dim Msg As String
            Msg = vbNullChar
            Dim et As CertificateProblem
            Dim s As String
            s = System.Enum.GetName(et.GetType(), Problem)
            If Not s Is Nothing Then
                Msg = Msg & " " & s
            Else
                Msg = "Unknown Problem Number"
            End If
            Return Msg
        End Function

    End Class

    ''' <summary>
    ''' ParseHTTPHeader fills this from the rebuilt header text. Every field except ContentLength is
    ''' a raw string.
    ''' </summary>
    Public Structure HTTPHeader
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

    ''' <summary>
    ''' One recorded certificate problem: the code passed to CheckValidationResult and its enum
    ''' member name.
    ''' </summary>
    Public Structure CErr
        Public ErrNum As Integer
        Public ErrMsg As String
    End Structure

    ''' <summary>
    ''' Names for the problem codes passed to CheckValidationResult. GetProblemMessage turns a code
    ''' into its member name.
    ''' </summary>
    Public Enum CertificateProblem As Integer
        'The certificate has expired. -2146762495
        CertEXPIRED = &H800B0101
        'The certificates were not valid for the period of time during which file was signed. For example, certificate A signed file B
        '(at 12:00 PM) before certificate A was valid (perhaps starting at 1:00 PM), or after certificate A was no longer valid 
        '(ending at 11:00 AM). -2146762494
        CertVALIDITYPERIODNESTING = &H800B0102
        CertROLE = &H800B0103
        CertPATHLENCONST = &H800B0104
        CertCRITICAL = &H800B0105
        CertPURPOSE = &H800B0106
        CertISSUERCHAINING = &H800B0107
        CertMALFORMED = &H800B0108
        ''The root certificate is not trusted because it does not exist in the TRUSTEDPUBLISHER store. -2146762487
        CertUNTRUSTEDROOT = &H800B0109
        CertCHAINING = &H800B010A
        CertREVOKED = &H800B010C
        'The root certificate is not valid for the usage specified. -2146762483
        CertUNTRUSTEDTESTROOT = &H800B010D
        CertREVOCATION_FAILURE = &H800B010E
        ''The CN name of this certificate does not match the Web site. -2146762481 
        CertCN_NO_MATCH = &H800B010F
        ''The certificate is not valid for this usage. This is similar to CertPURPOSE above, -2146762480
        CertWRONG_USAGE = &H800B0110
        ''Unable to validate the certificate to a root certificate, or a certificate is not trusted. -2146762478
        CertUNTRUSTEDCA = &H800B0112
    End Enum

    ''' <summary>
    ''' Rebuilt on every request. Its text is copied into mrData and parsed into H.
    ''' </summary>
    Private szHeader As String
    Private H As HTTPHeader
    Private szHTML As String
    ''' <summary>
    ''' Aj_1335 creates this anew on every check and then reads its address, port and login for the
    ''' proxy.
    ''' </summary>
    Dim p As Aj_378
    Dim Wreq As HttpWebRequest
End Class

''' <summary>
''' Carries one log message from Lg to the handlers of the Log event.
''' </summary>
Public Class Aj_1618
    ' This class is used to facilitate events for the LogListener Class.
    ' We use it to pass a log message to the LogListener Class.
    Inherits EventArgs
    Private nMsg As String
    Public Sub New(ByVal szMsg As String)
        nMsg = szMsg
    End Sub
    ReadOnly Property Msg() As String
        Get
            Return nMsg
        End Get
    End Property
End Class
