Imports System.Security.Cryptography.X509Certificates
Imports System.Net
''' <summary>
''' Checks one secure web server per call to Aj_551: it resolves the server or proxy, proves a TCP
''' connection can be opened, then sends a GET through HttpWebRequest and judges the parsed status
''' against MaxReturnCode, leaving results in Status, ElapsedTime, LogMsgs and rData.
''' </summary>
Public Class Aj_788
    Implements Aj_533
    
    Public Event Log As LogEventHandler Implements Aj_533.Log

    ''' <summary>
    ''' Fields cut from the header text by ParseHTTPHeader; all are strings except ContentLength,
    ''' which Val turns into 0 when the header is missing or not numeric.
    ''' </summary>
    Public Structure Aj_789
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
    ''' Policy installed process-wide before each request. It records every nonzero problem code and
    ''' certificate in the shared CertErrs and Certs for the trust-failure report in Aj_551, and
    ''' answers DefaultValidate, False unless changed, so such a certificate fails the request.
    ''' </summary>
    Public Class Aj_822
        Implements System.Net.ICertificatePolicy
        '
        Public Shared DefaultValidate As Boolean = False
        '
        Public Function CheckValidationResult(ByVal srvPoint As System.Net.ServicePoint, _
            ByVal cert As System.Security.Cryptography.X509Certificates.X509Certificate, _
            ByVal request As System.Net.WebRequest, ByVal problem As Integer) As Boolean Implements System.Net.ICertificatePolicy.CheckValidationResult
            '
            Dim ThisCert As X509Certificate
            Dim ThisErr As Aj_793
            Dim bFND As Boolean
            '
            '  a certificate without problem is accepted
            If problem = 0 Then
                CheckValidationResult = True
                Exit Function
            End If
            '
            bFND = False
            ' CertErrs and Certs are Shared, so problems from every instance gather in one place
            ' until the trust-failure branch of Aj_551 empties them; each problem code is kept
            ' only once.
            For Each ThisErr In CertErrs
                If ThisErr.ErrNum = problem Then
                    bFND = True
                    Exit For
                End If
            Next
            If Not bFND Then
                ' ThisErr may still hold the last entry the loop visited, so both fields are
                ' overwritten before the copy is added.
                ThisErr.ErrNum = problem
                ThisErr.ErrMsg = GetProblemMessage(problem)
                CertErrs.Add(ThisErr)
            End If
            '
            bFND = False
            'add cert to collection if not there
            For Each ThisCert In Certs
                ' Certificates are matched by subject name, so two certificates with the same name
                ' are recorded once.
                If ThisCert.GetName = cert.GetName Then
                    bFND = True
                    Exit For
                End If
            Next
            If Not bFND Then
                Certs.Add(cert)
            End If
            '
            '  dflt return false on bad validation result
            CheckValidationResult = DefaultValidate
            '
        End Function
        ''' <summary>
        ''' Turns a problem code into its CertificateProblem member name with a leading space, e.g.
        ''' &amp;H800B0101 gives ' CertEXPIRED'; a code not in the enum returns a fixed text
        ''' instead.
        ''' </summary>
        Private Function GetProblemMessage(ByVal Problem As CertificateProblem) As String
            '
            Dim ProblemMsg As String
            ' TestEnum is used only for its type, which Enum.GetName needs to look the value up.
            Dim TestEnum As CertificateProblem
            '
            GetProblemMessage = ""
            '
            ProblemMsg = System.Enum.GetName(TestEnum.GetType, _
                Problem)
            If Not ProblemMsg Is Nothing Then
                GetProblemMessage = GetProblemMessage & " " & ProblemMsg
            Else
                GetProblemMessage = "Unspecified certificate problem: "
            End If
            '
        End Function
    End Class
    ''' <summary>
    ''' Sets quiet logging and the standard connection type; Aj_551 later trims LogonID and converts
    ''' MaxReturnCode, so both need values before it is called.
    ''' </summary>
    Public Sub New(ByVal sThreadID As Short)
    MyBase.New()
        ThreadSeq = sThreadID
        mLogIdx = 0
        ConnType = ConnectionTypeEnum.Std
        Verbose = False
    End Sub
    Public Sub New(ByVal sThreadID As Short, ByVal sConnType As ConnectionTypeEnum)
        MyBase.New()
        ThreadSeq = sThreadID
        mLogIdx = 0
        ConnType = sConnType
        Verbose = False
    End Sub
    '
    Public Property Server() As String Implements Aj_533.Server
    Get
        Server = mServer
    End Get
    Set(ByVal value As String)
        mServer = value
    End Set
    End Property
    '
    Public Property ServerIPAddr() As String Implements Aj_533.ServerIPAddr
    Get
        ServerIPAddr = mServerIPAddr
    End Get
    Set(ByVal value As String)
        mServerIPAddr = value
    End Set
    End Property
    '
    'set at connect time
    Public ReadOnly Property ElapsedTime() As Double Implements Aj_533.ElapsedTime
    Get
        '
        ElapsedTime = mElapsedTime
        '
    End Get
    End Property
    ''' <summary>
    ''' 'P' after a passing check and 'F' after a failure; Aj_551 resets it at the start of each
    ''' call.
    ''' </summary>
    Public ReadOnly Property Status() As Char Implements Aj_533.Status
    Get
        '
        Status = mStatus
        '
    End Get
    End Property
    ''' <summary>
    ''' Messages pile up across calls, because Aj_551 only adds to this list and never clears it.
    ''' </summary>
    Public ReadOnly Property LogMsgs() As ArrayList Implements Aj_533.LogMsgs
    Get
        '
        LogMsgs = mLogMsgs
        '
    End Get
    End Property
    ''' <summary>
    ''' Holds the rebuilt status line and headers of the last response received; a later call that
    ''' fails earlier leaves it unchanged.
    ''' </summary>
    Public ReadOnly Property rData() As String Implements Aj_533.rData
    Get
        '
        rData = mrData
        '
    End Get
    End Property
    ''' <summary>
    ''' Timeout in milliseconds for the socket and the web request; 0 means RegTools.g.DefTimeOut is
    ''' used.
    ''' </summary>
    Public Property MaxWaitTime() As Integer Implements Aj_533.MaxWaitTime
    Get
        MaxWaitTime = mMaxWaitTime
    End Get
    Set(ByVal value As Integer)
        mMaxWaitTime = value
    End Set
    End Property
    Public Property Attempts() As Integer Implements Aj_533.Attempts
    Get
        Attempts = mAttempts
    End Get
    Set(ByVal value As Integer)
        mAttempts = value
    End Set
    End Property
    '
    Public Property Verbose() As Boolean
    Get
        Verbose = mVerbose
    End Get
    Set(ByVal value As Boolean)
        mVerbose = value
    End Set
    End Property
    '
    Protected Overridable Sub OnLog(ByVal e As Aj_838)
        RaiseEvent Log(Me, e)
    End Sub

    Private Sub InterfaceOnLog(ByVal e As Aj_838) Implements Aj_533.OnLog
        Me.OnLog(e)
    End Sub

    ''' <summary>
    ''' Wraps the text in Aj_838 and raises Log through OnLog; the function sets no result, so it
    ''' always returns False.
    ''' </summary>
    Private Function Lg(ByVal szMsg As String) As Boolean Implements Aj_533.Lg
        '
        Dim LogArgs As Object = New Aj_838(szMsg)
        OnLog(LogArgs)
        LogArgs = Nothing

    End Function
    Public Enum ConnectionTypeEnum
        Std = 1
        Secure = 2
    End Enum
    '
    'private
    Private mServer As String
    Private mServerIPAddr As String
    Private mElapsedTime As Double
    Private mStatus As Char
    Private mLogMsgs As New ArrayList
    Private mrData As String
    '
    Private ThreadSeq As Short
    Private mLogIdx As Short
    '
    Private mMaxWaitTime As Integer
    Private mAttempts As Integer
    Private mVerbose As Boolean
    Private ConnType As ConnectionTypeEnum

    Private e As Aj_838
    ''' <summary>
    ''' A Port of 0 means 443 and is then left out of the URL; when a proxy is used, the TCP test
    ''' goes to the proxy port instead.
    ''' </summary>
    Public Port As Integer
    '
    'used to build open socket connection
    Public LogonID As String
    Public Password As String
    Public WebPage As String
    ''' <summary>
    ''' Kept as text: it is compared as a string with H.Status and converted to a number for the
    ''' redirect decision, so it must hold a numeric value.
    ''' </summary>
    Public MaxReturnCode As String
    ''' <summary>
    ''' Passed to Aj_50.Aj_61 to load proxy settings; a non-empty Addr switches the check to go
    ''' through that proxy.
    ''' </summary>
    Public ProxyID As Integer
    '
    'new for https
    Private UseProxy As Boolean = False
    '
    Private szHeader As String
    Private H As Aj_789                              'Server Header data
    Private szHTML As String                         ' Server html data
    Private p As Aj_50 ' proxy
    Private Wreq As HttpWebRequest
    '
    Private Shared Certs As New X509CertificateCollection
    '
    Public Enum CertificateProblem As Integer
        '  std system codes
        CertEXPIRED = &H800B0101
        CertVALIDITYPERIODNESTING = &H800B0102
        CertROLE = &H800B0103
        CertPATHLENCONST = &H800B0104
        CertCRITICAL = &H800B0105
        CertPURPOSE = &H800B0106
        CertISSUERCHAINING = &H800B0107
        CertMALFORMED = &H800B0108
        CertUNTRUSTEDROOT = &H800B0109
        CertCHAINING = &H800B010A
        CertREVOKED = &H800B010C
        CertUNTRUSTEDTESTROOT = &H800B010D
        CertREVOCATION_FAILURE = &H800B010E
        CertCN_NO_MATCH = &H800B010F
        CertWRONG_USAGE = &H800B0110
        CertUNTRUSTEDCA = &H800B0112
    End Enum
    
    Public Structure Aj_793
        Public ErrNum As Integer
        Public ErrMsg As String
    End Structure
    '
    '  collection of cert validation errors
    Private Shared CertErrs As New Collection
    ''' <summary>
    ''' Returns True only when Status ends as 'P'. The steps run in a fixed order: resolve, TCP
    ''' connect, build the request, send it; a failing step sets 'F' and returns before the request
    ''' is made.
    ''' </summary>
    Public Function Aj_551() As Boolean Implements Aj_533.Aj_551
        '
        Dim Cred As System.Net.NetworkCredential
        Dim StartTime As Double
        Dim Response As HttpWebResponse


        Dim myCache As CredentialCache
        Dim en As IEnumerator
        Dim EndPt As IPEndPoint
        Dim l_port As Integer

        '
        '  set default return

        mStatus = ""

        l_port = Port
        '  Create new proxy object to check for & get proxy info
        '
        p = New Aj_50
        p.Aj_61(ProxyID)
        If p.Addr <> "" Then
            '  use proxy
            UseProxy = True
        Else
            UseProxy = False
        End If
        '
        Dim hst As IPHostEntry

        If UseProxy Then
            If Verbose Then Lg("Resolve Proxy " & p.Addr)
            '  is proxy good
            Try
                ' Resolution only proves the name can be looked up; the first address in the list
                ' is the one connected to below.
                hst = Dns.Resolve(p.Addr)
            Catch e As Exception
                mStatus = "F"c
                mLogMsgs.Add("Unable to resolve server")
                mLogMsgs.Add(e.Message.ToString)
                If Verbose Then
                    Lg("Unable to resolve proxy")
                    Lg(e.Message.ToString)
                End If
                Exit Function
            End Try
            If Verbose Then Lg("Proxy Resolved:" & hst.AddressList(0).ToString)
        Else
            If Verbose Then Lg("Resolve Server " & Server)
            '  is server good
            Try
                hst = Dns.Resolve(Server)
            Catch e As Exception
                mStatus = "F"c
                mLogMsgs.Add("Unable to resolve server")
                mLogMsgs.Add(e.Message.ToString)
                If Verbose Then
                    Lg("Unable to resolve server")
                    Lg(e.Message.ToString)
                End If
                Exit Function
            End Try
            If Verbose Then Lg("Server Resolved:" & hst.AddressList(0).ToString)
        End If

        '  set timeouts
        '
        Dim lto As Integer

        ' The chosen value in milliseconds serves the socket send and receive limits and the web
        ' request timeout alike.
        If mMaxWaitTime = 0 Then
            lto = RegTools.g.DefTimeOut
            If Verbose Then Lg("Set timeout default:" & lto & "msecs")
        Else
            lto = mMaxWaitTime
            If Verbose Then Lg("Set timeout:" & lto & "msecs")
        End If
        '
        If UseProxy Then
            ' Through a proxy the TCP test targets the proxy's port; otherwise a Port of 0 becomes
            ' 443.
            l_port = p.Port
            If Verbose Then Lg("Set proxy port:" & l_port.ToString)
        Else
            If l_port = 0 Then
                l_port = 443
                If Verbose Then Lg("Set default port:" & l_port.ToString)
            Else
                If Verbose Then Lg("Set assigned port:" & l_port.ToString)
            End If
        End If

        EndPt = New IPEndPoint(hst.AddressList(0), l_port)
        Dim sock As New System.Net.Sockets.Socket( _
                                    System.Net.Sockets.AddressFamily.InterNetwork, _
                                    System.Net.Sockets.SocketType.Stream, _
                                    System.Net.Sockets.ProtocolType.Tcp)

        Dim Connected As Boolean
        sock.SetSocketOption( _
                    Net.Sockets.SocketOptionLevel.Socket, _
                    Net.Sockets.SocketOptionName.ReceiveTimeout, _
                    lto)

        sock.SetSocketOption( _
                    Net.Sockets.SocketOptionLevel.Socket, _
                    Net.Sockets.SocketOptionName.SendTimeout, _
                    lto)

        sock.SetSocketOption( _
                    Net.Sockets.SocketOptionLevel.Socket, _
                    Net.Sockets.SocketOptionName.Debug, _
                    lto)
        Connected = False
        Try
            If Verbose Then Lg("Call Connect")
            ' StartTime is taken before the TCP connect, so the reported elapsed time covers the
            ' connect test and the whole web request.
            StartTime = DateAndTime.Timer
            sock.Connect(EndPt)
            Connected = True
        Catch e As Exception
            mStatus = "F"c
            mLogMsgs.Add(e.Message.ToString)
            If Verbose Then
                Lg(e.ToString)
                If Not Connected Then
                    Lg("Unable to connect to Host:")
                Else
                    Lg("Unable to negotiate with Host:")
                End If
            End If
        Finally
            ' Shut down the socket... the current connection is complete.
            Try
                ' Shutdown can throw when Connect never succeeded, so it is wrapped and its
                ' error ignored; the socket only tests reachability and is always closed here.
                sock.Shutdown(Net.Sockets.SocketShutdown.Both)
            Catch e As Exception
            End Try
            sock.Close()
        End Try
        '
        '  set to failed & test for connect
        If mStatus = "F"c Then Exit Function

        Dim NormStr As Object
        ' The same normalized URL is used for the request and as the key of the credential cache
        ' below.
        NormStr = Normalize(WebPage)

        Wreq = CType(System.Net.WebRequest.Create(NormStr), System.Net.HttpWebRequest)

        Wreq.Method = "GET"
        Wreq.UserAgent = "BELNOTEC /" & RegTools.g.Version

        ' avoid redirection
        If CType(MaxReturnCode, Double) > 300 Then
            ' With a limit above 300 redirects are not followed, so a 3xx answer comes back as the
            ' response and goes through the status test below.
            Wreq.AllowAutoRedirect = False
        End If

        ' capture time out difined as above.
        Wreq.Timeout = lto

        ' Define a CredentialCache.
        myCache = New CredentialCache

        If LogonID.Trim <> "" Then
            ' Credentials are offered for both Basic and Digest on the page URL, and only when
            ' LogonID is not blank; the password is trimmed too.
            Cred = New System.Net.NetworkCredential(LogonID.Trim, Password.Trim)

            ' Add the CredentialCache.
            myCache.Add(New Uri(NormStr), "Basic", Cred)
            myCache.Add(New Uri(NormStr), "Digest", Cred)

            ' if user name & pass supplied
            Wreq.Credentials = myCache
        End If

        ' If proxy needed then set it up
        If UseProxy = True Then
            Dim myProxy As System.Net.WebProxy
            Dim myCacheP As CredentialCache

            ' The proxy is always addressed over plain http at p.Addr and p.Port, and its
            ' credentials are keyed by the same host and port.
            myProxy = New System.Net.WebProxy("http://" & p.Addr & ":" & p.Port)

            myCacheP = New CredentialCache
            '
            If p.Login.Trim <> "" Then
                Dim myCredP As System.Net.NetworkCredential
                ' if user name & pass supplied
                myCredP = New System.Net.NetworkCredential(p.Login.Trim, p.Password.Trim)
                ' Add the CredentialCache.
                myCacheP.Add(New Uri("http://" & p.Addr & ":" & p.Port), "Basic", myCredP)
                myCacheP.Add(New Uri("http://" & p.Addr & ":" & p.Port), "Digest", myCredP)
                myProxy.Credentials = myCacheP
            End If
            Wreq.Proxy = myProxy
        Else
            ' explicitly set it to nothing
            ' no proxy needed
            Wreq.Proxy = GlobalProxySelection.GetEmptyWebProxy()
        End If
        '
        szHeader = ""
        ' ServicePointManager.CertificatePolicy is process-wide, so this instance replaces any
        ' policy set earlier and applies to every request in the process.
        ServicePointManager.CertificatePolicy = New Aj_822

        ' String literals are interned, so every instance locks the same object; only one check at
        ' a time sends its request, and the shared CertErrs and Certs then hold that request's
        ' problems only.
        SyncLock "ServerCertificateValidationCallback"
            Try
                'each error is passed to scvc for validation.

                If Verbose Then Lg("Connect to WebReqUri:" & Wreq.RequestUri.ToString)
                ' GetResponse throws WebException for failures such as a rejected certificate
                ' (TrustFailure), which the handlers below turn into 'F'. An error status comes
                ' with its response, which is read like any other, so MaxReturnCode decides it.
                Try
                    Response = CType(Wreq.GetResponse(), HttpWebResponse)
                Catch pex As WebException When pex.Status = WebExceptionStatus.ProtocolError AndAlso Not pex.Response Is Nothing
                    Response = CType(pex.Response, HttpWebResponse)
                End Try
                ' Rebuilds a status line such as 'HTTP/1.1 200 OK'; CStr on the HttpStatusCode
                ' enum yields the number, not the member name.
                szHeader = "HTTP/" & _
                    Response.ProtocolVersion.ToString.Trim & " " _
                    & CStr(Response.StatusCode) & " " _
                    & Response.StatusDescription
                If Verbose Then Lg("Extract HTTP Header Response:" & szHeader)

                szHeader = szHeader & vbCrLf
                ' Each header is appended as 'Name: value' plus CRLF and a blank line closes the
                ' block, so ExtractHeaderData can find a value between 'Name:' and the next line
                ' break.
                en = Response.Headers.GetEnumerator
                While en.MoveNext
                    szHeader = szHeader _
                    & en.Current.ToString() & ": " _
                        & Response.Headers.Item(en.Current.ToString()).Trim _
                        & vbCrLf
                    If Verbose Then Lg("Extract HTTP Header Response:" & en.Current.ToString() & ": " & Response.Headers.Item(en.Current.ToString()).Trim)

                End While
                szHeader = szHeader & vbCrLf
                'raw data
                mrData = szHeader
                ' H.Status and MaxReturnCode are both strings, so the test below compares
                ' characters in order; for three-digit values such as '404' against '302' this
                ' matches numeric order and fails the check.
                ParseHTTPHeader(H, szHeader)
                '
                If H.Status > MaxReturnCode Then
                    mStatus = "F"c
                    mLogMsgs.Add("Status not expected " & H.Status)
                    If Verbose Then
                        Lg("Failed")
                    End If
                    ' Exit Try skips the timing below, so ElapsedTime keeps its earlier value on
                    ' this failure, while Finally still closes the response.
                    Exit Try
                End If
                'the rest is immaterial to this check so we skip it...
                Dim EndTime As Double
                EndTime = DateAndTime.Timer

                ' Timer counts seconds since midnight; both times become milliseconds and the
                ' difference is clamped at 0, e.g. 3600.25 to 3600.50 gives 250, and a run
                ' crossing midnight gives 0, not a negative value.
                mElapsedTime = Math.Max((EndTime * 1000) - (StartTime * 1000), 0)
                mStatus = "P"c
                mLogMsgs.Add("Test Passed")
                If Verbose Then Lg("Passed Time:" & CType(mElapsedTime, Long) & "msecs")
            Catch exht As WebException
                '
                mStatus = "F"c
                ' A trust failure is reported with every problem code and certificate the policy
                ' collected, then both shared collections are emptied so the next check starts
                ' fresh.
                If exht.Status = WebExceptionStatus.TrustFailure Then
                    mLogMsgs.Add(exht.Message)
                    If Verbose Then Lg(exht.Message)

                    Dim CertVal As Aj_793
                    For Each CertVal In CertErrs
                        mLogMsgs.Add(CertVal.ErrMsg & vbTab & "Err # " & "0x" & Hex(CertVal.ErrNum))
                        If Verbose Then Lg(CertVal.ErrMsg & vbTab & "Err # " & "0x" & Hex(CertVal.ErrNum))
                    Next
                    Dim Cert As X509Certificate
                    For Each Cert In Certs
                        mLogMsgs.Add("Certificate Info:")
                        If Verbose Then Lg("Certificate Info:")

                        mLogMsgs.Add("CertName= " & Cert.GetName)
                        If Verbose Then Lg("CertName= " & Cert.GetName)

                        mLogMsgs.Add("CertIssuerName= " & Cert.GetIssuerName)
                        If Verbose Then Lg("CertIssuerName= " & Cert.GetIssuerName)

                        mLogMsgs.Add("CertEffectiveDate= " & Cert.GetEffectiveDateString & " --> " & Cert.GetExpirationDateString)
                        If Verbose Then Lg("CertEffectiveDate= " & Cert.GetEffectiveDateString & " --> " & Cert.GetExpirationDateString)
                        '
                    Next
                    'release these
                    Do Until CertErrs.Count = 0
                        ' Collection is 1-based, so removing item 1 until the count reaches 0
                        ' empties it.
                        CertErrs.Remove(1)
                    Loop
                    Certs.Clear()
                Else
                    mLogMsgs.Add(exht.Message)
                    If Verbose Then Lg(exht.Message)
                    If Not exht.Response Is Nothing Then exht.Response.Close()
                End If
            Catch ex As Exception
                mStatus = "F"c
                mLogMsgs.Add(ex.Message)
                If Verbose Then Lg(ex.Message)
            Finally

                Try
                    ' Response is still Nothing when GetResponse threw, so the close call is
                    ' guarded and its error ignored.
                    Response.Close()
                Catch ex As Exception

                End Try

            End Try
        End SyncLock
        If mStatus = "P"c Then
            Aj_551 = True
        Else
            Aj_551 = False
        End If
        Exit Function
    End Function
    Private Function Normalize(ByVal szMsg As String) As String
        '
        Const dflt_port As Integer = 443
        '
        Dim nstr As String

        ' build server path define server type to Msg"
        nstr = "https://" & Server
        ' leave out the Msg if it contains the default port & the default port is default
        If Not Port = 0 And Not Port = dflt_port Then nstr = nstr & ":" & Port.ToString

        '  avoid redirection error
        szMsg = Trim(szMsg)

        ' An empty page becomes a lone slash first, because Substring(0, 1) on the next line would
        ' throw on an empty string.
        If szMsg = "" Then szMsg = "/" & szMsg

        '  if no leading slash then put one there
        If szMsg.Substring(0, 1) <> "/" Then szMsg = "/" & szMsg

        '  replace special characters
        szMsg = ReplSpecialChars(szMsg)

        Return nstr & szMsg
        '
    End Function
    ''' <summary>
    ''' Replaces each listed character with '%' and its hex code, e.g. a space becomes %20 and '#'
    ''' becomes %23. '%', digits and the letters A-F are not listed, so inserted escapes never
    ''' create new matches and each inner loop ends.
    ''' </summary>
    Private Function ReplSpecialChars(ByVal szMsg As String) As String
        '
        Dim sSC As String
        Dim idx As Integer, xx As Integer
        Dim sToRepl As String
        
        'define your special characters here:
        '   avoid using %,
        sSC = "@ ,#!$&*()+=[]{}:;<>?~|^""" 'space at least

        For xx = 1 To Len(sSC)
            sToRepl = Mid(sSC, xx, 1)
            idx = InStr(szMsg, sToRepl)
            Do While idx <> 0
                ' Rebuilds the string around the first match and searches again from the start, so
                ' every occurrence is replaced.
                szMsg = Left(szMsg, idx - 1) & _
                        "%" & Hex(Asc(sToRepl)) & _
                        Right(szMsg, Len(szMsg) - idx)
                idx = InStr(szMsg, sToRepl)
            Loop
        Next
        Return szMsg
    End Function

    ''' <summary>
    ''' Fills each field of H from the header text; the first three keys come from aj_44.aj_227, the
    ''' rest are literal header names, and a literal name missing from the text gives an empty
    ''' string.
    ''' </summary>
    Private Function ParseHTTPHeader(ByRef H As Aj_789, ByVal szHead As String) As Boolean
        '
        H.Version = ExtractHeaderData(aj_44.aj_227("aj_767"), szHead)
        H.Status = ExtractHeaderData(aj_44.aj_227("aj_768"), szHead)
        H.Explanation = ExtractHeaderData(aj_44.aj_227("aj_769"), szHead)
        H.TransmissionDate = ExtractHeaderData("Date", szHead)
        H.Server = ExtractHeaderData("Server", szHead)
        H.MIMEVersion = ExtractHeaderData("MIME-version", szHead)
        H.ContentType = ExtractHeaderData("Content-Type", szHead)
        H.LastModified = ExtractHeaderData("Last-Modified", szHead)
        H.AcceptRanges = ExtractHeaderData("Accept-Ranges", szHead)
        H.Connection = ExtractHeaderData("Connection", szHead)
        H.ETag = ExtractHeaderData("ETag", szHead)
        H.ContentLength = Val(ExtractHeaderData("Content-Length", szHead))
        H.ProxyAuthType = ExtractHeaderData("ProxyAuthenticate", szHead)
        Return True
    End Function
    '
    Private Function ExtractHeaderData(ByVal hKey As String, ByVal szHead As String) As String
        '
        Dim idx As Integer
        Dim Hu As String
        '
        Hu = UCase(hKey)
        ' Keys equal to these three aj_44.aj_227 values are answered from the first line by
        ' ParseStatusLine, at token position 1, 2 or 3; any other key is looked up as a header.
        Select Case Hu
            Case aj_44.aj_227("aj_782")
                'return string
                ExtractHeaderData = ParseStatusLine(szHead, 1)
                Exit Function
            Case aj_44.aj_227("aj_783")
                ExtractHeaderData = ParseStatusLine(szHead, 2)
                Exit Function
            Case aj_44.aj_227("aj_784")
                ExtractHeaderData = ParseStatusLine(szHead, 3)
                Exit Function
            Case Else
                ' Finds the first case-insensitive 'KEY:' and reads from the character after the
                ' colon up to the next CRLF; e.g. 'DATE' found at 20 is read from 25, since the
                ' key spans 20 to 23 and the colon sits at 24.
                idx = InStr(UCase(szHead), Hu & ":")
                If idx = 0 Then
                    ExtractHeaderData = ""
                    Exit Function
                End If
                ExtractHeaderData = Trim(Mid(szHead, _
                                    idx + Len(Hu) + 1, _
                                    InStr(Mid(szHead, _
                                    idx + Len(Hu) + 1), _
                                    vbCrLf)))
        End Select
        '
    End Function
    ''' <summary>
    ''' Splits the first line at its first two spaces: index 1 returns the first token, 2 the
    ''' second, any other index the rest, so 'HTTP/1.1 404 Not Found' gives 'HTTP/1.1', '404' and
    ''' 'Not Found'; missing parts come back empty.
    ''' </summary>
    Private Function ParseStatusLine(ByVal szHead As String, ByVal index As Integer) As Object
        '
        Dim bkst As Short
        Dim szRet As String
        Dim szTmp As String
        '

        bkst = InStr(szHead, vbCrLf)
        ' With no CRLF the whole text is treated as the first line.
        If bkst = 0 Then
            szTmp = szHead
        Else
            szTmp = Left(szHead, bkst - 1)
        End If
        '
        'HTTP_VERSION
        bkst = InStr(szTmp, " ")
        If bkst = 0 Then
            szRet = szTmp
            szTmp = ""
        Else
            szRet = Left(szTmp, bkst - 1)
            szTmp = Right(szTmp, Len(szTmp) - bkst)
        End If
        '
        If index = 1 Then
            ParseStatusLine = szRet
            Exit Function
        End If
        '
        'STATUS CODE
        bkst = InStr(szTmp, " ")
        If bkst = 0 Then
            szRet = szTmp
            szTmp = ""
        Else
            szRet = Left(szTmp, bkst - 1)
            szTmp = Right(szTmp, Len(szTmp) - bkst)
        End If
        '
        If index = 2 Then
            ParseStatusLine = szRet
            Exit Function
        End If
        '
        ParseStatusLine = szTmp
        '
    End Function
End Class

''' <summary>
''' Event data for the Log event, carrying one message string fixed at construction.
''' </summary>
Public Class Aj_838
    Inherits EventArgs

    Private nMsg As String

    Public Sub New(ByVal szMsg As String)
        nMsg = szMsg
    End Sub

    Public ReadOnly Property Msg() As String
    Get
        Return nMsg
    End Get
    End Property
End Class
