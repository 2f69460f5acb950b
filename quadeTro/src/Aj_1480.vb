' Runs one timed reachability test of a web server, either directly or through a proxy looked up
' from ProxyID. Aj_1319 drives the whole path: it resolves the host, opens a TCP socket with
' timeouts, and sends a request built by Normalize through SendHTTPCommand. It then reads the
' reply with GetHTTPResponse, which fills mrData, szHeader, szHTML and the parsed header H.
' Aj_1319 sets UseProxy and proxy before Normalize or AuthProxy read them, and later reads H. The
' outcome is left in mStatus, mElapsedTime and mLogMsgs, and verbose tracing goes out through the
' Log event.
Option Strict Off
Option Explicit On 
Imports VB = Microsoft.VisualBasic
Public Class Aj_1480
Implements Aj_1090
''' <summary>
''' Raised by OnLog, which Lg calls, so every verbose trace line reaches subscribers as an Aj_1602
''' argument.
''' </summary>
Public Event Log As LogEventHandler Implements Aj_1090.Log
Private mServer As String
Private mServerIPAddr As String
Private mElapsedTime As Double
''' <summary>
''' Set to "P"c only when the whole exchange succeeds and to "F"c on any failure; Aj_1319 returns
''' True only for "P"c.
''' </summary>
Private mStatus As Char
''' <summary>
''' Messages are appended on each run and never cleared here, so repeated calls on one instance keep
''' accumulating entries.
''' </summary>
Private mLogMsgs As New ArrayList
''' <summary>
''' Raw reply text as received, capped at 32767 characters by GetHTTPResponse.
''' </summary>
Private mrData As String
Private mLogIdx As Short
''' <summary>
''' Zero means use Aj_714.g.DefTimeOut; whichever value is chosen becomes both the send and receive
''' socket timeout, in milliseconds.
''' </summary>
Private mMaxWaitTime As Integer
Private mAttempts as Integer
Private mVerbose As Boolean
Private ThreadSeq As Short
Private ConnType As ConnectionTypeEnum    
Private mLogArgs As Aj_1602
''' <summary>
''' Zero selects 80 or 443 from ConnType; when a proxy is in use, proxy.Port replaces it for the
''' connection.
''' </summary>
Public Port As Integer
Public LogonID As String
Public Password As String
Public WebPage As String
''' <summary>
''' A parsed status greater than this value makes the test fail.
''' </summary>
Public MaxReturnCode As String
Public ProxyID As Integer
''' <summary>
''' Recomputed at the start of each Aj_1319 call and also read by Normalize, so Normalize must run
''' after it is set.
''' </summary>
Private UseProxy As Boolean = False
Enum ConnectionTypeEnum
    Std = 1
    Secure = 2
