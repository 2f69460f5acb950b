' Runs an HTTPS availability check against one page on a server, optionally through a proxy, and
' reports a pass/fail status, elapsed time, the response header text and log messages. Aj_1319
' drives it: it resolves the host, probes a raw TCP connection, then issues a GET built by
' Normalize and flattens the response headers to text. ParseHTTPHeader, ExtractHeaderData and
' ParseStatusLine then parse that text so the status code can be compared with MaxReturnCode.
' Certificate problems are gathered by the nested TrustAllCertsPolicy into the shared Certs and
' CertErrs collections, which Aj_1319 reports and then empties. When Verbose is on, progress goes
' out through the Log event as Aj_1602 messages.
Option Explicit On 
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports System.Security.Cryptography.X509Certificates
Imports System.Security.Cryptography
Imports System

Public Class Aj_1552
    Implements Aj_1090

    ''' <summary>
    ''' Raised by OnLog for every Verbose progress line; handlers receive this instance as sender.
    ''' </summary>
    Public Event Log As LogEventHandler Implements Aj_1090.Log
    Private mServer, mServerIPAddr As String
    Private mElapsedTime As Double
    Private mStatus As Char
    ''' <summary>
    ''' This class only appends to this list, over every run; the LogMsgs property hands out the
    ''' same list object.
    ''' </summary>
    Private mLogMsgs As New ArrayList
    Private mrData As String
    Private mLogIdx As Short
    Private mMaxWaitTime As Integer
    Private mAttempts As Integer
    Private mVerbose As Boolean
    Private ThreadSeq As Short
    Private ConnType As ConnectionTypeEnum
    Private e As Aj_1602
    Public Port As Integer
    Public LogonID As String
    Public Password As String
    Public WebPage as String
    Public MaxReturnCode As String
    Public ProxyID As Integer
    ''' <summary>
    ''' Shared by all instances and threads: the certificate policy fills these, and Aj_1319 reports
    ''' and empties them after a trust failure.
    ''' </summary>
    Private Shared Certs As New X509CertificateCollection
    Private Shared CertErrs As New Collection
    Private UseProxy As Boolean = False
    Private Function Normalize(ByVal szMsg As String) As String
        Const Port443 As Integer = 443, HTTP As String = "https://"
        Dim nBuf As String = HTTP
        nBuf = nBuf & Server
        If Port <> 0 And Port <> Port443 Then nBuf = nBuf & ":" & Port.ToString
        szMsg = Trim(szMsg)
        ' A blank page becomes "/", which also guarantees the Substring on the next line has a
        ' character to read.
        If szMsg = "" Then szMsg = "/" & szMsg
        If szMsg.Substring(0, 1) <> "/" Then szMsg = "/" & szMsg
        szMsg = Me.ReplSpecialChars(szMsg)
        Normalize = nBuf & szMsg
    End Function
    ''' <summary>
    ''' Replaces every unsafe character in the path with "%" plus its hex code, so "{" (code 123)
    ''' becomes "%7B". "%" itself is skipped, so the percent signs this loop inserts are never
    ''' encoded again. Each loop ends because the inserted hex digits are not in the unsafe list.
    ''' </summary>
    Private Function ReplSpecialChars(ByVal szMsg As String) As String
        Const Unsafe As String = " ""#%<>{}|\^~[]`"
        Dim i, idx As Integer, nTmp As String
        For i = 1 To Len(Unsafe)      '   replace unsafe chars
            nTmp = Mid(Unsafe, i, 1)  '   in URL path w/ ordinal
            If nTmp = "%" Then Continue For
            idx = InStr(szMsg, nTmp)
            Do While idx <> 0
                szMsg = Left(szMsg, idx - 1) & "%" & Hex(Asc(nTmp)) & Right(szMsg, Len(szMsg) - idx)
                idx = InStr(szMsg, nTmp)
            Loop
        Next
        ReplSpecialChars = szMsg
    End Function
    ''' <summary>
    ''' Fills every field of H from the flattened header text and always returns True. Absent
    ''' headers come back as "", and ContentLength becomes 0 through Val.
    ''' </summary>
    Private Function ParseHTTPHeader(ByRef H As HTTPHeader, ByVal szHead As String) As Boolean
        H.Version = ExtractHeaderData("HttpVersion", szHead)
        H.Status = ExtractHeaderData("Status", szHead)
        H.Explanation = ExtractHeaderData("Reason", szHead)
        H.TransmissionDate = ExtractHeaderData("Date", szHead)
        H.Server = ExtractHeaderData("Server", szHead)
        H.MIMEVersion = ExtractHeaderData("MimeVersion", szHead)
        H.ContentType = ExtractHeaderData("ContentType", szHead)
        H.LastModified = ExtractHeaderData("DateLastModified", szHead)
        H.AcceptRanges = ExtractHeaderData("AcceptRanges", szHead)
        H.Connection = ExtractHeaderData("Connection", szHead)
        H.ETag = ExtractHeaderData("ETag", szHead)
        H.ContentLength = CLng(Val(ExtractHeaderData("ContentLength", szHead)))
        H.ProxyAuthType = ExtractHeaderData("ProxyAuthType", szHead)
        Return True
    End Function
    ''' <summary>
    ''' The first three keys come from the status line. Any other key is looked up as "KEY:" in an
    ''' uppercased copy, so the match ignores case, and the value taken is the text after the colon
    ''' up to the next CRLF.
    ''' </summary>
    Private Function ExtractHeaderData(ByVal hKey As String, ByVal szHead As String) As String
        Dim idx As Integer, nTmp As String
        nTmp = UCase(hKey)
        Select Case nTmp
            Case "HTTPVERSION"
                Return CType(ParseStatusLine(szHead, 1), String)
            Case "STATUS"
                Return CType(ParseStatusLine(szHead, 2), String)
            Case "REASON"
                Return CType(ParseStatusLine(szHead, 3), String)
        End Select
        idx = InStr(UCase(szHead), nTmp & ":")
        ' A key that is not present yields an empty string instead of an error.
        If idx = 0 Then Return ""
        Return Trim(Mid(szHead, idx + Len(nTmp) + 1, InStr(Mid(szHead, idx + Len(nTmp) + 1), vbCrLf)))
    End Function
    ''' <summary>
    ''' Splits only the first line on spaces. "HTTP/1.1 404 Not Found" gives "HTTP/1.1" for index 1,
    ''' "404" for 2, and "Not Found" for 3, since the remainder keeps its inner spaces. Missing
    ''' parts come back empty.
    ''' </summary>
    Private Function ParseStatusLine(ByVal szHead As String, ByVal index As Integer) As Object
        Dim idx As Short, nTmp, nRtn As String
        idx = CShort(InStr(szHead, vbCrLf))
        If idx = 0 Then
            nTmp = szHead
        Else
            nTmp = Left(szHead, idx - 1)
        End If
        idx = CShort(InStr(nTmp, " "))            '   parse status line
        If idx = 0 Then                         '   in w/3 parts
            nRtn = nTmp
            nTmp = ""
        Else                                    '   HTTPverion, statuscode
            nRtn = Left(nTmp, idx - 1)          '   and reason
            nTmp = Right(nTmp, Len(nTmp) - idx)
        End If
        If index = 1 Then Return nRtn
        idx = CShort(InStr(nTmp, " "))
        If idx = 0 Then
            nRtn = nTmp
            nTmp = ""
        Else
            nRtn = Left(nTmp, idx - 1)
            nTmp = Right(nTmp, Len(nTmp) - idx)
        End If
        If index = 2 Then Return nRtn
        Return nTmp
    End Function
    Public Structure HTTPHeader
        Dim Version, Status, Explanation, TransmissionDate, Server As String
        Dim MIMEVersion, ContentType, LastModified, AcceptRanges, Connection, ETag As String
        Dim ContentLength As Long
        Dim ProxyAuthType As String
    End Structure
    Private Wreq As HttpWebRequest
    ''' <summary>
    ''' Runs one check and returns True only when the status ends as "P". Every failure path sets
    ''' "F" and adds the reason to LogMsgs. Server, WebPage, MaxReturnCode, LogonID and ProxyID must
    ''' be set first. LogonID is trimmed with no null check, so it needs a string value.
    ''' </summary>
    Public Function Aj_1319() As Boolean Implements Aj_1090.Aj_1319
        Dim Port As Integer = Me.Port
        Dim Wres As HttpWebResponse
        Dim ReqTime, RtnTime As Double
        Dim Cred As NetworkCredential
        Dim CredRes As CredentialCache
        Dim Certificate As X509Certificate
        mStatus = CChar("")
        ProxyObj = New Aj_378
        ' Loads the proxy settings for ProxyID. A blank address means the server is contacted
        ' directly.
        ProxyObj.Aj_309(ProxyID)
        UseProxy = (ProxyObj.Addr <> "")
        Dim hostentry As IPHostEntry
        If UseProxy Then
            If Verbose Then Lg("Resolving Host: " & ProxyObj.Addr)
            Try
                ' A DNS failure ends the run early, and the function returns its default of False.
                hostentry = Dns.Resolve(ProxyObj.Addr)
            Catch ex As Exception
                mStatus = "F"c
                mLogMsgs.Add("DNS Resolve Failed")
                mLogMsgs.Add(ex.Message.ToString)
                If Verbose Then
                    Lg("DNS Resolve Failed")
                    Lg(ex.Message.ToString)
                End If
                Exit Function
            End Try
            If Verbose Then Lg("Resolved Address: " & hostentry.AddressList(0).ToString)
        Else
            If Verbose Then Lg("Resolving Host: " & Me.Server)
            Try
                hostentry = Dns.Resolve(Me.Server)
            Catch ex As Exception
                mStatus = "F"c
                mLogMsgs.Add("DNS Resolve Failed")
                mLogMsgs.Add(ex.Message.ToString)
                If Verbose Then
                    Lg("DNS Resolve Failed")
                    Lg(ex.Message.ToString)
                End If
                Exit Function
            End Try
            If Verbose Then Lg("Resolved Address: " & hostentry.AddressList(0).ToString)
        End If
        Dim LocalMaxWaitTime As Integer
        ' A MaxWaitTime of zero falls back to the shared default. The chosen value, in
        ' milliseconds, is used both for the socket timeouts and for the request timeout.
        If mMaxWaitTime = 0 Then
            LocalMaxWaitTime = Aj_714.g.DefTimeOut
            If Verbose Then Lg("Max Wait Time (Default): " & LocalMaxWaitTime & "ms")
        Else
            LocalMaxWaitTime = mMaxWaitTime
            If Verbose Then Lg("Max Wait Time: " & LocalMaxWaitTime & "ms")
        End If
        If UseProxy = True Then
            ' Through a proxy, the proxy's port replaces Port. The URL built by Normalize still
            ' uses the original Port.
            Port = ProxyObj.Port
            If Verbose Then Lg("Using Proxy Port: " & Port.ToString)
        Else
            If Port = 0 Then
                Port = 443
                If Verbose Then Lg("Applying Default Port: " & Port.ToString)
            Else
                If Verbose Then Lg("Applying Port: " & Port.ToString)
            End If
        End If
        ' Only the first resolved address is probed, with an IPv4 stream socket.
        Dim ipe As IPEndPoint = New IPEndPoint(hostentry.AddressList(0), Port)
        Dim NewSocket As Socket = New Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp)
        NewSocket.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReceiveTimeout, LocalMaxWaitTime)
        NewSocket.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.SendTimeout, LocalMaxWaitTime)
        NewSocket.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.Debug, LocalMaxWaitTime)
        Dim ConnectionFailure As Boolean = False
        Try
            If Verbose Then Lg("Attempting Socket Connection...")
            ' Timer counts seconds since midnight. Timing starts before the TCP probe, so the
            ' elapsed time covers both the probe and the HTTP request.
            ReqTime = Microsoft.VisualBasic.Timer
            NewSocket.Connect(ipe)
            ConnectionFailure = True
        Catch ex As Exception
            mStatus = "F"c
            mLogMsgs.Add(ex.Message.ToString)
            If Verbose Then
                Lg(ex.ToString)
                If Not ConnectionFailure Then
                    Lg("Connection to Specified Port Failed")
                Else
                    Lg("Connection To Specified Domain Failed")
                End If
            End If
        Finally
            ' The probe socket is always shut down and closed, whether or not it connected. It
            ' only tests reachability; the HTTP request opens its own connection.
            Try
                NewSocket.Shutdown(SocketShutdown.Both)
            Catch ex As Exception
                ' Whatever Happens while closing don't do much about it
            Finally
                NewSocket.Close()
            End Try
        End Try
        ' A failed probe stops the run before any HTTP request is made.
        If mStatus = "F"c Then Exit Function
        Dim rURI
        rURI = Normalize(Me.WebPage)
        Wreq = CType(System.Net.WebRequest.Create(rURI), System.Net.HttpWebRequest)
        Wreq.Method = "GET"
        ' UserAgent is empty on a new request, so it ends up holding just the version text.
        Wreq.UserAgent &= CStr(Aj_714.g.Version)
        ' Above 300, redirects are not followed, so a 3xx reply is judged as its own status. With
        ' "399", for example, a 302 passes.
        If CDbl(Me.MaxReturnCode) > 300 Then
            Wreq.AllowAutoRedirect = False
        End If
        Wreq.Timeout = LocalMaxWaitTime
        Dim Cache As New CredentialCache
        If Me.LogonID.Trim <> "" Then
            Cred = New NetworkCredential(LogonID.Trim, Password.Trim)
            ' The credentials are offered for both Basic and Digest challenges on exactly this
            ' URL.
            Cache.Add(New Uri(CType(rURI, String)), "Basic", Cred)
            Cache.Add(New Uri(CType(rURI, String)), "Digest", Cred)
            Wreq.Credentials = Cache
        End If
        If UseProxy Then
            Dim WebProxy As New WebProxy("http://" & ProxyObj.Addr & ":" & ProxyObj.Port)
            CredRes = New CredentialCache
            If ProxyObj.Login.Trim <> "" Then
                Cred = New NetworkCredential(ProxyObj.Login.Trim, ProxyObj.Password.Trim)
                CredRes.Add(New Uri("http://" & ProxyObj.Addr), "Basic", Cred)
                CredRes.Add(New Uri("http://" & ProxyObj.Addr), "Digest", Cred)
                WebProxy.Credentials = CredRes
            End If
            Wreq.Proxy = WebProxy
        Else
            ' An empty proxy makes the request go direct even if a default proxy is configured.
            Wreq.Proxy = GlobalProxySelection.GetEmptyWebProxy
        End If
        szHeader = ""
        ' This policy is process-wide and is reinstalled on every run, so all HTTPS requests in
        ' the process go through it.
        ServicePointManager.CertificatePolicy = New TrustAllCertsPolicy
        ' Locking on the policy type serializes requests from all instances. Each run therefore
        ' sees only the certificate problems from its own request in the shared collections.
        SyncLock GetType(TrustAllCertsPolicy)
            Try
                If Verbose Then Lg("Requesting URI: " & Wreq.RequestUri.ToString())
                Try
                    Wres = CType(Wreq.GetResponse, HttpWebResponse)
                Catch wex As WebException When wex.Status = WebExceptionStatus.ProtocolError AndAlso Not wex.Response Is Nothing
                    Wres = CType(wex.Response, HttpWebResponse)
                End Try
                ' Rebuilds a status line such as "HTTP/1.1 404 Not Found" so that ParseStatusLine
                ' can split it like raw HTTP.
                szHeader = "HTTP/" & Wres.ProtocolVersion.ToString.Trim & " " & Wres.StatusCode & " " & Wres.StatusDescription
                If Verbose Then Lg("Header: " & szHeader)
                szHeader &= vbCrLf
                Dim itm As Object
                For Each itm In Wres.Headers
                    szHeader &= itm.ToString & ": " & CType(Wres.Headers.Item(itm.ToString), String).Trim & vbCrLf
                    If Verbose Then Lg("Header: " & itm.ToString & ": " & CType(Wres.Headers.Item(itm.ToString), String).Trim)
                Next
                ' A blank line ends the header block, as in HTTP; mrData keeps this full text.
                szHeader &= vbCrLf
                mrData = szHeader
                ParseHTTPHeader(H, szHeader)
                ' Both sides are strings, so the comparison is textual. With three-digit codes,
                ' "404" against "300" counts as a failure.
                If H.Status > MaxReturnCode Then
                    mStatus = "F"c
                    mLogMsgs.Add("Failed: " & H.Status)
                    If Verbose Then Lg("Failed Status Code")
                Else
                    RtnTime = Microsoft.VisualBasic.Timer
                    ' The difference is converted from seconds to milliseconds. It is clamped at 0
                    ' because Timer restarts at midnight, which would otherwise give a negative
                    ' time.
                    mElapsedTime = Math.Max(((RtnTime * 1000) - (ReqTime * 1000)), 0)
                    mStatus = "P"c
                    mLogMsgs.Add("Test Passed")
                    If Verbose Then Lg("Passed - " & CLng(mElapsedTime) & "ms")
                End If
            Catch ex As WebException
                mStatus = "F"c
                ' A trust failure means the policy rejected the certificate, so each distinct
                ' problem and each collected certificate is written out.
                If ex.Status = WebExceptionStatus.TrustFailure Then
                    mLogMsgs.Add(ex.Message)
                    If Verbose Then Lg(ex.Message)
                    Dim Err As CertErr
                    Dim itm As Object
                    For Each itm In CertErrs
                        Err = CType(itm, CertErr)
                        mLogMsgs.Add(String.Concat(Err.ErrMsg, " (", Format(Err.ErrNum, "00000000")))
                        If Verbose Then Lg(String.Concat(Err.ErrMsg, " (", Format(Err.ErrNum, "00000000")))
                    Next
                    For Each Certificate In Certs
                        mLogMsgs.Add("Certificate Information: ")
                        If Verbose Then Lg("Certificate Information: ")
                        mLogMsgs.Add("  Subject: " & Certificate.GetName)
                        If Verbose Then Lg("  Subject: " & Certificate.GetName)
                        mLogMsgs.Add("  Issued by: " & Certificate.GetIssuerName)
                        If Verbose Then Lg("  Issued by: " & Certificate.GetIssuerName)
                        mLogMsgs.Add("  Valid From: " & Certificate.GetEffectiveDateString & " to: " & certificate.GetExpirationDateString)
                        If Verbose Then Lg("  Valid From: " & Certificate.GetEffectiveDateString & " to: " & Certificate.GetExpirationDateString)
                    Next
                    ' Collection indexes start at 1, so removing item 1 repeatedly empties it for
                    ' the next run.
                    While CertErrs.Count > 0
                        CertErrs.Remove(1)
                    End While
                    Certs.Clear()
                Else
                    mLogMsgs.Add(ex.Message)
                    If Verbose Then Lg(ex.Message)
                End If
            Catch ex As Exception
                mStatus = "F"c
                mLogMsgs.Add(ex.Message)
                If Verbose Then Lg(ex.Message)
            Finally
                Try
                    ' Wres is Nothing when no response was received; the resulting error is ignored.
                    Wres.Close()
                Catch ex As Exception
                    ' Nothing too signifigant here

                End Try
            End Try
        End SyncLock
        If mStatus = "P"c Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Both constructors start with Verbose off. They differ only in the connection type: Std here,
    ''' the caller's choice below.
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
    Private szHeader As String
    Private H As HTTPHeader
    Private szHTML As String
    Private ProxyObj As Aj_378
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
    ''' <summary>
    ''' The time in milliseconds measured by the last passing run. A failing run leaves it
    ''' unchanged.
    ''' </summary>
    Public ReadOnly Property ElapsedTime() As Double Implements Aj_1090.ElapsedTime
        Get
            Return mElapsedTime
        End Get
    End Property
    ''' <summary>
    ''' "P" after a pass and "F" after any failure.
    ''' </summary>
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
    ''' <summary>
    ''' The header text from the last run that reached a response.
    ''' </summary>
    Public ReadOnly Property rData() As String Implements Aj_1090.rData
        Get
            Return mrData
        End Get
    End Property
    Public Property MaxWaitTime() As Integer Implements Aj_1090.MaxWaitTime
        Get
            Return mMaxWaitTime
        End Get
        Set(ByVal Value As Integer)
            mMaxWaitTime = Value
        End Set
    End Property
    Public Property Attempts() As Integer Implements Aj_1090.Attempts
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
    ''' <summary>
    ''' Overridable so a subclass can intercept messages before the Log event is raised.
    ''' </summary>
    Protected Overridable Sub OnLog(ByVal e As Aj_1602)
        RaiseEvent Log(Me, e)
    End Sub
    ''' <summary>
    ''' Lets interface callers trigger logging through the same path as Lg.
    ''' </summary>
    Private Sub Aj_1090_OnLog(ByVal e As Aj_1602) Implements Aj_1090.OnLog
        OnLog(e)
    End Sub
    ''' <summary>
    ''' Wraps the text in an Aj_1602 and raises Log. No value is assigned, so it returns False.
    ''' </summary>
    Private Function Lg(ByVal szMsg As String) As Boolean Implements Aj_1090.Lg
        Dim MsgObj As Aj_1602 = New Aj_1602(szMsg)
        OnLog(CType(MsgObj, Aj_1602))
        MsgObj = Nothing
    End Function
    Enum ConnectionTypeEnum
        Std = 1
        Secure = 2
    End Enum
    ''' <summary>
    ''' Maps certificate problem codes to names. GetProblemMessage reports a problem by the name
    ''' matched here.
    ''' </summary>
    Enum CertificateProblem As Integer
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
    ''' <summary>
    ''' Accepts a certificate with no problem; otherwise records the problem for later reporting and
    ''' returns DefaultValidate.
    ''' </summary>
    Public Class TrustAllCertsPolicy
        Implements ICertificatePolicy

        Public Shared DefaultValidate As Boolean = False
        ''' <summary>
        ''' A problem of 0 is accepted. Any other problem is recorded once by its code, and its
        ''' certificate once by subject name, and the result is DefaultValidate. While that is
        ''' False, any problem fails the request as a TrustFailure.
        ''' </summary>
        Public Function CheckValidationResult(ByVal srvPoint As ServicePoint, ByVal cert As X509Certificate, ByVal request As WebRequest, ByVal problem As Integer) As Boolean Implements System.Net.ICertificatePolicy.CheckValidationResult
            Dim success As Boolean = False
            If problem = 0 Then Return True
            Dim exist As Boolean
            Dim ce As CertErr
            exist = False
            Dim item As Object
            For Each item In CertErrs
                ce = CType(item, CertErr)
                If ce.ErrNum = problem Then
                    exist = True
                    Exit For
                End If
            Next
            If Not exist Then
                ' ce is a structure, so it can be filled here even though no match was found in
                ' the loop.
                ce.ErrNum = problem
                ce.ErrMsg = GetProblemMessage(CType(problem, CertificateProblem))
                CertErrs.Add(ce)
            End If
            exist = False
            Dim cert2 As X509Certificate
            For Each cert2 In Certs
                ' Certificates are treated as duplicates when their subject names match.
                If cert2.GetName = cert.GetName Then
                    exist = True
                    Exit For
                End If
            Next
            If Not exist Then
                Certs.Add(cert)
            End If
            success = DefaultValidate
            Return success
        End Function
        ''' <summary>
        ''' Returns the enum name with a leading space, for example " CertEXPIRED". GetName gives
        ''' Nothing for codes not in the enum, which produces the generic message instead.
        ''' </summary>
        Private Function GetProblemMessage(ByVal Problem As CertificateProblem) As String
            Dim Ret As String = ""
            Dim ProblemValue As New CertificateProblem
            Dim s As String = [Enum].GetName(ProblemValue.GetType, Problem)
            If Not s Is Nothing Then
                Ret &= " " & s
            Else
                Ret = "An Unknown Security Fault Has Occurred"
            End If
            Return Ret
        End Function
    End Class
    ''' <summary>
    ''' One recorded certificate problem: its code and the message derived from it.
    ''' </summary>
    Structure CertErr
        Public ErrNum As Integer
        Public ErrMsg As String
    End Structure
End Class
''' <summary>
''' Event data carrying one log message, fixed at construction and read-only afterwards.
''' </summary>
Public Class Aj_1602
    Inherits System.EventArgs
    Dim nMsg As String
    Public Sub New(ByVal szMsg As String)
        nMsg = szMsg
    End Sub
    Public ReadOnly Property Msg() As String
        Get
            Return nMsg
        End Get
    End Property
End Class
