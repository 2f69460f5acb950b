Imports System.Linq
Imports System.Reflection
Imports System.Windows.Forms
Imports Xunit
Imports quadeTro

''' <summary>
''' The settings dialog (time servers, proxy rules), the schedule builder and the holiday
''' calendar, and the schedule/holiday rows that TrayScout's monitoring cycle reads.
''' </summary>
Public Class QuadetroSettingsTests

    ' The main window the forms report to (Prologue, status bar), as Aj_1921 holds it once the console runs.
    Private Shared Function Show(Of T As Form)(ByVal f As T) As T
        Dim m As Type = Q.GetType("quadeTro.Aj_1921")
        If Member(m, "obnetoMainref") Is Nothing Then
            Dim main As New Aj_1620
            CType(Member(main, "StatusBar1"), StatusBar).Panels.Add("")   ' as the main window's Load adds it
            SetMember(m, "obnetoMainref", main)
        End If
        If Member(m, "tt") Is Nothing Then
            Using New Answers("OK")                    ' the tool tips' table is read through the hidden SQL
                SetMember(m, "tt", New Aj_706)
            End Using
        End If
        f.Show()
        Return f
    End Function

    ' Presses the grid cells of one weekday (1 = Sunday) from slot a to slot b as the user does:
    ' a left press on each corner, then a right press to end marking.
    Private Shared Sub MarkCells(ByVal f As ScheduleBuilder, ByVal day As Integer, ByVal a As Integer, ByVal b As Integer)
        Dim cells As Label(,) = Member(f, "txtarray")
        Run(f, "tmIdx_MouseDown", cells(day, a), New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
        Run(f, "tmIdx_MouseDown", cells(day, b), New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
        Run(f, "tmIdx_MouseDown", cells(day, b), New MouseEventArgs(MouseButtons.Right, 1, 0, 0, 0))
    End Sub

    Private Shared Function SaveSchedule(ByVal f As ScheduleBuilder, ByVal name As String) As Boolean
        CType(Member(f, "cmbSchedName"), ComboBox).Text = name
        CType(Member(f, "txtSchedDesc"), TextBox).Text = "Office hours"
        Return Run(f, "UpdateSched")
    End Function

    ' TrayScout's next run for a test on this schedule, computed by its worker from the database.
    Private Shared Function TrayScoutNextRun(ByVal db As String, ByVal schedule As Long, ByVal now As Date) As Date
        Dim ts As Assembly = GetType(TrayScout.TestWorker).Assembly
        Dim settings As New TrayScout.AppGlobals
        SetMember(settings, "mdbLocation", db)
        SetMember(settings, "mMinInterval", 1)
        SetMember(ts.GetType("TrayScout.RegTools"), "g", settings)
        Dim task As New TrayScout.TestTask With {.Schedule = schedule, .tInterval = 5}
        Return Run(New TrayScout.TestWorker(1), "GetNextExecDate", task, now)
    End Function

    <Fact>
    Public Sub ScheduleBuiltOnTheGrid_IsTheTimeMapTrayScoutRunsBy_SkippingHolidays()
        Dim db As String = NewDb()
        ' TrayScout runs schedule 1 and below by the interval alone: the built one comes after it.
        Exec(db, "INSERT INTO Schedules (SchedName, Description, ReadOnly, Holiday, IdxMap) VALUES ('Always', '', 1, 0, '')")
        Dim sunday As New Date(2030, 6, 2, 8, 0, 0)   ' a Sunday
        Using f As ScheduleBuilder = Show(New ScheduleBuilder)
            MarkCells(f, 2, 37, 40)                    ' Monday 09:00 - 10:00
            Assert.Equal("Mon 09:00A.M. - 10:00A.M.", CType(Member(f, "ListBox1"), ListBox).Items(0))
            Assert.True(SaveSchedule(f, "Office"))
        End Using
        Dim pk As Long = Exec(db, "SELECT SchedulesPK FROM Schedules WHERE SchedName = 'Office' AND Holiday")
        Dim map As String = Exec(db, "SELECT IdxMap FROM Schedules WHERE SchedulesPK = " & pk)
        Assert.Equal(New String("N"c, 132) & "YYYY" & New String("N"c, 536), map)

        Assert.Equal(New Date(2030, 6, 3, 9, 0, 0), TrayScoutNextRun(db, pk, sunday))
        Exec(db, "INSERT INTO tblHoliday (Holiday) VALUES ('" & New Date(2030, 6, 3).ToShortDateString & "')")
        Assert.Equal(New Date(2030, 6, 10, 9, 0, 0), TrayScoutNextRun(db, pk, sunday))
    End Sub

    <Fact>
    Public Sub SavedSchedule_ReopensOnItsMap_AndApplyUpdatesTheSameRow()
        Dim db As String = NewDb()
        Using f As ScheduleBuilder = Show(New ScheduleBuilder)
            MarkCells(f, 2, 37, 40)
            Assert.True(SaveSchedule(f, "Office"))
        End Using
        Using f As ScheduleBuilder = Show(New ScheduleBuilder)
            Dim names As ComboBox = Member(f, "cmbSchedName")
            names.SelectedIndex = names.FindStringExact("Office")
            Assert.Equal("Mon 09:00A.M. - 10:00A.M.", CType(Member(f, "ListBox1"), ListBox).Items(0))
            MarkCells(f, 7, 96, 96)                    ' add Saturday 23:45 - 24:00
            Using a As New Answers("Cancel")           ' the marked cell is an unsaved change
                Assert.True(Run(f, "CancelClose"))
                Assert.Equal({"Save data?"}, a.Shown)
            End Using
            Assert.True(Run(f, "UpdateSched"))
        End Using
        Assert.Equal(1L, Exec(db, "SELECT COUNT(*) FROM Schedules"))
        Assert.EndsWith("YYYYNNNN", Left(CStr(Exec(db, "SELECT IdxMap FROM Schedules")), 140))
        Assert.EndsWith("NY", CStr(Exec(db, "SELECT IdxMap FROM Schedules")))
    End Sub

    <Fact>
    Public Sub ScheduleNames_PlaceholderRefused_TakenNameOverwrittenOnlyWhenConfirmed()
        Dim db As String = NewDb()
        Using f As ScheduleBuilder = Show(New ScheduleBuilder)
            ' saved elsewhere after this builder listed the names
            Exec(db, "INSERT INTO Schedules (SchedName, Description, ReadOnly, Holiday, IdxMap) VALUES ('Office', '', 0, 0, '')")
            MarkCells(f, 3, 1, 4)
            Using a As New Answers("OK", "Cancel", "OK")
                Assert.False(SaveSchedule(f, "<NEW>"))
                Assert.False(SaveSchedule(f, "Office"))
                Assert.Equal(0, Member(f, "rID"))
                Assert.Equal("", Exec(db, "SELECT IdxMap FROM Schedules"))
                Assert.True(SaveSchedule(f, "Office"))
                Assert.Equal({"Schedule name can not be empty.", "Schedule name already exists." & vbCrLf & "Overwrite?",
                              "Schedule name already exists." & vbCrLf & "Overwrite?"}, a.Shown)
            End Using
        End Using
        Assert.Equal(1L, Exec(db, "SELECT COUNT(*) FROM Schedules"))
        Assert.StartsWith(New String("N"c, 192) & "YYYYN", CStr(Exec(db, "SELECT IdxMap FROM Schedules")))
    End Sub

    <Fact>
    Public Sub DeletingASchedule_RemovesItsRow_AndDetachesItsReports()
        Dim db As String = NewDb()
        Using f As ScheduleBuilder = Show(New ScheduleBuilder)
            MarkCells(f, 2, 37, 40)
            Assert.True(SaveSchedule(f, "Office"))
            Dim pk As Long = Exec(db, "SELECT SchedulesPK FROM Schedules")
            Exec(db, "INSERT INTO Reports (rName, rSchedID, rFlags) VALUES ('Weekly', " & pk & ", 1)")
            Using a As New Answers("OK")
                Run(f, "CmdDel_Click", f, EventArgs.Empty)
                Assert.StartsWith("This schedule is used in 1 reports.", a.Shown.Single())
            End Using
            Assert.Equal(0, CType(Member(f, "cmbSchedName"), ComboBox).Items.Count)
        End Using
        Assert.Equal(0L, Exec(db, "SELECT COUNT(*) FROM Schedules"))
        Assert.Equal(0L, Exec(db, "SELECT rFlags FROM Reports"))
    End Sub

    <Fact>
    Public Sub HolidayCalendar_TogglesDates_InTextOrder_AndSaveRewritesTheTable()
        Dim db As String = NewDb()
        Exec(db, "INSERT INTO tblHoliday (Holiday) VALUES ('2020-01-01')")
        Dim culture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("en-GB")   ' day-first dates
        Try
            Using f As Holiday = Show(New Holiday)
                Dim cal As MonthCalendar = Member(f, "calHoliday")
                Dim list As ListBox = Member(f, "lstHoliday")
                For Each d As Date In {#1/5/2031#, #12/25/2030#, #1/1/2020#, #7/4/2030#, #7/4/2030#}
                    Run(f, "calHoliday_DateSelected", cal, New DateRangeEventArgs(d, d))
                Next
                Assert.Equal({"01/05/2031", "12/25/2030"}, list.Items.Cast(Of String)())
                Assert.Equal(2, cal.BoldedDates.Count(Function(d) d <> Date.MinValue))
                Assert.True(Run(f, "SaveDates"))
                ' An insert that fails partway through the save leaves the stored holidays as they were.
                list.Items.Add("00/00/2030")   ' sorts first, and is no date
                Using a As New Answers("OK")
                    Assert.False(Run(f, "SaveDates"))
                End Using
            End Using
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = culture
        End Try
        Assert.Equal(2L, Exec(db, "SELECT COUNT(*) FROM tblHoliday"))
    End Sub

    <Fact>
    Public Sub TimeServerDetails_OpenForTheConfiguredServers_AndReportOthers()
        NewDb()
        Dim g As Object = Member(Q.GetType("quadeTro.RegTools"), "g")   ' the Config row's servers, as g holds them
        SetMember(g, "mTimeServer1", "time-a.example")
        SetMember(g, "mTimeServer2", "time-b.example")
        Using f As New Options, a As New Answers("", "OK")
            Assert.True(Run(f, "ShowTimeDetails", "TIME-B.example"))
            Assert.False(Run(f, "ShowTimeDetails", "time-c.example"))
            Assert.Equal({"time-b.example", "Unable to find details for time server time-c.example"}, a.Shown)
        End Using
    End Sub

    <Fact>
    Public Sub ProxyRules_NameAndPortChecked_OnTheProxyTab()
        NewDb()
        Using f As New Options, a As New Answers("OK", "OK")
            Dim name As ComboBox = Member(f, "cmbProxyName")
            Dim port As TextBox = Member(f, "txtProxyPort")
            name.Text = "Office proxy" : port.Text = "8080"
            Assert.True(Run(f, "ValidateProxyData"))
            port.Text = "70000"
            Assert.False(Run(f, "ValidateProxyData"))
            Assert.Equal(1, CType(Member(f, "TabControl1"), TabControl).SelectedIndex)
            name.Text = " None "
            Assert.False(Run(f, "ValidateProxyData"))
            Assert.Equal({"Proxy port must be a number from 0 to 32767.",
                          "Sorry, you can't define another proxy titled this!" & vbCrLf & "Try something else."}, a.Shown)
        End Using
    End Sub

End Class