End Enum
''' <summary>
''' Defaults to a standard connection with verbose logging off.
''' </summary>
Sub New(ByVal sThreadID As Short)
    MyBase.New()
    ThreadSeq = sThreadID
    mLogIdx = 0
    ConnType = ConnectionTypeEnum.Std
    verbose = False
End Sub
Sub New(ByVal sThreadID As Short, ByVal sConnType As ConnectionTypeEnum)
    MyBase.New()
    ThreadSeq = sThreadID
    mLogIdx = 0
    ConnType = sConnType
    verbose = False
End Sub
Public Property Server As String Implements Aj_1090.Server
Get
    Server = mServer 
End Get
Set (ByVal Value As String)
    mServer = Value
End Set
End Property
Public Property ServerIPAddr As String Implements Aj_1090.ServerIPAddr
Get
    ServerIPAddr = mServerIPAddr 
End Get
Set (ByVal Value As String)
    mServerIPAddr = Value
End Set
End Property
Public ReadOnly Property ElapsedTime As Double Implements Aj_1090.ElapsedTime
Get
    ElapsedTime = mElapsedTime 
End Get
End Property
Public ReadOnly Property Status As Char Implements Aj_1090.Status
Get
    Status = mStatus 
End Get
End Property
Public ReadOnly Property LogMsgs As ArrayList Implements Aj_1090.LogMsgs
Get
    LogMsgs = mLogMsgs 
End Get
End Property
Public ReadOnly Property rData As String Implements Aj_1090.rData
Get
    rData = mrData 
End Get
End Property
Public Property MaxWaitTime As Integer Implements Aj_1090.MaxWaitTime
Get
    MaxWaitTime = mMaxWaitTime 
End Get
Set (ByVal Value As Integer)
    mMaxWaitTime = Value
End Set
End Property
Public Property Attempts as Integer Implements Aj_1090.Attempts
Get 
    Attempts = mAttempts
End Get
Set (ByVal Value As Integer)
    mAttempts = Value
End Set
End Property
Public Property Verbose As Boolean
Get
    Verbose = mVerbose
End Get
Set (ByVal Value As Boolean)
    mVerbose = Value
End Set
End Property
Protected Overridable Sub OnLog(ByVal e As Aj_1602)
    RaiseEvent Log(Me, e)
End Sub
Private Sub Aj_1090_OnLog(ByVal e As Aj_1602) Implements Aj_1090.OnLog
    Me.OnLog(e)
End Sub

''' <summary>
''' Wraps the text in an Aj_1602 and raises Log through OnLog.
''' </summary>
Private Function Lg(ByVal szMsg As String) As Boolean Implements Aj_1090.Lg
    Dim E as Object
    E = New Aj_1602(szMsg)
    OnLog(E)
    E = Nothing
