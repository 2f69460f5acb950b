Imports System.Data.OleDb

Partial Public Class ScheduleBuilder

    ''' <summary>
    ''' Draws a seven-row by 96-column grid of small labels, one row per weekday and one cell per
    ''' 15-minute slot, and keeps each slot's on/off state only as the label's back colour. Load
    ''' builds the grid, fills the name list from the Schedules table and starts a blank schedule;
    ''' choosing a name paints its stored index map onto the grid through InitializeTable. Left
    ''' clicks on cells mark or clear rectangles, and a right click ends marking and has Buildlist
    ''' turn the marked runs into readable intervals. UpdateSched turns the grid into a
    ''' 672-character map with SetupMap and inserts or updates the row, while CmdDel removes it;
    ''' rID, bReadOnly and bDataChanged decide what saving, deleting and closing do.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Holds each label while Load builds it; after Load it refers to the last grid cell, whose
    ''' Height the tick drawing reads.
    ''' </summary>
    Private WithEvents t As Label
    ''' <summary>
    ''' Cell (row j, column i) sits at Left = LEFTOFFSET + i*TXTWIDTH and Top = TOPOFFSET +
    ''' j*TXTHEIGHT; the click handler reverses this with integer division, e.g. Left 120, Top 172
    ''' gives column (120-60)\6 = 10 and row (172-140)\16 = 2.
    ''' </summary>
    Private Const TXTHEIGHT As Integer = 16
    Private Const TXTWIDTH As Integer = 6
    Private Const LEFTOFFSET As Integer = 60
    Private Const TOPOFFSET As Integer = 140
    ''' <summary>
    ''' Slot marks of the stored map (a marked cell, STRING_YES, is a slot in which tests may run)
    ''' and the separators of the INSERT and UPDATE statements.
    ''' </summary>
    Private Const STRING_YES As String = "Y"
    Private Const STRING_NO As String = "N"
    Private Const COM_SPC As String = ", "
    Private Const COM_END As String = ")"

    Private bReadOnly As Boolean
    Private bDataChanged As Boolean
    ''' <summary>
    ''' Used from index 1 only: rows are days with 1 = Sun, columns are quarter hours from midnight,
    ''' so column 1 is 00:00-00:15 and column 96 ends at midnight.
    ''' </summary>
    Private txtarray(7, 96) As Label
    Private txtLabels(7) As Label
    Private MouseMoving As Boolean
    ''' <summary>
    ''' Anchor cell of a mark operation, set by the first left press.
    ''' </summary>
    Structure CellPos
        Dim row As Short
        Dim col As Short
    End Structure
    Private mStrt As CellPos
    ''' <summary>
    ''' True when the anchor cell started clear, so the operation marks; False when it clears.
    ''' </summary>
    Private MouseMark As Boolean
    ''' <summary>
    ''' Cells are compared against these two colours by their ToString text, so they must stay
    ''' distinct.
    ''' </summary>
    Private markColor As Color = Color.Blue
    Private clearColor As Color = Color.White
    ''' <summary>
    ''' SchedulesPK of the loaded schedule; 0 means it is not stored yet, which makes UpdateSched
    ''' insert and CmdDel do nothing.
    ''' </summary>
    Private rID As Integer
    ''' <summary>
    ''' One character per slot, 7 * 96 = 672 long, in the layout SetupMap writes and InitializeTable
    ''' reads.
    ''' </summary>
    Private szSchedTimeIndexMap As String
    Private szSchedName As String
    Private szDesc As String
    Private bHoliday As Boolean
    Private lastcmbName As String
    Private bSwitchingSched As Boolean 'True while the dropdown text is set back to the loaded schedule name
    ''' <summary>
    ''' One connection and command shared by every query here; each method opens the connection
    ''' through OpenDB and closes it through CloseDB before returning.
    ''' </summary>
    Private connSched As New OleDbConnection
    Private sqlCommandSched As New OleDbCommand

