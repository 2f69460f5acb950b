Public Class Aj_1055
    Implements Aj_517
    '
    '   Implements Pop3 logon verification.
    '
    Private mServer As String
    Private mServerIPAddr As String
    Private mElapsedTime As Double
    Private mStatus As Char
    Private mLogMsgs As ArrayList = New ArrayList
    Private mrData As String
    Private mLogIdx As Short
    Private mMaxWaitTime As Integer
    Private mAttempts As Integer
    Private mVerbose As Boolean
    Private ThreadSeq As Short
    Private e As Aj_822

    Public Event Log(ByVal sender As Object, ByVal e As Aj_822) Implements Aj_517.Log
    Public Port As Integer
    Public LogonID As String
    Public Password As String

    Public Sub New(ByVal sThreadID As Short)
        mLogIdx = 0
        ThreadSeq = sThreadID
        Verbose = False
    End Sub

    Public Property Server() As String Implements Aj_517.Server
        Get
            Server = mServer
        End Get
        Set(ByVal Value As String)
            mServer = Value
        End Set
    End Property

    Public Property ServerIPAddr() As String Implements Aj_517.ServerIPAddr
        Get
            ServerIPAddr = mServerIPAddr
        End Get
        Set(ByVal Value As String)
            mServerIPAddr = Value
        End Set
    End Property

    Public ReadOnly Property ElapsedTime() As Double Implements Aj_517.ElapsedTime
        Get
            ElapsedTime = mElapsedTime
        End Get
    End Property

    Public ReadOnly Property Status() As Char Implements Aj_517.Status
        Get
            Status = mStatus
        End Get
    End Property

    Public ReadOnly Property LogMsgs() As ArrayList Implements Aj_517.LogMsgs
        Get
            LogMsgs = mLogMsgs
        End Get
    End Property

    Public ReadOnly Property rData() As String Implements Aj_517.rData
        Get
            rData = mrData
        End Get
    End Property

    Public Property MaxWaitTime() As Integer Implements Aj_517.MaxWaitTime
        Get
            MaxWaitTime = mMaxWaitTime
        End Get
        Set(ByVal Value As Integer)
            mMaxWaitTime = Value
        End Set
    End Property

    Public Property Attempts() As Integer Implements Aj_517.Attempts
        Get
            Attempts = mAttempts
        End Get
        Set(ByVal Value As Integer)
            mAttempts = Value
        End Set
    End Property

    Public Property Verbose() As Boolean
        Get
            Verbose = mVerbose
        End Get
        Set(ByVal Value As Boolean)
            mVerbose = Value
        End Set
    End Property

    Protected Overridable Sub OnLog(ByVal e As Aj_822) Implements Aj_517.OnLog
        RaiseEvent Log(Me, e)
    End Sub

    Private Function Lg(ByVal szMsg As String) As Boolean Implements Aj_517.Lg
        Dim e As New Aj_822(szMsg)

        OnLog(e)
        e = Nothing
    End Function


    '
    '   Check Mailbox logon ability.  Sends Userid and Password expecting 
    '   a valid response.  Logs success and elapsed time, fail reasons
    '   and commands that caused fail.
    '
    Public Function Aj_535() As Boolean Implements Aj_517.Aj_535
        Dim IPep As Net.IPEndPoint
        Dim IPhe As Net.IPHostEntry
        Dim iWaitTime As Integer
        Dim s As Net.Sockets.Socket
        Dim StartTime, EndTime As Double


        '
        '   Resolve server name.
        '
        If Verbose Then Lg(aj_44.aj_227("aj_1056"))
        Try
            IPhe = Net.Dns.Resolve(Server)
        Catch ex As Exception
            mStatus = "F"
            mLogMsgs.Add(aj_44.aj_227("aj_538"))
            mLogMsgs.Add(ex.Message.ToString)
            If Verbose Then
                Lg(aj_44.aj_227("aj_539"))
                Lg(ex.Message.ToString)
            End If
            Exit Function
        End Try
        '
        '   Display the received addresses.
        '
        If Verbose Then
            Lg(aj_44.aj_227("aj_540") & IPhe.AddressList(0).ToString)
        End If
        '
        '   Calculate timeout from user entry.
        '
        If mMaxWaitTime = 0 Then
            iWaitTime = RegTools.g.DefTimeOut
            If Verbose Then
                Lg(aj_44.aj_227("aj_543") & CStr(iWaitTime) & aj_44.aj_227("aj_544"))
            End If
        Else
            iWaitTime = mMaxWaitTime
            If Verbose Then
                Lg(aj_44.aj_227("aj_545") & CStr(iWaitTime) & aj_44.aj_227("aj_544"))
            End If
        End If
        '
        '   Check port.
        '
        If Port = 0 Then
            Port = 110
            If Verbose Then
                Lg(aj_44.aj_227("aj_1057"))
            End If
        Else
            If Verbose Then
                Lg(aj_44.aj_227("aj_547") & CStr(Port))
            End If
        End If
        '
        '   Attempt to connect and send mail stream.
        '
        IPep = New Net.IPEndPoint(IPhe.AddressList(0), Port)

        s = New Net.Sockets.Socket(Net.Sockets.AddressFamily.InterNetwork, Net.Sockets.SocketType.Stream, Net.Sockets.ProtocolType.Tcp)
        s.SetSocketOption(Net.Sockets.SocketOptionLevel.Socket, Net.Sockets.SocketOptionName.SendTimeout, iWaitTime)
        s.SetSocketOption(Net.Sockets.SocketOptionLevel.Socket, Net.Sockets.SocketOptionName.ReceiveTimeout, iWaitTime)

        Try
            If Verbose Then
                Lg(aj_44.aj_227("aj_548"))
            End If
            StartTime = Microsoft.VisualBasic.DateAndTime.Timer
            s.Connect(IPep)
            '
            '   Check valid response
            '
            If Not (ValidResponse(aj_44.aj_227("aj_1058"), s)) Then
                mStatus = "F"
                mLogMsgs.Add(aj_44.aj_227("aj_550"))
                If Verbose Then Lg(aj_44.aj_227("aj_550"))
                Exit Try
            End If
            '
            '   Send Username
            '
            If Not (SendCommand(aj_44.aj_227("aj_551") & LogonID, s)) Then
                mStatus = "F"
                Exit Try
            End If
            '
            '  Check User Acknowledgement
            '
            If Not (ValidResponse(aj_44.aj_227("aj_1058"), s)) Then
                mStatus = "F"
                mLogMsgs.Add(aj_44.aj_227("aj_553"))
                If Verbose Then Lg(aj_44.aj_227("aj_553"))
                Exit Try
            End If
            '
            '   Send password
            '
            If Not (SendCommand(aj_44.aj_227("aj_554") & Password, s)) Then
                mStatus = "F"
                Exit Try
            End If
            '
            ' Check Password Acknowledgement
            '
            If Not (ValidResponse(aj_44.aj_227("aj_1058"), s)) Then
                mStatus = "F"
                mLogMsgs.Add(aj_44.aj_227("aj_555"))
                If Verbose Then Lg(aj_44.aj_227("aj_555"))
                Exit Try
            End If
            '
            '   Disconnect
            '
            SendCommand(aj_44.aj_227("aj_557"), s)
            EndTime = Microsoft.VisualBasic.DateAndTime.Timer()
            mElapsedTime = Math.Max(CDbl(EndTime * 1000) - CDbl(StartTime * 1000), 0)
            mStatus = "P"
            mLogMsgs.Add("Test Passed")
            If Verbose Then
                Lg(aj_44.aj_227("aj_558") & CStr(CLng(mElapsedTime)) & aj_44.aj_227("aj_544"))
            End If
        Catch ex As Exception
            mStatus = "F"
            mLogMsgs.Add(ex.Message.ToString)
            If Verbose Then
                Lg(aj_44.aj_227("aj_1059"))
            End If
        Finally
            Try
                s.Shutdown(Net.Sockets.SocketShutdown.Both)
            Catch ex As Exception
                ' we can do nothing here for now
            End Try
            s.Close()
        End Try
        If mStatus = "P" Then
            Return True
        End If
        Return False

    End Function

    '
    '   Check validity of response message.
    '
    Private Function ValidResponse(ByVal szResp As String, ByVal s As Net.Sockets.Socket) As Boolean
        Dim rData() As Byte
        Dim rBytes As Integer

        Dim szRecv As String

        ReDim rData(1536)
        rBytes = s.Receive(rData, 1536, 0)

        If rBytes > 0 Then
            szRecv = Left(New String(System.Text.Encoding.ASCII.GetChars(rData)), rBytes)
            If Verbose Then
                Lg(aj_44.aj_227("aj_585") & RegTools.ReplaceCrLf(szRecv))
            End If
            If szResp <> Left(szRecv, Len(szResp)) Then
                mLogMsgs.Add(aj_44.aj_227("aj_586") & szResp & aj_44.aj_227("aj_587") & Left(szRecv, Len(szResp)))
                If Verbose Then
                    Lg(aj_44.aj_227("aj_586") & szResp & aj_44.aj_227("aj_587") & Left(szRecv, Len(szResp)))
                End If
                Return (False)
            End If
        Else
            Return (False)
        End If

        Return (True)

    End Function

    '
    '   Send command.
    '
    Private Function SendCommand(ByVal szCmd As String, ByVal s As Net.Sockets.Socket) As Boolean
        Dim rData() As Byte
        Dim iByteCnt As Integer

        szCmd = szCmd & vbCrLf

        iByteCnt = System.Text.Encoding.ASCII.GetByteCount(szCmd)

        ReDim rData(iByteCnt)
        rData = System.Text.Encoding.ASCII.GetBytes(szCmd)
        If Verbose Then
            Lg(aj_44.aj_227("aj_589") & RegTools.ReplaceCrLf(Ck4Password(szCmd)))
        End If
        Try
            s.Send(rData, iByteCnt, 0)
        Catch ex As Exception
            If Verbose Then
                Lg(aj_44.aj_227("aj_590") & ex.ToString)
                Lg(aj_44.aj_227("aj_591") & ex.Source.ToString)
                Lg(aj_44.aj_227("aj_592") & ex.Message.ToString)
            End If

            mLogMsgs.Add(aj_44.aj_227("aj_593") & Ck4Password(szCmd))
            Return (False)
        End Try

        Return (True)

    End Function
    '
    '   Masks password, if Pass command is sent.
    '
    Private Function Ck4Password(ByVal szMsg As String) As String
        If Left(szMsg, 4) = aj_44.aj_227("aj_567") Then
            Ck4Password = aj_44.aj_227("aj_554") & aj_44.aj_227("aj_594")
        Else
            Ck4Password = szMsg
        End If
    End Function
End Class