End Function
Public Function Aj_1319() As Boolean Implements Aj_1090.Aj_1319
'This Function accesses the target Server socket and sends a simple request 
'for the target home page.  If a response is received the function ends
'successfully.  This function also measures and reports the amount of time
'it takes to make the total transaction.
Dim mP As Integer
Dim serverHostEntry As System.Net.IPHostEntry
Dim ipEndPoint As System.Net.IPEndPoint
Dim mySck As System.Net.Sockets.Socket
Dim szData As string
Dim t1,t2 as Double

    ' The local copy lets the chosen default or proxy port be used without changing the public
    ' Port.
    mP = Port  'Make a local copy of Port
    proxy = New Aj_378
    proxy.Aj_309(ProxyID)
    ' A proxy is used only when the address loaded for ProxyID differs from the aj_46 text.
    UseProxy = (proxy.Addr <> aj_44.aj_227("aj_46"))

    If UseProxy Then
        If Verbose Then Lg(aj_44.aj_227("aj_1502") & proxy.Addr)
        Try
            ' If resolution fails, the function exits with mStatus "F"c before any socket is
            ' created, and the function result is left False.
            serverHostEntry = System.Net.Dns.Resolve(proxy.Addr)
        Catch E as exception
            mStatus = "F"c
            mLogMsgs.Add(aj_44.aj_227("aj_1322"))
            mLogMsgs.Add(E.Message.ToString)
            If Verbose Then Lg(aj_44.aj_227("aj_1503"))
            If Verbose Then Lg(E.Message.ToString)
            Exit Function    
        End Try
        ' Only the first resolved address is used, both here and when the endpoint is built.
        If Verbose then Lg(aj_44.aj_227("aj_1504") & serverHostEntry.AddressList(0).ToString())
    Else
        If Verbose then Lg(aj_44.aj_227("aj_1505") & Server)
        Try
            serverHostEntry = System.Net.Dns.Resolve(Server)
        Catch E as exception
            mStatus = "F"c
            mLogMsgs.Add(aj_44.aj_227("aj_1322"))
            mLogMsgs.Add(E.Message.ToString)
            If Verbose Then Lg(aj_44.aj_227("aj_1323"))
            If Verbose Then Lg(E.Message.ToString)
            Exit Function    
        End Try
        If Verbose Then Lg(aj_44.aj_227("aj_1506") & serverHostEntry.AddressList(0).ToString())
    End If
    Dim wT As Integer
    ' Example: MaxWaitTime 0 takes DefTimeOut, while MaxWaitTime 5000 gives a 5000 ms timeout.
    If mMaxWaitTime = 0 Then
        wT = Aj_714.g.DefTimeOut
        If verbose Then Lg(aj_44.aj_227("aj_1327") & CStr(wT) & aj_44.aj_227("aj_1328"))
    Else
        wT = mMaxWaitTime
        If verbose Then Lg(aj_44.aj_227("aj_1329") & CStr(wT) & aj_44.aj_227("aj_1328"))
    End If

    ' If we are using a proxy, we automatically use the proxy port
    If UseProxy Then
        mP = proxy.Port
        If Verbose then Lg(aj_44.aj_227("aj_1507") & mP.ToString)
    ElseIf mP = 0 Then
        if ConnType = ConnectionTypeEnum.Std then
            mP = 80
        else 
            mP = 443
        end if
        If Verbose then Lg(aj_44.aj_227("aj_1508") & mP.ToString)
    Else
        If Verbose then Lg(aj_44.aj_227("aj_1331") & mP.ToString)
    End If
    ipEndPoint = New System.Net.IPEndPoint(serverHostEntry.AddressList(0), mP)

    ' Create socket and connect to the server's IP address and port
    mySck = New System.Net.Sockets.Socket(System.Net.Sockets.AddressFamily.InterNetwork, System.Net.Sockets.SocketType.Stream, System.Net.Sockets.ProtocolType.Tcp)
    mySck.SetSocketOption(System.Net.Sockets.SocketOptionLevel.Socket, System.Net.Sockets.SocketOptionName.ReceiveTimeout, wT)
    mySck.SetSocketOption(System.Net.Sockets.SocketOptionLevel.Socket, System.Net.Sockets.SocketOptionName.SendTimeout, wT)

    ' Tracks whether Connect succeeded, so Finally calls Shutdown only on a connected socket and
    ' the catch block can log which stage failed.
    Dim connected As Boolean = False

    Try
        If Verbose Then Lg(aj_44.aj_227("aj_1332"))
        ' Timer returns seconds since midnight, so the measured span covers connect, send and the
        ' full receive. Example: t1 = 10.25 and t2 = 10.75 gives 500 ms; a span across midnight
        ' would be negative and is clamped to 0.
        t1 = VB.DateAndTime.Timer
        mySck.Connect(ipEndPoint)   'Sets up the connection
        connected = True
        ' Through a proxy, the request gains an optional credential line built from the proxy
        ' login and password, a line naming Server, and one further fixed line. SendHTTPCommand
        ' then ends the request with a blank line.
        szData = aj_44.aj_227("aj_1510") & Normalize(WebPage)
        If UseProxy Then
            If proxy.Login.Trim <> aj_44.aj_227("aj_46") Then
                szData = szData & vbCrLf & aj_44.aj_227("aj_974") & Aj_714.Aj_988(proxy.Login.Trim & aj_44.aj_227("aj_931") & proxy.Password.Trim)
            End If
            szData = szData & vbCrLf & aj_44.aj_227("aj_975") & Server
            szData = szData & vbCrLf & aj_44.aj_227("aj_976")
        End If

        If SendHTTPCommand(szData, mySck) = False Then
            mStatus = "F"c
            mLogMsgs.Add(aj_44.aj_227("aj_1511"))
            If verbose Then Lg(aj_44.aj_227("aj_1511"))
            Exit Try
        End If

        GetHTTPResponse(mySck)
        ' A missing or non-numeric status, or one above MaxReturnCode, fails the test even though
        ' a reply arrived.
        If Not IsNumeric(H.Status) OrElse H.Status > MaxReturnCode Then
            mStatus = "F"c
            mLogMsgs.Add(aj_44.aj_227("aj_1512") & H.Status)
            If verbose Then Lg(aj_44.aj_227("aj_1513"))
            Exit Try
        End If

        t2 = VB.DateAndTime.Timer
        mElapsedTime = Math.Max((t2 * 1000) - (t1 * 1000), 0)
        mStatus = "P"c
        mLogMsgs.Add("Test Passed")
        If Verbose then Lg(aj_44.aj_227("aj_1342") & CStr(CLng(mElapsedTime)) & aj_44.aj_227("aj_1328"))

    Catch E as Exception
        mStatus = "F"c
        mLogMsgs.Add(E.Message.ToString)
        If Verbose then 
            Lg(E.ToString)
            If Not connected then
                Lg(aj_44.aj_227("aj_1514"))
            Else
                Lg(aj_44.aj_227("aj_1515"))
            End If
        End If
    Finally
        ' Errors while closing are swallowed so they cannot overwrite the result already recorded.
        Try
            If connected Then mySck.Shutdown(System.Net.Sockets.SocketShutdown.Both)
            mySck.Close()
        Catch E as exception
        End Try
    End Try
    If mStatus = "P"c then
        Aj_1319 = True
    Else
        Aj_1319 = False
    End If
