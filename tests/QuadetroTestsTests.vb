Imports System.Collections.Generic
Imports System.IO
Imports System.Linq
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading.Tasks
Imports System.Windows.Forms
Imports Xunit
Imports quadeTro

' quadeTro's tests, contacts and servers: Test now from the test editor (Aj_2544) with
' the probes it builds, the editor's notify list, and its schedule picker against the database. The
' other jobs of the issue stop at SQL read from the empty string table.
Public Class QuadetroTestsTests

    Private Shared Function Ctl(Of T As Control)(ByVal f As Form, ByVal name As String) As T
        Return DirectCast(f.Controls.Find(name, True)(0), T)
    End Function

    ' A server on 127.0.0.1 for one client: it sends the greeting, then answers each line it reads;
    ' with greeting Nothing it accepts and stays silent.
    Private Shared Function Serve(ByVal greeting As String, ByVal answer As String) As TcpListener
        Dim l As New TcpListener(IPAddress.Loopback, 0)
        l.Start()
        Task.Run(Sub()
                     Using c As TcpClient = l.AcceptTcpClient(), s As NetworkStream = c.GetStream()
                         Dim r As New StreamReader(s)
                         If greeting Is Nothing Then
                             Threading.Thread.Sleep(5000)
                             Return
                         End If
                         Dim w As New StreamWriter(s) With {.AutoFlush = True, .NewLine = vbCrLf}
                         w.WriteLine(greeting)
                         While r.ReadLine() IsNot Nothing
                             w.WriteLine(answer)
                         End While
                     End Using
                 End Sub)
        Return l
    End Function

    ' Runs the probe as the editor's RunTest does (verbose, log handler) and gives its result; a
    ' probe that does not end within 20 s fails the test.
    Private Shared Function RunProbe(ByVal q As IServerQuery, ByVal log As List(Of String)) As Boolean
        q.Verbose = True
        AddHandler q.Log, Sub(sender As Object, e As Aj_1618) log.Add(e.Msg)
        Dim t As Task(Of Boolean) = Task.Run(Function() q.Execute())
        Assert.True(t.Wait(20000), "the probe did not end")
        Return t.Result
    End Function

    ' Test now in the editor: server and protocol on the General tab, then the Test button. Returns
    ' the list of the message window the editor opened.
    Private Shared Function TestNow(ByVal server As String, ByVal protocol As String) As ListBox
        Dim f As New Aj_2544(Nothing, Nothing, Nothing, 0)
        Ctl(Of ComboBox)(f, "cmbServer").Text = server
        Dim p As ComboBox = Ctl(Of ComboBox)(f, "cmbProtocol")
        p.Items.Add(protocol)
        p.SelectedIndex = 0
        Ctl(Of NumericUpDown)(f, "numTimeOut").Value = 2000
        Run(f, "cmdTest_Click", f, EventArgs.Empty)
        Return DirectCast(Member(f, "mBox"), ListBox)
    End Function

    <Fact>
    Public Sub TestNow_PingOfAnsweringHost_ReportsSuccess_AndTheWindowClosesOnClick()
        Dim lb As ListBox = TestNow("127.0.0.1", "Ping")
        Assert.Equal("TEST SUCCESSFUL", lb.Items(lb.Items.Count - 1))
        Dim w As Form = lb.FindForm()
        Assert.IsType(Of Aj_1987)(w)
        ' a click on the list goes to the window's done check, which closes it once the run is over
        Run(w, "ChkifDone")
        Assert.True(w.IsDisposed)
    End Sub

    <Fact>
    Public Sub TestNow_PingOfUnknownHost_ReportsFailure()
        Dim lb As ListBox = TestNow("no-such-host.invalid", "Ping")
        Assert.Equal("TEST FAILED", lb.Items(lb.Items.Count - 1))
        lb.FindForm().Close()
    End Sub

    <Fact>
    Public Sub Pop3Probe_ServerThatAnswers_Passes()
        Dim l As TcpListener = Serve("+OK POP3 ready", "+OK")
        Dim q As New Aj_2229(0) With {.Server = "127.0.0.1", .Port = CType(l.LocalEndpoint, IPEndPoint).Port, .MaxWaitTime = 2000, .LogonID = "u", .Password = "p"}
        Dim log As New List(Of String)
        Assert.True(RunProbe(q, log))
        Assert.Equal("P"c, q.Status)
        ' the password is masked in the log
        Assert.DoesNotContain(log, Function(m) m.Contains("PASS p"))
        l.Stop()
    End Sub

    <Fact>
    Public Sub Pop3Probe_ServerThatRefusesOrDoesNotAnswer_Fails()
        Dim l As TcpListener = Serve("-ERR go away", "-ERR")
        Dim q As New Aj_2229(0) With {.Server = "127.0.0.1", .Port = CType(l.LocalEndpoint, IPEndPoint).Port, .MaxWaitTime = 2000, .LogonID = "u", .Password = "p"}
        Assert.False(RunProbe(q, New List(Of String)))
        Assert.Contains("Invalid Banner Response", q.LogMsgs.Cast(Of String))
        l.Stop()

        l = Serve(Nothing, Nothing)
        q = New Aj_2229(0) With {.Server = "127.0.0.1", .Port = CType(l.LocalEndpoint, IPEndPoint).Port, .MaxWaitTime = 500, .LogonID = "u", .Password = "p"}
        Assert.False(RunProbe(q, New List(Of String)))
        Assert.Equal("F"c, q.Status)
        l.Stop()
    End Sub

    <Fact>
    Public Sub SmtpProbe_ServerThatAnswers_PassesWithoutHangingOnItsLineBreaks()
        NewDb()
        Dim l As TcpListener = Serve("220 mail ready", "250 ok")
        Dim q As New Aj_3086(0) With {.Server = "127.0.0.1", .Port = CType(l.LocalEndpoint, IPEndPoint).Port, .MaxWaitTime = 2000, .Password = "", .ToAddress = "", .MsgText = ""}
        Assert.True(RunProbe(q, New List(Of String)))
        l.Stop()
    End Sub

    <Fact>
    Public Sub FtpProbe_EmptyProxyScript_FailsBeforeConnecting()
        Dim q As New Aj_1319(0)
        SetMember(q, "p", New Aj_378 With {.Script = Path.GetTempFileName()})
        Assert.False(Run(q, "TestThruProxy"))
        Assert.Equal("F"c, q.Status)
    End Sub

    <Fact>
    Public Sub NotifyTab_MovesAContactOverWithItsBlankChannelsGreyed_AndBack()
        Dim f As New Aj_2544(Nothing, Nothing, Nothing, 0)
        Dim contacts As ListView = Ctl(Of ListView)(f, "lvContacts"), notify As ListView = Ctl(Of ListView)(f, "lvNotify")
        ' Mono's ListView reports no selection before its window exists.
        Dim h As IntPtr = contacts.Handle : h = notify.Handle
        contacts.Items.Add(New ListViewItem({"Ann", "555-1234", "", "", "", "", "", "", "", "7"})).Selected = True
        Run(f, "cmdAdd_Click", f, EventArgs.Empty)
        Assert.Equal(1, notify.Items.Count)
        Assert.Empty(contacts.Items)
        Dim row As ListViewItem = notify.Items(0)
        Assert.Equal("7", row.Tag)
        Assert.NotEqual(Drawing.Color.LightGray, row.SubItems(1).ForeColor)
        Assert.Equal(Drawing.Color.LightGray, row.SubItems(2).ForeColor)
        row.Selected = True
        Run(f, "cmdRemove_Click", f, EventArgs.Empty)
        Assert.Empty(notify.Items)
        Assert.Equal({"Ann", "", "", "", "", "", "", "", "", "7"}, contacts.Items(0).SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(c) c.Text).ToArray)
    End Sub

    <Fact>
    Public Sub ScheduleTab_ListsSchedulesByName_AndSavesTheChosenOnesID()
        Dim db As String = NewDb()
        Exec(db, "INSERT INTO Schedules (SchedName) VALUES ('Weekly'); INSERT INTO Schedules (SchedName) VALUES ('Daily')")
        Dim f As New Aj_2544(Nothing, Nothing, Nothing, 0)
        Run(f, "LoadSchedules")
        Assert.Equal({"Daily", "Weekly"}, Ctl(Of ComboBox)(f, "cmbSchedule").Items.Cast(Of Object).Select(Function(o) o.ToString).ToArray)
        Assert.Equal(1, Run(f, "GetScheduleID", "Weekly"))
        ' no schedule chosen, or one that is gone, is stored as 0
        Assert.Equal(0, Run(f, "GetScheduleID", " "))
        Assert.Equal(0, Run(f, "GetScheduleID", "Monthly"))
        Assert.Equal("Daily", Run(f, "GetScheduleName", 2))
    End Sub

End Class
