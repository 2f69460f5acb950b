'----- Handle testing an ftp server
Imports System.Net.Sockets
Imports System.Net.Dns
Imports System.Net
Imports System.IO

''' <summary>
''' Tests one FTP server for each call to Aj_551. The caller reads the result back through Status
''' ("P" or "F"), ElapsedTime in milliseconds and LogMsgs, while verbose trace lines go out through
''' the Log event. Server, Port, LogonID, Password, ProxyID and MaxWaitTime must be set before the
''' call, because Aj_551 reads them at once and uses pr to decide between a direct log-in and a
''' replayed proxy script.
''' </summary>
Public Class Aj_535
    Implements Aj_533

    '----- Function to write to the log
    Public Event Log As LogEventHandler Implements Aj_533.Log

    '----- Internal Module variables
    Private mServer As String                     'Server to be tested
    Private mServerIPAddr As String

    ''' <summary>
    ''' Set only when a test reaches its end. A failing run leaves the value from any earlier run on
    ''' the same instance.
    ''' </summary>
    Private mElapsedTime As Double                'Elapsed time in ms
    ''' <summary>
    ''' Holds "P" or "F". Aj_551 and TestThruProxy both return True exactly when this ends as "P".
    ''' </summary>
    Private mStatus As Char                       'Test result Pass/Fail
    ''' <summary>
    ''' Collects result messages for the caller. The list is never cleared here, so repeated runs on
    ''' one instance keep appending to it.
    ''' </summary>
    Private mLogMsgs As New ArrayList             'Messages to be written to the log
    Private mrData As String
    Private mLogIdx As Int16
    ''' <summary>
    ''' In milliseconds. A value of 0 makes both tests use glParams.DefTimeOut instead.
    ''' </summary>
    Private mMaxWaitTime As Integer

    Private mAttempts As Integer                  '# of times to run test
    Private mVerbose As Boolean                   'True to write debug info to the log
    Private ThreadSeq As Int16                   'Thread #
    Private Lgargs As Aj_838

    '----- Module interface parameters
    Public Port As Integer                       'Port to connect to
    ''' <summary>
    ''' LogonID and Password feed the direct log-in commands and also the matching script
    ''' placeholders in SubVars.
    ''' </summary>
    Public LogonID As String                      'Logon ID
    Public Password As String                     'Password
    Public ProxyID As Integer                    'Which proxy server to go thru
    ''' <summary>
    ''' Created fresh on each Aj_551 call and then read by LoadScript, TestThruProxy and SubVars, so
    ''' those methods rely on Aj_551 having run first.
    ''' </summary>
    Private pr As Aj_50

    '----- Initialize the class
    Public Sub New(ByVal sThreadID As Int16)
        ThreadSeq = sThreadID
        mLogIdx = 0
        ' Verbose starts off, so only LogMsgs is filled until a caller switches it on.
        Me.Verbose = False
    End Sub

    '----- declare properties used within this class
    Public Property Server() As String Implements Aj_533.Server
        Get
            Return mServer
        End Get
        Set(ByVal Value As String)
            mServer = Value
        End Set
    End Property
    Public Property ServerIPAddr() As String Implements Aj_533.ServerIPAddr
        Get
            Return mServerIPAddr
        End Get
        Set(ByVal Value As String)
            mServerIPAddr = Value
        End Set
    End Property

    Public ReadOnly Property ElapsedTime() As Double Implements Aj_533.ElapsedTime
        Get
            Return mElapsedTime
        End Get
    End Property

    Public ReadOnly Property Status() As Char Implements Aj_533.Status
        Get
            Return mStatus
        End Get
    End Property

    Public ReadOnly Property LogMsgs() As ArrayList Implements Aj_533.LogMsgs
        Get
            ' The list itself is returned, not a copy, so callers also see messages added by later
            ' runs.
            Return mLogMsgs
        End Get
    End Property

    Public ReadOnly Property rData() As String Implements Aj_533.rData
        Get
            Return mrData
        End Get
    End Property
    Public Property MaxWaitTime() As Integer Implements Aj_533.MaxWaitTime
        Get
            Return mMaxWaitTime
        End Get
        Set(ByVal Value As Integer)
            mMaxWaitTime = Value
        End Set
    End Property


    Public Property Attempts() As Integer Implements Aj_533.Attempts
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

    '----- Write to the log
    Protected Overridable Sub OnLog(ByVal e As Aj_838)
        ' Handlers attached to Log receive this instance as the sender. With no handler attached,
        ' RaiseEvent does nothing.
        RaiseEvent Log(Me, e)
    End Sub
    Private Sub OnLog533(ByVal e As Aj_838) Implements Aj_533.OnLog
        OnLog(e)
    End Sub
    ''' <summary>
    ''' Wraps the text in an Aj_838 and raises it through OnLog. Every verbose trace line in this
    ''' class passes through here.
    ''' </summary>
    Private Function Lg533(ByVal szMsg As String) As Boolean Implements Aj_533.Lg
        Dim args As Object = New Aj_838(szMsg)
        OnLog(args)
        args = Nothing
    End Function

    Public Function Aj_551() As Boolean Implements Aj_533.Aj_551
        '=============================================================
        'Function to test a ftp server.
        '
        'Parameters: none
        'Returns:   True - If test is successful
        '           False - If test failed
        '=============================================================
        Dim sockFTP As Socket
        Dim ipepFTP As IPEndPoint
        Dim ipheFTP As IPHostEntry
        Dim mytimer As Double
        Dim endtimer As Double

        '----- Create a Proxy Object and load in the settings
        pr = New Aj_50
        ' ProxyID selects which settings Aj_61 loads. The pr.Addr test below then sends the whole
        ' test through TestThruProxy whenever Addr differs from the aj_48 key text.
        Call pr.Aj_61(Me.ProxyID)

        '----- If Proxy addr was in the array then run one test for each entry
        If pr.Addr <> ck4HKey("aj_48") Then
            '-----------------------------------------------------------------------
            ' Since the Proxy server contains entries we must run our test thru it
            '-----------------------------------------------------------------------
           Return TestThruProxy()
        End If

        ' A resolution failure lands in the Catch below, which marks the test failed. Exit
        ' Function then returns False, the Boolean default.
        If mVerbose = True Then Lg533(ck4HKey("aj_553"))
        Try
            ipheFTP = Dns.Resolve(mServer)
        Catch e As Exception
            mStatus = "F"c
            mLogMsgs.Add(ck4HKey("aj_554"))
            mLogMsgs.Add(e.Message.ToString())
            If mVerbose = True Then
                Lg533(ck4HKey("aj_555"))
                Lg533(e.Message.ToString())
            End If
            Exit Function
        End Try

        ' Only the first resolved address is used, here and for the end point, so other addresses
        ' of the host are never tried.
        If mVerbose = True Then Lg533(ck4HKey("aj_556") & ipheFTP.AddressList(0).ToString())

        '----- Get the timeout value
        Dim icTimeout As Integer            '# of miliseconds to wait for connections
        ' For example, a MaxWaitTime of 5000 gives 5000 ms waits, while leaving it at 0 falls back
        ' to glParams.DefTimeOut.
        If mMaxWaitTime = 0 Then
            '----- Use default timeout from parameters
            icTimeout = glParams.DefTimeOut
            If Me.mVerbose = True Then
                Lg533(ck4HKey("aj_559") & CStr(icTimeout) & ck4HKey("aj_560"))
            End If

        Else
            '----- Use position timeout
            icTimeout = mMaxWaitTime
            If Me.mVerbose = True Then
                Lg533(ck4HKey("aj_561") & CStr(icTimeout) & ck4HKey("aj_560"))
            End If
        End If

        '----- if Port is 0 used default ftp port
        If Port = 0 Then
            ' The default is written back to the public Port field, so after this call the
            ' instance reports 21 instead of 0.
            Port = 21
            If Me.mVerbose = True Then
                Lg533(ck4HKey("aj_562"))
            End If
        Else
            If mVerbose = True Then
                Lg533(ck4HKey("aj_563") & CStr(Port))
            End If
        End If

        '----- Set the FTP end point info
        ipepFTP = New IPEndPoint(ipheFTP.AddressList(0), Port)

        '----- Create a socket in preparation for connecting
        sockFTP = New Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp)

        '----- Set up for timeouts
        sockFTP.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReceiveTimeout, icTimeout)
        ' These timeouts bound each Send and Receive. When one expires the socket throws, the
        ' Catch below marks the run failed and the Finally closes the socket. Connect is not bound
        ' by these options.
        sockFTP.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.SendTimeout, icTimeout)

        Try
            If mVerbose = True Then
                Lg533(ck4HKey("aj_564"))
            End If

            ' Timer counts seconds since midnight. The start is taken just before Connect, so the
            ' elapsed time covers the connection and the whole log-in exchange.
            mytimer = Microsoft.VisualBasic.DateAndTime.Timer
            sockFTP.Connect(ipepFTP)

            ' The steps run in a fixed order: wait for the expected server reply, send the logon
            ' id, check the reply, send the password, check the reply, then send the closing
            ' command. Any failed step leaves through Exit Try with status "F" and skips the
            ' timing.
            If Not ValidResponse(ck4HKey("aj_565"), sockFTP) Then
                mStatus = "F"c
                mLogMsgs.Add(ck4HKey("aj_566"))
                If mVerbose = True Then
                    Lg533(ck4HKey("aj_566"))
                End If
                Exit Try
            End If
            ' A failed send here adds no message of its own, because SendCommand has already
            ' recorded the aj_609 message.
            If Not SendCommand(ck4HKey("aj_567") & LogonID, sockFTP) Then
                mStatus = "F"c
                Exit Try
            End If
            If Not ValidResponse(ck4HKey("aj_568"), sockFTP) Then
                mStatus = "F"c
                mLogMsgs.Add(ck4HKey("aj_569"))
                If mVerbose = True Then
                    Lg533(ck4HKey("aj_569"))
                End If
                Exit Try
            End If
            If Not SendCommand(ck4HKey("aj_570") & Password, sockFTP) Then
                mStatus = "F"c
                mLogMsgs.Add(ck4HKey("aj_571"))
                If mVerbose = True Then
                    Lg533(ck4HKey("aj_571"))
                End If
                Exit Try
            End If
            If Not ValidResponse(ck4HKey("aj_572"), sockFTP) Then
                mStatus = "F"c
                Exit Try
            End If
            ' The closing command's result is not checked, so a failed send here does not fail the
            ' test.
            SendCommand(ck4HKey("aj_573"), sockFTP)
            endtimer = Microsoft.VisualBasic.DateAndTime.Timer
            ' Both Timer readings are converted to milliseconds and subtracted. A run that crosses
            ' midnight, such as a start at 86399.5 s and an end at 0.3 s, gives a negative
            ' difference, which Math.Max turns into 0.
            mElapsedTime = Math.Max((endtimer * 1000) - (mytimer * 1000), 0)
            mStatus = "P"c
            mLogMsgs.Add("Test Passed")
            If mVerbose = True Then
                Lg533(ck4HKey("aj_574") & CStr(CLng(mElapsedTime)) & ck4HKey("aj_560"))
            End If
        Catch e As Exception
            ' Any socket error or timeout raised in the steps above ends up here.
            mStatus = "F"c
            mLogMsgs.Add(e.Message.ToString())
            If Me.mVerbose = True Then
                Lg533(ck4HKey("aj_575") & e.ToString)
            End If
        Finally
            ' Errors from Shutdown and Close are swallowed, so cleanup never replaces the status
            ' the test already set.
            Try
                sockFTP.Shutdown(SocketShutdown.Both)
                sockFTP.Close()

            Catch e2 As Exception
            End Try
            sockFTP = Nothing
        End Try

        If mStatus = "P"c Then
            Return (True)
        Else
            Return (False)
        End If

    End Function
    ''' <summary>
    ''' Follows the same connect-and-time flow as Aj_551, but connects to pr.Addr and pr.Port. The
    ''' conversation is driven entirely by the lines LoadScript returned.
    ''' </summary>
    Private Function TestThruProxy() As Boolean
        '=============================================================
        'Function to test a ftp server.
        '
        'Parameters: none
        'Returns:   True - If test is successful
        '           False - If test failed
        '=============================================================
        Dim sockFTP As Socket
        Dim ipepFTP As IPEndPoint
        Dim ipheFTP As IPHostEntry
        Dim mytimer As Double
        Dim endtimer As Double
        Dim i As Integer

        '----- Load up the script file
        Dim szScript() As String = LoadScript(pr)

        ' A script that could not be opened or read comes back as Nothing. That case and an empty
        ' array both set Status to F and return False before any connection is tried, without
        ' adding to LogMsgs.
        If szScript Is Nothing Then
            If Me.mVerbose = True Then
                Lg533(ck4HKey("aj_576"))
            End If
            mStatus = "F"c
            Return (False)
        End If
        If szScript.Length = 0 Then
            If Me.mVerbose = True Then
                Lg533(ck4HKey("aj_576"))
            End If
            mStatus = "F"c
            Return (False)
        End If

        '----- Resolve the Proxy IP Address
        If mVerbose = True Then Lg533(ck4HKey("aj_577") & pr.Addr)
        Try
            ' Only the proxy host is resolved. The target Server reaches the proxy only through
            ' script text that SubVars filled in.
            ipheFTP = Dns.Resolve(pr.Addr)
        Catch e As Exception
            mStatus = "F"c
            mLogMsgs.Add(ck4HKey("aj_554"))
            mLogMsgs.Add(e.Message.ToString())
            If mVerbose = True Then
                Lg533(ck4HKey("aj_578"))
                Lg533(e.Message.ToString())
            End If
            Exit Function
        End Try

        If mVerbose = True Then Lg533(ck4HKey("aj_579") & ipheFTP.AddressList(0).ToString())

        '----- Get the timeout value
        Dim icTimeout As Integer            '# of miliseconds to wait for connections
        If mMaxWaitTime = 0 Then
            '----- Use default timeout from parameters
            icTimeout = glParams.DefTimeOut
            If Me.mVerbose = True Then
                Lg533(ck4HKey("aj_559") & CStr(icTimeout) & ck4HKey("aj_560"))
            End If

        Else
            '----- Use position timeout
            icTimeout = mMaxWaitTime
            If Me.mVerbose = True Then
                Lg533(ck4HKey("aj_561") & CStr(icTimeout) & ck4HKey("aj_560"))
            End If
        End If

        '----- if proxy port is 0 use default ftp port
        If pr.Port = 0 Then
            ' Port is overwritten with the proxy's port, or 21 when pr.Port is 0. SubVars already
            ' ran inside LoadScript, so this script used the caller's Port; a later run on the
            ' same instance would substitute the proxy port instead.
            Port = 21
            If mVerbose = True Then
                Lg533(ck4HKey("aj_562"))
            End If
        Else
            Port = pr.Port
            If mVerbose = True Then
                Lg533(ck4HKey("aj_563") & CStr(Port))
            End If
        End If

        '----- Set the FTP end point info
        ipepFTP = New IPEndPoint(ipheFTP.AddressList(0), Port)

        '----- Create a socket in preparation for connecting
        sockFTP = New Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp)

        '----- Set up for timeouts
        sockFTP.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReceiveTimeout, icTimeout)
        sockFTP.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.SendTimeout, icTimeout)

        Try
            If mVerbose = True Then
                Lg533(ck4HKey("aj_580"))
            End If

            mytimer = Microsoft.VisualBasic.DateAndTime.Timer
            sockFTP.Connect(ipepFTP)

            '----- Now run thru the commands issued to us by the external script
            For i = 0 To szScript.Length - 1


                Dim szCmd As String

                ' GetCmd returns the command word. Lines whose word matches no case fall through
                ' the Select and have no effect.
                szCmd = GetCmd(szScript(i))
                Select Case szCmd
                    Case ck4HKey("aj_362") 'Check First char for a Remark " #"
                        If mVerbose = True Then Lg533(szScript(i))

                    Case ck4HKey("aj_581") 'Check for Receive " < "
                        ' The argument starts at the sixth character, so the command word and its
                        ' separator must fill exactly the first five characters.
                        If Not ValidResponse(Mid(szScript(i), 6).Trim(), sockFTP, True) Then
                            mStatus = "F"c
                            Exit Try
                        End If

                    Case ck4HKey("aj_582") 'Check for send " > "
                        If Not SendCommand(Mid(szScript(i), 6).Trim, sockFTP) Then
                            mStatus = "F"c
                            Exit Try
                        End If

                    ' A pass line stops the script early and drops to the closing command and
                    ' timing below. A fail line exits the Try and skips the timing.
                    Case ck4HKey("aj_583")  'Pass  'passed
                            mStatus = "P"c
                            Exit For

                    Case ck4HKey("aj_584")  'Fail  'Failed
                            mStatus = "F"c
                            Exit Try


                End Select

            Next 'Get next command from array of commands

            ' Reached when the loop ends without a failure. The status is then set to "P" whatever
            ' earlier lines did, since any failing step has already left through Exit Try.
            SendCommand(ck4HKey("aj_573"), sockFTP)

            endtimer = Microsoft.VisualBasic.DateAndTime.Timer
            mElapsedTime = Math.Max((endtimer * 1000) - (mytimer * 1000), 0)
            mStatus = "P"c
            mLogMsgs.Add("Test Passed")
            If mVerbose = True Then
                Lg533(ck4HKey("aj_574") & CStr(CLng(mElapsedTime)) & ck4HKey("aj_560"))
            End If
        Catch e As Exception
            mStatus = "F"c
            mLogMsgs.Add(e.Message.ToString())
            If Me.mVerbose = True Then
                ' Unlike the direct test, only the exception message is traced here, not the full
                ' exception text.
                Lg533(ck4HKey("aj_575") & e.Message.ToString)
            End If
        Finally
            Try
                sockFTP.Shutdown(SocketShutdown.Both)
                sockFTP.Close()

            Catch e2 As Exception
            End Try
            sockFTP = Nothing
        End Try

        If mStatus = "P"c Then
            Return (True)
        Else
            Return (False)
        End If

    End Function

    '----- Load the script and perform pre-processing 
    Private Function LoadScript(ByVal p As Aj_50) As String()
        '----------------------------------------------------------------
        'Load the script & perfom any pre-processing.
        '----------------------------------------------------------------
        Dim i As Integer
        ' Starts with one slot. ReDim Preserve grows the array by one slot for each kept line, so
        ' i equals the number of lines stored; with none kept an empty array is returned.
        Dim szScript(0) As String

        If Me.mVerbose = True Then
            Lg533(ck4HKey("aj_585") & p.Script)
        End If
        Dim objStreamReader As StreamReader
        Try
            ' An error opening the file is caught here, and Exit Function then returns Nothing,
            ' which TestThruProxy treats as a failed test.
            objStreamReader = New StreamReader(p.Script)
        Catch e As Exception
            '-----------------------------------
            'Stream was unable to open the file
            '-----------------------------------
            If Me.mVerbose = True Then
                Lg533(ck4HKey("aj_586") & p.Script)
            End If
            Exit Function
        End Try
        Try
            '----- Read the Test Script commands until the EOF
            Dim szReadLine As String
            szReadLine = objStreamReader.ReadLine
            While Not szReadLine Is Nothing

                ' Lines whose very first character equals the aj_362 key text are dropped, so they
                ' never reach GetCmd's remark case. Lines with leading spaces before that
                ' character are kept.
                If Mid(szReadLine, 1, 1) <> ck4HKey("aj_362") Then 'Skip any comments in the Test Script
                    ReDim Preserve szScript(i)
                    szScript(i) = szReadLine
                    i += 1

                End If
                szReadLine = objStreamReader.ReadLine
            End While
        Catch e As Exception
            If Me.mVerbose = True Then
                Lg533(ck4HKey("aj_587") & p.Script & ck4HKey("aj_588") & e.Message)
            End If
            ' A read error discards any lines already loaded. The Finally still closes the reader
            ' before Exit Function returns Nothing.
            szScript = Nothing
            Exit Function
        Finally
            objStreamReader.Close()
        End Try
        If i = 0 Then Return New String() {}

        '-----------------------------------------------------------------------------
        ' Now pass each line thru a routine to convert any place holders into pass
        ' thru Login and Password are to be supplied by the scripts
        ' directly if they want to use them.
        '-----------------------------------------------------------------------------
        For i = 0 To szScript.Length - 1
            ' Substitution runs once per line at load time, so the current values of Server, Port,
            ' LogonID, Password and pr are fixed into the script.
            szScript(i) = SubVars(szScript(i))
        Next
        Return szScript
    End Function

    '----- Function to substitute values into the script
    Private Function SubVars(ByVal sz As String) As String
        '-----------------------------------------------------------------------------
        ' This accepts the script one line at a time and will perform substitutions
        ' for any pre-defined places holders. This includes the following items:
        '
        '   {Server}, {Port}, {Login}, {LogonID}, {Password}, {PW}, 
        '-----------------------------------------------------------------------------
        Dim iPos As Integer                   ' loc of pre-defined place holders
        Dim iSlashPos As Integer              ' loc of delimiter after the command word      
        Dim szLine As String                  ' line being worked on
        ' The six keys are tried in array order, each matched after the aj_596 key text. The
        ' Select below pairs them, in the same order, with Server, Port, LogonID, Password,
        ' pr.Login and pr.Password.
        Dim szKeys() As String = New String(5) {ck4HKey("aj_589"), ck4HKey("aj_590"), ck4HKey("aj_591"), ck4HKey("aj_592"), ck4HKey("aj_593"), ck4HKey("aj_594")}
        Dim szReplace As String               ' Place holder name
        Dim I As Integer                      ' Loop counter
        Dim z As Integer                      ' counter
        Dim szTemp As String              ' Temp string variable

        '----- Find the command in each line of the script
        '      Find location of the end delimiter of the
        '           command word.
        '      Strip the command word out of the line
        iSlashPos = sz.IndexOf(ck4HKey("aj_362"))  'look for '#' as comment char which doesn't have to be there
        ' When the aj_362 text appears after the first character, the line is cut there before
        ' substitution. When it is at position 0 or absent, the whole line is only trimmed.
        If iSlashPos > 0 Then
            szLine = Mid(sz, 1, iSlashPos - 1).Trim()
        Else
            szLine = sz.Trim()
        End If

        '----- Check the line for all predefined keys
        For I = 0 To szKeys.Length - 1
            ' Matching runs on an upper-cased copy of the line, so placeholders in any case are
            ' found as long as the marker and key texts are themselves upper case. InStr finds
            ' only the first occurrence, so each key is replaced at most once per line.
            z = InStr(szLine.ToUpper(), ck4HKey("aj_596") & szKeys(I))
            If z Then   'z != 0 then key found
                szTemp = ck4HKey("aj_48")
                szReplace = szKeys(I)
                Select Case szReplace
                    Case ck4HKey("aj_589")
                        szTemp = Server
                    Case ck4HKey("aj_590")
                        szTemp = CStr(Port)
                    Case ck4HKey("aj_591")
                        szTemp = LogonID
                    Case ck4HKey("aj_592")
                        szTemp = Password
                    Case ck4HKey("aj_593")
                        szTemp = pr.Login
                    Case ck4HKey("aj_594")
                        szTemp = pr.Password
                End Select
                ' The splice keeps the characters before the match, inserts the value and resumes
                ' after the placeholder. For a 10-character placeholder found at position 4,
                ' characters 1 to 3 are kept and the text continues from character 14. The rest of
                ' the line keeps its original case, since only the search used upper case.
                szLine = Mid(szLine, 1, z - 1) + szTemp + Mid(szLine, z + (ck4HKey("aj_596") & szKeys(I)).Length)
            End If 'key found
        Next
        Return szLine
    End Function

    '----- Function to retrieve the command from the script
    Private Function GetCmd(ByVal sz As String) As String
        '-----------------------------------------------------------------------------
        ' Function will parse the Command Word out of the line from the Script
        ' #  - is a comment card  
        ' <  - Received/expected response
        ' >  - Send this command out
        ' .. - Check this database here for response 
        '-----------------------------------------------------------------------------
        Dim icReturn As String
        ' The remark check looks only at the very first character, so an indented remark is parsed
        ' as a command.
        If Mid(sz, 1, 1) = ck4HKey("aj_362") Then  'Check First char for a Remark " #"
            Return (ck4HKey("aj_362"))
        End If

        Dim icSlashPos As Integer
        ' We cant just look for the 1st delimiter as some commands (INSERT) have
        ' imbedded commands within them.
        icSlashPos = sz.IndexOf(ck4HKey("aj_345"))
        If icSlashPos <= 0 Then
            icReturn = sz
        Else
            icReturn = Mid(sz, 1, icSlashPos)
        End If
        Return icReturn

    End Function
    Private Function ValidResponse(ByVal szResp As String, ByVal s As Socket, Optional ByVal nocheck As Boolean = False) As Boolean
        '-----------------------------------------------------------------------------
        ' Function will receive the response from the server and will see if it
        ' matches what was expected.  It will block until the expected response is
        ' received. 
        '-----------------------------------------------------------------------------
        Dim nRtn As Integer    'Number of bytes
        ' Each Receive fills at most 4096 bytes, and only the first nRtn converted characters are
        ' kept, so stale bytes from an earlier read are never appended.
        Dim aBytes(4096) As Byte
        Dim szTemp As String = ck4HKey("aj_48")
        nRtn = s.Receive(aBytes, 4096, 0)

        szTemp = Left(System.Text.ASCIIEncoding.ASCII.GetChars(aBytes), nRtn)
        '----- Handle multi-line responses
        '      If the output is a multline response continue to read in stuff until
        '      the end of the block marker (nnn+space) is reached ie "220 ". This
        '      avoids giving false failures.
        If nRtn > 3 AndAlso Mid(szTemp, 4, 1) = ck4HKey("aj_281") Then
            ' For a multi-line reply, the end marker is CR LF followed by the first reply's
            ' three-character code and the CloseDB text. Reads continue until that marker shows up
            ' or the server closes, and each read is bounded by the socket's receive timeout.
            Dim szEnd As Object = Chr(13) + Chr(10) & Mid(szTemp, 1, 3) & ck4HKey("aj_345")
            While InStr(szTemp, szEnd) = 0
                nRtn = s.Receive(aBytes, 4096, 0)
                If nRtn = 0 Then Exit While
                szTemp += Left(System.Text.ASCIIEncoding.ASCII.GetChars(aBytes), nRtn)
            End While
        End If

        If Me.mVerbose = True Then
            Lg533(ck4HKey("aj_601") & Ck4Ctrl(szTemp))
        End If
        '----- Write the content of the TX
        If nocheck = True Then
            ' With nocheck set, as for script receive lines, the expected text must match the
            ' start of the reply. Otherwise, as in the direct test, it may appear anywhere in the
            ' reply, including later lines of a multi-line block.
            If szResp <> Left(szTemp, Len(szResp)) Then
                '----- Expected string not Found
                mLogMsgs.Add(ck4HKey("aj_602") & szResp & ck4HKey("aj_603") & Left(szTemp, Len(szResp)))
                If Me.mVerbose = True Then
                    Lg533(ck4HKey("aj_602") & szResp & ck4HKey("aj_603") & Left(szTemp, Len(szResp)))
                End If
                Return (False)
            End If
        Else
            If InStr(szTemp, szResp) = 0 Then
                '----- Expected string not Found
                mLogMsgs.Add(ck4HKey("aj_602") & szResp)
                If Me.mVerbose = True Then
                    Lg533(ck4HKey("aj_602") & szResp)
                End If
                Return (False)
            End If
        End If
        Return (True)
    End Function
    Private Function SendCommand(ByVal szCmd As String, ByVal s As Socket) As Boolean
        '----------------------------------------------------------------------------
        ' Function will send the command to the Server
        ' Terminate the string with CR/LF
        '----------------------------------------------------------------------------
        Dim iSize As Int32
        Dim szTemp As String
        ' Commands are encoded as ASCII, so characters outside ASCII are replaced during encoding.
        ' CR LF ends every command.
        szTemp = szCmd + Chr(13) + Chr(10)

        iSize = System.Text.ASCIIEncoding.ASCII.GetByteCount(szTemp)

        ' Buff is immediately replaced by the array GetBytes returns, whose length equals iSize,
        ' so the Send below writes the whole command.
        Dim Buff(iSize) As Byte
        Buff = System.Text.ASCIIEncoding.ASCII.GetBytes(szTemp)

        If Me.mVerbose = True Then
            ' The trace here and the failure message below both pass through Ck4Password, so a
            ' command it masks never reaches the log in full.
            Lg533(ck4HKey("aj_605") & Ck4Ctrl(Ck4Password(szTemp)))
        End If
        Try
            ' A send error or timeout is caught here and does not reach the caller's Catch. The
            ' caller only sees False and sets the status itself.
            s.Send(Buff, iSize, 0)
        Catch e As Exception
            If Me.mVerbose = True Then
                Lg533(ck4HKey("aj_606") & e.ToString)
                Lg533(ck4HKey("aj_607") & e.Source.ToString)
                Lg533(ck4HKey("aj_608") & e.Message.ToString)
            End If
            mLogMsgs.Add(ck4HKey("aj_609") & Ck4Password(szTemp))
            Return (False)
        End Try
        Return (True)
    End Function
    Private Function Ck4Password(ByVal szMsg As String) As String
        ' When the first four characters equal the aj_583 key text, the whole message is replaced
        ' by the aj_570 and aj_610 key texts. Any other message is returned unchanged.
        If Left(szMsg, 4) = ck4HKey("aj_583") Then
            Return (ck4HKey("aj_570") & ck4HKey("aj_610"))
        Else
            Return (szMsg)
        End If
    End Function
End Class