End Function
''' <summary>
''' Returns False without sending when the proxy login equals the aj_46 text. When the first five
''' characters of ProxyAuthType, uppercased, match the aj_1516 text, the request is resent with a
''' credential line and the reply is reparsed. Otherwise it returns True. A failed send sets "F"c
''' and returns False.
''' </summary>
Private Function AuthProxy(ByVal s as System.Net.Sockets.Socket, ByVal szMsg as String) as Boolean 

    If proxy.Login.Trim = aj_44.aj_227("aj_46") Then Exit Function
    If mid$(H.ProxyAuthType,1,5).ToUpper = aj_44.aj_227("aj_1516") then
        szMsg = szMsg & vbcrlf & aj_44.aj_227("aj_974") & Aj_714.Aj_988(proxy.Login.Trim & aj_44.aj_227("aj_931") & proxy.Password.Trim) & vbcrlf
        szMsg = szMsg & vbcrlf 
        If Not SendHTTPCommand(szMsg, s) Then
            mStatus = "F"c
            mLogMsgs.Add(aj_44.aj_227("aj_1517"))
            If verbose Then Lg(aj_44.aj_227("aj_1517"))
            Exit Function
        End If
        GetHTTPResponse(s)
    End If
    Return True
End Function

Private Function GetHTTPResponse(ByVal s as System.Net.Sockets.Socket) as Boolean     
Dim recvLen As integer
' The array has 1537 elements because VB bounds are inclusive, and each Receive asks for at most
' 1536 bytes.
Dim rBuf(1536) As Byte
Dim szData,szTmp As String

    ' Clear data buffer
    szData = aj_44.aj_227("aj_46")

    ' Receive data from the remote server
    recvLen = s.Receive(rBuf, 1536, System.Net.Sockets.SocketFlags.None)

    ' Reads until the peer closes the connection (Receive returns 0) or the receive timeout raises
    ' an exception.
    Do While recvLen > 0
        ' Example: with 32000 characters held and 1536 received, only 767 are appended. Once the
        ' cap is reached nothing more is kept, but the loop keeps draining the socket.
        recvLen = Math.Min(recvLen, 32767 - VB.Len(szData))
        ' ASCII maps one byte to one character, so taking recvLen characters from the decoded
        ' buffer matches the bytes just received.
        szData = szData & VB.Left$(New String(System.Text.Encoding.ASCII.GetChars(rbuf)), recvLen)
        recvLen = s.Receive(rBuf, 1536, System.Net.Sockets.SocketFlags.None)
    Loop

    mrData = szData
    szHeader = GetHeader(szData)
    szHTML = GetHTML(szData)
    ParseHTTPHeader(H, szHeader)

    If Verbose Then
        Dim i as Short
        szTmp = szHeader

        ' Each logged chunk keeps its trailing CRLF, which is why i + 1 characters are taken and
        ' removed.
        Do While VB.Len(szTmp) > 0
            i = VB.InStr(szTmp, vbcrlf)
            If i = 0 Then
                Lg(aj_44.aj_227("aj_1368") & szTmp)
                szTmp = aj_44.aj_227("aj_46")    
            Else            
                Lg(aj_44.aj_227("aj_1368") & Aj_714.Aj_954(VB.Left(szTmp, i + 1)))
                szTmp = VB.Right(szTmp, VB.Len(szTmp) - (i + 1))
            End If
        Loop
    End If
    Return True
