Imports System.Net
Imports System.Net.Sockets
Public Structure Aj_2192
    Dim ipData() As Byte
    Sub Initialize()
        ReDim ipData(1536)
    End Sub
End Structure

Public Class Aj_2193
    Implements Aj_1090

    'the events we fire
    Public Event Log As LogEventHandler Implements Aj_1090.Log

    'local form of variables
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
    Private EchoString As String = "aj_2195"
    Private ThreadSeq As Short
    Dim e As Aj_1602


    Public Sub New(ByVal sThreadID As Short)
        ThreadSeq = sThreadID
        mLogIdx = 0
        Verbose = False
    End Sub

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

    Public ReadOnly Property ElapsedTime() As Double Implements Aj_1090.ElapsedTime
        Get
            Return mElapsedTime
        End Get
    End Property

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

    Protected Overridable Sub OnLog(ByVal e As Aj_1602) Implements Aj_1090.OnLog
        RaiseEvent Log(Me, e)
    End Sub

    Private Function Lg(ByVal szMsg As String) As Boolean Implements Aj_1090.Lg
        Dim logArgs As Object = New Aj_1602(szMsg)
        OnLog(CType(logArgs, Aj_1602))
        logArgs = Nothing
    End Function

    Public Function tTest() As Boolean Implements Aj_1090.Aj_1319
        Dim DataBuffer() As Byte
        Dim iData As Aj_2174
        Dim iHdr As Aj_2186
        Dim SenderEndPoint As EndPoint
        Dim ipEndPoint As IPEndPoint
        Dim TimeoutMilliseconds As Integer
        Dim SendTime, RcvTime As Double
        Dim hEntry As IPHostEntry
        Dim i As Integer
        Dim SocketHandle As Socket
        Dim ipLocalEndPoint As IPEndPoint
        Dim ETimer As Long = 24863
        Dim ipbuffer() As Byte

        'the buffer will hold a header (= 8 bytes) and the string message len
        ReDim ipbuffer(7 + Len(EchoString))

        If Verbose Then Lg("aj_2198")

        'translate the Server to an IPAddress (could be IPAddress or name in Server)
        Try
            hEntry = Dns.Resolve(Server)
        Catch ex As Exception
            mStatus = "F"c
            mLogMsgs.Add("aj_1322")
            mLogMsgs.Add(ex.Message.ToString)
            If Verbose Then
                Lg("aj_1323")
                Lg(ex.Message.ToString)
            End If
            Exit Function
        End Try

        If Verbose Then Lg("aj_1324" & hEntry.AddressList(0).ToString)

        'set the timeout in milliseconds
        If mMaxWaitTime = 0 Then
            TimeoutMilliseconds = g.DefTimeOut
            If Verbose Then Lg("aj_1327" & CType(TimeoutMilliseconds, String) & "aj_1328")
        Else
            TimeoutMilliseconds = mMaxWaitTime
            If Verbose Then Lg("aj_1329" & CType(TimeoutMilliseconds, String) & "aj_1328")
        End If

        'build the ICMP packet
        'mark it as an echo request
        ipbuffer(0) = 8
        ipbuffer(1) = 0
        'checksum
        ipbuffer(2) = 0
        ipbuffer(3) = 0
        'id
        ipbuffer(4) = 224 + ThreadSeq
        ipbuffer(5) = 0
        'sequence
        ipbuffer(6) = 0
        ipbuffer(7) = 0

        For i = 1 To Len(EchoString)
            ipbuffer(i + 7) = Asc(Mid(EchoString, i, 1))
        Next i

        i = CheckSum(ipbuffer)

        ipbuffer(2) = CType(i And &HFF, Byte)
        ipbuffer(3) = CByte((i And &HFF00) \ CInt(&H100))
        '
        ipEndPoint = New IPEndPoint(hEntry.AddressList(0), 0)
        '
        'create the RAW socket
        SocketHandle = New Socket(AddressFamily.InterNetwork, SocketType.Raw, ProtocolType.Icmp)
        '
        'set the timeout option
        SocketHandle.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReceiveTimeout, TimeoutMilliseconds)
        SocketHandle.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.SendTimeout, TimeoutMilliseconds)
        '
        'bind the socket to a local port
        '
        'create a local socket
        ipLocalEndPoint = New IPEndPoint(IPAddress.Any, 0)
        '
        SenderEndPoint = ipLocalEndPoint
        '
        'build our receive buffer
        '
        ReDim DataBuffer(1536)
        '
        Try
            'time before the send
            '
            If Verbose Then Lg("aj_2200")
            SendTime = Microsoft.VisualBasic.DateAndTime.Timer
            '
            'send the data
            SocketHandle.SendTo(ipbuffer, 0, 8 + Len(EchoString), SocketFlags.None, ipEndPoint)
            '
            While True
                'wait for the response on the socket
                '
                SocketHandle.ReceiveFrom(DataBuffer, 0, 1536, SocketFlags.None, SenderEndPoint)
                '
                'decode the response
                i = decodebuf(DataBuffer, iData, iHdr)
                If iHdr.i_id = (224 + ThreadSeq) AndAlso DataBuffer(20) = 0 Then Exit While
            End While
            '
            RcvTime = Microsoft.VisualBasic.DateAndTime.Timer
            '
            mElapsedTime = Math.Max(((RcvTime * 1000) - (SendTime * 1000)), 0)
            mStatus = "P"c
            mLogMsgs.Add("Test Passed")

            If Verbose Then Lg("aj_2203" & CStr(CLng(mElapsedTime)) & "aj_1328")
            '
        Catch ex As Exception
            mStatus = "F"c
            mLogMsgs.Add(ex.Message.ToString)
            If Verbose Then
                Lg("aj_2204")
                Lg(ex.Message.ToString)
            End If
        End Try
        '
        'close and exit
        SocketHandle.Close()
        If mStatus = "P"c Then tTest = True Else tTest = False
    End Function

    Private Function CheckSum(ByVal b() As Byte) As Integer
        Dim i As Integer
        Dim iSum As Integer = 0
        Dim c As Integer
        Dim j As Short

        'Checksums are computed using 1's Complement Arithmetic
        'An odd length byte array is padded on the end with a zero byte
        '
        'TCP checksum only operates on 16 bit values so this odd byte will 
        'be added to a zero byte before being added to the total.
        '
        i = b.Length
        j = 0
        iSum = 0
        '
        While i > 1
            c = b(j) + b(j + 1) * &H100
            iSum += c
            i -= 2
            j += 2
        End While

        If Not (i = 0) Then
            'pad the message with a zero byte if the length is odd
            iSum += b(j)
        End If

        'at this point ipsum might be > 16 bits so fold
        'to get the high order bits down to the low end
        iSum = CInt((iSum \ &H10000) + (iSum And &HFFFF))

        'since we added the folded value back to ipsum, it might also
        'be too big, so do it again.
        'We do it twice since the second time will change the value only
        'if it was equal to &H0000FFFF.  If ipsum changes the second time
        'then it had to be 0xffff0000 which we turn into 0x0000ffff which
        'is of course the correct checksum.
        iSum = CInt(iSum + (iSum \ &H10000))

        'inversion makes it into the one thats complemented
        Return (iSum Xor &HFFFF)
    End Function

    Private Function decodebuf(ByRef e() As Byte, ByRef IPHead As Aj_2174, ByRef ICMPHead As Aj_2186) As Integer
        '
        'the i_id bytes are at offset 24 and 25 in the packet
        ICMPHead.i_id = BitConverter.ToInt16(e, 24)
    End Function
End Class
