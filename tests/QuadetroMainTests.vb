Imports System.Collections.Generic
Imports System.Linq
Imports System.Net
Imports System.Net.Sockets
Imports System.Windows.Forms
Imports Xunit
Imports quadeTro

''' <summary>
''' quadeTro's main window (log list, monitor status light, log delete) and the
''' registration dialog with its order paths (e-mail, card, printed form) and progress window.
''' The start itself stops before these (the settings read needs the hidden path separators), so
''' each test sets up RegTools.g over a fresh database and starts at the window's own code.
''' </summary>
Public Class QuadetroMainTests

    ' The main window as its Load leaves it for the code tested here: the log list alias, the
    ' message panel, the status icons from the "quadeTro" resources, and the shared references
    ' other forms use.
    Private Shared Function MainWindow() As Aj_1620
        Dim w As New Aj_1620
        SetMember(w, "lLog", Member(w, "ListViewLog"))
        CType(Member(w, "StatusBar1"), StatusBar).Panels.Add(New StatusBarPanel)
        Dim m As Type = Q.GetType("quadeTro.Aj_1921")
        Dim rm As New Resources.ResourceManager("quadeTro", Q)
        SetMember(m, "icoGreen", rm.GetObject("Icon2"))
        SetMember(m, "icoYellow", rm.GetObject("Icon1"))
        SetMember(m, "icoRed", rm.GetObject("Icon3"))
        SetMember(m, "icoMaroon", rm.GetObject("Icon4"))
        SetMember(m, "obnetoMainref", w)
        ' The tooltip texts come from hidden SQL: their loader reports that and goes on without them.
        Using New Answers()
            If Member(m, "tt") Is Nothing Then SetMember(m, "tt", New Aj_706)
        End Using
        Return w
    End Function

    <Fact>
    Public Sub LogListShowsTheJoinedRowsNewestFirstThenOnlyNewOnes()
        Dim db As String = NewDb()
        Exec(db, "INSERT INTO Resource (ResID, Name) VALUES (7, 'mail.local')")
        Exec(db, "INSERT INTO Log (LogID, ResID, dtAdded, cType, CheckName, CheckResult) VALUES " & _
             "(1, 7, '2024-01-01 10:00:00', 'P', 'smtp check', 'ok'), (2, 7, '2024-01-01 10:05:00', 'F', 'smtp check', 'refused'), " & _
             "(3, 99, '2024-01-01 10:06:00', 'F', 'no server', 'x')")
        Dim w As Aj_1620 = MainWindow()
        Dim l As ListView = Member(w, "ListViewLog")

        w.LoadLog(True)
        ' The row whose server is gone is left out by the join; the newest row is on top, a fail red.
        Assert.Equal(2, l.Items.Count)
        Assert.Equal(2L, CLng(l.Items(0).Tag))
        Assert.Equal({"7", "mail.local", "smtp check", "F", "refused"}, {l.Items(0).SubItems(1).Text, l.Items(0).SubItems(2).Text, l.Items(0).SubItems(3).Text, l.Items(0).SubItems(4).Text, l.Items(0).SubItems(5).Text})
        Assert.Equal(Drawing.Color.Red, l.Items(0).ForeColor)
        Assert.Equal(Drawing.Color.Green, l.Items(1).ForeColor)

        ' A timer tick reads only the rows above the last one read.
        Exec(db, "INSERT INTO Log (LogID, ResID, dtAdded, cType, CheckName, CheckResult) VALUES (4, 7, '2024-01-01 10:10:00', 'P', 'smtp check', 'ok')")
        w.LoadLog()
        Assert.Equal(3, l.Items.Count)
        Assert.Equal(4L, CLng(l.Items(0).Tag))

        ' Rows whose dates run against their LogIDs: the tick after them adds none of them again.
        Exec(db, "INSERT INTO Log (LogID, ResID, dtAdded, cType, CheckName, CheckResult) VALUES (5, 7, '2024-01-01 10:20:00', 'P', 'smtp check', 'ok'), (6, 7, '2024-01-01 10:15:00', 'P', 'smtp check', 'ok')")
        w.LoadLog()
        w.LoadLog()
        Assert.Equal(5, l.Items.Count)
    End Sub

    <Fact>
    Public Sub DeletingALogEntryAsksFirstThenRemovesItsRow()
        Dim db As String = NewDb()
        Exec(db, "INSERT INTO Resource (ResID, Name) VALUES (7, 'mail.local')")
        Exec(db, "INSERT INTO Log (LogID, ResID, dtAdded, cType, CheckName, CheckResult) VALUES (1, 7, '2024-01-01 10:00:00', 'P', 'c', 'ok'), (2, 7, '2024-01-01 10:05:00', 'P', 'c', 'ok')")
        Dim w As Aj_1620 = MainWindow()
        Dim l As ListView = Member(w, "ListViewLog")
        Dim host As New Form
        host.Controls.Add(l)
        host.Show()
        w.LoadLog(True)
        l.Items(0).Selected = True

        Using a As New Answers("Cancel", "OK")
            Run(w, "mnuLogPopup_Delete_Click", Nothing, EventArgs.Empty)
            Assert.Equal(2L, CLng(Exec(db, "SELECT count(*) FROM Log")))
            Run(w, "mnuLogPopup_Delete_Click", Nothing, EventArgs.Empty)
            Assert.Equal(2, a.Shown.Count)
        End Using
        Assert.Equal(1L, CLng(Exec(db, "SELECT LogID FROM Log")))
        Assert.Equal(1, l.Items.Count)
        host.Dispose()
    End Sub

    <Fact>
    Public Sub StatusLightFollowsTheNewestActiveStatusRow()
        Dim db As String = NewDb()
        Dim w As Aj_1620 = MainWindow()
        Dim m As Type = Q.GetType("quadeTro.Aj_1921")
        Dim p As New StatusBarPanel

        ' No row yet (the monitor never ran): unknown, and the start goes on.
        Run(w, "SetMonitorStatus", p)
        Assert.Same(Member(m, "icoMaroon"), p.Icon)

        Exec(db, "INSERT INTO Status (StatusCode, EqLogCode, CreatedAt, Active) VALUES ('R', '', '2024-05-01 08:00:00', 1), ('H', '', '2024-05-01 09:00:00', 0)")
        Run(w, "SetMonitorStatus", p)
        Assert.Same(Member(m, "icoGreen"), p.Icon)
        ' The same running row seen again: the monitor has stopped writing.
        Run(w, "SetMonitorStatus", p)
        Assert.Same(Member(m, "icoRed"), p.Icon)

        Exec(db, "INSERT INTO Status (StatusCode, EqLogCode, CreatedAt, Active) VALUES ('H', '', '2024-05-01 10:00:00', 1)")
        Run(w, "SetMonitorStatus", p)
        Assert.Same(Member(m, "icoYellow"), p.Icon)
    End Sub

    <Fact>
    Public Sub AMadeUpVersionKeyIsNeitherALicenceNorATrial()
        NewDb()
        Dim r As Type = Q.GetType("quadeTro.RegTools")
        Assert.False(CBool(r.GetMethod("IsVersionValid").Invoke(Nothing, {"ABCDEFGHIJ"})))
        Assert.True(CBool(Member(r, "bTrialVersion")))
    End Sub

    <Fact>
    Public Sub RegistrationShowsTheStoredOwnerAndRefusesAMadeUpKey()
        Dim db As String = NewDb(owner:=True)
        MainWindow()
        SetMember(Q.GetType("quadeTro.RegTools"), "bFirstTimeIn", False)
        Dim f As New Aj_2238
        f.Show()
        Assert.Equal({"Ann Smith", "Smith Ltd", "1 Main St", "Lansing", "MI", "48901", "ann@example.test", "CPU-1"}, _
            {"txtName", "txtCompany", "txtAddr1", "txtCity", "txtState", "txtZip", "txtemail", "lblKey"}.Select(Function(n) CType(Member(f, n), Control).Text).ToArray())

        CType(Member(f, "txtReg"), TextBox).Text = "1234-5678-9012-3456"
        Using a As New Answers()
            CType(Member(f, "cmdSave"), Button).PerformClick()
            Assert.Equal(1, a.Shown.Count)
        End Using
        ' Refused: the dialog stays open and nothing reaches the record.
        Assert.True(f.Visible)
        Assert.Equal(1, CInt(Member(f, "ErrorCount")))
        Assert.Equal(0L, CLng(Exec(db, "SELECT count(*) FROM registration WHERE scoutRegSerial IS NOT NULL OR scoutDBVersionID IS NOT NULL")))
        f.Dispose()
    End Sub

    <Fact>
    Public Sub OrderByMailNeedsAServerAndStopsWhenTheCardIsCancelled()
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Dim db As String = NewDb(CType(listener.LocalEndpoint, IPEndPoint).Port, owner:=True)
        MainWindow()
        SetMember(Q.GetType("quadeTro.RegTools"), "bFirstTimeIn", False)
        Dim f As New Aj_2238
        f.Show()

        ' Confirm the order, then cancel the card dialog: no mail, and the record is not marked.
        Using a As New Answers("OK", "Cancel")
            CType(Member(f, "cmdemail"), Button).PerformClick()
            Assert.Equal(2, a.Shown.Count)
            Assert.Equal("cc", a.Shown(1))
        End Using
        Assert.True(CBool(Member(f, "ccCancel")))
        Assert.False(listener.Pending())

        ' Without the user's address there is only the message.
        CType(Member(f, "txtemail"), TextBox).Text = ""
        Using a As New Answers()
            CType(Member(f, "cmdemail"), Button).PerformClick()
            Assert.Equal(1, a.Shown.Count)
        End Using
        listener.Stop()
        f.Dispose()
    End Sub

    <Fact>
    Public Sub OrderMailGoesToTheMailServerOfTheSettings()
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        NewDb(CType(listener.LocalEndpoint, IPEndPoint).Port, owner:=True)
        Dim greeted As Boolean = False
        Dim server As New Threading.Thread(Sub()
                                               Using c As TcpClient = listener.AcceptTcpClient()
                                                   Dim hello As Byte() = Text.Encoding.ASCII.GetBytes("220 mail.test ESMTP" & vbCrLf)
                                                   c.GetStream().Write(hello, 0, hello.Length)
                                                   greeted = True
                                                   Threading.Thread.Sleep(500)
                                               End Using
                                           End Sub)
        server.Start()
        Dim f As New Aj_2238
        Dim fp As New Aj_2234
        fp.SetRange(100)
        SetMember(f, "fp", fp)
        ' The greeting's expected code is a hidden string, so the code gives up after the greeting.
        Assert.False(CBool(Run(f, "SendMsg", "order")))
        server.Join(5000)
        Assert.True(greeted)
        listener.Stop()
    End Sub

    <Fact>
    Public Sub CardDialogRefusesAMissingPhoneAndAnExpiredCard()
        NewDb()
        MainWindow()
        Dim parent As New Aj_2238
        Dim c As New cc With {.cName = "Ann Smith", .cSt = "MI", .objParent = parent}
        c.Show()
        Assert.Equal("Ann Smith", CType(Member(c, "txtName"), TextBox).Text)
        CType(Member(c, "txtcc"), TextBox).Text = "4111 1111 1111 1111"
        Dim shown As List(Of String)
        Using a As New Answers()
            CType(Member(c, "cmdOK"), Button).PerformClick()
            CType(Member(c, "txtPhone"), TextBox).Text = "555-0100"
            CType(Member(c, "cmdOK"), Button).PerformClick()
            shown = a.Shown
        End Using
        ' Its expiry years end at 08, so every card is out of date now.
        Assert.Equal({"Enter phone.", "Card expired."}, shown.ToArray())
        Assert.True(parent.ccCancel)
        Assert.True(c.Visible)
        c.Dispose()
    End Sub

    <Fact>
    Public Sub OrderFormPrintsTheEnteredDetails()
        NewDb(owner:=True)
        MainWindow()
        SetMember(Q.GetType("quadeTro.RegTools"), "bFirstTimeIn", False)
        Dim f As New Aj_2238
        f.Show()
        ' A page image stands in for the printer, which Mono offers only through CUPS.
        Using page As New Drawing.Bitmap(850, 1100), gr As Drawing.Graphics = Drawing.Graphics.FromImage(page)
            gr.Clear(Drawing.Color.White)
            Dim margins As New Drawing.Rectangle(100, 100, 650, 900)
            Dim e As New Drawing.Printing.PrintPageEventArgs(gr, margins, New Drawing.Rectangle(0, 0, 850, 1100), Nothing)
            Run(f, "PrintPage", Nothing, e)
            Assert.False(e.HasMorePages)
            ' The owner's name is drawn on line 4 at column 200 of the form.
            Dim lineHeight As Single = New Drawing.Font(CStr(Nothing), 10).GetHeight(gr)
            Dim y As Integer = CInt(100 + 4 * lineHeight)
            Dim ink As Boolean = False
            For x As Integer = 300 To 360
                For dy As Integer = 0 To CInt(lineHeight)
                    If page.GetPixel(x, y + dy).R < 128 Then ink = True
                Next
            Next
            Assert.True(ink)
        End Using
        f.Dispose()
    End Sub

    <Fact>
    Public Sub ProgressWindowStaysOpenUntilItsOwnerAllowsClosing()
        Dim p As New Aj_2234
        p.SetRange(120)
        p.Show()
        p.IncPBar(30)
        Assert.Equal("25%", CType(Member(p, "Label1"), Label).Text)
        p.IncPBar(200)
        Assert.Equal("100%", CType(Member(p, "Label1"), Label).Text)
        p.Close()
        Assert.True(p.Visible)
        p.pCloseOK = True
        p.Close()
        Assert.True(p.IsDisposed)
    End Sub

End Class