End Function
Private Function SendHTTPCommand(ByVal szCmd As String, ByVal s As System.Net.Sockets.Socket) As Boolean
Dim mL As Integer
Dim sendBuf() As Byte

    ' The two CRLFs close the final header line and add the blank line that ends the request.
    szCmd = szCmd & vbCrLf & vbCrLf
    mL = System.Text.Encoding.ASCII.GetByteCount(szCmd)
    ReDim sendBuf(mL)
    ' GetBytes replaces the array sized by ReDim, and Send transmits the mL bytes counted above.
    sendBuf = System.Text.Encoding.ASCII.GetBytes(szCmd)

    ' Both the verbose trace and the failure message pass the command through Ck4Password rather
    ' than logging it raw.
    If Verbose Then Lg(aj_44.aj_227("aj_1372") & Aj_714.Aj_954(Ck4Password(szCmd)))
    Try
        s.Send(sendBuf, mL, System.Net.Sockets.SocketFlags.None)
    Catch E As Exception
        If verbose Then
            Lg(aj_44.aj_227("aj_1373") & E.ToString)
            Lg(aj_44.aj_227("aj_1374") & E.Source.ToString)
            Lg(aj_44.aj_227("aj_1375") & E.Message.ToString)
        End If
        mLogMsgs.Add(aj_44.aj_227("aj_1376") & Ck4Password(szCmd))
        Return False
    End Try
    Return True
End Function
''' <summary>
''' Masks only the first occurrence of Password, and only in messages whose characters 6 to 12 or 6
''' to 13 match the two keys. Example: a password found at position 20 yields characters 1 to 19,
''' the mask text, then the rest from position 20 plus the password length. A message starting with
''' the aj_1351 text is replaced entirely.
''' </summary>
Private Function Ck4Password(ByVal szMsg As String) As String
Dim i As Integer

    If Trim(Password) <> aj_44.aj_227("aj_46") AndAlso _
       (mid$(szMsg,6,7).ToUpper = aj_44.aj_227("aj_1519") Or _
       mid$(szMsg,6,8).ToUpper = aj_44.aj_227("aj_1520")) Then

        i = InStr(szMsg, Password)
        If i > 0 Then Return Mid(szMsg,1,i-1) & aj_44.aj_227("aj_1377") & Mid(szMsg, i + Password.length)
    End If

    If Left(szMsg,4) = aj_44.aj_227("aj_1351") Then Return aj_44.aj_227("aj_1338") & aj_44.aj_227("aj_1377")
    Return szMsg     'None of the above, return all of the message
