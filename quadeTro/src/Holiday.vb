''' <summary>
''' Dialog that keeps the holiday list box and the calendar's bolded dates in step, loading both
''' from tblHoliday and writing the list back on save.
''' </summary>
Public Class Holiday

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' connHol and sqlCommandHol are shared by LoadHolidays and SaveDates; each opens the
    ''' connection at its start and closes it before returning.
    ''' </summary>
    Private connHol As New OleDb.OleDbConnection
    Private sqlCommandHol As New OleDb.OleDbCommand
    ''' <summary>
    ''' Set by every edit, cleared after loading and after a successful save; Holiday_Closing reads
    ''' it to decide whether to prompt.
    ''' </summary>
    Private bDataChanged As Boolean

    Private Sub Holiday_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Aj_1921.Prologue(Me)

        LoadHolidays()
        ' Cleared after loading so the initial fill does not count as an edit.
        bDataChanged = False

    End Sub

    Private Sub Holiday_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Dim intResponse As Integer

        ' PutMsg codes 6, 7 and 2 match the MsgBoxResult values Yes, No and Cancel; any other code
        ' closes without saving.
        If bDataChanged Then
            intResponse = Aj_1921.Aj_1953("Save changes?", _
                RegTools.PutMsgTypes.gblCancelOk, 3)
            'no responses means cancel
            Select Case intResponse
                Case 6  'yes response means save data
                    ' A failed save cancels the close so the edits are kept on screen.
                    If Not SaveDates() Then
                        e.Cancel = True
                        Exit Sub
                    End If
                Case 7
                    ' go ahead and do the close

                Case 2
                    e.Cancel = True
                    Exit Sub
            End Select
        End If
        ' Reached only when the close goes ahead.
        Aj_1921.Epilogue(Me)
    End Sub

    Private Sub LoadHolidays()
        '   Cut down on the amount of screen redraw by turning off
        '   the list box sort and by telling the list box to do
        '   a batch update.
        Dim reader As OleDb.OleDbDataReader
        Dim sHoliday As String
        Dim dtaHolidays(0) As Date
        Dim cntrHols As Integer

        RegTools.OpenDB(connHol)
        sqlCommandHol.CommandText = "SELECT * FROM tblHoliday"
        sqlCommandHol.Connection = connHol
        reader = sqlCommandHol.ExecuteReader()
        lstHoliday.BeginUpdate()
        lstHoliday.Sorted = False
        lstHoliday.Items.Clear()
        Do While reader.Read()
            ' MM/dd/yyyy is the text form that DateSelected compares against when toggling a date.
            sHoliday = Format(reader.Item("Holiday"), "MM/dd/yyyy")
            lstHoliday.Items.Add(sHoliday)
            cntrHols += 1
            ' The counter rises before the ReDim, so dates fill slots 1 through n and slot 0 stays
            ' at the default Date value.
            ReDim Preserve dtaHolidays(cntrHols)
            dtaHolidays(cntrHols) = reader.Item("Holiday")
        Loop
        ' Turning Sorted on after the loop sorts all loaded items in one pass.
        lstHoliday.Sorted = True
        On Error Resume Next
        lstHoliday.EndUpdate()
        On Error GoTo 0
        calHoliday.BoldedDates = dtaHolidays
        calHoliday.UpdateBoldedDates()
        reader.Close()
        RegTools.CloseDB(connHol)
    End Sub

    Private Sub calHoliday_DateSelected(ByVal sender As Object, ByVal e As System.Windows.Forms.DateRangeEventArgs) Handles calHoliday.DateSelected
        '   find out if the user clicked on an existing holiday
        '   This is a single click to delete a holiday.
        '   We do the search here so that
        '   the structure containing the data is cleaned up properly.
        Dim fndHoliday As Boolean = False
        Dim idxHoliday As Integer
        Dim strHoliday As String

        ' Only e.Start is used, so a multi-day drag toggles just its first day: a listed date is
        ' removed, any other is added.
        strHoliday = Format(e.Start, "MM/dd/yyyy")
        For idxHoliday = 0 To lstHoliday.Items.Count - 1
            If strHoliday = lstHoliday.Items(idxHoliday).ToString Then
                fndHoliday = True
                lstHoliday.Items.RemoveAt(idxHoliday)
                calHoliday.RemoveBoldedDate(e.Start)
                Exit For
            End If
        Next

        If Not fndHoliday Then
            lstHoliday.Items.Add(strHoliday)
            calHoliday.AddBoldedDate(e.Start)
        End If
        calHoliday.UpdateBoldedDates()
        bDataChanged = True
    End Sub

    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSave.Click
        ' On a failed save the dialog stays open; on success bDataChanged is already false, so the
        ' Closing prompt is skipped.
        If Not SaveDates() Then Exit Sub
        Aj_1921.obnetoMainref.StatusBar1.Panels(0).Text = "Holiday records have been saved"
        Me.Close()
    End Sub

    Private Sub cmdApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdApply.Click
        ' The result is ignored since SaveDates reports its own errors, and the dialog stays open.
        SaveDates()
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    Private Function SaveDates() As Boolean
        Dim i As Integer
        Dim sqlText As String
        Dim intRowsAffected As Integer
        RegTools.OpenDB(connHol)
        ' Deletes the stored rows first and then inserts every list entry, so the table is rebuilt
        ' from the list. Both run in one transaction, so a failed insert keeps the stored rows.
        Dim tx As OleDb.OleDbTransaction = connHol.BeginTransaction()
        sqlCommandHol.Transaction = tx
        sqlText = "DELETE FROM tblHoliday WHERE ID <>0" & i
        sqlCommandHol.CommandText = sqlText
        intRowsAffected = sqlCommandHol.ExecuteNonQuery()

        Try
            ' Items are read by index i - 1, parsed back with their own MM/dd/yyyy format and
            ' formatted by DbDate into the SQL text.
            For i = 1 To lstHoliday.Items.Count
                sqlText = "INSERT INTO tblHoliday"
                sqlText = sqlText + " (Holiday)"
                sqlText = sqlText + " VALUES(" & RegTools.DbDate(Date.ParseExact(lstHoliday.Items(i - 1), "MM/dd/yyyy", Nothing)) & ")"
                sqlCommandHol.CommandText = sqlText
                intRowsAffected = sqlCommandHol.ExecuteNonQuery()
            Next
            tx.Commit()
        Catch e As Exception
            tx.Rollback()
            Aj_1921.Aj_1953("Holiday SaveDates: " & e.Message, RegTools.PutMsgTypes.gblError, 0)
            ' bDataChanged stays set on failure, so closing will prompt again.
            Return False
        Finally
            RegTools.CloseDB(connHol)
        End Try

        bDataChanged = False

        Return True
    End Function

    Private Sub lstHoliday_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstHoliday.DoubleClick
        '   Remove highlighted date from list box
        '   if it's in the list
        Dim strHoliday As String
        Dim idxHoliday As Integer

        ' A double-click with nothing selected does nothing.
        If lstHoliday.SelectedItems.Count = 0 Then Exit Sub

        idxHoliday = lstHoliday.SelectedIndex
        strHoliday = lstHoliday.SelectedItem
        lstHoliday.Items.RemoveAt(idxHoliday)
        calHoliday.RemoveBoldedDate(Date.ParseExact(strHoliday, "MM/dd/yyyy", Nothing))
        calHoliday.UpdateBoldedDates()
        bDataChanged = True

    End Sub

End Class
