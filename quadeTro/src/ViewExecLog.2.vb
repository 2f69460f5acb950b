' Shows one resource's details and its execution log entries. The constructor stores the resource
' ID. Load uses that ID to fill the summary text boxes, then builds the list columns, then reads
' the matching Log rows into the list. Each row keeps its LogID in Tag, so a double-click or the
' View menu item can open a modal ViewTest dialog for that entry.
#Region " Option Statements "

Option Explicit On 
Option Strict On

#End Region

#Region " Imports Statements "

Imports System
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Data.OleDb
Imports quadeTro.clsMisc

#End Region

Public Class ViewExecLog

    ''' <summary>
    ''' Only stores the ID here; nothing is read from the database until the form's Load event runs.
    ''' </summary>
    Public Sub New(ByVal ID As Integer)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        rID = ID
    End Sub

    Dim rID As Integer
    Dim rc As clsResource
    Dim c As New OleDbConnection
    Dim sqlCommandC As New OleDbCommand

#Region " Form Window Code "

    Private Sub ViewExecLog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call Prologue(Me)

        Me.Cursor = Cursors.WaitCursor

        rc = New clsResource

        Call rc.LoadResource(rID)

        ' If the resource is not found, the user is told and the form closes; Exit Sub stops the
        ' remaining setup from running on a closed form.
        If rc.Status = False Then
            MsgBox("Resource ID " & rID & " was not found in the NetMon Database.", MsgBoxStyle.OkOnly, "quadeTro Network Monitor")
            Me.Close()
            Exit Sub
        End If

        Me.txtResource.Text = rc.Server
        Me.txtProtocol.Text = rc.Protocol
        Me.txtSchedule.Text = rc.ScheduleName
        ' Only "S" and "I" are mapped to their own labels; any other RunStatus value, including an
        ' empty one, is shown as Active.
        If rc.RunStatus = "S" Then
            Me.txtStatus.Text = "Stopped"
        ElseIf rc.RunStatus = "I" Then
            Me.txtStatus.Text = "Inactive"
        Else
            Me.txtStatus.Text = "Active"
        End If
        Me.txtNextRunTime.Text = CStr(rc.NextTestTime)

        Me.txtExecutions.Text = CStr(rc.TestCount)
        Me.txtFailed.Text = CStr(rc.UTests)
        Me.txtPassed.Text = CStr(rc.STests)

        ListView1.View = View.Details

        ' The columns must exist before rows are added, so each subitem lands in the matching
        ' column: Tested, RuleName, Test OK, Email Sent, Message.
        Call BuildColumns()
        Call LoadColumns()

        ' For example, three rows read give "3 Entries", and zero rows give "No Entries".
        If ListView1.Items.Count = 0 Then
            Me.lblCount.Text = "No Entries"
        Else
            Me.lblCount.Text = CStr(ListView1.Items.Count) & " Entries"
        End If

        Me.Cursor = Cursors.Default
        Cursor.Current = Cursors.Default
    End Sub

    Private Sub BuildColumns()
        ListView1.Columns.Add("Tested", 130, HorizontalAlignment.Left)
        ListView1.Columns.Add("RuleName", 120, HorizontalAlignment.Left)
        ListView1.Columns.Add("Test OK", 50, HorizontalAlignment.Left)
        ListView1.Columns.Add("Email Sent", 50, HorizontalAlignment.Left)
        ListView1.Columns.Add("Message", 200, HorizontalAlignment.Left)
    End Sub

    Private Sub LoadColumns()
        Dim oButton As Button

        Call OpenDB(c)
        ' OleDb binds ? placeholders by position, so the name given to the parameter is only a
        ' label. Clearing first keeps a repeated call from adding a second value.
        sqlCommandC.CommandText = "SELECT * FROM [Log] WHERE ([Log].[ResourceID] = ?)"
        sqlCommandC.Parameters.Clear()
        sqlCommandC.Parameters.AddWithValue("ResourceID", rID)
        sqlCommandC.Connection = c

        Dim dr As OleDbDataReader
        dr = sqlCommandC.ExecuteReader

        Dim lvItem As ListViewItem

        ' Redrawing is suspended while rows are added and resumes at EndUpdate.
        ListView1.BeginUpdate()
        Do While dr.Read
            lvItem = New ListViewItem
            lvItem.Text = dr("Tested").ToString
            ' The Tag keeps LogID as text; mnuLog_View_Click reads it back to open the detail
            ' dialog.
            lvItem.Tag = dr("LogID").ToString
            lvItem.SubItems.Add(dr("RuleName").ToString)
            ' Only "P" counts as a pass and shows Yes in green; every other value, including a
            ' null field, shows No in red.
            If dr("Success").ToString = "P" Then
                lvItem.SubItems.Add("Yes")
                lvItem.ForeColor = Color.Green
            Else
                lvItem.SubItems.Add("No")
                lvItem.ForeColor = Color.Red
            End If
            lvItem.SubItems.Add(Format$(dr("EmailSent"), "MMM dd, yyyy"))


            oButton = New Button
            oButton.Text = "..."

            lvItem.SubItems.Add(GetShortText(dr("Message").ToString))

            Me.ListView1.Items.Add(lvItem)
            lvItem = Nothing
        Loop
        dr.Close()

        Call CloseDB(c)

        ListView1.EndUpdate()
    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    Private Sub ListView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.DoubleClick
        mnuLog_View_Click(sender, e)
    End Sub

    Private Sub mnuLog_View_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuLog_View.Click
        Dim FormViewTest As ViewTest
        Dim lvItem As ListViewItem

        ' With no selected row the click does nothing.
        If ListView1.SelectedItems.Count = 0 Then Exit Sub

        lvItem = ListView1.SelectedItems(0)

        ' Val turns the stored LogID text back into a number, and a non-numeric Tag gives 0.
        FormViewTest = New ViewTest(CInt(Val(lvItem.Tag.ToString)))
        FormViewTest.ShowDialog(Me)
        FormViewTest.Dispose()
    End Sub

    ''' <summary>
    ''' Splits the text at each CRLF into items prefixed with "&gt; ". For example, "a" CRLF "b"
    ''' gives "&gt; a" and "&gt; b". A trailing CRLF leaves an empty remainder, which is skipped,
    ''' and the exact text "No Entries" gives a single "[No Results]" item.
    ''' </summary>
    Private Sub LoadBox(ByVal lb As ListBox, ByVal txt As String)
        Dim x As Short

        If txt = "No Entries" Then
            lb.Items.Add("[No Results]")
            Exit Sub
        End If

        x = CShort(InStr(txt, vbCrLf))
        Do While x > 0
            lb.Items.Add("> " & Mid$(txt, 1, x - 1))
            txt = Mid$(txt, x + 2)
            x = CShort(InStr(txt, vbCrLf))
        Loop

        If txt = "" Then Exit Sub

        lb.Items.Add("> " & txt)
    End Sub

    ''' <summary>
    ''' Epilogue runs on closing and pairs with the Prologue call in Load.
    ''' </summary>
    Private Sub ViewExecLog_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Call Epilogue(Me)
    End Sub

#End Region

End Class
