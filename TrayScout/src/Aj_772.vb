' Checks one HTTPS page for reachability and response time, in stages that each end the run on
' failure. It resolves the proxy or server name through DNS, then opens and closes a raw TCP
' connection to the first address found. It then sends a GET through HttpWebRequest, with optional
' Basic/Digest credentials and an optional proxy. The status line and headers of the response are
' rebuilt as text, kept in rData and parsed into H, and the status code is compared with
' MaxReturnCode to set Status to "P" or "F". Progress goes to the Log event only when Verbose is
' on, while outcome messages always collect in LogMsgs. A nested certificate policy records each
' certificate problem and certificate in shared collections, which Aj_535 lists and empties when
' the request ends in a trust failure.
Option Strict Off
Option Explicit On 

Imports System.Configuration
Imports System.Net
Imports System.IO
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.Page
Imports System.Web.Mail
Imports system.text
Imports System.Security.Cryptography.X509Certificates

Public Class Aj_772
    Implements Aj_517

    ''' <summary>
    ''' Every Lg call in Aj_535 is guarded by Verbose, so handlers of this event receive messages
    ''' only from verbose runs.
    ''' </summary>
    Public Event Log As LogEventHandler Implements Aj_517.Log

    Private mServer As String
    Private mServerIPAddr As String
    Private mElapsedTime As Double
    ''' <summary>
    ''' Set to "P" after a passing check and "F" after any failing stage; Aj_535 derives its return
    ''' value from it.
    ''' </summary>
    Private mStatus As Char
    ''' <summary>
    ''' Aj_535 appends to this list and never clears it, so messages from successive calls on the
    ''' same instance accumulate.
    ''' </summary>
    Private mLogMsgs As New ArrayList
    ''' <summary>
    ''' Holds the status line and headers of the last response, ending in a blank line; the body is
    ''' never read.
    ''' </summary>
    Private mrData As String
    Private mLogIdx As Int16

    ''' <summary>
    ''' Value in milliseconds; 0 makes Aj_535 use RegTools.g.DefTimeOut instead.
    ''' </summary>
    Private mMaxWaitTime As Integer
    Private mAttempts As Integer
    Private mVerbose As Boolean

    ''' <summary>
    ''' Shared by all instances and filled by Aj_806 with each distinct certificate (matched by
    ''' subject name) seen during validation; listed and emptied after a trust failure.
    ''' </summary>
    Private Shared Certs As New X509CertificateCollection
    ''' <summary>
    ''' Shared; holds one Aj_777 per distinct problem code. It is a 1-based VB Collection, which is
    ''' why it is emptied by removing item 1 repeatedly.
    ''' </summary>
    Private Shared CertErrs As New Collection
    ''' <summary>
    ''' Used only to turn the integer problem code from the certificate callback into a readable
    ''' name in GetProblemMessage.
    ''' </summary>
    Public Enum CertificateProblem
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

    Public Enum ConnectionTypeEnum
        Std = 1
        [Secure] = 2
    End Enum
    Dim ThreadSeq As Int16
    Dim ConnType As ConnectionTypeEnum
    Private e As Aj_822

    ''' <summary>
    ''' Verbose starts off; Port and MaxWaitTime start at 0, so Aj_535 falls back to port 443 and
    ''' the default timeout unless they are set.
    ''' </summary>
    Public Sub New(ByVal sThreadID As Int16)
        ThreadSeq = sThreadID
        mLogIdx = 0
        ConnType = ConnectionTypeEnum.Std
        Me.Verbose = False
    End Sub
    Public Sub New(ByVal sThreadID As Int16, ByVal sConnType As ConnectionTypeEnum)
        ThreadSeq = sThreadID
        mLogIdx = 0
        ConnType = sConnType
        Me.Verbose = False
    End Sub


    Public Property Server() As String Implements Aj_517.Server
        Get
            Return mServer
        End Get
        Set(ByVal Value As String)
            mServer = Value
        End Set
    End Property
    Public Property ServerIPAddr() As String Implements Aj_517.ServerIPAddr
        Get
            Return mServerIPAddr
        End Get
        Set(ByVal Value As String)
            mServerIPAddr = Value
        End Set
    End Property
    Public ReadOnly Property ElapsedTime() As Double Implements Aj_517.ElapsedTime
        Get
            Return mElapsedTime
        End Get
    End Property
    Public ReadOnly Property Status() As Char Implements Aj_517.Status
        Get
            Return mStatus
        End Get
    End Property
    Public ReadOnly Property LogMsgs() As ArrayList Implements Aj_517.LogMsgs
        Get
            Return mLogMsgs
        End Get
    End Property
    Public ReadOnly Property rData() As String Implements Aj_517.rData
        Get
            Return mrData
        End Get
    End Property


    Public Property MaxWaitTime() As Integer Implements Aj_517.MaxWaitTime
        Get
            Return mMaxWaitTime
        End Get
        Set(ByVal Value As Integer)
            mMaxWaitTime = Value
        End Set
    End Property
    Public Property Attempts() As Integer Implements Aj_517.Attempts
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
    ''' Overridable so a subclass can intercept or filter messages before the Log event is raised.
    ''' </summary>
    Protected Overridable Sub OnLog(ByVal e As Aj_822)
        RaiseEvent Log(Me, e)
    End Sub

    ''' <summary>
    ''' The interface's OnLog is routed through the overridable method, so both paths raise the
    ''' event the same way.
    ''' </summary>
    Private Sub IProxy_OnLog(ByVal e As Aj_822) Implements Aj_517.OnLog
        Me.OnLog(e)
    End Sub
    ''' <summary>
    ''' Wraps the text in Aj_822 and raises Log; RaiseEvent runs the handlers synchronously on the
    ''' calling thread.
    ''' </summary>
    Private Function Lg(ByVal szMsg As String) As Boolean Implements Aj_517.Lg
        Dim lp As New Aj_822(szMsg)
        OnLog(lp)
        lp = Nothing
    End Function


    ''' <summary>
    ''' 0 means 443 for a direct connection. When a proxy is used, the TCP probe uses the proxy's
    ''' port instead, but Normalize still puts this value in the page URL.
    ''' </summary>
    Public Port As Integer
    Public LogonID As String
    Public Password As String
    Public WebPage As String
    ''' <summary>
    ''' Highest status code that still passes; Aj_535 compares it numerically when choosing the
    ''' redirect setting and as a string when grading the response.
    ''' </summary>
    Public MaxReturnCode As String
    ''' <summary>
    ''' Passed to Aj_50.Aj_61; a non-empty Addr after that call switches proxy use on.
    ''' </summary>
    Public ProxyID As Integer

    Private UseProxy As Boolean = False
    Private oProxy As Aj_50
    ''' <summary>
    ''' Returns True only when Status ends as "P"; each early Exit Function leaves "F" and returns
    ''' the Boolean default, False.
    ''' </summary>
    Public Function Aj_535() As Boolean Implements Aj_517.Aj_535
        Dim R As Boolean
        Dim Port As Integer = Me.Port
        Dim response As System.Net.HttpWebResponse

        ' Clears the status so a "P" or "F" from an earlier call does not carry over.
        mStatus = ""

        ' The proxy settings are looked up again on every call, so a change to them applies to the
        ' next check.
        oProxy = New Aj_50
        oProxy.Aj_61(ProxyID)
        If Not oProxy.Addr = "" Then
            UseProxy = True
        Else
            UseProxy = False
        End If

        '--- prepare IP addresses
        Dim he As System.Net.IPHostEntry
        ' Only one name is resolved: with a proxy, the reachability probe targets the proxy rather
        ' than the site.
        If UseProxy = True Then
            If Me.Verbose Then Me.Lg("Resolving Addr: " & oProxy.Addr)
            Try
                he = System.Net.Dns.Resolve(oProxy.Addr)
            Catch ex As Exception
                mStatus = "F"
                mLogMsgs.Add("Cannot resolve CP URL")
                mLogMsgs.Add(ex.Message.ToString)
                If Me.Verbose Then
                    Me.Lg("Cannot resolve CP URL")
                    Me.Lg(ex.Message.ToString)
                End If
                Exit Function
            End Try
            ' Only the first resolved address is logged and later used for the TCP probe.
            If Me.Verbose Then Me.Lg("Proxy Addr: " & he.AddressList(0).ToString)
        Else
            If Me.Verbose Then Me.Lg("Resolving Addr: " & Me.Server)
            Try
                he = System.Net.Dns.Resolve(Me.Server)
            Catch ex As Exception
                mStatus = "F"
                mLogMsgs.Add("Cannot resolve CP URL")
                mLogMsgs.Add(ex.Message.ToString)
                If Me.Verbose Then
                    Me.Lg("Cannot resolve CP URL")
                    Me.Lg(ex.Message.ToString)
                End If
                Exit Function
            End Try
            If Me.Verbose Then Me.Lg("Server Addr: " & he.AddressList(0).ToString)
        End If

        Dim timeout As Integer
        ' For example, MaxWaitTime 0 gives RegTools.g.DefTimeOut, while 15000 gives 15000 ms for
        ' both the socket and the web request.
        If mMaxWaitTime = 0 Then
            timeout = RegTools.g.DefTimeOut
            If Me.Verbose Then Me.Lg("Setting timeout value to system default of " & timeout & " ms")
        Else
            timeout = mMaxWaitTime
            If Me.Verbose Then Me.Lg("Setting timeout value to custom value of " & timeout & " ms")
        End If

        ' Examples: proxy on gives the proxy's port whatever Port holds; no proxy with Port 0
        ' gives 443; no proxy with Port 8443 gives 8443.
        If UseProxy Then
            Port = oProxy.Port
            If Me.Verbose Then Me.Lg("Setting HTTP port to default proxy port: " & Port.ToString)
        Else
            If Port = 0 Then
                Port = 443
                If Me.Verbose Then Me.Lg("Setting HTTPS port to default https port: " & Port.ToString)
            Else
                If Me.Verbose Then Me.Lg("Setting HTTP port to defined port: " & Port.ToString)
            End If
        End If
        Dim svrAddr As New System.Net.IPEndPoint(he.AddressList(0), Port)

        ' An IPv4 TCP socket used only to prove the endpoint accepts connections; no bytes are
        ' sent before it is closed.
        Dim HTTPSocket As New System.Net.Sockets.Socket(Sockets.AddressFamily.InterNetwork, Sockets.SocketType.Stream, Sockets.ProtocolType.Tcp)

        HTTPSocket.SetSocketOption(Sockets.SocketOptionLevel.Socket, Sockets.SocketOptionName.ReceiveTimeout, timeout)
        HTTPSocket.SetSocketOption(Sockets.SocketOptionLevel.Socket, Sockets.SocketOptionName.SendTimeout, timeout)
        HTTPSocket.SetSocketOption(Sockets.SocketOptionLevel.Socket, Sockets.SocketOptionName.Debug, timeout)
        R = False
        Dim ElapsedTime As Double
        Try
            If Me.Verbose Then Me.Lg("Connecting...")
            ' The timer starts before the TCP probe, so the elapsed time covers the probe plus the
            ' download, but not DNS. Timer counts seconds since midnight, with a fractional part.
            ElapsedTime = Microsoft.VisualBasic.Timer()
            HTTPSocket.Connect(svrAddr)
            R = True
        Catch ex As Exception
            mStatus = "F"
            mLogMsgs.Add(ex.Message.ToString)
            If Me.Verbose Then
                Me.Lg(ex.ToString)
                If R = False Then
                    Me.Lg("Connect Fail")
                Else
                    Me.Lg("Connect Success")
                End If
            End If
        Finally
            ' Shutdown can throw on a socket that never connected; the exception is swallowed so
            ' that Close still runs.
            Try
                HTTPSocket.Shutdown(Sockets.SocketShutdown.Both)
            Catch ex As Exception
            End Try
            HTTPSocket.Close()
        End Try
        If mStatus = "F" Then Exit Function

        Dim url As Object
        ' The URL is always built from Server and Port, even when the request goes through the
        ' proxy.
        url = Normalize(Me.WebPage)
        Wreq = Net.WebRequest.Create(url)
        With Wreq
            .Method = "GET"
            .UserAgent = "TrayScout/" & RegTools.g.Version
            ' With Option Strict Off the string is converted to a number here. With "399",
            ' redirects are not followed, so a 301 or 302 is graded itself; with "300" or lower,
            ' the final page's code is graded.
            If Me.MaxReturnCode > 300 Then
                .AllowAutoRedirect = False
            End If
            .Timeout = timeout

            '--- add user name and password
            Dim aC As New Net.CredentialCache
            Dim netCred As Net.NetworkCredential
            ' The same credential is registered for both Basic and Digest, so whichever scheme the
            ' server challenges with can be answered.
            If Not (Me.LogonID.Trim = "") Then
                netCred = New Net.NetworkCredential(Me.LogonID.Trim, Me.Password.Trim)
                aC.Add(New System.Uri(CStr(url)), "Basic", netCred)
                aC.Add(New System.Uri(CStr(url)), "Digest", netCred)
                .Credentials = aC
            End If

            Dim iProxySettings As Net.WebProxy
            If UseProxy = True Then
                iProxySettings = New Net.WebProxy("http://" & oProxy.Addr & ":" & CStr(oProxy.Port))
                Dim aC2 As New Net.CredentialCache
                Dim netCred2 As Net.NetworkCredential
                If Not (oProxy.Login.Trim = "") Then
                    netCred2 = New Net.NetworkCredential(oProxy.Login.Trim, oProxy.Password.Trim)
                    aC2.Add(New System.Uri("http://" & oProxy.Addr & ":" & CStr(oProxy.Port)), "Basic", netCred2)
                    aC2.Add(New System.Uri("http://" & oProxy.Addr & ":" & CStr(oProxy.Port)), "Digest", netCred2)
                    iProxySettings.Credentials = aC2
                End If
                .Proxy = iProxySettings
            Else
                ' An empty proxy forces a direct connection, so system-wide proxy settings are not
                ' picked up.
                .Proxy = Net.GlobalProxySelection.GetEmptyWebProxy
            End If

        End With

        ' mrData is only replaced once a response arrives, so after a failed download it still
        ' holds the previous response's headers.
        szHeader = ""
        ' This policy applies to the whole process, so every later HTTPS request is validated by
        ' Aj_806.
        Net.ServicePointManager.CertificatePolicy = New Aj_806

        ' String literals are interned, so all instances lock on the same object; downloads run
        ' one at a time process-wide, and the shared Certs and CertErrs belong to a single request
        ' at a time.
        SyncLock "PageDL"
            Try
                If Me.Verbose Then Me.Lg("Downloading the page: " & Wreq.RequestUri.ToString)
                ' An error status (4xx or 5xx) comes as a WebException that holds the response;
                ' it is read like any other, so MaxReturnCode decides it.
                Try
                    response = CType(Wreq.GetResponse, System.Net.HttpWebResponse)
                Catch pex As WebException When pex.Status = WebExceptionStatus.ProtocolError AndAlso Not pex.Response Is Nothing
                    response = CType(pex.Response, System.Net.HttpWebResponse)
                End Try
                ' For example, "HTTP/1.1 200 OK"; ParseStatusLine later splits this line back into
                ' its parts.
                szHeader = "HTTP/" & response.ProtocolVersion.ToString.Trim & " " & CStr(response.StatusCode) & " " & response.StatusDescription
                If Me.Verbose Then Me.Lg("Server Response: " & szHeader)
                szHeader &= vbCrLf
                ' The enumerator yields header names; each value is read again by name through
                ' Item.
                Dim x As System.Collections.IEnumerator = response.Headers.GetEnumerator
                Do Until x.MoveNext = False
                    szHeader &= x.Current.ToString & ": " & response.Headers.Item(x.Current.ToString).Trim & vbCrLf
                    If Me.Verbose Then Me.Lg("Server Response: " & x.Current.ToString & ": " & response.Headers.Item(x.Current.ToString).Trim)
                Loop
                szHeader = szHeader & vbCrLf
                mrData = szHeader
                Call ParseHTTPHeader(H, szHeader)
                ' This is a string comparison. For example, Status "404" against MaxReturnCode
                ' "399" fails because "404" > "399", while "200" passes.
                If H.Status > Me.MaxReturnCode Then
                    mStatus = "F"
                    mLogMsgs.Add("Fault Return Code: " & H.Status)
                    If Me.Verbose Then Me.Lg("Test Failed")
                    ' Exit Try skips the pass branch, but the Finally below still closes the
                    ' response.
                    Exit Try
                End If
                Dim uET As Double = Microsoft.VisualBasic.Timer
                ' Converted to milliseconds. Math.Max clamps to 0 when Timer wraps at midnight: a
                ' start of 86399.5 and an end of 0.3 would otherwise give a negative time.
                mElapsedTime = Math.Max((uET * 1000) - (ElapsedTime * 1000), 0)
                mStatus = "P"
                mLogMsgs.Add("Test Passed")
                If Me.Verbose Then Me.Lg("Elapsed Time: " & CStr(CLng(mElapsedTime)) & " ms")
            Catch wex As WebException
                mStatus = "F"
                ' TrustFailure means Aj_806 rejected the certificate, so the problems and
                ' certificates it recorded are written out.
                If wex.Status = WebExceptionStatus.TrustFailure Then
                    mLogMsgs.Add(wex.Message)
                    If Me.Verbose Then Me.Lg(wex.Message)
                    Dim k As System.Collections.IEnumerator = CertErrs.GetEnumerator
                    Do Until k.MoveNext = False
                        Dim ce As Aj_777
                        ce = k.Current
                        mLogMsgs.Add(ce.ErrMsg & ", Error #: " & "&H" & Hex(ce.ErrNum))
                        If Me.Verbose Then Me.Lg(ce.ErrMsg & ", Error #: " & "&H" & Hex(ce.ErrNum))
                    Loop
                    Dim k2 As System.Collections.IEnumerator = Certs.GetEnumerator
                    Do Until k2.MoveNext = False
                        Dim Certificate As X509Certificate
                        Certificate = k2.Current
                        mLogMsgs.Add("X509 Certificate:")
                        If Me.Verbose Then Me.Lg("X509 Certificate:")

                        mLogMsgs.Add("     Cert. Name    : " & Certificate.GetName())
                        If Me.Verbose Then Me.Lg("     Cert. Name    : " & Certificate.GetName())

                        mLogMsgs.Add("     Issuer Name   : " & Certificate.GetIssuerName())
                        If Me.Verbose Then Me.Lg("     Issuer Name   : " & Certificate.GetIssuerName())

                        mLogMsgs.Add("     Cert. Validity: " & Certificate.GetEffectiveDateString & " thru " & Certificate.GetExpirationDateString)
                        If Me.Verbose Then Me.Lg("     Cert. Validity: " & Certificate.GetEffectiveDateString & " thru " & Certificate.GetExpirationDateString)
                    Loop
                    ' Both shared collections are emptied only on this path, so the next trust
                    ' failure reports only its own entries.
                    Do Until CertErrs.Count = 0
                        CertErrs.Remove(1)
                    Loop
                    Certs.Clear()
                Else
                    mLogMsgs.Add(wex.Message)
                    If Me.Verbose Then Me.Lg(wex.Message)
                    ' Closes the error response when one came with the exception, since it is not
                    ' the response variable that the Finally closes.
                    If Not wex.Response Is Nothing Then wex.Response.Close()
                End If
            Catch ex As Exception
                mStatus = "F"
                mLogMsgs.Add(ex.Message)
                If Me.Verbose Then Me.Lg(ex.Message)
            Finally
                Try
                    ' response is still Nothing when GetResponse threw without a usable response;
                    ' swallowing this exception keeps the Finally from replacing the result
                    ' already set.
                    response.Close()
                Catch ex As Exception
                End Try
            End Try
        End SyncLock
        If mStatus = "P" Then
            Return True
        Else
            Return False
        End If
    End Function
    Private Wreq As HttpWebRequest
    Private Function Normalize(ByVal szMsg As String) As String
        Dim DefPort As Integer = 443
        Dim R As String = "https://"
        R &= Me.Server
        If Not Me.Port = 0 And Not Me.Port = DefPort Then
            R &= ":" & Me.Port.ToString
        End If

        szMsg = Trim(szMsg)
        ' An empty or blank path becomes "/", so the Substring check on the next line always has a
        ' character to test.
        If szMsg = "" Then szMsg = "/" & szMsg
        If Not szMsg.Substring(0, 1) = "/" Then szMsg = "/" & szMsg

        '--- replace disallowed characters
        szMsg = ReplSpecialChars(szMsg)

        Return R & szMsg
    End Function

    ''' <summary>
    ''' Replaces each listed character with "%" plus its hex code, searching from the start again
    ''' after each replacement. The loop ends because the replacement text holds none of the listed
    ''' characters. "/", "?" and "%" are not listed and pass through. Example: "a b(1)" becomes
    ''' "a%20b%281%29".
    ''' </summary>
    Private Function ReplSpecialChars(ByVal szMsg As String) As String
        Const szSpec As String = " !\""$&'()*+,:;<=>[]^`~"
        Dim Pos As Integer, i As Integer
        Dim ThisChar As String
        For i = 1 To Len(szSpec)
            ThisChar = Mid(szSpec, i, 1)
            Pos = InStr(szMsg, ThisChar)
            Do Until Pos = 0
                szMsg = Left(szMsg, Pos - 1) & "%" & Hex(Asc(ThisChar)) & Right(szMsg, Len(szMsg) - Pos)
                Pos = InStr(szMsg, ThisChar)
            Loop
        Next
        Return szMsg
    End Function
    ''' <summary>
    ''' One recorded certificate problem: the code passed to the policy callback and the message
    ''' built for it.
    ''' </summary>
    Public Structure Aj_777
        Dim ErrNum As Integer
        Dim ErrMsg As String
    End Structure
    Public Class Aj_806
        Implements System.Net.ICertificatePolicy

        ''' <summary>
        ''' Returned for every certificate problem (code 0, no problem, always passes). While False, any reported problem rejects the
        ''' connection, which surfaces in Aj_535 as a TrustFailure.
        ''' </summary>
        Public Shared DefaultValidate As Boolean = False

        ''' <summary>
        ''' Stores each distinct problem code once, zero included, with its message. Stores each
        ''' certificate once, matched by subject name. Both go into the shared collections that
        ''' Aj_535 reads after a trust failure.
        ''' </summary>
        Public Function CheckValidationResult(ByVal srvPoint As System.Net.ServicePoint, ByVal cert As X509Certificate, ByVal request As System.Net.WebRequest, ByVal problem As Integer) As Boolean Implements ICertificatePolicy.CheckValidationResult
            Dim blnProblemFound As Boolean = False
            Dim aok As Boolean = False
            Dim ce As Aj_777
            For Each ce In CertErrs
                If ce.ErrNum = problem Then
                    aok = True
                    Exit For
                End If
            Next
            If Not aok Then
                ' After the loop, ce holds the last entry inspected or the default, but both
                ' fields are overwritten; Add stores a boxed copy of the structure.
                ce.ErrNum = problem
                ce.ErrMsg = GetProblemMessage(problem)
                CertErrs.Add(ce)
            End If

            aok = False
            Dim ec As X509Certificate
            For Each ec In Certs
                If ec.GetName() = cert.GetName() Then
                    aok = True
                    Exit For
                End If
            Next
            If Not aok Then Certs.Add(cert)

            blnProblemFound = DefaultValidate Or problem = 0
            Return blnProblemFound
        End Function
        ''' <summary>
        ''' Returns the enum name with a leading space, e.g. " CertEXPIRED" for that member's code;
        ''' a code with no member, 0 included, gives "Failed for unknown reason".
        ''' </summary>
        Private Function GetProblemMessage(ByVal Problem As CertificateProblem) As String
            Dim Msg As String = ""
            Dim ps As CertificateProblem
            ' ps serves only to supply the enum type for the name lookup.
            Dim pn As String = System.Enum.GetName(ps.GetType, Problem)
            If Not pn Is Nothing Then
                Msg = Msg & " " & pn
            Else
                Msg = "Failed for unknown reason"
            End If
            Return Msg
        End Function
    End Class

    Private szHeader As String
    ''' <summary>
    ''' Fields parsed from the header text; every field is a string except ContentLength.
    ''' </summary>
    Public Structure Aj_773
        Dim Version As String
        Dim Status As String
        Dim Explanation As String
        Dim TransmissionDate As String
        Dim Server As String
        Dim MIMEVersion As String
        Dim ContentType As String
        Dim LastModified As String
        Dim AcceptRanges As String
        Dim Connection As String
        Dim ETag As String
        Dim ContentLength As Long
        Dim ProxyAuthType As String
    End Structure
    ''' <summary>
    ''' Overwritten by each ParseHTTPHeader call; Aj_535 reads its Status to grade the response.
    ''' </summary>
    Dim H As Aj_773
    Private szHTML As String

    ''' <summary>
    ''' Looks up each field independently in the header text. A missing header leaves "", and Val
    ''' turns a missing Content-Length into 0.
    ''' </summary>
    Private Function ParseHTTPHeader(ByRef H As Aj_773, ByVal szHead As String) As Boolean
        H.Version = ExtractHeaderData(RegTools.g.HTTPHdr_Version, szHead)
        H.Status = ExtractHeaderData(RegTools.g.HTTPHdr_Status, szHead)
        H.Explanation = ExtractHeaderData(RegTools.g.HTTPHdr_Explanation, szHead)
        H.TransmissionDate = ExtractHeaderData(RegTools.g.HTTPHdr_TransmissionDate, szHead)
        H.Server = ExtractHeaderData(RegTools.g.HTTPHdr_Server, szHead)
        H.MIMEVersion = ExtractHeaderData(RegTools.g.HTTPHdr_MIMEVersion, szHead)
        H.ContentType = ExtractHeaderData(RegTools.g.HTTPHdr_ContentType, szHead)
        H.LastModified = ExtractHeaderData(RegTools.g.HTTPHdr_LastModified, szHead)
        H.AcceptRanges = ExtractHeaderData(RegTools.g.HTTPHdr_AcceptRanges, szHead)
        H.Connection = ExtractHeaderData(RegTools.g.HTTPHdr_Connection, szHead)
        H.ETag = ExtractHeaderData(RegTools.g.HTTPHdr_ETag, szHead)
        H.ContentLength = Val(ExtractHeaderData(RegTools.g.HTTPHdr_ContentLength, szHead))
        H.ProxyAuthType = ExtractHeaderData(RegTools.g.HTTPHdr_ProxyAuthType, szHead)
        Return True
    End Function
    ''' <summary>
    ''' Version, Status and Explanation come from the status line. Any other key is found
    ''' case-insensitively as "KEY:" at its first occurrence, and the text after the colon is
    ''' returned. The special cases match only if the RegTools constants are already upper case,
    ''' since they are compared with the uppercased key.
    ''' </summary>
    Private Function ExtractHeaderData(ByVal hKey As String, ByVal szHead As String) As String
        Dim Pos As Integer
        Dim szKey As String = UCase(hKey)
        Select Case szKey
        Case RegTools.g.HTTPHdr_Version
            Return ParseStatusLine(szHead, 1)
        Case RegTools.g.HTTPHdr_Status
            Return ParseStatusLine(szHead, 2)
        Case RegTools.g.HTTPHdr_Explanation
            Return ParseStatusLine(szHead, 3)
        Case Else
            ' The search runs on an uppercased copy; UCase keeps the length, so the position found
            ' also indexes the original text.
            Pos = InStr(UCase(szHead), szKey & ":")
            If Pos = 0 Then Return ""
            Return Trim(Mid(szHead, Pos + Len(szKey) + 1, _
              InStr(Mid(szHead, Pos + Len(szKey) + 1), vbCrLf)))
        End Select
    End Function
    ''' <summary>
    ''' Splits the first line at its first two spaces. For "HTTP/1.1 404 Not Found", index 1 gives
    ''' "HTTP/1.1", index 2 gives "404" and index 3 gives "Not Found".
    ''' </summary>
    Private Function ParseStatusLine(ByVal szHead As String, ByVal index As Integer) As Object
        Dim Val As Int16
        Dim Part As String
        Dim T As String
        ' Only the first line is examined; text with no CRLF is treated as a single status line.
        Val = InStr(szHead, vbCrLf) ' Find end of status line
        If Val = 0 Then
            T = szHead
        Else
            T = Left(szHead, Val - 1)
        End If

        Val = InStr(T, " ")

        If Val = 0 Then
            Part = T
            T = ""
        Else
            Part = Left(T, Val - 1)
            T = Right(T, Len(T) - Val)
        End If
        If index = 1 Then Return Part

        Val = InStr(T, " ")

        If Val = 0 Then
            Part = T
            T = ""
        Else
            Part = Left(T, Val - 1)
            T = Right(T, Len(T) - Val)
        End If
        If index = 2 Then Return Part

        ' Index 3 returns the remainder, inner spaces included; it is "" when the line has fewer
        ' than three parts.
        Return T
    End Function
End Class