End Function
Private Function Normalize(ByVal szMsg As String) As String
Dim mStr As String
Dim defPort as Integer

    ' The scheme prefix and default port follow ConnType: Secure uses 443, anything else uses 80.
    If connType = ConnectionTypeEnum.Secure then
        mStr = aj_44.aj_227("aj_1523")
        defPort = 443
    Else
        mStr = aj_44.aj_227("aj_1524")
        defPort = 80
    End If
    mStr = mStr & Server
    ' The explicit port is added to the server name only through a proxy and only when Port is
    ' neither 0 nor the default.
    If UseProxy AndAlso (Port <> 0 And Port <> defPort) Then
        mStr = mStr & aj_44.aj_227("aj_931") & Port.ToString
    End If
    szMsg = Trim(szMsg)

    ' A page equal to the aj_46 text receives the aj_922 prefix before the first-character test
    ' below reads it.
    If szMsg = aj_44.aj_227("aj_46") Then 
        szMsg = aj_44.aj_227("aj_922") & szMsg
    End If

    If szMsg.Substring(0, 1) <> aj_44.aj_227("aj_922") then 
        szMsg = aj_44.aj_227("aj_922") & szMsg
    End If  

    ' Escaping runs after the prefix is added, so the prefix character itself is also escaped if
    ' it appears in the aj_1529 list.
    szMsg = ReplSpecialChars(szMsg)

    Dim dataStr as String = aj_44.aj_227("aj_46")

    ' A credential line is added only when LogonID is set; it pairs LogonID and Password joined by
    ' the aj_931 text.
    If LogonID.Trim <> aj_44.aj_227("aj_46") then
        dataStr = vbcrlf & aj_44.aj_227("aj_1526") & Aj_714.Aj_988(LogonID.Trim & aj_44.aj_227("aj_931") & Password.Trim)
    End if	

    ' The result is the request line, a line carrying Aj_714.g.Version, and the optional
    ' credential line.
    Normalize = mStr & szMsg & aj_44.aj_227("aj_973") & VB.vbCrLf 
    Normalize = Normalize & aj_44.aj_227("aj_1527") & Aj_714.g.Version & dataStr 
End Function
''' <summary>
''' For each character in the aj_1529 list, every occurrence is replaced by the aj_145 text plus its
''' hexadecimal code, for example a character with code 32 becomes that text followed by "20".
''' </summary>
Private Function ReplSpecialChars(ByVal szMsg As String) As String
Dim i As Integer
Dim mStr As String
Dim mChar As String
Dim n As Integer

    mStr = aj_44.aj_227("aj_1529")
    
    For n = 1 To Len(mStr)
        mChar = Mid$(mStr, n, 1)
        i = InStr(szMsg, mChar)
        Do Until i = 0
            szMsg = Left(szMsg, i - 1) & aj_44.aj_227("aj_145") & Hex(Asc(mChar)) & Right(szMsg, Len(szMsg) - i)
            i = InStr(szMsg, mChar)
        Loop      
    Next
    Return szMsg
End Function
 
''' <summary>
''' Returns the text before the aj_1531 separator, or the whole reply when there is no separator.
''' </summary>
Private Function GetHeader(ByVal szData As String) As String
Dim mI As Integer

    mI = InStr(szData, aj_44.aj_227("aj_1531"))
    If mI = 0 Then
        GetHeader = szData
    Else
        GetHeader = Left$(szData, mI - 1)
    End If
End Function

''' <summary>
''' Returns everything from the separator onward, separator included, or the aj_46 text when there
''' is none.
''' </summary>
Private Function GetHTML(ByVal szData As String) As String
Dim mI As Integer

    mI = InStr(szData, aj_44.aj_227("aj_1531"))
    If mI = 0 Then
        GetHTML = aj_44.aj_227("aj_46")
    Else
        GetHTML = Mid$(szData, mI)
    End If
End Function
Structure Aj_1481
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
    ''' <summary>
    ''' Filled through Val, so a missing or non-numeric value becomes 0.
    ''' </summary>
    Public ContentLength As Long
    Public ProxyAuthType as String
End Structure
    