#Region "Form Events"
    Private Sub ScheduleBuilder_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Prologue(Me)
        Timer1.Enabled = False
        ' Sets the blink rate of the message label while a mark operation is active.
        Timer1.Interval = 250
        lblMsg.Text = "Drag mouse to mark/clear intervals"
        lblMsg.Cursor = Cursors.Hand
        ' Declare day labels 
        For i As Integer = 1 To 7
            txtLabels(i) = New Label
            With txtLabels(i)
                .BorderStyle = BorderStyle.None
                .BackColor = SystemColors.Control
                .Height = TXTHEIGHT
                .Width = 48
                .Left = LEFTOFFSET - .Width
                ' Puts day label i on the same Top as grid row i.
                .Top = TOPOFFSET + i * .Height
                Select Case i
                    Case 1
                        .Text = "Sun"
                    Case 2
                        .Text = "Mon"
                    Case 3
                        .Text = "Tue"
                    Case 4
                        .Text = "Wed"
                    Case 5
                        .Text = "Thu"
                    Case 6
                        .Text = "Fri"
                    Case 7
                        .Text = "Sat"
                End Select
            End With
            Me.Controls.Add(txtLabels(i))
        Next
        ' Declare column labels 
        Dim txtLabelArr(9) As Label
        For i As Integer = 1 To 9
            txtLabelArr(i) = New Label
            With txtLabelArr(i)
                .BorderStyle = BorderStyle.None
                .BackColor = SystemColors.Control
                .Height = TXTHEIGHT
                .Width = 48
                ' Places column labels 12 cells (72 pixels) apart: i = 1 gives 6 + 60 + 0 + 2 =
                ' 68, i = 2 gives 12 + 60 + 66 + 2 = 140, matching the tick lines drawn in Paint
                ' plus 2 pixels.
                .Left = i * TXTWIDTH + LEFTOFFSET + (i - 1) * 11 * TXTWIDTH + 2
                .Top = 129
                Select Case i
                    Case 1
                        .Text = "12 A.M."
                    Case 2
                        .Text = "3 A.M."
                    Case 3
                        .Text = "6 A.M."
                    Case 4
                        .Text = "9 A.M."
                    Case 5
                        .Text = "12 P.M."
                    Case 6
                        .Text = "3 P.M."
                    Case 7
                        .Text = "6 P.M."
                    Case 8
                        .Text = "9 P.M."
                    Case 9
                        .Text = "12 A.M."
                End Select
            End With
            Me.Controls.Add(txtLabelArr(i))
        Next
        For j As Integer = 1 To 7
            For i As Integer = 1 To 96
                t = New Label
                With t
                    .BorderStyle = BorderStyle.FixedSingle
                    .BackColor = Color.White
                    .Height = TXTHEIGHT
                    .Width = TXTWIDTH
                    .Left = LEFTOFFSET + i * .Width
                    .Top = TOPOFFSET + j * .Height
                    ' Every cell shares the same handlers, which find the cell from the sender's
                    ' position rather than from txtarray.
                    AddHandler t.MouseDown, AddressOf tmIdx_MouseDown
                    AddHandler t.MouseUp, AddressOf tmIdx_MouseUp
                    AddHandler t.MouseMove, AddressOf tmidx_MouseMove
                    AddHandler t.MouseEnter, AddressOf tmIdx_MouseEnter
                    AddHandler t.MouseLeave, AddressOf tmIdx_MouseLeave

                End With
                txtarray(j, i) = t
                Me.Controls.Add(txtarray(j, i))
            Next
        Next
        ' The names must be loaded before SetupNewSched, which resets the combo's text and
        ' selection.
        LoadSchedules()
        SetupNewSched()
        bDataChanged = False
        Cursor.Current = Cursors.Default
    End Sub

    Private Sub ScheduleBuilder_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        Dim myPen As Pen
        Dim mygrfx As Graphics = Me.CreateGraphics
        Dim x1, minX1 As Integer
        myPen = New Pen(Color.Black)
        myPen.Width = 1
        With t
            For x1 = 1 To 9
                ' Same x as the column labels minus 2; for x1 = 1 this is 66, and the line runs
                ' from y = 136 down to 156, the Top of the first grid row.
                minX1 = x1 * TXTWIDTH + LEFTOFFSET + (x1 - 1) * 11 * TXTWIDTH
                mygrfx.DrawLine(myPen, minX1, 120 + .Height, minX1, TOPOFFSET + .Height)
                mygrfx.DrawLine(myPen, minX1, 120 + .Height, minX1 + 2, 120 + .Height)
            Next x1
        End With
        myPen.Dispose()
        mygrfx.Dispose()
    End Sub

    Private Sub ScheduleBuilder_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Closing proceeds only when CancelClose reports no cancel; Epilogue runs only for a close
        ' that goes ahead.
        e.Cancel = CancelClose()
        If e.Cancel Then Exit Sub
        Cursor.Current = Cursors.Default
        Epilogue(Me)
    End Sub

    ' CancelClose
    '
    ' Returns True if user canceled close operation
    Private Function CancelClose() As Boolean
        Dim action As MsgBoxResult
        ' Asks only when something changed and the schedule is editable; Yes saves and still
        ' cancels the close if the save fails, No discards, Cancel always cancels.
        If bDataChanged And Not bReadOnly Then
            action = Aj_1953("Save data?", PutMsgTypes.gblCancelOk, MsgBoxStyle.YesNoCancel)
            Select Case action
                Case MsgBoxResult.Yes
                    If Not UpdateSched() Then
                        Return True
                    End If
                Case MsgBoxResult.No
                Case MsgBoxResult.Cancel
                    Return True
            End Select
        End If
        Return False
    End Function
