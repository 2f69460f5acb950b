Imports System.Math
''' <summary>
''' Form showing one resource's summary fields and its run history. The resource ID is fixed when
''' the form is constructed and is only read during Load.
''' </summary>
Public Class ViewExecLog

    ''' <summary>
    ''' Only stores the ID. No database access happens until Load, so an unknown ID is not detected
    ''' here.
    ''' </summary>
    Public Sub New(ByVal ID As Integer)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        rID = ID
    End Sub

    ''' <summary>
    ''' ID used both to look up the test record and to filter the Log query by ResID.
    ''' </summary>
    Private rID As Integer
    Private rc As clsTests_Active
    ''' <summary>
    ''' Connection shared with LoadColumns, which opens it through RegTools.OpenDB and releases it
    ''' through RegTools.CloseDB around the reader.
    ''' </summary>
    Private c As New OleDb.OleDbConnection
    Private sqlCommandC As New OleDb.OleDbCommand

    Private Sub ViewExecLog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Prologue(Me)
        Me.Cursor = Cursors.WaitCursor
        rc = New clsTests_Active
        rc.GetTestsbyID(rID)
        ' Status False is treated as the lookup finding no resource, per the message shown.
        If rc.Status = False Then
            MsgBox("Resource ID " & rID & " does not exist in ComCerto1 Database", , "quadeTro Network Monitor")
            Me.Close()
            Exit Sub
        End If
        With rc
            txtResource.Text = .Server
            txtProtocol.Text = .Protocol
            txtSchedule.Text = .ScheduleName
            ' RunStatus "S" shows Stopped and "I" shows Idle. Any other value, including an empty
            ' one, shows Executing.
            If .RunStatus = "S" Then
                txtStatus.Text = "Stopped"
            ElseIf .RunStatus = "I" Then
                txtStatus.Text = "Idle"
            Else
                txtStatus.Text = "Executing"
            End If
            txtNextRunTime.Text = .NextTestTime
            txtExecutions.Text = .TestCount
            txtFailed.Text = .UTests
            txtPassed.Text = .STests
        End With

        ' Details view is needed for the columns added next and each row's sub-items to appear.
        ListView1.View = View.Details
        ' Columns must exist before LoadColumns fills rows, because each row's sub-items line up
        ' with these five columns by position.
        BuildColumns()
        LoadColumns()
        If ListView1.Items.Count = 0 Then
            lblCount.Text = "No Entries"
        Else
            lblCount.Text = CStr(ListView1.Items.Count) & " Entries"
        End If

        Me.Cursor = Cursors.Default
        System.Windows.Forms.Cursor.Current = Cursors.Default
    End Sub

    Private Sub BuildColumns()
        ListView1.Columns.Add("Run Time", 130, HorizontalAlignment.Left)
        ListView1.Columns.Add("Interp", 120, HorizontalAlignment.Left)
        ListView1.Columns.Add("Status", 50, HorizontalAlignment.Left)
        ListView1.Columns.Add("Delay", 50, HorizontalAlignment.Left)
        ListView1.Columns.Add("Error Description", 200, HorizontalAlignment.Left)
    End Sub


    Private Sub LoadColumns()
        Dim dr As OleDb.OleDbDataReader
        Dim li As ListViewItem

        RegTools.OpenDB(c)

        ' Rows of the main window's Log table come back oldest first, under the names read below.
        sqlCommandC.CommandText = "select LogID AS Log, dtAdded AS Sdate, CheckName AS Interp, cType AS pstatus, ElapsedTime AS Delay, CheckResult AS Descrip from [Log] where ResID = " & rID & " Order By dtAdded ASC"
        sqlCommandC.Connection = c
        dr = sqlCommandC.ExecuteReader()

        ListView1.BeginUpdate()
        Do While dr.Read()

            li = New ListViewItem
            li.Text = dr("Sdate").ToString
            ' Tag keeps the LogID as text; mnuLog_View_Click later turns it into the number
            ' passed to ViewExecDtl.
            li.Tag = dr("Log").ToString
            li.SubItems.Add(dr("Interp").ToString)
            ' Only "P" counts as passed. Any other pstatus, including an empty one, is shown as
            ' Failed in red.
            If dr("pstatus").ToString = "P" Then
                li.SubItems.Add("Passed")
                li.ForeColor = Color.Green
            Else
                li.SubItems.Add("Failed")
                li.ForeColor = Color.Red
            End If
            ' The "Fixed" format gives two decimals, so a Delay of 3.456 shows as 3.46.
            li.SubItems.Add(Format(dr("Delay"), "Fixed"))
            Dim b As New Button
            b.Text = "Log"
            li.SubItems.Add(RegTools.ReplaceCrLf(dr("Descrip").ToString))
            ListView1.Items.Add(li)
            li = Nothing

        Loop
        dr.Close()
        RegTools.CloseDB(c)

        ListView1.EndUpdate()
    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    Private Sub ListView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.DoubleClick
        mnuLog_View_Click(sender, e)
    End Sub

    Private Sub mnuLog_View_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuLog_View.Click
        Dim li As ListViewItem
        Dim frm As ViewExecDtl

        ' Nothing is selected, for example after a double-click on empty space, so no log is
        ' opened.
        If ListView1.SelectedItems.Count = 0 Then Exit Sub
        li = ListView1.SelectedItems.Item(0)
        ' Val reads the leading numeric part of the tag, so "42abc" gives 42 and non-numeric text
        ' gives 0.
        frm = New ViewExecDtl(CInt(Val(li.Tag.ToString)))
        frm.ShowDialog(Me)
        frm.Dispose()

    End Sub

    ''' <summary>
    ''' Splits txt at each CRLF into indented list entries, so "a" CRLF "b" adds "  a" and "  b". A
    ''' trailing CRLF leaves an empty remainder that is not added.
    ''' </summary>
    Private Sub LoadBox(ByVal lb As ListBox, ByVal txt As String)
        If txt = "Working..." Then
            lb.Items.Add("Creating....")
            Exit Sub
        End If

        Dim I As Short
        I = InStr(txt, vbCrLf)
        Do While I > 0
            lb.Items.Add("  " & Mid(txt, 1, I - 1))
            txt = Mid(txt, I + 2)
            I = InStr(txt, vbCrLf)
        Loop
        If txt = "" Then Exit Sub
        lb.Items.Add("  " & txt)
    End Sub

    Private Sub ViewExecLog_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Pairs with the Prologue call made in Load.
        Epilogue(Me)
    End Sub
End Class
