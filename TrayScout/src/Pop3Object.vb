Imports System
Imports System.ComponentModel
Imports System.Threading
Imports System.Collections
Imports System.Text
Imports System.Net
Imports System.Net.Sockets
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports Microsoft.Win32
Imports System.Windows.Forms

#Region "Pop3Object"
''' <summary>
''' Checks a mail server by resolving its name, opening a TCP connection and walking through the
''' POP3 greeting, USER and PASS exchange, then sending QUIT. Callers set Server, Port, LogonID,
''' Password and optionally MaxWaitTime and Verbose, then call Run, which returns True only when
''' every reply starts with "+OK". Each outcome is recorded as a status character ("P" or "F"), a
''' millisecond elapsed time and text appended to LogMsgs. ValidResponse and SendCommand share Run's
''' open socket and add their own failure text to LogMsgs, while verbose tracing goes out through
''' the Log event.
''' </summary>
Public Class Pop3Object
    Implements Aj_517

    ''' <summary>
    ''' In this class every Lg call is made only when Verbose is True, so the event stays silent
    ''' otherwise.
    ''' </summary>
    Public Event Log As LogEventHandler Implements Aj_517.Log
    ''' <summary>
    ''' A value of 0 means no port was set; Run then substitutes 110.
    ''' </summary>
    Public Port As Integer
    Public LogonID As String

    ''' <summary>
    ''' Sent as the PASS command; Ck4Password keeps it out of the verbose trace.
    ''' </summary>
    Public Password As String
#Region "Class Private Variables"
    Private mServer As String
    Private mServerIPAddr As String
    Private mElapsedTime As Double
    ''' <summary>
    ''' Holds "P" after a passed test and "F" after any failure; Run's return value is derived from
    ''' it.
    ''' </summary>
    Private mStatus As Char
    ''' <summary>
    ''' Collects result text on every run whether or not Verbose is set; this class only appends to
    ''' it, so messages from repeated runs accumulate.
    ''' </summary>
    Private mLogMsgs As New ArrayList
    Private mrData As String
    Private mLogIdx As Short
    Private mMaxWaitTime As Integer
    Private mAttempts As Integer
    Private mVerbose As Boolean
    Private ThreadSeq As Short
    Private e As Aj_822
#End Region

    Public Sub New(ByVal sThreadID As Short)
        ThreadSeq = sThreadID
        mLogIdx = 0
        Verbose = False
    End Sub
#Region "Class Properties"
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
    ''' <summary>
    ''' Milliseconds from just before Connect to just after QUIT is sent; a failed run leaves the
    ''' previous value in place.
    ''' </summary>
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
#End Region
#Region "Class Methods"
    ''' <summary>
    ''' Overridable so a derived class can see each log event before it is raised.
    ''' </summary>
    Protected Overridable Sub OnLog(ByVal e As Aj_822)
        RaiseEvent Log(Me, e)
    End Sub
    ''' <summary>
    ''' Lets code holding only the Aj_517 interface raise a log event through the same path as this
    ''' class.
    ''' </summary>
    Private Sub RaiseLog(ByVal e As Aj_822) Implements Aj_517.OnLog
        OnLog(e)
    End Sub
    ''' <summary>
    ''' Wraps the message in a new Aj_822 and raises it through OnLog.
    ''' </summary>
    Private Function Lg(ByVal szMsg As String) As Boolean Implements Aj_517.Lg
        Dim e As Aj_822 = New Aj_822(szMsg)
        OnLog(e)
        e = Nothing
    End Function
    ''' <summary>
    ''' Each failure branch sets mStatus to "F" and leaves early; because those exits happen inside
    ''' the Try, the Finally block still closes the socket.
    ''' </summary>
    Public Function Run() As Boolean Implements Aj_517.Aj_535
        ' Pop3 Test
        Dim RemoteEndPoint As IPEndPoint
        Dim rHost As IPHostEntry
        Dim iMaxWaitTime As Integer
        Dim s As Socket
        Dim Start As Double
        Dim Fin As Double
        If Verbose Then Lg("Starting POP3 Test")
        Try
            ' A resolve failure exits before any socket exists, so Run returns False without
            ' reaching the status check at the end.
            rHost = Dns.Resolve(Server)
        Catch ex As Exception
            mStatus = "F"
            mLogMsgs.Add("Could not resolve")
            mLogMsgs.Add(ex.Message.ToString)
            If Verbose Then
                Lg("Could not resolve")
                Lg(ex.Message.ToString)
            End If
            Exit Function
        End Try
        ' Only the first resolved address is used, here and for the endpoint below.
        If Verbose Then Lg("Connecting to: " & rHost.AddressList(0).ToString)
        ' Zero means no limit was configured, so RegTools.g.DefTimeOut is used; the chosen value goes
        ' to both the receive and send timeouts.
        If mMaxWaitTime = 0 Then
            iMaxWaitTime = RegTools.g.DefTimeOut
            If Verbose Then Lg("No Max Wait Time Defined, using default " & iMaxWaitTime & " seconds")
        Else
            iMaxWaitTime = mMaxWaitTime
            If Verbose Then Lg("Max Wait Time = " & iMaxWaitTime & " seconds")
        End If
        ' The default is written back into the public Port field, so the caller sees 110
        ' afterwards.
        If Port = 0 Then
            Port = 110
            If Verbose Then Lg("No port number defined, using default 110")
        Else
            If Verbose Then Lg("Using Port: " & Port)
        End If
        RemoteEndPoint = New IPEndPoint(rHost.AddressList(0), Port)
        s = New Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp)
        s.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReceiveTimeout, iMaxWaitTime)
        s.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.SendTimeout, iMaxWaitTime)
        Try
            If Verbose Then Lg("Connecting . . . ")
            ' DateAndTime.Timer counts seconds since midnight; the measured span covers connect,
            ' greeting and both login replies.
            Start = DateAndTime.Timer
            s.Connect(RemoteEndPoint)
            ' Each step must succeed before the next is sent: greeting, USER reply, then PASS
            ' reply, the order POP3 expects.
            If Not ValidResponse("+OK", s) Then
                mStatus = "F"
                mLogMsgs.Add("Did not get anticipated response")
                If Verbose Then Lg("Did not get anticipated response")
                Exit Function
            End If
            If Not SendCommand("USER " & LogonID, s) Then
                mStatus = "F"
                Exit Function
            End If
            If Not ValidResponse("+OK", s) Then
                mStatus = "F"
                mLogMsgs.Add("No response to username")
                If Verbose Then Lg("No response to username")
                Exit Function
            End If
            If Not SendCommand("PASS " & Password, s) Then
                mStatus = "F"
                Exit Function
            End If
            If Not ValidResponse("+OK", s) Then
                mStatus = "F"
                mLogMsgs.Add("No response to password")
                If Verbose Then Lg("No response to password")
                Exit Function
            End If
            ' The QUIT reply is not read, and a failed send here does not fail the test.
            SendCommand("QUIT", s)
            ' Log The Results
            Fin = DateAndTime.Timer
            ' Timer values are seconds scaled to milliseconds: Start 100.25 and Fin 100.75 give
            ' 100750 - 100250 = 500. Math.Max turns a negative result, as when the run crosses
            ' midnight and Timer restarts from zero, into 0.
            mElapsedTime = Math.Max(((Fin * 1000) - (Start * 1000)), 0)
            mStatus = "P"
            mLogMsgs.Add("Test Passed")
            If Verbose Then Lg("Elapsed Time = " & CType(mElapsedTime, Long) & " seconds")
        Catch ex As Exception
            mStatus = "F"
            mLogMsgs.Add(ex.Message.ToString)
            If Verbose Then Lg("Exception caught")
        Finally
            ' Shutdown throws if the socket never connected; this inner Try swallows that so the
            ' status already set stands.
            Try
                s.Shutdown(SocketShutdown.Both)
            Catch ex As Exception
            Finally
                s.Close()
            End Try
        End Try
        ' Every path that reaches here has set mStatus during this run, so only "P" yields True.
        If mStatus = "P" Then
            Run = True
        Else
            Run = False
        End If
    End Function
    ''' <summary>
    ''' Reads once, up to 1536 bytes, and compares only the first Len(szResp) characters: "+OK
    ''' ready" matches "+OK", while "-ERR bad" logs "Expected +OK Actual -ER" and returns False.
    ''' When Receive returns 0 bytes False is returned; a receive timeout throws into Run's Catch,
    ''' giving "F".
    ''' </summary>
    Private Function ValidResponse(ByVal szResp As String, ByVal s As Socket) As Boolean
        Dim iPtr As Integer
        Dim rData As String
        Dim rByte(1536) As Byte
        iPtr = s.Receive(rByte, 1536, 0)
        If iPtr > 0 Then
            ' GetChars decodes the whole buffer, so Left trims the text to the iPtr bytes actually
            ' received.
            rData = Left(System.Text.Encoding.ASCII.GetChars(rByte), iPtr)
            If Verbose Then Lg("Read Data:" & RegTools.ReplaceCrLf(rData))
            If StrComp(szResp, Left(rData, Len(szResp))) <> 0 Then
                mLogMsgs.Add("Expected " & szResp & " Actual " & Left(rData, Len(szResp)))
                If Verbose Then Lg("Expected " & szResp & " Actual " & Left(rData, Len(szResp)))
                Return False
            End If
        Else
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' Appends the CR/LF line ending POP3 commands need, encodes as ASCII and sends it in one call;
    ''' a send exception is recorded and turned into False so Run can stop with "F".
    ''' </summary>
    Private Function SendCommand(ByVal szCmd As String, ByVal s As Socket) As Boolean
        Dim lgth As Integer
        Dim data As Byte()
        ' add cr/lf
        szCmd &= vbNewLine
        lgth = System.Text.Encoding.ASCII.GetByteCount(szCmd)
        ReDim data(lgth)
        data = System.Text.Encoding.ASCII.GetBytes(szCmd)
        If Verbose Then
            Lg("Sending Data:" & RegTools.ReplaceCrLf(Ck4Password(szCmd)))
        End If
        Try
            s.Send(data, lgth, SocketFlags.None)
        Catch ex As Exception
            If Verbose Then
                Lg("Error making send:" & ex.ToString)
                Lg("Error source:" & ex.Source.ToString)
                Lg("Error Message:" & ex.Message.ToString)
            End If
            mLogMsgs.Add("Error making send:" & Ck4Password(szCmd))
            Return False
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Masks the password in trace output: "PASS secret" plus line ending becomes "PASS " plus line
    ''' ending. The comparison is case-sensitive on the first four characters, so other commands
    ''' pass through unchanged.
    ''' </summary>
    Private Function Ck4Password(ByVal szMsg As String) As String
        If StrComp(Left(szMsg, 4), "PASS") = 0 Then
            Return "PASS " & vbNewLine
        Else
            Return szMsg
        End If
    End Function
#End Region
End Class
#End Region
