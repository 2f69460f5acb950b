' Checks that a POP3-style mail server accepts a login. tTest resolves Server, opens a TCP
' connection to Port (110 when zero) and runs a greeting, USER, PASS and QUIT exchange in which
' each reply must begin with "+OK". ValidResponse reads one reply and checks its prefix, while
' SendCommand adds CRLF and sends ASCII bytes, masking the password in log text through
' Ck4Password. The result is left in Status ("P" or "F"), in ElapsedTime in milliseconds and in
' LogMsgs, which grows across calls because nothing here clears it.
Imports System.Net
Imports System.Net.Sockets
Public Class Aj_2209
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
    Private ThreadSeq As Short
    Dim e As Aj_1602
    ''' <summary>
    ''' A value of 0 means port 110, and tTest writes 110 back into this field, so later calls on
    ''' the same instance keep it.
    ''' </summary>
    Public Port As Integer
    ''' <summary>
    ''' Sent unchanged after "USER " and "PASS "; the password only reaches log text in the masked
    ''' form built by Ck4Password.
    ''' </summary>
    Public LogonID As String
    Public Password As String

    'The tests are based strictly off the documentation provided in the RFC.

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

    ''' <summary>
    ''' Wraps the text in an Aj_1602 and raises Log through OnLog; no caller uses the Boolean
    ''' result.
    ''' </summary>
    Private Function Lg(ByVal szMsg As String) As Boolean Implements Aj_1090.Lg
        Dim logArgs As Object = New Aj_1602(szMsg)
        OnLog(CType(logArgs, Aj_1602))
        logArgs = Nothing
    End Function

    ''' <summary>
    ''' Returns True only when mStatus is "P" at the end; a DNS failure returns early with False
    ''' before any socket exists.
    ''' </summary>
    Public Function tTest() As Boolean Implements Aj_1090.Aj_1319
        '
        If Verbose Then Lg("aj_2210")
        '
        Dim iPEndPoint As IPEndPoint
        Dim hEntry As IPHostEntry
        Dim TimeoutMilliseconds As Integer
        Dim SocketHandle As Socket
        Dim RcvTime, SendTime As Double
        '
        'translate the Server to an IPAddress (could be IPAddress or name in Server)
        Try
            ' Resolve takes either a host name or a dotted address, and only the first entry of
            ' AddressList is ever used.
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
        '
        If Verbose Then Lg("aj_1324" & hEntry.AddressList(0).ToString)
        '
        'set the timeout in milliseconds
        If mMaxWaitTime = 0 Then
            ' A MaxWaitTime of 0 falls back to the shared default, so 0 never reaches the socket
            ' options as an infinite wait.
            TimeoutMilliseconds = g.DefTimeOut
            If Verbose Then Lg("aj_1327" & CType(TimeoutMilliseconds, String) & "aj_1328")
        Else
            TimeoutMilliseconds = mMaxWaitTime
            If Verbose Then Lg("aj_1329" & CType(TimeoutMilliseconds, String) & "aj_1328")
        End If
        '
        'set the port - default is 110
        If Port = 0 Then
            Port = 110
            If Verbose Then Lg("aj_2211")
        Else
            If Verbose Then Lg("aj_1331" & CType(Port, String))
        End If
        '
        iPEndPoint = New IPEndPoint(hEntry.AddressList(0), Port)
        '
        'create the Stream socket
        SocketHandle = New Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp)
        '
        'set the timeout option
        SocketHandle.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReceiveTimeout, TimeoutMilliseconds)
        ' These timeouts bound each Receive and Send, so a silent server ends in an exception
        ' caught below and gives status "F".
        SocketHandle.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.SendTimeout, TimeoutMilliseconds)
        '
        Try
            If Verbose Then Lg("aj_1332")
            '
            SendTime = Microsoft.VisualBasic.DateAndTime.Timer
            '
            SocketHandle.Connect(iPEndPoint)
            '
            'check for response from server
            If Not ValidResponse("+OK", SocketHandle) Then
                ' The server must greet first; any reply not starting with "+OK" ends the test
                ' before credentials are sent.
                mStatus = "F"c
                mLogMsgs.Add("aj_1334")
                If Verbose Then Lg("aj_1334")
                GoTo Exiting
            End If
            '
            'send the username
            If Not SendCommand("USER " & LogonID, SocketHandle) Then
                mStatus = "F"c
                GoTo Exiting
            End If
            If Not ValidResponse("+OK", SocketHandle) Then
                mStatus = "F"c
                mLogMsgs.Add("aj_1337")
                If Verbose Then Lg("aj_1337")
                GoTo Exiting
            End If
            '
            'send "PASS " & password
            If Not SendCommand("PASS " & Password, SocketHandle) Then
                'command result logged by routine
                mStatus = "F"c
                GoTo Exiting
            End If
            If Not ValidResponse("+OK", SocketHandle) Then
                mStatus = "F"c
                mLogMsgs.Add("aj_1339")
                If Verbose Then Lg("aj_1339")
                GoTo Exiting
            End If
            '
            'send "QUIT"
            SendCommand("QUIT", SocketHandle)
            'we do not care what the response is
            '
            RcvTime = Microsoft.VisualBasic.DateAndTime.Timer
            '
            mElapsedTime = Math.Max(((RcvTime * 1000) - (SendTime * 1000)), 0)
            ' Timing runs from before Connect to after QUIT is sent, so it covers the connect and
            ' three request/reply round trips. Timer counts seconds since midnight, for example
            ' 100.25 to 100.40 gives 150 ms, and Math.Max turns a negative span from crossing
            ' midnight into 0.
            mStatus = "P"c
            mLogMsgs.Add("Test Passed")
            If Verbose Then Lg("aj_1342" & CStr(CLng(mElapsedTime)) & "aj_1328")
            '
            GoTo Exiting
            '
        Catch ex As Exception
            ' Refused connections, timeouts and resets all land here and count as a failure.
            mStatus = "F"c
            mLogMsgs.Add(ex.Message.ToString)
            If Verbose Then Lg("aj_2213")
            GoTo Exiting
        Finally
            ' Finally runs on every exit from the Try, including the GoTo jumps, so the socket is
            ' always closed; Shutdown errors, as on a socket that never connected, are swallowed
            ' so Close still runs.
            Try
                SocketHandle.Shutdown(SocketShutdown.Both)
            Catch ex As Exception
            End Try
            SocketHandle.Close()
        End Try