#End Region

    Private Sub LoadSchedules()
        Dim rdr As OleDbDataReader
        OpenDB(connSched)
        With sqlCommandSched
            .CommandText = "Select * from Schedules"
            .Connection = connSched
        End With
        rdr = sqlCommandSched.ExecuteReader
        cmbSchedName.BeginUpdate()
        ' Sorting is off while adding and switched on afterwards, so the list is sorted once after
        ' all names are in.
        cmbSchedName.Sorted = False
        cmbSchedName.Items.Clear()
        With rdr
            Do While .Read = True
                cmbSchedName.Items.Add(.Item("SchedName"))
            Loop
        End With
        cmbSchedName.Sorted = True
        cmbSchedName.EndUpdate()
        ' The reader is closed before the connection it uses.
        rdr.Close()
        CloseDB(connSched)
    End Sub

    Private Sub cmbSchedName_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbSchedName.SelectedIndexChanged
        Dim rdr As OleDbDataReader
        ' Pending changes are offered for saving first, under the loaded name; if the user cancels,
        ' the name, grid and fields are left as they were.
        If bSwitchingSched Then Exit Sub
        Dim newName As String = cmbSchedName.Text
        bSwitchingSched = True
        cmbSchedName.Text = lastcmbName
        Dim bCancel As Boolean = CancelClose()
        If Not bCancel Then cmbSchedName.Text = newName
        bSwitchingSched = False
        If bCancel Then
            Exit Sub
        End If
        OpenDB(connSched)
        With sqlCommandSched
            .CommandText = "Select * from Schedules" _
                                & " where SchedName=" & QuoteText(cmbSchedName.Text)
            .Connection = connSched
        End With
        rdr = sqlCommandSched.ExecuteReader
        ' Schedule name exists, fetch data
        If rdr.Read Then
            ' Repaints the grid from the stored map before the rest of the row is copied into the
            ' fields.
            InitializeTable(rdr.Item("IdxMap"))
            szSchedTimeIndexMap = rdr.Item("IdxMap")
            chkHoliday.Checked = rdr.Item("Holiday")
            txtSchedDesc.Text = rdr.Item("Description")
            rID = rdr.Item("SchedulesPK")
            bReadOnly = rdr.Item("ReadOnly")
            ' Schedule name does not exist, setup new schedule 
        Else
            ' An empty map makes every Mid lookup come back empty, so all cells become clear, and
            ' the map is then rebuilt from that clear grid.
            InitializeTable("")
            szSchedTimeIndexMap = SetupMap()
            chkHoliday.Checked = False
            txtSchedDesc.Text = " "
            bReadOnly = False
            rID = 0
        End If
        Buildlist()
        ' Keeps a copy of name, description and holiday flag as loaded.
        lastcmbName = cmbSchedName.Text
        szSchedName = lastcmbName
        szDesc = txtSchedDesc.Text
        bHoliday = chkHoliday.Checked
        rdr.Close()
        CloseDB(connSched)
        ' Reset last because setting the description text and the holiday box above raises their
        ' change handlers, which set bDataChanged.
        bDataChanged = False
    End Sub

    Private Sub InitializeTable(ByVal IdxMap As String)
        Dim x As Short, y As Short
        Dim index As Integer
        For y = 1 To 7
            For x = 1 To 96
                ' Day y, slot x maps to position (y - 1) * 96 + x; Monday slot 5 is 101. Positions
                ' past the end of a short map read empty and leave the cell clear.
                index = (y - 1) * 96 + x
                If Mid(IdxMap, index, 1) = STRING_YES Then
                    txtarray(y, x).BackColor = markColor
                Else
                    txtarray(y, x).BackColor = clearColor
                End If
            Next
        Next
    End Sub

    Private Sub tmIdx_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles t.Click

    End Sub

    ''' <summary>
    ''' Marking works in presses: the first left press anchors a corner and flips that cell, every
    ''' later left press fills the rectangle from the anchor to the pressed cell, and a right press
    ''' ends marking.
    ''' </summary>
    Private Sub tmIdx_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles t.MouseUp
        Dim x As Short, y As Short
        Dim minX, minY, maxX, maxY As Short
        Dim mark As Color
        Dim BGcolor As Color
        If e.Button = Windows.Forms.MouseButtons.Left Then
            If MouseMoving Then
                ' Converts the pressed cell's position back to row and column using the layout
                ' formula from Load.
                maxY = (sender.top - TOPOFFSET) \ TXTHEIGHT
                maxX = (sender.left - LEFTOFFSET) \ TXTWIDTH
                If MouseMark Then
                    mark = markColor
                Else
                    mark = clearColor
                End If
                ' Swaps bounds so the loops run low to high whichever direction the rectangle was
                ' drawn from the anchor.
                If maxY < mStrt.row Then
                    minY = maxY
                    maxY = mStrt.row
                Else
                    minY = mStrt.row
                End If
                If maxX < mStrt.col Then
                    minX = maxX
                    maxX = mStrt.col
                Else
                    minX = mStrt.col
                End If
                For y = minY To maxY
                    For x = minX To maxX
                        txtarray(y, x).backcolor = mark
                    Next
                Next
            Else
                mStrt.row = (sender.top - TOPOFFSET) \ TXTHEIGHT
                mStrt.col = (sender.left - LEFTOFFSET) \ TXTWIDTH
                MouseMoving = True
                Timer1.Enabled = True
                lblMsg.Text = "Drag mouse over elements to clear"
                ' The other controls stay disabled until the right press, so no load, save or
                ' delete runs in the middle of marking.
                ToggleWindow(False)
                ' The anchor cell's colour sets the mode: a clear cell starts marking, a marked
                ' one starts clearing, and the anchor flips right away.
                BGcolor = txtarray(mStrt.row, mStrt.col).backcolor
                If BGcolor.ToString = clearColor.ToString Then
                    MouseMark = True
                    txtarray(mStrt.row, mStrt.col).backcolor = markColor
                Else
                    MouseMark = False
                    txtarray(mStrt.row, mStrt.col).backcolor = clearColor
                End If
            End If
            ' A marked or cleared cell is an unsaved change.
            bDataChanged = True
        ElseIf e.Button = Windows.Forms.MouseButtons.Right Then
            MouseMoving = False
            ToggleWindow(True)
            ' The interval list is rebuilt only when marking ends, not on each press.
            Buildlist()
            Timer1.Enabled = False
            lblMsg.Visible = True
            lblMsg.Text = "Drag mouse to mark/clear intervals"
        End If

    End Sub

    Private Sub ToggleWindow(ByVal b As Boolean)
        cmbSchedName.Enabled = b
        txtSchedDesc.Enabled = b
        chkHoliday.Enabled = b
        cmdCancel.Enabled = b
        cmdApply.Enabled = b
        cmdSave.Enabled = b
        cmdNew.Enabled = b
        CmdDel.Enabled = b
    End Sub
    Private Sub tmIdx_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles t.MouseUp

    End Sub

    Private Sub tmIdx_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles t.MouseEnter
        If MouseMoving Then Exit Sub

    End Sub
    Private Sub tmIdx_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles t.MouseLeave

    End Sub

    Private Sub tmidx_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles t.MouseMove

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Draws the same tick lines as ScheduleBuilder_Paint, with the same x formula.
        Dim myPen As Pen
        Dim mygrfx As Graphics = Me.CreateGraphics
        Dim x1, minX1 As Integer
        myPen = New Pen(Color.Black)
        myPen.Width = 1
        With t
            For x1 = 1 To 9
                minX1 = x1 * TXTWIDTH + LEFTOFFSET + (x1 - 1) * 11 * TXTWIDTH
                mygrfx.DrawLine(myPen, minX1, 120 + .Height, minX1, TOPOFFSET + .Height)
                mygrfx.DrawLine(myPen, minX1, 120 + .Height, minX1 + 2, 120 + .Height)
            Next x1
        End With


    End Sub

    Private Sub Buildlist()
        Dim bInInterval As Boolean = False
        Dim minX As Short
        Dim maxX As Short
        Dim x As Short
        Dim y As Short
        Dim cellColor As String
        ListBox1.Items.Clear()
        For y = 1 To 7
            minX = 0
            maxX = 0
            bInInterval = False
            ' Scans one day for runs of marked cells; a run closes at the first clear cell or at
            ' the end of the row, e.g. Monday cells 5 to 8 marked gives PutEntry(2, 5, 8).
            For x = 1 To 96

                cellColor = txtarray(y, x).backcolor.ToString
                If cellColor = markColor.ToString Then
                    maxX = x
                    If Not bInInterval Then
                        bInInterval = True
                        minX = x
                    End If
                Else
                    If bInInterval Then
                        PutEntry(y, minX, maxX)
                    End If
                    bInInterval = False
                End If
            Next
            If bInInterval Then
                PutEntry(y, minX, maxX)
            End If
        Next
    End Sub

    Private Sub PutEntry(ByVal intDay As Short, ByVal intStart As Short, ByVal intEnd As Short)
        Dim x As Short
        Dim y As Short
        Dim minx As Short
        Dim endx As Short
        Dim strire As String
        Dim striStart As String
        Dim str As String
        str = txtLabels(intDay).Text
        ' The start uses intStart - 1 because cell n begins at quarter hour n - 1; cell 5 gives
        ' hour 1, minute 0, written 01:00A.M.
        x = (intStart - 1) \ 4
        y = ((intStart - 1) Mod 4) * 15
        If x < 12 Then
            striStart = "A.M."
        Else
            striStart = "P.M."
        End If
        If x = 0 Then x = 12
        If x > 12 Then x -= 12
        ' The end uses intEnd itself because cell n ends at quarter hour n; cell 8 gives
        ' 02:00A.M., so the entry reads Mon 01:00A.M. - 02:00A.M.
        minx = (intEnd) \ 4
        endx = ((intEnd) Mod 4) * 15
        If minx < 12 Then
            strire = "A.M."
        Else
            strire = "P.M."
        End If
        If minx = 0 Then minx = 12
        ' Cell 96 ends at quarter hour 96, hour 24, which is shown as 12:00A.M.; both statements
        ' after Then belong to the If.
        If minx = 24 Then minx = 12 : strire = "A.M."
        If minx > 12 Then minx -= 12 : strire = "P.M."
        str = txtLabels(intDay).Text & " "

        str &= Format(x, "00") & ":" & Format(y, "00") & striStart & " - "

        str &= Format(minx, "00") & ":" & Format(endx, "00") & strire
        Me.ListBox1.Items.Add(str)
    End Sub

    Private Sub SetCursor(ByVal c As Cursor)
        Dim ctrl As Control
        For Each ctrl In Me.Controls
            ' Sets Cursor.Current to c; no control's own Cursor property is changed.
            Cursor.Current = c
        Next
    End Sub

    Private Sub Timer1_Tick( _
    ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles Timer1.Tick

        ' Blinks the message every 250 ms while marking is active.
        lblMsg.Visible = Not (lblMsg.Visible)

    End Sub

    Private Sub cmdNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNew.Click
        ' Pending changes are offered for saving before the grid is cleared.
        If CancelClose() Then
            Exit Sub
        End If
        SetupNewSched()
        bDataChanged = False
    End Sub

    Private Sub cmdApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdApply.Click
        ' Saves and keeps the form open; UpdateSched has already shown any error.
        UpdateSched()
    End Sub

    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSave.Click
        ' The form closes only after a successful save; Closing then finds bDataChanged False and
        ' does not prompt.
        If Not UpdateSched() Then Exit Sub
        Me.Close()
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        ' Goes through the Closing handler, so unsaved changes are still offered for saving.
        Close()
    End Sub

    Private Sub CmdDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdDel.Click
        Dim i As Integer
        Dim x As Long
        Dim action As MsgBoxResult
        Dim str As String = ""
        ' A schedule that was never stored has nothing to delete.
        If rID = 0 Then Exit Sub
        If bReadOnly Then
            Aj_1953("Standard Schedules can NOT be deleted.", PutMsgTypes.gblInfo, 0)
            Exit Sub
        End If
        OpenDB(connSched)
        ' Counts reports that point at this schedule so the confirmation can warn about them.
        With sqlCommandSched
            .CommandText = "Select count(*) from Reports" _
            & " where rschedid=" & rID
            .Connection = connSched
            x = .ExecuteScalar
        End With
        If x > 0 Then
            str = "This schedule is used in " & x & " reports." & vbCrLf
            str &= "The reports attached to this schedule will be deleted." & vbCrLf
        End If
        str &= "Delete?"
        action = Aj_1953(str, PutMsgTypes.gblCancelOk, 0)
        ' Anything other than Ok aborts, closing the connection opened above.
        If action <> MsgBoxResult.Ok Then
            CloseDB(connSched)
            Exit Sub
        End If
        On Error GoTo DeleteFailed
        Dim strSQL As String = " delete from schedules"
        strSQL = strSQL & " where SchedulesPK=" & rID
        With sqlCommandSched
            .CommandText = strSQL
            x = .ExecuteNonQuery
        End With

        ' Attached reports are updated rather than removed: rFlags is set to 0 on every row whose
        ' rSchedID is the deleted key.
        strSQL = "update Reports"
        strSQL = strSQL & " set rFlags=" & 0 & " "
        strSQL = strSQL & " where rSchedID=" & rID
        With sqlCommandSched
            .CommandText = strSQL
            ' Errors from the report update are shown in a message box instead of raised; the
            ' schedule row is already gone by then.
            On Error Resume Next
            x = .ExecuteNonQuery

            If Err.Number Then
                MsgBox("Error:" & Err.Number & " " & Err.Description)
            End If
        End With

        CloseDB(connSched)
        ' Removes only the first list entry whose text equals the combo's current text.
        For i = 0 To Me.cmbSchedName.Items.Count - 1
            If Me.cmbSchedName.Text = Me.cmbSchedName.Items(i) Then
                cmbSchedName.Items.RemoveAt(i)
                Exit For
            End If
        Next
        SetupNewSched()
        Exit Sub

DeleteFailed:
        CloseDB(connSched)
        Throw Err.GetException()
    End Sub

#Region " Support subroutines "

    Private Sub SetupNewSched()

        Dim x, y As Short

        ' The placeholder name that UpdateSched refuses to save under.
        cmbSchedName.Text = "<NEW>"
        cmbSchedName.SelectedIndex = -1
        For y = 1 To 7
            For x = 1 To 96
                txtarray(y, x).BackColor = clearColor
            Next
        Next
        Buildlist()
        ' A new schedule starts with the holiday box checked.
        chkHoliday.Checked = True
        cmbSchedName.Focus()
        rID = 0
        szSchedName = cmbSchedName.Text
        lastcmbName = cmbSchedName.Text
        ' The grid was just cleared, so the map holds STRING_NO in every position.
        szSchedTimeIndexMap = SetupMap()
        szDesc = ""
        bHoliday = chkHoliday.Checked
        bReadOnly = False
        ' Reset last because changing the holiday box raises its handler, which sets bDataChanged.
        bDataChanged = False

    End Sub
    Private Function UpdateSched() As Boolean
        Dim X As Long
        Dim SQL As String
        Dim rslt As MsgBoxResult
        ' Read-only schedules are refused before anything is read from the form.
        If bReadOnly Then
            Aj_1953("Standard schedules cannot be modified", PutMsgTypes.gblInfo, 0)
            Return False
        End If
        If cmbSchedName.Text = "" Or _
            cmbSchedName.Text = "<NEW>" Then
            Aj_1953("Schedule name can not be empty.", PutMsgTypes.gblError, 0)
            cmbSchedName.Focus()
            Return False
        End If
        szSchedName = cmbSchedName.Text
        szDesc = txtSchedDesc.Text
        bHoliday = chkHoliday.Checked
        ' The map is always rebuilt from the grid, so the cells are the only source of the saved
        ' slots.
        szSchedTimeIndexMap = SetupMap()
        ' the first thing we want to do is verify that a name is being 
        ' entered that is not currently in the databbase.
        OpenDB(connSched)
        'if we are creating a new schedule then rid will be 0
        If rID = 0 Then
            ' For an unsaved schedule, looks up the name; ExecuteScalar returns Nothing when no
            ' row matches, which becomes 0 in rID, otherwise the existing key, so a taken name
            ' turns the save into an overwrite of that row.
            With sqlCommandSched
                .CommandText = _
                "select schedulespk from schedules" & _
                " where schedname=" & QuoteText(szSchedName)
                .Connection = connSched
                rID = .ExecuteScalar
            End With
            If rID <> 0 Then
                rslt = Aj_1953("Schedule name already exists." & vbCrLf & _
                      "Overwrite?", PutMsgTypes.gblCancelOk, 0)
                If rslt <> MsgBoxResult.Ok Then
                    ' Declining the overwrite puts rID back to 0 so the schedule stays unsaved.
                    rID = 0
                    CloseDB(connSched)
                    Return False
                End If
            End If
        End If
        ' A known key updates the row in place; otherwise a new row is inserted. ReadOnly is
        ' written False either way, so a schedule saved from this screen is never a standard one.
        If rID > 0 Then
            SQL = "update Schedules"
            SQL = SQL & " set SchedName=" & QuoteText(szSchedName) & COM_SPC
            SQL = SQL & " Description=" & QuoteText(szDesc) & COM_SPC
            SQL = SQL & " ReadOnly=" & False & COM_SPC
            SQL = SQL & " Holiday=" & bHoliday & COM_SPC
            SQL = SQL & " IdxMap=" & QuoteText(szSchedTimeIndexMap) & " "
            SQL = SQL & " where SchedulesPK=" & rID
        Else
            SQL = "insert into schedules"
            SQL = SQL & " (schedname" & COM_SPC & "description" & COM_SPC & "readonly" & COM_SPC & "holiday" & COM_SPC & "idxmap)"
            SQL = SQL & " values (" _
                       & QuoteText(szSchedName) & COM_SPC _
                       & QuoteText(szDesc) & COM_SPC _
                       & False & COM_SPC _
                       & bHoliday & COM_SPC _
                       & QuoteText(szSchedTimeIndexMap) & COM_END
        End If
        With sqlCommandSched
            .CommandText = SQL
            Try
                X = .ExecuteNonQuery
            Catch ex As Exception
                ' A failed write shows the error and returns False, so OK leaves the form open.
                Aj_1953("Error writing schedules table" & ex.Message, PutMsgTypes.gblError, 0)
                CloseDB(connSched)
                Return False
            End Try
        End With
        ' if this was a new schedule then we need to add the new schedulid
        ' from the table to the combobox and reset the rid to be equal to 
        ' the schedulespk so if the user clicks apply again we call and
        ' application error.
        If rID = 0 Then
            cmbSchedName.Items.Add(szSchedName)
            With sqlCommandSched
                ' @@identity is read on the same open connection as the insert, which is why it
                ' comes before CloseDB; it gives rID the new row's key so a second Apply updates
                ' instead of inserting again.
                .CommandText = "Select @@identity"
                .Connection = connSched
                rID = .ExecuteScalar
            End With
        End If
        lastcmbName = szSchedName
        CloseDB(connSched)
        bDataChanged = False
        obnetoMainref.StatusBar1.Panels(0).Text = "Schedule was successfully saved to the database."
        Return True
    End Function
    Private Function SetupMap() As Object
        ' Starts as 672 spaces and has each position replaced in place by the Mid statement.
        Dim newIdxMap As String = Space(672)
        Dim i As Short
        Dim j As Short
        Dim index As Short
        For j = 1 To 7
            For i = 1 To 96
                index = (j - 1) * 96 + i
                ' Only cells showing exactly clearColor count as off; any other colour is written
                ' as STRING_YES.
                If txtarray(j, i).BackColor.ToString = clearColor.ToString Then
                    Mid(newIdxMap, index, 1) = STRING_NO
                Else
                    Mid(newIdxMap, index, 1) = STRING_YES
                End If
            Next
        Next
        Return newIdxMap
    End Function

#End Region

    Private Sub txtSchedDesc_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSchedDesc.TextChanged
        ' Marks unsaved changes so CancelClose will prompt; changes made by code also raise this,
        ' which is why the loaders reset bDataChanged afterwards.
        bDataChanged = True
    End Sub

    Private Sub chkHoliday_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkHoliday.CheckedChanged
        bDataChanged = True
    End Sub

    Private Sub cmbSchedName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbSchedName.TextChanged

    End Sub
End Class
