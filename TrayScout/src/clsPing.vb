' Sends one ICMP echo request over a raw socket and times the reply, reporting the outcome through
' Status, ElapsedTime, LogMsgs and the Log event. Aj_535 first resolves Server through DNS, then
' builds the packet with an identifier byte taken from ThreadSeq and fills in its checksum with
' CheckSum. It then waits for a reply whose identifier, read by decodebuf, matches that byte.
' Because of this identifier, several instances created with different ThreadSeq values can ping
' at the same time without taking each other's replies.
Imports System.Net
Imports System.Net.Sockets

''' <summary>
''' ReDim with an upper bound of 1536 gives ipData 1537 bytes, the same size as the receive buffer
''' in Aj_535.
''' </summary>
Public Structure Aj_1038
    Public ipData() As Byte
    Public Sub Initialize()
        ReDim ipData(1536)
    End Sub
End Structure

Public Class Aj_1039
    Implements Aj_517

    Public Event Log As LogEventHandler Implements Aj_517.Log

    Protected Overridable Sub OnLog(ByVal e As Aj_822)
        RaiseEvent Log(Me, e)
    End Sub
    Private Sub OnLogImplementation(ByVal e As Aj_822) Implements Aj_517.OnLog
        OnLog(e)
    End Sub

    ''' <summary>
    ''' Wraps the message in an Aj_822 and raises Log through OnLog, so any subscriber to Log
    ''' receives it.
    ''' </summary>
    Private Overloads Function Lg(ByVal szMsg As String) As Boolean Implements Aj_517.Lg
        Dim eObj As New Aj_822(szMsg)
        OnLog(eObj)
        eObj = Nothing
    End Function
    Dim mServer As String
    Dim mServerIPAddr As String
    Dim mElapsedTime As Double
    Dim mStatus As Char
    Dim mLogMsgs As New ArrayList
    Dim mrData As String
    Dim mLogIdx As Short
    Dim mMaxWaitTime As Integer
    Dim mAttempts As Integer
    Dim mVerbose As Boolean

    Dim EchoString As String = aj_44.aj_227("aj_1041")

    Private ThreadSeq As Short
    Private mLogEventArgs As Aj_822

    ''' <summary>
    ''' sThreadID becomes the identifier byte 224 + ThreadSeq, so it must stay within 0..31 for
    ''' CByte to succeed; for example, 5 gives 229.
    ''' </summary>
    Public Sub New(ByVal sThreadID As Short)
        ThreadSeq = sThreadID
        mLogIdx = 0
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

    Public Property MaxWaitTime() As Int32 Implements Aj_517.MaxWaitTime
        Get
            Return mMaxWaitTime
        End Get
        Set(ByVal Value As Int32)
            mMaxWaitTime = Value
        End Set
    End Property


    Public Property Attempts() As Int32 Implements Aj_517.Attempts
        Get
            Return mAttempts
        End Get
        Set(ByVal Value As Int32)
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

    Public Function Aj_535() As Boolean Implements Aj_517.Aj_535

        Dim ICMPHead As ICMPHeader
        Dim IpHead As IPHeader

        Dim SocketTimeOut As Integer
        Dim RawData() As Byte

        Dim destIPEndPoint As IPEndPoint
        Dim nHost As IPHostEntry
        Dim idx As Integer
        Dim breturnData() As Byte
        Dim sendSocket As Socket
        Dim localIPEndPoint As IPEndPoint
        Dim receiveEndpoint As EndPoint
        Dim time1, time2 As Double

        Dim lUnique As Long = 24863

        ' The upper bound 8 + Len gives the array one byte more than the 8 + Len bytes that are
        ' sent; that extra byte stays zero and adds nothing to the checksum.
        ReDim RawData(8 + Len(EchoString))

        If Verbose Then Lg(aj_44.aj_227("aj_1044"))

        Try
            nHost = Dns.Resolve(Server) 'gets the ip address from server name
        Catch exI As Exception
            mStatus = "F"c
            mLogMsgs.Add(aj_44.aj_227("aj_538"))
            mLogMsgs.Add(exI.Message.ToString)
            If Verbose Then
                Lg(aj_44.aj_227("aj_539"))
                Lg(exI.Message.ToString)
            End If
            GoTo NormExit
        End Try

        If Verbose Then Lg(aj_44.aj_227("aj_540") & nHost.AddressList(0).ToString)

        ' A MaxWaitTime of 0 means the default timeout from RegTools.g.DefTimeOut is used; both
        ' socket timeouts are given in milliseconds.
        If mMaxWaitTime = 0 Then
            SocketTimeOut = RegTools.g.DefTimeOut
            If Verbose Then Lg(aj_44.aj_227("aj_543") & SocketTimeOut & aj_44.aj_227("aj_544"))
        Else
            SocketTimeOut = mMaxWaitTime
            If Verbose Then Lg(aj_44.aj_227("aj_545") & SocketTimeOut & aj_44.aj_227("aj_544"))
        End If

        RawData(0) = 8 'ICMP ECHO REQ
        RawData(1) = 0
        RawData(2) = 0 'Checksum
        RawData(3) = 0 'checksum
        RawData(4) = CByte(224 + ThreadSeq)  'Thread Identifier
        RawData(5) = 0
        RawData(6) = 0
        RawData(7) = 0

        For idx = 1 To Len(EchoString)
            RawData(idx + 7) = CByte(Asc(Mid(EchoString, idx, 1)))
        Next

        ' The checksum is computed while bytes 2 and 3 are still zero, and it is stored low byte
        ' first, matching the little-endian words that CheckSum adds.
        idx = CheckSum(RawData)
        RawData(2) = CType(idx And &HFF, Byte)
        RawData(3) = CType((idx And &HFF00) \ &H100, Byte)
        ' Only the first address returned by DNS is pinged.
        destIPEndPoint = New IPEndPoint(nHost.AddressList(0), 0)
        sendSocket = New Socket(AddressFamily.InterNetwork, SocketType.Raw, ProtocolType.Icmp)
        sendSocket.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReceiveTimeout, SocketTimeOut)
        sendSocket.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.SendTimeout, SocketTimeOut)
        localIPEndPoint = New IPEndPoint(IPAddress.Any, 0)
        receiveEndpoint = localIPEndPoint

        ReDim breturnData(1536)
        Try
            If Verbose Then Lg(aj_44.aj_227("aj_1046"))
            time1 = Microsoft.VisualBasic.Timer()

            sendSocket.SendTo(RawData, 0, 8 + Len(EchoString), SocketFlags.None, destIPEndPoint)