Exiting:
        '
        'close and exit
        Return (mStatus = "P"c)
    End Function

    ''' <summary>
    ''' Makes one Receive of up to 1536 bytes and compares only its leading characters, so a reply
    ''' split across reads is judged on the first chunk alone. With szResp "+OK", "+OK ready" passes
    ''' and "-ERR denied" fails and is logged; a zero-byte read, meaning the peer closed, fails with
    ''' no message added.
    ''' </summary>
    Private Function ValidResponse(ByVal szResp As String, ByVal s As Socket) As Boolean
        Dim Buffer(1536) As Byte
        Dim i As Integer
        Dim CheckString As String
        '
        'receive the response from the server
        i = s.Receive(Buffer, 1536, SocketFlags.None)
        'validate response
        If i > 0 Then
            ' GetChars decodes the whole buffer, and Left trims the result to the i bytes actually
            ' received, dropping the zero padding.
            CheckString = Left(New String(Text.Encoding.ASCII.GetChars(Buffer)), i)
            If Verbose Then Lg("aj_1368" & Aj_954(CheckString))
            If Not (szResp = Left(CheckString, Len(szResp))) Then
                'it is not valid - return false
                mLogMsgs.Add("aj_1369" & szResp & "aj_1370" & Left(CheckString, Len(szResp)))
                If Verbose Then Lg("aj_1369" & szResp & "aj_1370" & Left(CheckString, Len(szResp)))
                Return False
            End If
        Else
            Return False
        End If
        '
        Return True
    End Function

    ''' <summary>
    ''' Appends CRLF as the line terminator, sends the ASCII bytes and returns False only when Send
    ''' throws, recording the masked command in LogMsgs.
    ''' </summary>
    Private Function SendCommand(ByVal szCmd As String, ByVal s As Socket) As Boolean
        Dim Buffer() As Byte
        Dim l As Integer
        '
        'add end of line characters to the string
        szCmd = szCmd & vbCrLf
        '
        'get length of string
        l = System.Text.Encoding.ASCII.GetByteCount(szCmd)
        '
        ReDim Buffer(l)
        Buffer = System.Text.Encoding.ASCII.GetBytes(szCmd)
        '
        If Verbose Then Lg("aj_1372" & Aj_954(Ck4Password(szCmd)))
        Try
            s.Send(Buffer, l, SocketFlags.None)
        Catch ex As Exception
            If Verbose Then
                Lg("aj_1373" & ex.ToString)
                Lg("aj_1374" & ex.Source.ToString)
                Lg("aj_1375" & ex.Message.ToString)
            End If
            mLogMsgs.Add("aj_1376" & Ck4Password(szCmd))
            Return False
        End Try
        '
        Return True
        '
    End Function

    ''' <summary>
    ''' Any text beginning with "PASS" is replaced by a fixed mask, so both the verbose log and the
    ''' failure message hide the real password.
    ''' </summary>
    Private Function Ck4Password(ByVal szMsg As String) As String
        If Left(szMsg, 4) = "PASS" Then
            Ck4Password = "PASS " & "********"
        Else
            Ck4Password = szMsg
        End If
    End Function
End Class
