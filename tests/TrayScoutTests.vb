Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading

' TrayScout's jobs through its own code: the probes against small servers on 127.0.0.1, the worker's
' Log row and next-run date through the Jet stand-in, the failure mail to a local SMTP server.
Public Class TrayScoutTests
    Private Shared ReadOnly Db As String = Path.Combine(Path.GetTempPath(), "trayscout-tests.db")

    Shared Sub New()
        CreateDb(Db)
        ' The settings the jobs read from RegTools.g (its loader's SQL comes from the hidden table).
        Dim g As New Global.TrayScout.AppGlobals
        GetType(Global.TrayScout.AppGlobals).Assembly.GetType("TrayScout.RegTools").GetField("g").SetValue(Nothing, g)
        SetMember(g, "mdbLocation", Db) : SetMember(g, "mAppPath", Path.GetTempPath()) : SetMember(g, "mMinInterval", 1)
        SetMember(g, "mDefTimeOut", 3000) : SetMember(g, "memAddr", "scout@localhost") : SetMember(g, "memTimeOut", 5)
    End Sub

    ' A line server on 127.0.0.1: sends the greeting, answers each line with reply(line) (Nothing
    ' sends no answer), and records everything it received.
    Private Class LineServer
        Public ReadOnly Port As Integer
        Public ReadOnly Got As New StringBuilder
        Private ReadOnly L As New TcpListener(IPAddress.Loopback, 0)
        Private ReadOnly T As Thread

        Public Sub New(ByVal greeting As String, ByVal reply As Func(Of String, String))
            L.Start()
            Port = CType(L.LocalEndpoint, IPEndPoint).Port
            T = New Thread(Sub()
                               Using c As TcpClient = L.AcceptTcpClient(), s As NetworkStream = c.GetStream()
                                   Dim r As New StreamReader(s, Encoding.ASCII)
                                   Dim w As New StreamWriter(s, Encoding.ASCII) With {.AutoFlush = True, .NewLine = vbCrLf}
                                   w.WriteLine(greeting)
                                   Try
                                       Dim line As String = r.ReadLine()
                                       Do Until line Is Nothing
                                           SyncLock Got : Got.AppendLine(line) : End SyncLock
                                           Dim a As String = reply(line)
                                           If a IsNot Nothing Then w.WriteLine(a)
                                           If line.StartsWith("QUIT") Then Exit Do
                                           line = r.ReadLine()
                                       Loop
                                   Catch ex As IOException
                                   End Try
                               End Using
                               L.Stop()
                           End Sub)
            T.IsBackground = True
            T.Start()
        End Sub

        Public Function Received() As String
            T.Join(5000)
            SyncLock Got : Return Got.ToString() : End SyncLock
        End Function
    End Class

    ' An SMTP server that accepts everything (failEhlo: refuses EHLO/HELO).
    Private Shared Function Smtp(Optional ByVal failEhlo As Boolean = False) As LineServer
        Dim inData As Boolean = False
        Return New LineServer("220 localhost ESMTP", Function(l)
                                                          If inData Then
                                                              If l = "." Then inData = False : Return "250 queued"
                                                              Return Nothing
                                                          End If
                                                          If l.StartsWith("EHLO") Or l.StartsWith("HELO") Then Return If(failEhlo, "500 no", "250 ok")
                                                          If l = "AUTH LOGIN" Then Return "334 VXNlcm5hbWU6"
                                                          If l.StartsWith("DATA") Then inData = True : Return "354 go"
                                                          If l.StartsWith("QUIT") Then Return "221 bye"
                                                          If l.StartsWith("MAIL") Or l.StartsWith("RCPT") Then Return "250 ok"
                                                          If l = "" Then Return Nothing
                                                          Return If(l.EndsWith("="), "334 UGFzc3dvcmQ6", "235 ok")
                                                      End Function)
    End Function

    Private Shared Function Task(ByVal id As Integer, ByVal protocol As String, ByVal server As String) As Global.TrayScout.TestTask
        Dim t As New Global.TrayScout.TestTask
        SetMember(t, "ID", id)
        t.Protocol = protocol : t.Server = server : t.Attempts = 1 : t.ServerID = 7 : t.TestName = protocol & " check"
        Return t
    End Function

    <Fact>
    Public Sub StopTurnsTheTrayIconYellowAndStartTurnsItGreenAgain()
        ' The tray form as its start leaves it: the start itself ends at the settings read (key and
        ' queries hidden), so the form's fields are set here and its own menu and icon code runs.
        Dim tray As Global.TrayScout.TrayScout = Runtime.Serialization.FormatterServices.GetUninitializedObject(GetType(Global.TrayScout.TrayScout))
        GC.SuppressFinalize(tray)
        Dim icons As New Resources.ResourceManager("aj_1139", GetType(Global.TrayScout.TrayScout).Assembly)
        tray.icoGreen = icons.GetObject("aj_1140") : tray.icoYellow = icons.GetObject("aj_1141")
        Run(tray, "InitializeNotifyIcon")
        SetMember(tray, "ajmService", New Global.TrayScout.TrayMonitor)
        Dim control As Type = GetType(Global.TrayScout.TrayScout).Assembly.GetType("TrayScout.Aj_840")
        Dim icon As System.Windows.Forms.NotifyIcon = Member(tray, "NotifyIcon")
        Try
            Run(tray, "StopExecutive", Nothing, EventArgs.Empty)
            Assert.Same(tray.icoYellow, icon.Icon)
            Assert.Equal("H"c, Member(control, "ServiceStat"))
            Assert.True(icon.ContextMenu.MenuItems(2).DefaultItem)   ' Start
            Run(tray, "StartExecutive", Nothing, EventArgs.Empty)
            Assert.Same(tray.icoGreen, icon.Icon)
            Assert.Equal("R"c, Member(control, "ServiceStat"))
            Assert.True(icon.ContextMenu.MenuItems(3).DefaultItem)   ' Stop
        Finally
            icon.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub SmtpProbePassesAgainstALocalServerAndTheWorkerLogsIt()
        Dim srv As LineServer = Smtp()
        Dim probe As New Global.TrayScout.MailService(0)
        ' No LogonID set: the plain EHLO path.
        probe.Server = "127.0.0.1" : probe.Port = srv.Port : probe.MaxWaitTime = 3000
        probe.ToAddress = "ops@localhost" : probe.MsgText = "probe"
        Dim contract As Global.TrayScout.Aj_517 = probe
        Assert.True(contract.Aj_535())
        Assert.Equal("P"c, contract.Status)
        Dim got As String = srv.Received()
        Assert.Contains("RCPT TO:ops@localhost", got)
        Assert.Single(got.Split(ChrW(10)), Function(l) l.StartsWith("From: "))

        ' The worker writes the result as a row of the console's Log table and returns its LogID.
        Dim logId As Integer = CInt(Run(New Global.TrayScout.TestWorker(0), "PutLogMsg", Task(41, "SMTP", "127.0.0.1"), probe))
        Assert.True(logId > 0)
        Assert.Equal("P", CStr(Exec(Db, "SELECT cType FROM Log WHERE LogID=" & logId & " AND ResID=7 AND CheckName='SMTP check'")))
    End Sub

    <Fact>
    Public Sub Pop3ProbeFailsWhenThePasswordIsRefused()
        Dim srv As New LineServer("+OK POP3 ready", Function(l) If(l.StartsWith("PASS"), "-ERR denied", "+OK"))
        Dim probe As New Global.TrayScout.Pop3Object(0)
        probe.Server = "127.0.0.1" : probe.Port = srv.Port : probe.MaxWaitTime = 3000
        probe.LogonID = "bob" : probe.Password = "secret"
        Assert.False(probe.Run())
        Assert.Equal("F"c, probe.Status)
        Assert.Contains("PASS secret", srv.Received())
    End Sub

    <Fact>
    Public Sub SmtpProbeFailsWhenEhloIsRefused()
        Dim srv As LineServer = Smtp(failEhlo:=True)
        Dim probe As New Global.TrayScout.MailService(0)
        probe.Server = "127.0.0.1" : probe.Port = srv.Port : probe.MaxWaitTime = 3000 : probe.LogonID = ""
        Assert.False(probe.ChkMail())
        Assert.Equal("F"c, probe.Status)
    End Sub

    <Fact>
    Public Sub NextRunDateMovesToTheNextOpenSlot()
        ' Open only on Sunday 00:00-00:15 (slot 1): from Wednesday the next run is the coming Sunday.
        Exec(Db, "INSERT INTO Schedules (SchedulesPK, SchedName, Holiday, IdxMap) VALUES (8, 'sunday', 0, 'Y" & New String("N"c, 671) & "')")
        Dim t As Global.TrayScout.TestTask = Task(43, "PING", "127.0.0.1")
        t.Schedule = 8 : t.tInterval = 5
        Dim nextRun As Date = CDate(Run(New Global.TrayScout.TestWorker(0), "GetNextExecDate", t, New Date(2026, 12, 16, 14, 7, 0)))
        Assert.Equal(New Date(2026, 12, 20), nextRun)
    End Sub

    <Fact>
    Public Sub FailureMailGoesToTheLocalSmtpServerWithBase64Logon()
        ' The sender writes its whole SMTP conversation at once and reads one reply: this server
        ' answers the end of the message and QUIT.
        Dim srv As New LineServer("220 localhost ESMTP", Function(l) If(l = ".", "250 queued", If(l.StartsWith("QUIT"), "221 bye", Nothing)))
        Dim g As Object = GetType(Global.TrayScout.AppGlobals).Assembly.GetType("TrayScout.RegTools").GetField("g").GetValue(Nothing)
        SetMember(g, "memServer", "127.0.0.1") : SetMember(g, "memPort", srv.Port)
        SetMember(g, "memUseLogon", True) : SetMember(g, "memAccount", "mailer") : SetMember(g, "memPassword", "pw")
        Dim mail As New Global.TrayScout.Aj_1113
        mail.MailFrom = "scout@localhost" : mail.MailTo = "ops@localhost" : mail.Subject = "alert"
        Dim sent As Boolean = mail.Aj_1118("test failed")
        SetMember(g, "memUseLogon", False)
        Assert.True(sent, mail.ErrMsg)
        Dim got As String = srv.Received()
        Assert.StartsWith(String.Join(Environment.NewLine, "EHLO ", "AUTH LOGIN", Convert.ToBase64String(Encoding.ASCII.GetBytes("mailer"))), got)
        Assert.Contains("RCPT TO:<ops@localhost>", got)
        Assert.Contains("QUIT", got)

        ' A server that refuses the recipient: no mail went out, and the reply is the error.
        srv = New LineServer("220 localhost ESMTP", Function(l) If(l.StartsWith("RCPT"), "550 no such user", If(l.StartsWith("QUIT"), "221 bye", Nothing)))
        SetMember(g, "memPort", srv.Port)
        Assert.False(mail.Aj_1118("test failed"))
        Assert.Contains("550 no such user", mail.ErrMsg)
    End Sub

    <Fact>
    Public Sub PingChecksumMakesTheHeaderSumToAllOnes()
        Dim packet() As Byte = {8, 0, 0, 0, 225, 0, 0, 0, 200, 201, 202, 203, 204, 205, 0, 64}
        Dim sum As Integer = CInt(Run(New Global.TrayScout.Aj_1039(1), "CheckSum", packet))
        packet(2) = CByte(sum And &HFF) : packet(3) = CByte((sum And &HFF00) \ &H100)
        Dim total As Integer = 0
        For i As Integer = 0 To packet.Length - 1 Step 2
            total += packet(i) + packet(i + 1) * 256
        Next
        total = (total \ &H10000) + (total And &HFFFF)
        Assert.Equal(&HFFFF, total)

        ' Another program's echo reply, its identifier's high byte 128 or more, reads as an id
        ' that is not ours instead of failing the ping.
        Dim ts As Reflection.Assembly = GetType(Global.TrayScout.Aj_1039).Assembly
        Dim reply(27) As Byte
        reply(24) = 225 : reply(25) = 200
        Dim args() As Object = {reply, Activator.CreateInstance(ts.GetType("TrayScout.IPHeader")), Activator.CreateInstance(ts.GetType("TrayScout.ICMPHeader"))}
        Run(New Global.TrayScout.Aj_1039(1), "decodebuf", args)
        Assert.Equal(CShort(200 * 256 + 225 - 65536), Member(args(2), "i_id"))
    End Sub
End Class
