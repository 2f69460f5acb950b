Imports System.Net
Imports System.Net.Sockets
Public Class Aj_1496
    Implements IServerQuery

    Public Event Log As LogEventHandler Implements IServerQuery.Log
    Protected Overridable Sub OnLog(ByVal e As Aj_1618)
        RaiseEvent Log(Me, e)
    End Sub
    Private Sub _OnLog(ByVal e As Aj_1618) Implements IServerQuery.OnLog
        Me.OnLog(e)
    End Sub
    Private Function Lg(ByVal szMsg As String) As Boolean Implements IServerQuery.Lg
        Dim e As New Aj_1618(szMsg)
        OnLog(e)
        e = Nothing
    End Function

    Public Enum ConnectionTypeEnum
        Std = 1
        Secure = 2
    End Enum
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

    Private ThreadSeq As Short
    Private ConnType As ConnectionTypeEnum

    ' Global variables for HTTP Tests
    Private e As Aj_1618
    Public Port As Integer

    'WebPage Logon

    Public LogonID As String
    Public Password As String
    Public WebPage As String
    Public MaxReturnCode As String
    Public ProxyID As Integer



    Private UseProxy As Boolean = False

    Private szHeader As String
    Structure Aj_1497
        'Status
        Public Version As String
        Public Status As String
        Public Explanation As String

        'Header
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
    Private H As Aj_1497
    Private szHTML As String
    Private p As Aj_378

    Sub New(ByVal sThreadID As Short)
        ThreadSeq = sThreadID
        mLogIdx = 0
        ConnType = ConnectionTypeEnum.Std
        Verbose = False
    End Sub
    Sub New(ByVal sThreadID As Short, ByVal sConnType As ConnectionTypeEnum)
        ThreadSeq = sThreadID
        mLogIdx = 0
        ConnType = sConnType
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
    '---------------------------------------------------------------------
    Public Function Aj_1335() As Boolean Implements IServerQuery.Execute
        Dim Myport As Integer 'This is a local port, so the variable of Port is not changed
        Dim tmpTimeout As Integer

        Myport = Port   'Store the variale as temp
        p = New Aj_378
        p.Aj_309(ProxyID)
        If p.Addr <> aj_227("aj_46") Then
            UseProxy = True
        Else
            UseProxy = False
        End If

        Dim myIPHE As IPHostEntry
        If UseProxy Then
            If Verbose Then Lg(aj_227("aj_1518") & p.Addr)
            Try
                myIPHE = Dns.Resolve(p.Addr)
            Catch ex As Exception
                mStatus = "F"c
                mLogMsgs.Add(aj_227("aj_1338"))
                mLogMsgs.Add(ex.Message.ToString)
                If Verbose Then
                    Lg(aj_227("aj_1519"))
                    Lg(ex.Message.ToString)
                End If
                Exit Function
            End Try
            'Resolve the host to a valid IPAddress
            If Verbose Then Lg(aj_227("aj_1520") & myIPHE.AddressList(0).ToString)
        Else
            If Verbose Then Lg(aj_227("aj_1521") & Server)
            Try
                myIPHE = Dns.Resolve(Server)
            Catch ex As Exception
                mStatus = "F"c
                mLogMsgs.Add(aj_227("aj_1338"))
                mLogMsgs.Add(ex.Message.ToString)
                If Verbose Then
                    Lg(aj_227("aj_1339"))
                    Lg(ex.Message.ToString)
                End If
                Exit Function
            End Try
            'Resolve the host to a valid IPAddress
            If Verbose Then Lg(aj_227("aj_1522") & myIPHE.AddressList(0).ToString)
        End If

        If mMaxWaitTime = 0 Then
            tmpTimeout = g.DefTimeOut
            If Verbose Then Lg(aj_227("aj_1343") & tmpTimeout & aj_227("aj_1344"))
        Else
            tmpTimeout = mMaxWaitTime
            If Verbose Then Lg(aj_227("aj_1345") & tmpTimeout & aj_227("aj_1344"))
        End If

        If UseProxy Then
            Myport = p.Port
            If Verbose Then Lg(aj_227("aj_1523") & Myport.ToString)
        Else
            If Myport = 0 Then
                If ConnType = ConnectionTypeEnum.Std Then
                    Myport = 80
                Else
                    Myport = 443
                End If
                If Verbose Then Lg(aj_227("aj_1524") & Myport.ToString)
            Else
                If Verbose Then Lg(aj_227("aj_1347") & Myport.ToString)
            End If
        End If
        'Create IPEndPoint - This objects allows the connection to 
        'a known port number to begin
        Dim myIPEP As New IPEndPoint(myIPHE.AddressList(0), Myport)
        Dim s As New Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp)
        'With the resolution set the time spent in trying to do the connections

        s.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReceiveTimeout, tmpTimeout)
        s.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.SendTimeout, tmpTimeout)

        Dim connected As Boolean = False
        Try
            Dim start, [end] As Double
            Dim msg As String

            If Verbose Then Lg(aj_227("aj_1348"))
            start = Microsoft.VisualBasic.DateAndTime.Timer

            'Open the conneciton
            s.Connect(myIPEP)

            connected = True

            msg = aj_227("aj_1526") & Normalize(WebPage)

            If UseProxy Then
                If p.Login.Trim <> aj_227("aj_46") Then msg &= vbCrLf & aj_227("aj_986") & RegTools.Base64Encode(p.Login.Trim & aj_227("aj_943") & p.Password.Trim)
                msg &= vbCrLf & aj_227("aj_987") & Server
                msg &= vbCrLf & aj_227("aj_988")
            End If

            If Not SendHTTPCommand(msg, s) Then
                mStatus = "F"c
                mLogMsgs.Add(aj_227("aj_1527"))
                If Verbose Then Lg(aj_227("aj_1527"))
                Exit Try
            End If

            'Read the response
            GetHTTPResponse(s)
            'Check the HTTP return code
            If Len(H.Status) = 0 OrElse H.Status > MaxReturnCode Then
                mStatus = "F"c
                mLogMsgs.Add(aj_227("aj_1528") & H.Status)
                If Verbose Then Lg(aj_227("aj_1529"))
                Exit Try
            End If

            [end] = Microsoft.VisualBasic.DateAndTime.Timer

            mElapsedTime = Math.Max(([end] * 1000) - (start * 1000), 0)

            mStatus = "P"c
            mLogMsgs.Add("Test Passed")

            If Verbose Then Lg(aj_227("aj_1358") & CLng(mElapsedTime) & aj_227("aj_1344"))

        Catch exc As Exception
            mStatus = "F"c
            mLogMsgs.Add(exc.Message.ToString)

            If Verbose Then
                Lg(exc.ToString)
                If Not connected Then
                    Lg(aj_227("aj_1530"))
                Else
                    Lg(aj_227("aj_1531"))
                End If
            End If
        Finally
            'Close the conneciton gracefully
            Try
                s.Shutdown(SocketShutdown.Both)
            Catch exs As Exception
            End Try
            s.Close()
        End Try

        If mStatus = "P"c Then Aj_1335 = True Else Aj_1335 = False
    End Function

    Private Function AuthProxy(ByVal s As Socket, ByVal szMsg As String) As Boolean
        Dim newMsg As String

        If p.Login.Trim = aj_227("aj_46") Then
            Return False
        End If

        ' Check for the authentication process

        If Mid(H.ProxyAuthType, 1, 5).ToUpper = aj_227("aj_1532") Then
            newMsg = szMsg & vbCrLf & aj_227("aj_986") & RegTools.Base64Encode(p.Login.Trim & aj_227("aj_943") & p.Password.Trim) & vbCrLf
            szMsg = newMsg & vbCrLf
            If Not SendHTTPCommand(szMsg, s) Then
                mStatus = "F"c
                mLogMsgs.Add(aj_227("aj_1533"))
                If Verbose Then Lg(aj_227("aj_1533"))
                Return False
            End If

            GetHTTPResponse(s)
        End If
        Return True
    End Function
    Private Function GetHTTPResponse(ByVal s As Socket) As Boolean
        Dim recData() As Byte
        Dim chars As String
        Dim mLen As Integer
        ReDim recData(1536)
        chars = aj_227("aj_46")

        mLen = s.Receive(recData, 1536, SocketFlags.None)
        While mLen > 0
            mLen = Math.Min(mLen, (32767 - Len(chars)))
            chars &= Microsoft.VisualBasic.Left(System.Text.Encoding.ASCII.GetChars(recData), mLen)
            mLen = s.Receive(recData, 1536, SocketFlags.None)
        End While

        mrData = chars

        szHeader = GetHeader(chars)
        szHTML = GetHTML(chars)

        ParseHTTPHeader(H, szHeader)

        If Verbose Then
            Dim pos As Short
            Dim tmpChars As String
            tmpChars = szHeader
            While Len(tmpChars) > 0
                pos = InStr(tmpChars, vbCrLf)
                If pos = 0 Then
                    Lg(aj_227("aj_1384") & tmpChars)
                    tmpChars = aj_227("aj_46")
                Else
                    Lg(aj_227("aj_1384") & ReplaceCrLf(Microsoft.VisualBasic.Left(tmpChars, pos + 1)))
                    tmpChars = Right(tmpChars, Len(tmpChars) - (pos + 1))
                End If
            End While
        End If

        Return True
    End Function

    Private Function SendHTTPCommand(ByVal szCmd As String, ByVal s As Socket) As Boolean
        Dim packet As Byte()
        Dim mLen As Integer

        szCmd = szCmd & vbCrLf & vbCrLf
        mLen = System.Text.Encoding.ASCII.GetByteCount(szCmd)
        ReDim packet(mLen)
        packet = System.Text.Encoding.ASCII.GetBytes(szCmd)

        If Verbose Then Lg(aj_227("aj_1388") & RegTools.ReplaceCrLf(Ck4Password(szCmd)))
        Try
            s.Send(packet, mLen, SocketFlags.None)
        Catch exc As Exception
            If Verbose Then
                Lg(aj_227("aj_1389") & exc.ToString)
                Lg(aj_227("aj_1390") & exc.Source.ToString)
                Lg(aj_227("aj_1391") & exc.Message.ToString)
            End If
            mLogMsgs.Add(aj_227("aj_1392") & szCmd)
            Return False
        End Try
        Return True
    End Function
    Private Function Ck4Password(ByVal szMsg As String) As String
        If Trim(Password) <> aj_227("aj_46") Then
            If Mid(szMsg, 6, 7).ToUpper = aj_227("aj_1535") Or Mid(szMsg, 6, 8).ToUpper = aj_227("aj_1536") Then
                Dim p As Integer
                p = InStr(szMsg, Password)
                If p > 0 Then
                    Ck4Password = Mid(szMsg, 1, p - 1) & aj_227("aj_1393") & Mid(szMsg, p + Password.Length)
                    Exit Function
                End If
            End If
        End If
        If Left(szMsg, 4) = aj_227("aj_1367") Then
            Ck4Password = aj_227("aj_1354") & aj_227("aj_1393") 'Not authorized, so no password send
            Exit Function
        End If

        Return szMsg
    End Function
    Private Function Normalize(ByVal szMsg As String) As String
        Dim tmpPort As Integer
        Dim result As String
        Dim tmpUser As String

        If ConnType = ConnectionTypeEnum.Secure Then
            result = aj_227("aj_1539")
            tmpPort = 443
        Else
            result = aj_227("aj_1540")
            tmpPort = 80
        End If

        result &= Server

        If UseProxy Then
            If Not Port = 0 And Not Port = tmpPort Then result = result & aj_227("aj_943") & Port.ToString
        End If

        szMsg = Trim(szMsg)
        If szMsg = aj_227("aj_46") Then szMsg = aj_227("aj_934") & szMsg
        If szMsg.Substring(0, 1) <> aj_227("aj_934") Then szMsg = aj_227("aj_934") & szMsg

        szMsg = ReplSpecialChars(szMsg)

        tmpUser = aj_227("aj_46")

        If LogonID.Trim <> aj_227("aj_46") Then
            tmpUser = vbCrLf & aj_227("aj_1542") & RegTools.Base64Encode(LogonID.Trim & aj_227("aj_943") & Password.Trim)
        End If

        Normalize = result & szMsg & aj_227("aj_985") & vbCrLf & aj_227("aj_1543") & g.Version & tmpUser
    End Function

    Private Function ReplSpecialChars(ByVal szMsg As String) As String
        Dim SpclChars As String
        Dim i As Integer
        Dim c As String
        Dim pos As Integer

        SpclChars = aj_227("aj_1545")
        For i = 1 To Len(SpclChars)
            c = Mid(SpclChars, i, 1)
            pos = InStr(szMsg, c)
            While pos
                szMsg = Left(szMsg, pos - 1) & aj_227("aj_145") & Hex(Asc(c)) & Right(szMsg, Len(szMsg) - pos)
                pos = InStr(szMsg, c)
            End While
        Next i
        Return szMsg
    End Function

    Private Function GetHeader(ByVal szData As String) As String
        Dim i As Integer
        i = InStr(szData, aj_227("aj_1547"))
        If i = 0 Then Return szData
        Return Left(szData, i - 1)
    End Function
    Private Function GetHTML(ByVal szData As String) As String
        Dim i As Integer
        i = InStr(szData, aj_227("aj_1547"))
        If i = 0 Then Return aj_227("aj_46")
        Return Mid(szData, i)
    End Function
    Private Function ParseHTTPHeader(ByRef H As Aj_1497, ByVal szHead As String) As Boolean
        H.Version = ExtractHeaderData(aj_227("aj_1549"), szHead)
        H.Status = ExtractHeaderData(aj_227("aj_1550"), szHead)
        H.Explanation = ExtractHeaderData(aj_227("aj_1551"), szHead)

        H.TransmissionDate = ExtractHeaderData(aj_227("aj_1314"), szHead)
        H.Server = ExtractHeaderData(aj_227("aj_514"), szHead)
        H.MIMEVersion = ExtractHeaderData(aj_227("aj_1552"), szHead)
        H.ContentType = ExtractHeaderData(aj_227("aj_1553"), szHead)
        H.LastModified = ExtractHeaderData(aj_227("aj_1554"), szHead)
        H.AcceptRanges = ExtractHeaderData(aj_227("aj_1555"), szHead)
        H.Connection = ExtractHeaderData(aj_227("aj_1556"), szHead)
        H.ETag = ExtractHeaderData(aj_227("aj_1557"), szHead)
        H.ContentLength = Val(ExtractHeaderData(aj_227("aj_1558"), szHead))

        H.ProxyAuthType = ExtractHeaderData(aj_227("aj_1559"), szHead)

        Return True
    End Function
    Private Function ExtractHeaderData(ByVal hKey As String, ByVal szHead As String) As String
        Dim i As Integer
        Dim upperHKey As String

        upperHKey = UCase(hKey)    'To save time comparing and calling the function

        Select Case upperHKey
            Case aj_227("aj_1562")
                Return ParseStatusLine(szHead, 1)
            Case aj_227("aj_1563")
                Return ParseStatusLine(szHead, 2)
            Case aj_227("aj_1564")
                Return ParseStatusLine(szHead, 3)
        End Select

        i = InStr(UCase(szHead), upperHKey & aj_227("aj_943"))
        If i = 0 Then Return aj_227("aj_46")

        Return Trim(Split(Mid(szHead, i + Len(upperHKey) + 1), vbCrLf)(0))
    End Function

    Private Function ParseStatusLine(ByVal szHead As String, ByVal index As Integer)
        'Cut at the first vbcrlf
        Dim pos As Short
        Dim q As String
        Dim d As String

        pos = InStr(szHead, vbCrLf)
        If pos = 0 Then
            d = szHead
        Else
            d = Left(szHead, pos - 1)
        End If

        pos = InStr(d, aj_227("aj_137"))
        If pos = 0 Then
            q = d
            d = aj_227("aj_46")
        Else
            q = Left(d, pos - 1)
            d = Right(d, Len(d) - pos)
        End If


        'Version
        If index = 1 Then Return q
        pos = InStr(d, aj_227("aj_137"))
        If pos = 0 Then
            q = d
            d = aj_227("aj_46")
        Else
            q = Left(d, pos - 1)
            d = Right(d, Len(d) - pos)
        End If

        'Status
        If index = 2 Then Return q
        Return d
    End Function

End Class