''' <summary>
''' Written by GetHTTPResponse and read afterwards by Aj_1319 and AuthProxy; a reply that ends while
''' reading leaves the previous values only if parsing is never reached.
''' </summary>
Private szHeader As String
Private H As Aj_1481  
Private szHTML As String
Private proxy As Aj_378
''' <summary>
''' Fields not found in the header receive the aj_46 text returned by ExtractHeaderData.
''' </summary>
Private Function ParseHTTPHeader(ByRef H As Aj_1481, ByVal szHead As String) As Boolean
    H.Version = ExtractHeaderData(aj_44.aj_227("aj_1533"), szHead)
    H.Status = ExtractHeaderData(aj_44.aj_227("aj_1534"), szHead)
    H.Explanation = ExtractHeaderData(aj_44.aj_227("aj_1535"), szHead)
    H.TransmissionDate = ExtractHeaderData(aj_44.aj_227("aj_1298"), szHead)
    H.Server = ExtractHeaderData(aj_44.aj_227("aj_514"), szHead)
    H.MIMEVersion = ExtractHeaderData(aj_44.aj_227("aj_1536"), szHead)
    H.ContentType = ExtractHeaderData(aj_44.aj_227("aj_1537"), szHead)
    H.LastModified = ExtractHeaderData(aj_44.aj_227("aj_1538"), szHead)
    H.AcceptRanges = ExtractHeaderData(aj_44.aj_227("aj_1539"), szHead)
    H.Connection = ExtractHeaderData(aj_44.aj_227("aj_1540"), szHead)
    H.ETag = ExtractHeaderData(aj_44.aj_227("aj_1541"), szHead)
    H.ContentLength = CLng(Val(ExtractHeaderData(aj_44.aj_227("aj_1542"), szHead)))
    H.ProxyAuthType = ExtractHeaderData(aj_44.aj_227("aj_1543"), szHead)

    Return True
End Function
''' <summary>
''' The key is uppercased. Three special keys return fields 1 to 3 of the status line; any other key
''' is searched case-insensitively as key plus the aj_931 text. Its value is read with a length
''' equal to the position of the next CRLF in the remainder and then trimmed, so it is empty when no
''' CRLF follows.
''' </summary>
Private Function ExtractHeaderData(ByVal hKey As String, ByVal szHead As String) As String
Dim mLoc As Integer
Dim ky As String = ucase(hKey)

    Select Case ky
        Case aj_44.aj_227("aj_1546")
            Return ParseStatusLine(szHead, 1)
        Case aj_44.aj_227("aj_1547")
            Return ParseStatusLine(szHead, 2)
        Case aj_44.aj_227("aj_1548")
            Return ParseStatusLine(szHead, 3)
    End Select

    mLoc = InStr(UCase(szHead), ky & aj_44.aj_227("aj_931"))

    If mLoc = 0 Then
        Return aj_44.aj_227("aj_46")
    Else
        Return Trim(Mid$(szHead, mLoc + Len(ky) + 1, _
                InStr(Mid$(szHead, mLoc + Len(ky) + 1), vbCrLf)))
    End If
End Function
''' <summary>
''' Works on the first header line only. Example: "A 200 B C" gives "A" for index 1, "200" for index
''' 2, and "B C" for index 3, the remainder after the second space.
''' </summary>
Private Function ParseStatusLine(byVal szHead As String, byVal index As Integer) As Object

    Dim mLoc As short
    Dim part As String
    Dim td as String


    mLoc = InStr(szHead, vbCrLf)
    If mLoc = 0 Then
        td = szHead
    Else
        td = Left(szHead, mLoc - 1)
    End If

    'HTTP Status elements are separated by a space (one space)
    mLoc = InStr(td, aj_44.aj_227("aj_137"))
    If mLoc = 0 Then
        part = td
        td = aj_44.aj_227("aj_46")
    Else
        part = Left(td, mLoc - 1)
        td = Right(td,Len(td) - mLoc)
    End If

    If index = 1 Then Return part

    mLoc = InStr(td, aj_44.aj_227("aj_137"))
    If mLoc = 0 Then
        part = td
        td = aj_44.aj_227("aj_46")
    Else
        part = Left(td, mLoc - 1)
        td = Right(td,Len(td) - mLoc)
    End If

    If index = 2 Then Return part
    Return td

End Function
End Class
