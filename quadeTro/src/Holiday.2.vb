' Lets the user edit the holidays stored in table scoutHld, shown both as yyyy-MM-dd strings in
' lstHoliday and as bolded days on calHoliday. Loading fills both views. Clicking a calendar day
' toggles it, and double-clicking a list entry removes it; each keeps the two views in step and
' sets bDataChanged. SaveDates writes the list strings back in one transaction, and Save, Apply
' and the closing prompt all reach it.
Imports System.ComponentModel
Imports System.Data.OleDb
Imports obnetoJobObjects.JobGlobals
Imports obnetoJobObjects.JobFunctions
Imports obnetoJobObjects.ScoutCommon
Imports obnetoJobObjects.JobTypes

Public Class Holiday

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private connHol As New System.Data.OleDb.OleDbConnection
    Private sqlCommandHol As New System.Data.OleDb.OleDbCommand
    ''' <summary>
    ''' Set by every toggle or removal and cleared after a successful save; Holiday_Closing prompts
    ''' only while it is True.
    ''' </summary>
    Private bDataChanged As Boolean

    Private Sub Holiday_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call ScoutMain.Prologue(Me)
        Call LoadHolidays()
        bDataChanged = False
    End Sub

    Private Sub Holiday_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim Status As Microsoft.VisualBasic.MsgBoxResult

        ' Yes closes only if the save succeeds, No closes without saving, and Cancel keeps the
        ' form open; Epilogue runs only when the close goes ahead.
        If bDataChanged Then
            Status = ScoutMain.PutMsg("save changes ?", JobUtil.PutMsgTypes.gblCancelOk, 3)
            If Status = Microsoft.VisualBasic.MsgBoxResult.Yes Then
                If Not SaveDates() Then
                    e.Cancel = True
                    Exit Sub
                End If
            ElseIf Status = Microsoft.VisualBasic.MsgBoxResult.No Then
                'continue with closure.
            ElseIf Status = Microsoft.VisualBasic.MsgBoxResult.Cancel Then
                e.Cancel = True
                Exit Sub
            End If
        End If

        Call ScoutMain.Epilogue(Me)
    End Sub

    Private Sub LoadHolidays()
        Dim drReader As System.Data.OleDb.OleDbDataReader
        Dim sHolidayString As String
        Dim aHolidays() As DateTime

        Call JobUtil.OpenDB(connHol)
        sqlCommandHol.CommandText = "select holday from scoutHld order by holday"
        sqlCommandHol.Connection = connHol
        drReader = sqlCommandHol.ExecuteReader()
        lstHoliday.BeginUpdate()
        lstHoliday.Sorted = False   'sort in the database.
        lstHoliday.Items.Clear()

        Dim i As Integer = 0
        While drReader.Read
            ' The fixed-width year-month-day text sorts in date order, so switching Sorted on
            ' keeps the list chronological, and it is the form the other handlers match against
            ' and parse.
            sHolidayString = Format(drReader("holday"), "yyyy-MM-dd")
            lstHoliday.Items.Add(sHolidayString)
            i = i + 1
            ' The array grows by one per row and slot 0 is never assigned, so it keeps DateTime's
            ' default; with no rows aHolidays is still Nothing when given to BoldedDates.
            ReDim Preserve aHolidays(0 To i)
            aHolidays(i) = drReader("holday")
        End While
        lstHoliday.Sorted = True
        On Error Resume Next    'allows the list data to disply even if the calendar udpate can't.
        lstHoliday.EndUpdate()
        On Error GoTo 0

        calHoliday.BoldedDates = aHolidays
        calHoliday.UpdateBoldedDates()
        drReader.Close()
        Call JobUtil.CloseDB(connHol)
    End Sub

    Private Sub calHoliday_DateSelected(ByVal sender As Object, ByVal e As System.Windows.Forms.DateRangeEventArgs) Handles calHoliday.DateSelected
        Dim sHoliday As String
        Dim bDateExists As Boolean
        Dim i As Integer

        bDateExists = False
        ' Only e.Start is used, so a range selection toggles just its first day; a day already
        ' listed is removed from both views, otherwise it is added to both, so clicking it twice
        ' restores the starting state.
        sHoliday = Format(e.Start, "yyyy-MM-dd")
        For i = 0 To lstHoliday.Items.Count - 1
            If sHoliday = lstHoliday.Items(i).ToString Then
                bDateExists = True
                lstHoliday.Items.RemoveAt(i)
                calHoliday.RemoveBoldedDate(sHoliday)
                Exit For
            End If
        Next
        If Not bDateExists Then
            lstHoliday.Items.Add(sHoliday)
            calHoliday.AddBoldedDate(e.Start)
        End If
        calHoliday.UpdateBoldedDates()
        bDataChanged = True
    End Sub

    Private Sub cmdSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSave.Click
        ' The close happens only after a successful save, and the Closing handler then finds
        ' bDataChanged cleared and does not prompt again.
        If Not SaveDates() Then Exit Sub
        ScoutMain.obnetoMainref.StatusBar1.Panels(0).Text = "Holiday list saved to the database.  Change holidays on your schedules below."
        Me.Close()
    End Sub

    Private Sub cmdApply_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdApply.Click
        ' On failure SaveDates has already shown the error and left bDataChanged set, so closing
        ' still offers to save.
        Call SaveDates()
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    Private Function SaveDates() As Boolean
        Dim nRecs, i As Integer
        Dim SQL As String

        Call JobUtil.OpenDB(connHol)
        ' The delete and the inserts run in one transaction, so a failed insert keeps the stored rows.
        Dim tx As OleDbTransaction = connHol.BeginTransaction()
        sqlCommandHol.Transaction = tx
        ' i is still zero here, so this removes every row with holID above zero before the list is
        ' written back.
        SQL = "delete from scoutHld where holID > " & i
        sqlCommandHol.CommandText = SQL
        nRecs = sqlCommandHol.ExecuteNonQuery()
        Try
            ' Items are zero-based, hence i - 1; each string is parsed back to a date and
            ' formatted by JobUtil.SqlDate.
            For i = 1 To lstHoliday.Items.Count
                SQL = "insert into scoutHld "
                SQL &= "(holDay) "
                SQL &= StringTable.GetString("aj_356") & JobUtil.SqlDate(CDate(lstHoliday.Items(i - 1))) & StringTable.GetString("aj_578")
                sqlCommandHol.CommandText = SQL
                nRecs = sqlCommandHol.ExecuteNonQuery()
            Next i
            tx.Commit()
        Catch exp As Exception
            ' Any failure also undoes the delete, reports the message and returns False with
            ' bDataChanged still set; Finally closes the connection either way.
            tx.Rollback()
            ScoutMain.PutMsg("error saving holidays : " & exp.Message, JobUtil.PutMsgTypes.gblError, 0)
            SaveDates = False
            Exit Function
        Finally
            Call JobUtil.CloseDB(connHol)
        End Try
        bDataChanged = False
        SaveDates = True
    End Function

    Private Sub lstHoliday_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstHoliday.DoubleClick
        If lstHoliday.SelectedItems.Count = 0 Then Exit Sub
        Dim iHoliday As Integer = lstHoliday.SelectedIndex
        Dim sHoliday As String = CStr(lstHoliday.SelectedItem)

        lstHoliday.Items.RemoveAt(iHoliday)
        calHoliday.RemoveBoldedDate(sHoliday)
        calHoliday.UpdateBoldedDates()
        bDataChanged = True
    End Sub

End Class