HereAgain:  'ugly but necessary
            ' Replies carrying another identifier are discarded and the receive is repeated. A
            ' receive timeout throws, is caught below and marks the test as failed.
            sendSocket.ReceiveFrom(breturnData, 0, 1536, SocketFlags.None, receiveEndpoint)
            idx = decodebuf(breturnData, IpHead, ICMPHead)

            If ICMPHead.i_id <> (224 + ThreadSeq) Then GoTo HereAgain

            time2 = Microsoft.VisualBasic.Timer()
            ' Timer counts seconds since midnight, so the difference is scaled to milliseconds and
            ' clamped at zero for a reply that arrives after midnight.
            mElapsedTime = Math.Max((time2 * 1000) - (time1 * 1000), 0)
            mStatus = "P"c
            mLogMsgs.Add("Test Passed")
            If Verbose Then Lg(aj_44.aj_227("aj_1049") & CType(mElapsedTime, Long) & aj_44.aj_227("aj_544"))

        Catch exRecv As Exception
            mStatus = "F"c
            mLogMsgs.Add(exRecv.Message.ToString)
            If Verbose Then
                Lg(aj_44.aj_227("aj_1050"))
                Lg(exRecv.Message.ToString)
            End If
        End Try

        sendSocket.Close()

NormExit:
        ' The result follows mStatus, so a DNS failure, a send or receive error and a timeout all
        ' return False.
        If mStatus = "P"c Then
            Aj_535 = True
        Else
            Aj_535 = False
        End If

    End Function

    ''' <summary>
    ''' Adds the bytes as little-endian 16-bit words, folds the carries back into 16 bits and
    ''' returns the complement. For example, 08 00 00 00 sums to 8, and 8 Xor &amp;HFFFF gives
    ''' &amp;HFFF7.
    ''' </summary>
    Private Function CheckSum(ByVal b() As Byte) As Integer
        Dim sum As Integer
        Dim temp As Integer
        Dim idx As Short

        Dim length As Integer
        length = b.Length

        sum = 0
        idx = 0

        While length > 1
            temp = CType(b(idx) + (b(idx + 1) * 256), Int32)
            sum += temp
            length -= 2
            idx += 2
        End While

        If length <> 0 Then sum += CType(b(idx), Int32)
        sum = CType(((sum \ &H10000) + (sum And &HFFFF)), Int32)
        sum = CType(sum + (sum \ &H10000), Int32)

        Return sum Xor &HFFFF
    End Function

    ''' <summary>
    ''' Reads the 16-bit value at offset 24, which is the ICMP identifier when the reply starts with
    ''' a 20-byte IP header. Read little-endian, the sent bytes 224 + ThreadSeq and 0 give 224 +
    ''' ThreadSeq again.
    ''' </summary>
    Private Function decodebuf(ByRef e() As Byte, ByRef IPHead As IPHeader, ByRef ICMPHead As ICMPHeader) As Integer
        ICMPHead.i_id = BitConverter.ToInt16(e, 24)
    End Function

End Class
