Imports System.IO
Imports System.Data
Imports System.Linq
Imports System.Windows.Forms
Imports Mono.Data.Sqlite
Imports quadeTro

''' <summary>
''' quadeTro's reports, report list and menu, archive and execution-log jobs, each on a fresh
''' SQLite database made from db/schema.sql and found by the program through RegTools.g. The forms'
''' Load handlers start with the licence checks (Aj_1921.Prologue), so the tests call the steps
''' that follow them.
''' </summary>
Public Class QuadetroReportsTests
    Implements IDisposable

    Private ReadOnly work As String = Path.Combine(Path.GetTempPath(), "qrep-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly db As String = Path.Combine(work, "quadeTro.mdb")
    Private Shared ReadOnly RegToolsModule As Type = Q.GetType("quadeTro.RegTools")

    Public Sub New()
        Directory.CreateDirectory(work)
        CreateDb(db)
        ' RegTools.g as Aj_1921.Main makes it; its registry and path steps read the (empty) string
        ' table, so the database location and the program folder are set on the settings object.
        SetMember(UseDb(db), "mAppPath", Path.GetDirectoryName(Q.Location))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        SqliteConnection.ClearAllPools()
        Directory.Delete(work, True)
    End Sub

    ' ---------- helpers ----------

    Private Sub AddLog(ByVal resID As Integer, ByVal added As Date, ByVal kind As String, ByVal check As String, ByVal result As String)
        Exec(db, "INSERT INTO Log (ResID, dtAdded, cType, CheckName, CheckResult) VALUES (?, ?, ?, ?, ?)", resID, added, kind, check, result)
    End Sub

    ''' <summary>Runs the builder; past the written file, its image copy splits the output path with
    ''' separators from the empty string table and throws, which the report file does not depend on.</summary>
    Private Function Build(ByVal template As String, ByVal query As String) As ReportBuilder
        Dim rb As New ReportBuilder With {.RptName = "Checks", .RptTitle = "Check history", .RptDateRange = "N/A", _
            .RptTemplate = template, .RptSQL = query, .RptPath = Path.Combine(work, "out.rpt")}
        Dim ex = Record.Exception(Sub() rb.Run())
        If ex IsNot Nothing Then Assert.IsType(Of ArgumentNullException)(ex)
        Return rb
    End Function

    Private Function OwnTemplate(ByVal text As String) As String
        ' A template of the test's own, in a program folder of its own.
        Directory.CreateDirectory(Path.Combine(work, "Reports_TMP"))
        File.WriteAllText(Path.Combine(work, "Reports_TMP", "t.rpt_tmp"), text)
        SetMember(Member(Nothing, "g", RegToolsModule), "mAppPath", work)
        Return "t.rpt_tmp"
    End Function

    ' ---------- Build a report (ReportBuilder, the Aj_2792 of the report dialogs) ----------

    <Fact>
    Public Sub Report_FromShippedTemplate_RepeatsOneSegmentPerRow()
        AddLog(1, #1/2/2024 10:00:00 AM#, "P", "Web check", "200 OK")
        AddLog(1, #1/3/2024 11:00:00 AM#, "F", "Mail check", "timeout")
        Dim rb = Build("Log.rpt_tmp", "SELECT * FROM [Log] ORDER BY LogID")

        Assert.Equal(0, rb.RptStatus)
        Dim text = File.ReadAllText(rb.RptFileName)
        Assert.Contains("<h1>Check history</h1>", text)
        Assert.Contains("<p>N/A</p>", text)
        Assert.Contains("<td>Web check</td><td>P</td><td>200 OK</td>", text)
        Assert.Contains("<td>Mail check</td><td>F</td><td>timeout</td>", text)
        Assert.True(text.IndexOf("Web check") < text.IndexOf("Mail check"))
        Assert.DoesNotContain("!!", text)
        Assert.DoesNotContain("REPEATRECORD", text)
        Assert.EndsWith("</html>", text.TrimEnd())
    End Sub

    <Fact>
    Public Sub Report_WithoutRepeatBlock_IsFilledFromTheFirstRow()
        AddLog(4, Now, "P", "first", "a")
        AddLog(4, Now, "P", "second", "b")
        Dim rb = Build(OwnTemplate("Check: !!checkname!! (!!Title!!)"), "SELECT * FROM [Log] ORDER BY LogID")

        Assert.Equal("Check: first (Check history)", File.ReadAllText(rb.RptFileName))

        rb = Build(OwnTemplate("No markers"), "SELECT * FROM [Log] ORDER BY LogID")
        Assert.Equal("No markers", File.ReadAllText(rb.RptFileName))
    End Sub

    <Fact>
    Public Sub Report_MarkerThatIsNoColumnNorKeyword_StopsTheBuild()
        AddLog(1, Now, "P", "x", "y")
        Dim rb = Build(OwnTemplate("[REPEATRECORD]!!CHECKNAME!! !!NOSUCH!![ENDREPEATRECORD]"), "SELECT * FROM [Log]")

        Assert.Equal(1, rb.RptStatus)
        Assert.Contains("NOSUCH", rb.RptMessage)
        Assert.False(File.Exists(Path.Combine(work, "out.rpt")))
    End Sub

    <Fact>
    Public Sub Report_MissingTemplateOrBadQuery_SetsTheirStatus()
        Dim rb = Build("none.rpt_tmp", "SELECT * FROM [Log]")
        Assert.Equal(1, rb.RptStatus)
        Assert.Contains("none.rpt_tmp", rb.RptMessage)

        rb = Build("Log.rpt_tmp", "SELECT * FROM NoTable")
        Assert.Equal(2, rb.RptStatus)
        Assert.False(File.Exists(Path.Combine(work, "out.rpt")))
    End Sub

    ' ---------- Reports menu (Aj_1620.BuildReportItems, called by Aj_2871 as Aj_1902) ----------

    <Fact>
    Public Sub ReportsMenu_ListsTheReportsSavedToBePlacedOnIt()
        Exec(db, "INSERT INTO Reports (rptDispName, rptPlaceOnMenu) VALUES ('Weekly', 1), ('Hidden', 0)")
        Using main As New Aj_1620
            main.BuildReportItems()
            Dim texts = (From m As MenuItem In CType(Member(main, "mnuReports"), MenuItem).MenuItems Select m.Text).ToList()
            Assert.Contains("Weekly", texts)
            Assert.DoesNotContain("Hidden", texts)
        End Using
    End Sub

    ' ---------- Reports list (aj_2438) ----------

    <Fact>
    Public Sub ReportList_LoadsCopiesAndRenames()
        Exec(db, "INSERT INTO Reports (rName, rTitleText, rDesc) VALUES ('Daily', 'Daily checks', 'd')")
        Using lst As New Aj_2438
            Run(lst, "LoadReports")
            Dim lv = CType(Member(lst, "lvReports"), ListView)
            Assert.Equal(1, lv.Items.Count)
            Dim id = CInt(lv.Items(0).Tag)

            Assert.True(CBool(Run(lst, "CloneRpt", id)))
            Assert.True(CBool(Run(lst, "CloneRpt", id)))
            Assert.Equal(1L, Exec(db, "SELECT count(*) FROM Reports WHERE rName = 'Copy of Daily' AND rTitleText = 'Daily checks'"))
            Assert.Equal(1L, Exec(db, "SELECT count(*) FROM Reports WHERE rName = 'Copy of (1) of Daily'"))
            Assert.Equal(3, lv.Items.Count)

            Dim h = lv.Handle ' an item's selection is kept by the list's window
            lv.Items(0).Selected = True
            Dim renamed = lv.SelectedItems(0).Tag
            Assert.True(CBool(Run(lst, "DoRename", "Monthly")))
            Assert.Equal("Monthly", Exec(db, "SELECT rName FROM Reports WHERE rID = ?", renamed))
        End Using
    End Sub

    ' ---------- Export (Export, the Aj_1108 of the main window) ----------

    ''' <summary>The table list and the export SELECT come from the string table, so the rows are
    ''' read here with the field list that LoadFieldNames keeps from the table's schema, and written
    ''' by the dialog's own row writer in its fixed-width mode.</summary>
    <Fact>
    Public Sub Export_FixedWidthRows_TakeTheWidthOfTheirColumnType()
        AddLog(3, Now, "P", "Web", "ok")
        Dim outFile = Path.Combine(work, "export.txt")
        ' the program's OleDb (stubs/), as its forms use it
        Dim cn As Object = Activator.CreateInstance(Q.GetType("System.Data.OleDb.OleDbConnection"))
        Dim cm As Object = Activator.CreateInstance(Q.GetType("System.Data.OleDb.OleDbCommand"))
        Using ex As New Export
            RegToolsModule.GetMethod("OpenDB").Invoke(Nothing, New Object() {cn})
            cm.Connection = cn
            cm.CommandText = "SELECT LogID, cType, ResID FROM [Log]"
            Dim dr = cm.ExecuteReader()
            Dim schema As DataTable = dr.GetSchemaTable()
            Dim fdType = GetType(Export).GetNestedType("fldDescriptor", AnyMember)
            Dim fDesc = Array.CreateInstance(fdType, schema.Rows.Count)
            For i = 0 To schema.Rows.Count - 1
                Dim fd As ValueType = CType(Activator.CreateInstance(fdType), ValueType)
                fdType.GetField("fname").SetValue(fd, schema.Rows(i)(0).ToString)
                fdType.GetField("flength").SetValue(fd, CInt(schema.Rows(i)(2)))
                fdType.GetField("ftype").SetValue(fd, schema.Rows(i)(6).ToString)
                fDesc.SetValue(fd, i)
            Next
            SetMember(ex, "fDesc", fDesc)
            SetMember(ex, "bComma", False)
            Using fs As New StreamWriter(outFile)
                While dr.Read()
                    Run(ex, "WriteExportFile", dr, fs)
                End While
            End Using
            dr.Close()
            cn.Close()
        End Using

        ' Integer columns are 24 wide; text is padded to the column's size (Jet's memo: 1024)
        Dim line = File.ReadAllLines(outFile).Single()
        Assert.Equal(24 + 1024 + 24, line.Length)
        Assert.Equal("1", line.Substring(0, 24).Trim())
        Assert.Equal("P", line.Substring(24, 1024).Trim())
        Assert.Equal("3", line.Substring(1048).Trim())
    End Sub

    ' ---------- Archive (Aj_48) ----------

    <Fact>
    Public Sub Archive_WritesOldRowsToTheFile_AndPurgesThemThroughTheRecordClasses()
        Dim old = Now.AddDays(-100)
        Exec(db, "INSERT INTO wksource (Evthid, wksrctypeid, wksordate) VALUES (5, 'F', ?), (5, 'F', ?), (7, 'F', ?), (8, 'S', ?), (9, 'F', ?)", old, old, old, old, Now)
        Exec(db, "INSERT INTO wksourcehistory (wksrctypeid, wksordate) VALUES ('F', ?), ('P', ?), ('F', ?)", old, old, Now)
        ' the main window's tree, whose "A" node the tests class deletes under
        Dim tree As New TreeView
        tree.Nodes.Add(New TreeNode("Tests") With {.Tag = "A"})
        SetMember(Q.GetType("quadeTro.Aj_1921"), "gblTree", tree)
        Dim file1 = Path.Combine(work, "archive.txt")
        Using arc As New Aj_48, a As New Answers()
            CType(Member(arc, "txtArchiveFileName"), TextBox).Text = file1
            CType(Member(arc, "chkInclFail"), CheckBox).Checked = False
            ' each delete ends at its hidden statement (empty table) and shows its error: the tests
            ' class's once for each run of equal Evthid values, Aj_373's once for each history line
            Assert.True(CBool(Run(arc, "DoArchiveResource")))
            Assert.Equal(2, a.Shown.Count)
            Assert.True(CBool(Run(arc, "DoArchiveHistory")))
            Assert.Equal(3, a.Shown.Count)
        End Using

        Dim lines = File.ReadAllLines(file1)
        Assert.Equal("wksourceid,Evthid,wksrctypeid,wksordate", lines(0))
        Assert.Equal(5, lines.Length)
        Assert.StartsWith("1,5,F,", lines(1))
        Assert.StartsWith("3,7,F,", lines(3))
        Assert.StartsWith("1,F,", lines(4))

        ' A full disk: the first row that cannot be written stops the export, with its message.
        Exec(db, "WITH RECURSIVE n(i) AS (SELECT 1 UNION ALL SELECT i + 1 FROM n WHERE i < 400) INSERT INTO wksource (Evthid, wksrctypeid, wksordate) SELECT i, 'F', ? FROM n", old)
        Using arc As New Aj_48, a As New Answers()
            CType(Member(arc, "txtArchiveFileName"), TextBox).Text = "/dev/full"
            CType(Member(arc, "chkResource"), CheckBox).Checked = True
            CType(Member(arc, "chkHistory"), CheckBox).Checked = False
            Assert.False(CBool(Run(arc, "DoArchive")))
            Assert.Equal(1, a.Shown.Where(Function(m) m.StartsWith("Export Failed:")).Count())
        End Using
    End Sub

    ' ---------- Execution history (ViewExecLog, the Aj_3191 of the main window) ----------

    <Fact>
    Public Sub ExecutionHistory_ListsTheLogRowsOfTheCheck()
        AddLog(7, #2/1/2024#, "P", "Web", "ok")
        AddLog(8, #2/2/2024#, "F", "Other", "no")
        AddLog(7, #2/3/2024#, "F", "Web", "down")
        Exec(db, "UPDATE Log SET ElapsedTime = 1.5")
        Using v As New ViewExecLog(7)
            Run(v, "BuildColumns")
            Run(v, "LoadColumns")
            Dim items = CType(Member(v, "ListView1"), ListView).Items
            Assert.Equal(2, items.Count)
            Assert.Equal("Passed", items(0).SubItems(2).Text)
            Assert.Equal("Failed", items(1).SubItems(2).Text)
            Assert.Equal("down", items(1).SubItems(4).Text)
            Assert.Equal("1.50", items(0).SubItems(3).Text)
            ' the Tag is the LogID that the detail window (ViewExecDtl) opens
            Assert.Equal("3", items(1).Tag)
        End Using
    End Sub
End Class
