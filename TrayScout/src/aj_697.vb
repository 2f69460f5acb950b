Option Strict Off
Option Explicit On

Imports System.Net
Imports System.Net.Sockets
''' <summary>
''' Performs one check against a web server, directly or through the proxy chosen by ProxyID.
''' Results go to Status, ElapsedTime, LogMsgs and rData, and verbose detail goes out through the
''' Log event. LogMsgs only grows; this class never clears it.
''' </summary>
Public Class Aj_697
    Implements Aj_517

    'Description
    'Encapsulates a connection to a web server.  A connection to a web server
    'differs sufficiently from other protocols to not leverage the general
    'connection class.  Instead, an HTTP client object with many of the same method
    'signatures but with some important differences has been implemented.

    Public Event Log As LogEventHandler Implements Aj_517.Log
    Private mServer As String
    Private mServerIPAddr As String
    Private mElapsedTime As Double
    Private mStatus As Char
    Private mLogMsgs As New ArrayList
    Private mrData As String
    Private mLogIdx As Short
    Private mMaxWaitTime As Integer
    Private mAttempts As Integer
    Private mVerbose As Boolean
    Public Enum ConnectionTypeEnum
        Std = 1
        Secure = 2
    End Enum
    Private ThreadSeq As Short
    Private ConnType As ConnectionTypeEnum
    Dim e As Aj_822

    'Input parameters
    Public Port As Integer
    Public LogonID As String
    Public Password As String
    Public WebPage As String
    Public MaxReturnCode As String
    Public ProxyID As Integer

    'Variables used by the class
    Private UseProxy As Boolean = False
    Private szHeader As String
    Private H As Aj_698
    Private szHTML As String
    Private p As Aj_50

    Public Structure Aj_698
        Dim Version As String
        ' Protocol version.
        Dim Status As String
        ' Result code.
        Dim Explanation As String
        ' single line human readable explanation of the status code.
        Dim TransmissionDate As String
        ' time document was transmitted 
        Dim Server As String
        ' name of software running on server
        Dim MIMEVersion As String
        ' Multi-Purpose Internet Mail Extensions version (MIME)
        Dim ContentType As String
        ' for example, HTML/"Text"
        Dim LastModified As String
        ' date and time of the most recent change 
        Dim AcceptRanges As String
        ' respecting "Byte-Ranges"
        Dim Connection As String
        ' connection options
        Dim ETag As String
        ' holds entity-tag of requested resource
        Dim ContentLength As Long
        ' number of bytes in the answer 
        Dim ProxyAuthType As String
        ' proxy authorization method 
    End Structure

    Public Sub New(ByVal sThreadID As Short)

        ThreadSeq = sThreadID
        mLogIdx = 0
        Me.ConnType = ConnectionTypeEnum.Std           ' Default connection type
        Me.Verbose = False                            ' Default verbose to false
    End Sub

    Public Sub New(ByVal sThreadID As Short, ByVal sConnType As ConnectionTypeEnum)
        ThreadSeq = sThreadID
        mLogIdx = 0
        Me.ConnType = sConnType
        Me.Verbose = False                            ' Default verbose to false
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

    Protected Overridable Sub OnLog(ByVal e As Aj_822)
        RaiseEvent Log(Me, e)
    End Sub

    Private Sub Aj_517_OnLog(ByVal e As Aj_822) Implements Aj_517.OnLog
        OnLog(e)
    End Sub

    Private Function Lg(ByVal szMsg As String) As Boolean Implements Aj_517.Lg

        Dim e As Object = New Aj_822(szMsg)
        OnLog(e)
        e = Nothing
        ' Returning Nothing from a Boolean function yields False, and callers ignore the value.
        Return Nothing

    End Function

    Public Function Aj_535() As Boolean Implements Aj_517.Aj_535
        'Description
        'Connects to the webserver, sends the HTTP GET, and evaluates the
        'resulting answer.

        Dim bConnect As Boolean
        Dim eps As System.Net.IPEndPoint ' endpoint
        Dim hostinfo As IPHostEntry ' ipaddress or container for various ipadresses
        Dim lport As Integer = Port
        Dim lMaxWaitTime As Integer ' wait time in milliseconds
        Dim s As Socket

        ' The proxy settings are reloaded from ProxyID on every call.
        p = New Aj_50
        p.Aj_61(ProxyID)

        UseProxy = (p.Addr <> aj_44.aj_227("aj_48"))

        If UseProxy Then
            If Verbose Then Lg(aj_44.aj_227("aj_719") & p.Addr)
            Try
                ' If resolving fails, Exit Function leaves the function value at its default, so
                ' the call returns False with Status "F".
                hostinfo = System.Net.Dns.Resolve(p.Addr)
            Catch oEx As Exception
                mStatus = "F"c
                mLogMsgs.Add(aj_44.aj_227("aj_538"))
                mLogMsgs.Add(oEx.Message.ToString())
                If Verbose Then
                    Lg(aj_44.aj_227("aj_720"))
                    Lg(oEx.Message.ToString())
                End If
                Exit Function
            End Try
            If Verbose Then Lg(aj_44.aj_227("aj_721") & hostinfo.AddressList(0).ToString())
        Else
            If Verbose Then Lg(aj_44.aj_227("aj_722") & Server)
            Try
                hostinfo = System.Net.Dns.Resolve(Server)
            Catch oEx As Exception
                mStatus = "F"c
                mLogMsgs.Add(aj_44.aj_227("aj_538"))
                mLogMsgs.Add(oEx.Message.ToString())
                If Verbose Then
                    Lg(aj_44.aj_227("aj_539"))
                    Lg(oEx.Message.ToString())
                End If
                Exit Function
            End Try
            If Verbose Then Lg(aj_44.aj_227("aj_723") & hostinfo.AddressList(0).ToString())
        End If

        ' A MaxWaitTime of zero means the application default is used. The value is in
        ' milliseconds.
        If mMaxWaitTime = 0 Then
            lMaxWaitTime = RegTools.g.DefTimeOut
            If Verbose Then Lg(aj_44.aj_227("aj_543") & lMaxWaitTime & aj_44.aj_227("aj_544"))
        Else
            lMaxWaitTime = mMaxWaitTime
            If Verbose Then Lg(aj_44.aj_227("aj_545") & lMaxWaitTime & aj_44.aj_227("aj_544"))
        End If

        If UseProxy Then
            ' Through a proxy, the socket connects to the proxy's port. The target's own Port is
            ' carried in the request URL instead (see Normalize).
            lport = p.Port
            If Verbose Then Lg(aj_44.aj_227("aj_724") & lport.ToString())
        Else
            ' A Port of zero means the default port for the connection type.
            If lport = 0 Then
                If ConnType = ConnectionTypeEnum.Std Then
                    lport = 80
                Else
                    lport = 443
                End If
                If Verbose Then Lg(aj_44.aj_227("aj_725") & lport.ToString())
            Else
                If Verbose Then Lg(aj_44.aj_227("aj_547") & lport.ToString())
            End If
        End If

        ' establish endpoint
        eps = New System.Net.IPEndPoint(hostinfo.AddressList(0), lport)

        ' Set up a socket for communication
        s = New Socket(System.Net.Sockets.AddressFamily.InterNetwork, System.Net.Sockets.SocketType.Stream, System.Net.Sockets.ProtocolType.Tcp)
        ' The socket above is IPv4 only, and the endpoint uses the first resolved address, so a
        ' host whose first address is IPv6 fails at Connect. Both timeouts apply to every Send and
        ' Receive.
        s.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReceiveTimeout, lMaxWaitTime)
        s.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.SendTimeout, lMaxWaitTime)

        bConnect = False

        ' Attempt to connect to the server/service
        Try
            If Verbose Then Lg(aj_44.aj_227("aj_548"))
            ' Timing starts before Connect, so ElapsedTime covers connecting, sending and reading
            ' the whole reply.
            Dim mStart As Double = DateAndTime.Timer
            s.Connect(eps)
            bConnect = True
            Dim szSend As String = aj_44.aj_227("aj_727") & Normalize(WebPage)
            If UseProxy Then   ' If using a proxy, add the proxy headers
                ' Proxy credentials go only into this first request, and only when a proxy login
                ' is configured.
                If Not p.Login.Trim() = aj_44.aj_227("aj_48") Then szSend = szSend & vbCrLf & aj_44.aj_227("aj_433") & RegTools.Base64Encode((p.Login.Trim() & aj_44.aj_227("aj_381") & p.Password.Trim()))
                szSend = szSend & vbCrLf & aj_44.aj_227("aj_434") & Server
                szSend = szSend & vbCrLf & aj_44.aj_227("aj_435")
            End If
            If Not SendHTTPCommand(szSend, s) Then
                mStatus = "F"c
                mLogMsgs.Add(aj_44.aj_227("aj_728"))
                If Verbose Then Lg(aj_44.aj_227("aj_728"))
                Exit Try
            Else
                ' This fills H. The check below compares two strings character by character, so it
                ' orders codes correctly only when both have the same number of digits. For
                ' example, "404" > "300" fails the test.
                Call GetHTTPResponse(s)

                ' compare the status line to the max return code
                ' any code equivalent or below max return code indicates success.
                If String.IsNullOrEmpty(H.Status) OrElse H.Status > MaxReturnCode Then
                    mStatus = "F"c
                    mLogMsgs.Add(aj_44.aj_227("aj_729") & H.Status)
                    If Verbose Then Lg(aj_44.aj_227("aj_730"))
                    Exit Try
                End If

                Dim mStop As Double = DateAndTime.Timer
                ' Timer counts seconds since midnight. A run that spans midnight would give a
                ' negative difference, so it is clamped to 0. For example, a start of 86399.5 and
                ' a stop of 0.2 give -86399300 ms, which becomes 0.
                mElapsedTime = Math.Max(mStop * 1000.0 - mStart * 1000.0, 0.0)
                mStatus = "P"c
                mLogMsgs.Add("Test Passed")
                If Verbose Then Lg(aj_44.aj_227("aj_558") & CLng(mElapsedTime) & aj_44.aj_227("aj_544"))
            End If
        Catch oEx As Exception

            mStatus = "F"c
            mLogMsgs.Add(oEx.Message.ToString())

            If Verbose Then
                Lg(oEx.ToString)

                If Not bConnect Then
                    Lg(aj_44.aj_227("aj_731"))
                Else
                    Lg(aj_44.aj_227("aj_732"))
                End If
            End If

        Finally
            ' Errors during shutdown or close are swallowed so they cannot change the result
            ' already recorded.
            Try
                s.Shutdown(SocketShutdown.Both)
            Catch oEx2 As Exception
            End Try
            Try
                s.Close()
            Catch oEx3 As Exception
            End Try
        End Try

        ' Every path through the Try sets mStatus, so the return value reflects this call only.
        If mStatus = "P"c Then
            Aj_535 = True
        Else
            Aj_535 = False
        End If

        Exit Function

    End Function

    Private Function AuthProxy(ByVal s As Socket, ByVal szMsg As String) As Boolean
        'Description
        'Authenticates with the proxy using the proxy's credentials.

        Dim strAuthType As String

        If p.Login.Trim() = aj_44.aj_227("aj_48") Then Exit Function

        strAuthType = Mid(H.ProxyAuthType, 1, 5).ToUpper

        If strAuthType = aj_44.aj_227("aj_733") Then
            szMsg = szMsg & _
                vbCrLf & aj_44.aj_227("aj_433") & RegTools.Base64Encode((p.Login.Trim() & aj_44.aj_227("aj_381") & p.Password.Trim())) & vbCrLf
            szMsg = szMsg & vbCrLf
            If Not SendHTTPCommand(szMsg, s) Then
                mStatus = "F"c
                mLogMsgs.Add(aj_44.aj_227("aj_734"))
                If Verbose Then Lg(aj_44.aj_227("aj_734"))
                AuthProxy = False
                Exit Function
            Else
                Call GetHTTPResponse(s)
            End If
        End If

        AuthProxy = True

    End Function

    Private Function GetHTTPResponse(ByVal s As Socket) As Boolean
        'Description
        'Retrieves the response (Header portion and actual message) from the web server
        'after the server receives an HTTP GET.

        Dim szData As String
        ' VB array bounds are inclusive, so this holds 1537 bytes. Receive is asked for at most
        ' 1536.
        Dim szBuffer(1536) As Byte
        Dim sLen As Integer

        szData = aj_44.aj_227("aj_48")
        ' Receive blocks up to the receive timeout. A timeout raises an exception, which Aj_535
        ' records as a failure.
        sLen = s.Receive(szBuffer, 1536, 0)  ' Get up to 1536 characters

        ' Place limit of 32K on information returned by web server
        Do While sLen > 0
            ' Keeps szData at no more than 32767 characters. For example, with 32000 already
            ' stored and 1536 received, only 767 are kept. Once the cap is reached nothing more is
            ' appended, but the loop keeps draining until Receive returns 0.
            sLen = Math.Min(sLen, 32767 - Len(szData))
            ' The whole buffer is decoded and then cut to sLen, so bytes left over from an
            ' earlier, longer receive are dropped. ASCII decoding turns bytes above 127 into "?".
            szData = szData & Left(System.Text.Encoding.ASCII.GetChars(szBuffer), sLen)
            sLen = s.Receive(szBuffer, 1536, 0)        ' Get up to 1536 characters
        Loop

        mrData = szData
        szHeader = GetHeader(szData)
        szHTML = GetHTML(szData)
        Call ParseHTTPHeader(H, szHeader)

        If Verbose Then
            ' A Short is enough here because szData is capped at 32767 characters.
            Dim iStartPosn As Short
            Dim tHead As String

            tHead = szHeader
            Do While Len(tHead) > 0
                iStartPosn = InStr(tHead, vbCrLf)
                If iStartPosn = 0 Then
                    Lg(aj_44.aj_227("aj_585") & tHead)
                    tHead = aj_44.aj_227("aj_48")
                Else
                    ' The piece taken includes its CRLF, which ReplaceCrLf formats for the log.
                    Lg(aj_44.aj_227("aj_585") & RegTools.ReplaceCrLf(Microsoft.VisualBasic.Left(tHead, iStartPosn + 1)))
                    tHead = Microsoft.VisualBasic.Right(tHead, Len(tHead) - (iStartPosn + 1))
                End If
            Loop
        End If
        GetHTTPResponse = True

    End Function

    Private Function SendHTTPCommand(ByVal szCmd As String, ByVal s As Socket) As Boolean
        'Description
        'Sends the HTTP command to the webserver.

        Dim st As Integer
        Dim bytCmd() As Byte

        ' The blank line ends the request. Callers must not add their own.
        szCmd = szCmd & vbCrLf & vbCrLf        ' Per HTTP specification, command terminated by 2 carriage return/newline
        st = System.Text.Encoding.ASCII.GetByteCount(szCmd)
        ReDim bytCmd(st)
        bytCmd = System.Text.Encoding.ASCII.GetBytes(szCmd)
        ' Requests are passed through Ck4Password before being logged, both here and in the
        ' failure entry below.
        If Verbose Then Lg(aj_44.aj_227("aj_589") & RegTools.ReplaceCrLf(Ck4Password(szCmd)))      ' Formats CRLF so output less cluttered
        Try
            s.Send(bytCmd, st, 0)
        Catch oEx As Exception
            If Verbose Then
                Lg(aj_44.aj_227("aj_590") & oEx.ToString)
                Lg(aj_44.aj_227("aj_591") & oEx.Source.ToString)
                Lg(aj_44.aj_227("aj_592") & oEx.Message.ToString)
            End If
            mLogMsgs.Add(aj_44.aj_227("aj_593") & Ck4Password(szCmd))
            Return False
        End Try
        Return True

    End Function

    ''' <summary>
    ''' Masks only the first occurrence of Password, and only when Password is not blank and the
    ''' command text at position 6 matches. For example, a password of length 3 found at position 20
    ''' keeps characters 1 to 19, inserts the mask, and resumes at 23. Otherwise, a message whose
    ''' first four characters match is replaced entirely by fixed text and the mask.
    ''' </summary>
    Private Function Ck4Password(ByVal szMsg As String) As String
        'Description
        'Checks for an instance of a password command in a string.

        Dim iNPT As Integer

        If Trim(Password) <> aj_44.aj_227("aj_48") Then
            If Mid(szMsg, 6, 7).ToUpper = aj_44.aj_227("aj_736") Or Mid(szMsg, 6, 8).ToUpper = aj_44.aj_227("aj_737") Then
                iNPT = InStr(szMsg, Password)
                If iNPT > 0 Then Return Mid(szMsg, 1, iNPT - 1) & aj_44.aj_227("aj_594") & Mid(szMsg, iNPT + Password.Length)
            End If
        End If

        If Microsoft.VisualBasic.Left(szMsg, 4) = aj_44.aj_227("aj_567") Then
            Ck4Password = aj_44.aj_227("aj_554") & aj_44.aj_227("aj_594")
        Else
            Ck4Password = szMsg
        End If

        Exit Function
    End Function

    ''' <summary>
    ''' Builds the request target from the scheme for ConnType, Server, and the page, followed by
    ''' the remaining request headers. LogonID and Password must not be Nothing: Trim would throw,
    ''' and the caller records that as a failure.
    ''' </summary>
    Private Function Normalize(ByVal szMsg As String) As String
        'Description
        'Builds the request line and headers for the requested page

        Dim bl As Integer
        Dim iStartURL As String
        Dim szBase As String

        If ConnType = ConnectionTypeEnum.Secure Then
            iStartURL = aj_44.aj_227("aj_740")
            bl = 443
        Else
            iStartURL = aj_44.aj_227("aj_741")
            bl = 80
        End If
        iStartURL = iStartURL & Server
        ' The port suffix is added only when going through a proxy, and only for a nonzero port
        ' other than the scheme default. For example, Std with Port 8080 gets a suffix, while Std
        ' with Port 80 does not.
        If UseProxy AndAlso Port <> 0 And Port <> bl Then iStartURL = iStartURL & aj_44.aj_227("aj_381") & Port.ToString
        szMsg = Trim(szMsg)
        ' An empty page becomes just the prefix character. This guarantees the Substring on the
        ' next line has a character to read.
        If szMsg = aj_44.aj_227("aj_48") Then szMsg = aj_44.aj_227("aj_372") & szMsg
        If szMsg.Substring(0, 1) <> aj_44.aj_227("aj_372") Then szMsg = aj_44.aj_227("aj_372") & szMsg
        szMsg = ReplSpecialChars(szMsg)

        szBase = aj_44.aj_227("aj_48")
        If Me.LogonID.Trim() <> aj_44.aj_227("aj_48") Then
            szBase = vbCrLf & aj_44.aj_227("aj_743") & RegTools.Base64Encode(Me.LogonID.Trim() & aj_44.aj_227("aj_381") & Me.Password.Trim())
        End If

        Normalize = iStartURL & szMsg & aj_44.aj_227("aj_432") & _
            vbCrLf & aj_44.aj_227("aj_744") & RegTools.g.Version & szBase

        Exit Function
    End Function

    ''' <summary>
    ''' Replaces every occurrence of each character in the set with the escape prefix followed by
    ''' its character code in hex.
    ''' </summary>
    Private Function ReplSpecialChars(ByVal szMsg As String) As String
        'Replaces certain special characters with escape sequences.

        Dim sTmp As String
        Dim i As Integer
        Dim iPosn As Integer
        Dim iCh As String

        sTmp = aj_44.aj_227("aj_746")
        For i = 1 To Len(sTmp)
            iCh = Mid(sTmp, i, 1)
            iPosn = InStr(szMsg, iCh)
            Do While CBool(iPosn)
                szMsg = Left(szMsg, iPosn - 1) & aj_44.aj_227("aj_748") & Hex(Asc(iCh)) & Right(szMsg, Len(szMsg) - iPosn)
                iPosn = InStr(szMsg, iCh)
            Loop
        Next i

        ReplSpecialChars = szMsg
        Exit Function
    End Function

    Private Function GetHeader(ByVal szData As String) As String
        'Accepts the response from the web server and returns the Header portion.

        Dim iBreak As Integer

        ' Locate where the header ends and the body begins
        ' (per the HTTP specification, they are delimited by
        ' 2 carriage returns in a row

        iBreak = InStr(szData, aj_44.aj_227("aj_749"))

        ' For an Integer, Nothing is 0, so this tests whether the separator was not found. With no
        ' separator, the whole reply is treated as header.
        If iBreak = Nothing Then
            GetHeader = szData
        Else
            '  Save the header portion of the message
            GetHeader = Microsoft.VisualBasic.Left(szData, iBreak - 1)
        End If
        Exit Function
    End Function

    Private Function GetHTML(ByVal szData As String) As String
        'Accepts the response from the web server and returns the HTML portion.

        Dim iBreak As Integer

        ' Locate where the header ends and the body begins
        ' (per the HTTP specification, they are delimited by
        ' 2 carriage returns in a row

        iBreak = InStr(szData, aj_44.aj_227("aj_749"))

        If iBreak = Nothing Then
            GetHTML = aj_44.aj_227("aj_48")
        Else
            '  Save the body portion of the message
            GetHTML = Mid(szData, iBreak)
        End If
        Exit Function
    End Function

    Private Function ParseHTTPHeader(ByRef H As Aj_698, ByVal szHead As String) As Boolean
        'Description
        'Parses the Header portion of the response from the web server.

        H.Version = ExtractHeaderData(aj_44.aj_227("aj_751"), szHead)
        H.Status = ExtractHeaderData(aj_44.aj_227("aj_752"), szHead)
        H.Explanation = ExtractHeaderData(aj_44.aj_227("aj_753"), szHead)
        H.TransmissionDate = ExtractHeaderData(aj_44.aj_227("aj_754"), szHead)
        H.Server = ExtractHeaderData(aj_44.aj_227("aj_755"), szHead)
        H.MIMEVersion = ExtractHeaderData(aj_44.aj_227("aj_756"), szHead)
        H.ContentType = ExtractHeaderData(aj_44.aj_227("aj_757"), szHead)
        H.LastModified = ExtractHeaderData(aj_44.aj_227("aj_758"), szHead)
        H.AcceptRanges = ExtractHeaderData(aj_44.aj_227("aj_759"), szHead)
        H.Connection = ExtractHeaderData(aj_44.aj_227("aj_760"), szHead)
        H.ETag = ExtractHeaderData(aj_44.aj_227("aj_761"), szHead)
        ' Val gives 0 when the header is missing or not numeric.
        H.ContentLength = Val(ExtractHeaderData(aj_44.aj_227("aj_762"), szHead))
        H.ProxyAuthType = ExtractHeaderData(aj_44.aj_227("aj_763"), szHead)
        ParseHTTPHeader = True

    End Function

    Private Function ExtractHeaderData(ByVal hKey As String, ByVal szHead As String) As String
        'Description
        'Returns required data from the specified key to the header

        Dim iBreak As Integer
        Dim uctemp As String

        uctemp = UCase(hKey)
        ' These three keys are read from the status line by position rather than looked up by
        ' name.
        Select Case uctemp
            Case aj_44.aj_227("aj_766")
                ExtractHeaderData = ParseStatusLine(szHead, 1)
            Case aj_44.aj_227("aj_767")
                ExtractHeaderData = ParseStatusLine(szHead, 2)
            Case aj_44.aj_227("aj_768")
                ExtractHeaderData = ParseStatusLine(szHead, 3)
            Case Else
                ' The key is matched without regard to case. The value runs from after the key and
                ' its separator up to the next CRLF.
                iBreak = InStr(UCase(szHead), uctemp & aj_44.aj_227("aj_381"))
                If iBreak = Nothing Then
                    ExtractHeaderData = aj_44.aj_227("aj_48")
                Else
                    ExtractHeaderData = Trim(Split(Mid(szHead, iBreak + Len(uctemp) + 1), vbCrLf)(0))
                End If
        End Select

    End Function

    ''' <summary>
    ''' Splits the first line at its first two separators. Index 1 returns the text before the
    ''' first, index 2 the text between the first and second, and index 3 everything after the
    ''' second, so the explanation keeps its inner separators. Items that are missing come back
    ''' empty.
    ''' </summary>
    Private Function ParseStatusLine(ByVal szHead As String, ByVal index As Integer)
        Dim iStartPosn As Short
        Dim szStat As String
        Dim szOpt As String

        ' For purposes of making tokens, the term word is used loosely to mean a collection of characters separated by a blank
        ' separate the first line into its items (defined by blanks).  The first line of the status line consists of three items:
        '    Status Line Item         Purpose                                               Level
        '          1                  protocol version/release                              status line
        '                             (also describes method of header parsing)             header line
        '          2                  decimal status code                                   status line
        '                             (also a two line header with one or two words)        header line
        '          3                  explanation of returned code in plain english         status line
        '                             (also a two line header with three or more words)     header line

        'Format of Status Line
        '     <protocol?>/<version>  <status code>  <explanation>
        'Format of Line
        '     <Key>:  <Word2>  <Word3>  ... <Word n>

        iStartPosn = InStr(szHead, vbCrLf)

        If iStartPosn = 0 Then
            szStat = szHead
        Else
            szStat = Left(szHead, iStartPosn - 1)
        End If

        iStartPosn = InStr(szStat, aj_44.aj_227("aj_361"))
        If iStartPosn = 0 Then
            szOpt = szStat
            szStat = aj_44.aj_227("aj_48")
        Else
            szOpt = Left(szStat, iStartPosn - 1)
            szStat = Right(szStat, Len(szStat) - iStartPosn)
        End If

        If index = 1 Then
            Return szOpt
        End If

        iStartPosn = InStr(szStat, aj_44.aj_227("aj_361"))
        If iStartPosn = 0 Then
            szOpt = szStat
            szStat = aj_44.aj_227("aj_48")
        Else
            szOpt = Left(szStat, iStartPosn - 1)
            szStat = Right(szStat, Len(szStat) - iStartPosn)
        End If

        If index = 2 Then
            Return szOpt
        End If

        Return szStat

    End Function

End Class
