#Region " Imports "

Imports System.Data.OleDb
Imports ADODB
Imports VB = Microsoft.VisualBasic
#End Region

''' <summary>
''' Dialog that edits one weekly schedule at a time as a 7 x 96 grid of 15-minute labels, stored as
''' a 672-character Y/N string in tblTable_Schedules.
''' </summary>
Public Class ScheduleBuilder

#Region " Enter code here: "
    ''' <summary>
    ''' Grid geometry. The hit test in tmIdx_MouseDown reverses these numbers, so layout and hit
    ''' test must change together.
    ''' </summary>
    Const TXTHEIGHT As Integer = 16
    Const TXTWIDTH As Integer = 6
    Const LEFTOFFSET As Integer = 60
    Const TOPOFFSET As Integer = 140

    Dim bReadOnly As Boolean
#End Region

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#Region " Dimension variables, structures, etc. "
    ''' <summary>
    ''' row holds the day (1 = Sunday .. 7) and col holds the slot (1 .. 96), in the same order as
    ''' the txtarray indexes.
    ''' </summary>
    Public Structure GridPoint
        Dim row As Short
        Dim col As Short
    End Structure
    ''' <summary>
    ''' Used 1-based. Index 0 in either dimension is never filled, so code must not touch it.
    ''' </summary>
    Private txtarray(7, 96) As Label 'the array of timeslice labels
    Private txtLabels(7) As Label 'the array of labels on left side showing which day
    Private MouseMoving As Boolean
    Private mStrt As GridPoint 'starting point while moving mouse
    Private MouseMark As Boolean 'whether you are marking the area or clearing it
    Private markColor As Color = Color.Blue 'the color the timeslices will show if marked for the schedule
    Private clearColor As Color = Color.White 'the color the timeslices will show if NOT marked

    'ids for the controls
    Dim rID As Integer 'schedule key - to master table
    Dim szSchedTimeIndexMap As String  '672 char string  which maps the map - each char represents the next 15 minutes of the week (96 times/day * 7 days = 672)
    Dim szSchedName As String 'schedule name
    Dim szDesc As String 'schedule description
    Dim bHoliday As Boolean 'True = holiday schedule
    Dim lastcmbName As String
    Private connSched As OleDbConnection = New OleDbConnection
    Private sqlCommandSched As OleDbCommand = New OleDbCommand
    Dim bDataChanged As Boolean 'toggled to True if there is a datachange and the form needs to be saved when closing
    Dim bSwitchingSched As Boolean 'True while the dropdown text is set back to the loaded schedule name

#End Region

#Region " Me.* - Form Events - Load, Paint, Closing "

    ''' <summary>
    ''' Builds the day labels, the hour labels and the 672 slot labels before loading any data.
    ''' InitializeTable, Buildlist and SetupMap all assume txtarray is fully populated.
    ''' </summary>
    Private Sub ScheduleBuilder_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Prologue(Me)

        Timer1.Enabled = False
        ' Blink rate for lblMsg while a range is being marked. Timer1_Tick toggles its visibility.
        Timer1.Interval = 250

        lblMsg.Text = "Instructions: Drag mouse across times in grid to toggle between times desired for day(s) and times not desired for day(s)"
        lblMsg.Cursor = Cursors.Hand

        Dim dayLoop As Integer
        For dayLoop = 1 To 7 'set up day labels
            Dim tmpLabel As New Label
            tmpLabel.BorderStyle = BorderStyle.None
            tmpLabel.BackColor = SystemColors.Control
            tmpLabel.Height = TXTHEIGHT
            tmpLabel.Width = 48
            tmpLabel.Left = LEFTOFFSET - tmpLabel.Width
            tmpLabel.Top = TOPOFFSET + (dayLoop * tmpLabel.Height)

            Select Case dayLoop
                Case 1 : tmpLabel.Text = "Sunday"
                Case 2 : tmpLabel.Text = "Monday"
                Case 3 : tmpLabel.Text = "Tuesday"
                Case 4 : tmpLabel.Text = "Wednesday"
                Case 5 : tmpLabel.Text = "Thursday"
                Case 6 : tmpLabel.Text = "Friday"
                Case 7 : tmpLabel.Text = "Saturday"

            End Select
            txtLabels(dayLoop) = tmpLabel
            Me.Controls.Add(txtLabels(dayLoop))

        Next dayLoop

        Dim hrLabels(9) As Label

        For dayLoop = 1 To 9 'set up hour labels
            Dim tmpLabel As New Label
            tmpLabel.BorderStyle = BorderStyle.None
            tmpLabel.BackColor = SystemColors.Control
            tmpLabel.Height = TXTHEIGHT
            tmpLabel.Width = 48
            ' Uses the same x formula as the tick marks in ScheduleBuilder_Paint, shifted 2 px
            ' right so each label sits just past its tick.
            tmpLabel.Left = ((dayLoop * TXTWIDTH) + LEFTOFFSET) + ((dayLoop - 1) * 11 * TXTWIDTH) + 2
            tmpLabel.Top = 129


            Select Case dayLoop
                Case 1 : tmpLabel.Text = "12 AM"
                Case 2 : tmpLabel.Text = "3 AM"
                Case 3 : tmpLabel.Text = "6 AM"
                Case 4 : tmpLabel.Text = "9 AM"
                Case 5 : tmpLabel.Text = "12 PM"
                Case 6 : tmpLabel.Text = "3 PM"
                Case 7 : tmpLabel.Text = "6 PM"
                Case 8 : tmpLabel.Text = "9 PM"
                Case 9 : tmpLabel.Text = "12 AM"

            End Select
            hrLabels(dayLoop) = tmpLabel
            Me.Controls.Add(hrLabels(dayLoop))

        Next dayLoop

        Dim timeLoop As Integer
        For dayLoop = 1 To 7
            For timeLoop = 1 To 96
                'For each slice of the grid - create a small label to represent a block of time (e.g. The interval of time from 11:00 - 11:15 AM
                t = New Label
                t.BorderStyle = BorderStyle.FixedSingle
                t.BackColor = Color.White
                t.Height = TXTHEIGHT
                t.Width = TXTWIDTH
                ' Slot n of day d lands at Left = 60 + 6n and Top = 140 + 16d. The hit test
                ' divides these back out.
                t.Left = LEFTOFFSET + (timeLoop * t.Width)
                t.Top = TOPOFFSET + (dayLoop * t.Height)

                ' Every slot label shares the same handlers, which tell slots apart only by the
                ' sender's position.
                AddHandler t.MouseDown, AddressOf tmIdx_MouseDown
                AddHandler t.MouseUp, AddressOf tmIdx_MouseUp
                AddHandler t.MouseMove, AddressOf tmidx_MouseMove
                AddHandler t.MouseEnter, AddressOf tmIdx_MouseEnter
                AddHandler t.MouseLeave, AddressOf tmIdx_MouseLeave

                txtarray(dayLoop, timeLoop) = t
                Me.Controls.Add(txtarray(dayLoop, timeLoop))

            Next timeLoop
        Next dayLoop

        LoadSchedules()  'loads the schedule names into the dropdown
        SetupNewSched() 'loads master table entry field controls from next available "new" row

        ' Reset after SetupNewSched, because setting chkHoliday there fires CheckedChanged and
        ' sets the flag.
        bDataChanged = False 'toggled to True if there is a datachange and the form needs to be saved when closing
        Cursor.Current = Cursors.Default

    End Sub

    ''' <summary>
    ''' Draws one tick every 72 px, which is 12 slots. The first tick is at x = 66, the left edge of
    ''' slot 1.
    ''' </summary>
    Private Sub ScheduleBuilder_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint

        Dim g As Graphics = Me.CreateGraphics()
        Dim Pen As New Pen(Color.Black)
        Pen.Width = 1

        Dim dayLoop As Integer
        Dim x1, x2, y1, y2 As Integer

        y1 = 120 + t.Height
        y2 = TOPOFFSET + t.Height

        For dayLoop = 1 To 9
            x1 = ((dayLoop * TXTWIDTH) + LEFTOFFSET) + ((dayLoop - 1) * 11 * TXTWIDTH)
            x2 = x1

            g.DrawLine(Pen, x1, y1, x2, y2)
            g.DrawLine(Pen, x1, y1, x2 + 2, y1)

        Next dayLoop

        Pen.Dispose()
        g.Dispose()

    End Sub

    Private Sub ScheduleBuilder_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

        ' The close is cancelled when the user picks Cancel or when the save fails. Epilogue runs
        ' only once closing goes ahead.
        e.Cancel = CancelClose() 'need to check for unsaved changes
        If e.Cancel Then Exit Sub
        Cursor.Current = Cursors.Default

        Epilogue(Me)

    End Sub
    ''' <summary>
    ''' Returns True to stop the pending action. Prompts only when bDataChanged is set and the row
    ''' is not read-only.
    ''' </summary>
    Private Function CancelClose() As Boolean

        If bDataChanged And Not bReadOnly Then
            Select Case obnetoMsg("Do you want to save changes?", PutMsgTypes.gblCancelOk, 3)
                Case MsgBoxResult.Yes
                    ' A failed save keeps the form open, so no edits are lost.
                    If Not UpdateSched() Then Return True
                Case MsgBoxResult.No 'Continue with maintenance update
                Case MsgBoxResult.Cancel 'If user hit Cancel then return - don't process update
                    Return True 'True=Cancel the form close
            End Select
        End If
        Return False 'False=Continue to close the form
    End Function


#End Region

#Region " LoadSchedules() - Loads the schedule names into the combo box "

    Private Sub LoadSchedules()
        obnetoOpen(connSched)

        'load up the schedule name dropdown lists
        sqlCommandSched.CommandText = "SELECT lngSchedID, strSchedName FROM tblTable_Schedules ORDER BY strSchedName"
        sqlCommandSched.Connection = connSched

        Dim rdrlst As OleDbDataReader = sqlCommandSched.ExecuteReader()

        cmbSchedName.BeginUpdate()
        ' Sorting is switched off while filling and back on afterwards, so the combo ends up
        ' sorted whatever order the reader returns.
        cmbSchedName.Sorted = False
        cmbSchedName.Items.Clear()

        While rdrlst.Read()
            cmbSchedName.Items.Add(rdrlst("strSchedName"))
        End While
        cmbSchedName.Sorted = True
        cmbSchedName.EndUpdate()
        rdrlst.Close()

        obnetoClose(connSched)
    End Sub


#End Region

#Region "Schedule Name Select Changed Event"

    Private Sub cmbSchedName_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbSchedName.SelectedIndexChanged
        'if the user changes the schedule - we need to check for unsaved updates to the prior schedule - allow user to cancel if necessary to save

        If bSwitchingSched Then Exit Sub
        Dim newName As String = cmbSchedName.Text
        bSwitchingSched = True
        cmbSchedName.Text = lastcmbName
        Dim bCancel As Boolean = CancelClose()
        If Not bCancel Then cmbSchedName.Text = newName
        bSwitchingSched = False
        If bCancel Then Exit Sub 'Check if user wants to cancel out of this new schedule in dropdown

        ' When CancelClose returns True, nothing is reloaded, so the grid and fields still hold
        ' the earlier schedule.
        obnetoOpen(connSched)

        'load up the schedule details --> also buils up the map of time slice for the schedule
        sqlCommandSched.CommandText = "SELECT * from tblTable_Schedules WHERE strSchedName = " & obnetoQuote(cmbSchedName.Text)
        sqlCommandSched.Connection = connSched

        Dim rdTS As OleDbDataReader = sqlCommandSched.ExecuteReader()

        If rdTS.Read Then
            ' A map shorter than 672 characters leaves the missing slots cleared, because Mid
            ' returns an empty string past the end.
            InitializeTable(rdTS("strSchedTimeIndexMap"))

            szSchedTimeIndexMap = rdTS("strSchedTimeIndexMap")
            chkHoliday.Checked = rdTS("booHoliday")
            txtSchedDesc.Text = rdTS("strSchedDesc")
            rID = rdTS("ID")


            bReadOnly = rdTS("bitReadOnly")


        Else
            'This is a new entry - initialize constants defaults and clear the time slice map
            InitializeTable("")

            szSchedTimeIndexMap = SetupMap()
            chkHoliday.Checked = False
            txtSchedDesc.Text = ""
            bReadOnly = False
            rID = 0
        End If

        ' The list is rebuilt from the grid colours, so it runs after InitializeTable has painted
        ' them.
        Buildlist()

        lastcmbName = cmbSchedName.Text
        szSchedName = lastcmbName
        szDesc = txtSchedDesc.Text
        bHoliday = chkHoliday.Checked
        rdTS.Close()

        obnetoClose(connSched)
        ' Cleared last, because filling chkHoliday and txtSchedDesc above fires their change
        ' handlers, which set the flag.
        bDataChanged = False
    End Sub

#End Region


    ''' <summary>
    ''' Paints each slot from the map. Only "Y" marks a slot, so an empty string or any other
    ''' character clears it.
    ''' </summary>
    Private Sub InitializeTable(ByVal IdxMap As String)

        Dim tmIdx As Integer
        Dim dayLoop As Short
        Dim timeLoop As Short
        For dayLoop = 1 To 7
            For timeLoop = 1 To 96
                ' Example: Monday (day 2), slot 37 (09:00-09:15) maps to position 96 + 37 = 133.
                tmIdx = ((dayLoop - 1) * 96) + timeLoop
                If Mid(IdxMap, tmIdx, 1) = "Y" Then
                    txtarray(dayLoop, timeLoop).BackColor = markColor
                Else
                    txtarray(dayLoop, timeLoop).BackColor = clearColor
                End If

            Next timeLoop
        Next dayLoop
    End Sub

    Private Sub tmIdx_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles t.Click

    End Sub
    ''' <summary>
    ''' Holds the label most recently created in the Load loop. The Handles clauses here bind only
    ''' that one instance; the other slots use the AddHandler calls.
    ''' </summary>
    Private WithEvents t As Label

    ''' <summary>
    ''' The first left press anchors the range. Each later left press fills the rectangle from the
    ''' anchor to the clicked slot. A right press ends marking.
    ''' </summary>
    Private Sub tmIdx_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles t.MouseUp

        If e.Button = MouseButtons.Left Then
            Dim edX As Short
            Dim edY As Short
            Dim tdY As Short
            Dim tdX As Short
            Dim cmpColor As Color

            If MouseMoving Then

                ' Inverts the layout formulas. Example: Top 188 gives (188 - 140) \ 16 = day 3,
                ' and Left 120 gives (120 - 60) \ 6 = slot 10.
                edY = (sender.top - TOPOFFSET) \ TXTHEIGHT
                edX = (sender.left - LEFTOFFSET) \ TXTWIDTH


                If MouseMark Then
                    cmpColor = markColor
                Else
                    cmpColor = clearColor
                End If

                ' Min and Max let the range be dragged in any direction. Every slot in the
                ' rectangle gets the mode colour, whatever it showed before.
                For tdY = System.Math.Min(edY, mStrt.row) To System.Math.Max(edY, mStrt.row)
                    For tdX = System.Math.Min(edX, mStrt.col) To System.Math.Max(edX, mStrt.col)
                        txtarray(tdY, tdX).BackColor = cmpColor
                    Next tdX
                Next tdY

            Else
                mStrt.row = (sender.top - TOPOFFSET) \ TXTHEIGHT
                mStrt.col = (sender.left - LEFTOFFSET) \ TXTWIDTH

                MouseMoving = True
                Timer1.Enabled = True
                lblMsg.Text = "Drag mouse across times in grid to toggle between times desired for day(s) and times not desired for day(s)"

                ToggleWindow(False)

                'Get color of starting point and set so we know if we are marking the table or clearing the table
                Dim colorStart As Color
                colorStart = txtarray(mStrt.row, mStrt.col).BackColor
                ' The mode is decided by the anchor slot: starting on a clear slot marks the
                ' range, and starting on any other colour clears it.
                If colorStart.ToString = clearColor.ToString Then
                    MouseMark = True
                    txtarray(mStrt.row, mStrt.col).BackColor = markColor
                Else
                    MouseMark = False
                    txtarray(mStrt.row, mStrt.col).BackColor = clearColor
                End If

            End If
            ' A marked or cleared cell is an unsaved change.
            bDataChanged = True

        ElseIf e.Button = MouseButtons.Right Then
            ' Marking mode stays on after a left press. Only a right press ends it and restores
            ' the controls.
            MouseMoving = False

            ToggleWindow(True)

            Buildlist()

            ' Visibility is forced on, because the timer may have stopped while the label was
            ' hidden.
            Timer1.Enabled = False
            lblMsg.Visible = True
            lblMsg.Text = "Instructions: Drag mouse across times in grid to toggle between times desired for day(s) and times not desired for day(s)"
        End If
    End Sub
    ''' <summary>
    ''' Disables schedule switching, saving and deleting while a range is being marked.
    ''' </summary>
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

        Dim g As Graphics = Me.CreateGraphics()
        Dim Pen As New Pen(Color.Black)
        Pen.Width = 1

        Dim dayLoop As Integer
        Dim x1, x2, y1, y2 As Integer

        y1 = 120 + t.Height
        y2 = TOPOFFSET + t.Height

        For dayLoop = 1 To 9
            x1 = ((dayLoop * TXTWIDTH) + LEFTOFFSET) + ((dayLoop - 1) * 11 * TXTWIDTH)
            x2 = x1

            g.DrawLine(Pen, x1, y1, x2, y2)
            g.DrawLine(Pen, x1, y1, x2 + 2, y1)

        Next dayLoop
    End Sub

    ''' <summary>
    ''' Lists each run of consecutive marked slots per day. Runs never carry over midnight into the
    ''' next day.
    ''' </summary>
    Private Sub Buildlist()

        'subroutine to fill ListBox1 with descriptions of time segments selected to represent active schedule

        Dim segstart As Boolean = False
        Dim curColor As String
        Dim startTime As Short
        Dim endTime As Short

        ListBox1.Items.Clear()

        'loop through the days of the week 1 = Sunday
        Dim dayLoop As Short
        Dim timeLoop As Short
        For dayLoop = 1 To 7

            startTime = 0
            endTime = 0
            segstart = False

            'within a day, next loop through every 15 minute block - for each 15 minute block - check to see if that slice of time is included
            'meaning it is part of the schedule - aka - if the color is 'blue - markColor'
            'we check to see if we already have found a sequence (segstart = False)
            'if we already found a sequence - then segstart will be True and the code below will keep extending the "EndTime" of the segment 
            'we have found - namely - the schedule segment
            For timeLoop = 1 To 96
                ' Compares colours by ToString. Only markColor counts as marked here, but SetupMap
                ' saves any colour other than clearColor as "Y".
                curColor = txtarray(dayLoop, timeLoop).BackColor.ToString()
                If curColor = markColor.ToString Then
                    endTime = timeLoop
                    If Not segstart Then
                        segstart = True
                        startTime = timeLoop
                    End If
                Else
                    If segstart Then
                        PutEntry(dayLoop, startTime, endTime)
                    End If
                    segstart = False
                End If


            Next timeLoop

            ' Flushes a run that reaches slot 96, because the loop only emits a run when it meets
            ' a cleared slot.
            If segstart Then
                PutEntry(dayLoop, startTime, endTime)
            End If
        Next dayLoop
    End Sub

    ''' <summary>
    ''' intStart is a slot's own start, and intEnd is converted to the end of its slot. Example:
    ''' slots 37..40 give "09:00 A.M. TO 10:00 A.M.".
    ''' </summary>
    Private Sub PutEntry(ByVal intDay As Short, ByVal intStart As Short, ByVal intEnd As Short)


        Dim intEndHour, intEndMin, intStartHour, intStartMin As Short
        Dim StrtTime As String
        Dim EndTime As String
        Dim FullLit As String
        FullLit = txtLabels(intDay).Text

        ' Example: slot 1 gives hour 0, which is shown as 12:00 A.M.
        intStartHour = (intStart - 1) \ 4
        intStartMin = ((intStart - 1) Mod 4) * 15
        If intStartHour < 12 Then
            StrtTime = " A.M."
        Else
            StrtTime = " P.M."
        End If
        If intStartHour = 0 Then intStartHour = 12
        If intStartHour > 12 Then intStartHour = intStartHour - 12

        ' Using intEnd rather than intEnd - 1 gives the slot's closing time. Slot 48 gives hour
        ' 12, which is shown as 12:00 P.M.
        intEndHour = intEnd \ 4
        intEndMin = (intEnd Mod 4) * 15

        If intEndHour < 12 Then
            EndTime = " A.M."
        Else
            EndTime = " P.M."
        End If
        If intEndHour = 0 Then intEndHour = 12
        ' Slot 96 ends at hour 24, which is shown as 12:00 A.M. (midnight).
        If intEndHour = 24 Then
            intEndHour = 12
            EndTime = " A.M."
        End If
        If intEndHour > 12 Then
            intEndHour = intEndHour - 12
            EndTime = " P.M."
        End If
        FullLit = txtLabels(intDay).Text & ": "
        FullLit = FullLit & Format(intStartHour, "00") & ":" & Format(intStartMin, "00") & StrtTime & " TO "
        FullLit = FullLit & Format(intEndHour, "00") & ":" & Format(intEndMin, "00") & EndTime

        ListBox1.Items.Add(FullLit)

    End Sub

    Private Sub SetCursor(ByVal c As Cursor)
        Dim ctl As Control
        For Each ctl In Me.Controls()
            Cursor.Current = c
        Next
    End Sub

    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' Blinks the instructions while marking is active.
        lblMsg.Visible = Not lblMsg.Visible
    End Sub

    Private Sub cmdNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNew.Click
        'Request New Setup
        If CancelClose() Then Exit Sub 'Check if user wants to cancel out of this new schedule in dropdown

        SetupNewSched()
        bDataChanged = False 'toggled to True if there is a datachange and the form needs to be saved when closing

    End Sub

    Private Sub cmdApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdApply.Click
        UpdateSched()
    End Sub

    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSave.Click
        ' Closes only after a successful save. bDataChanged is then False, so Closing does not
        ' prompt again.
        If Not UpdateSched() Then Exit Sub
        Me.Close()
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    Private Sub CmdDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdDel.Click
        ' If user wants, delete this schedule

        Dim rowsAffected As Long
        Dim n As Integer
        Dim msg As String = ""
        Dim response As MsgBoxResult
        Dim strSQL As String

        ' A schedule never saved has no row to delete.
        If rID = 0 Then Exit Sub 'Nothing to delete

        If bReadOnly Then
            obnetoMsg("Sorry - This row is defined as a read-only record - can not delete", PutMsgTypes.gblInfo, 0)
            Exit Sub
        End If

        obnetoOpen(connSched)
        ' Counts the security groups that reference this schedule so the warning can show the
        ' number.
        sqlCommandSched.CommandText = "SELECT COUNT(lngSchedID) FROM tblTable_SecurityGroups WHERE lngSchedID = " & rID
        sqlCommandSched.Connection = connSched
        rowsAffected = sqlCommandSched.ExecuteScalar()
        If rowsAffected > 0 Then
            msg = "Found " & rowsAffected & " records in tblTable_SecurityGroups that point to this schedule." & vbCrLf
            msg = msg & "If you delete this row you will need to change these records to point to a new schedule or else their reference will remain null." & vbCrLf
        End If
        msg = msg & "If you proceed - this row of data will be permanently lost."

        response = obnetoMsg(msg, PutMsgTypes.gblCancelOk, 0)
        ' Any answer other than Ok closes the connection and leaves both tables untouched.
        If response <> MsgBoxResult.Ok Then obnetoClose(connSched) : Exit Sub

        ' The schedule row is deleted before the references are reset. If the UPDATE below fails,
        ' the row is already gone.
        On Error GoTo DeleteFailed
        strSQL = "DELETE FROM tblTable_Schedules"
        strSQL = strSQL & " WHERE ID = " & rID
        sqlCommandSched.CommandText = strSQL
        rowsAffected = sqlCommandSched.ExecuteNonQuery()

        'Finally - we need to update the references to the deleted schedule in the security groups table
        'set it to reference the Default Schedule
        strSQL = "UPDATE tblTable_SecurityGroups"
        strSQL = strSQL & " SET lngSchedID = " & 0 & vbCrLf
        strSQL = strSQL & " WHERE lngSchedID = " & rID
        sqlCommandSched.CommandText = strSQL
        ' Errors from the reset are reported but do not stop the combo cleanup and reset that
        ' follow.
        On Error Resume Next
        rowsAffected = sqlCommandSched.ExecuteNonQuery()
        If Err.Number Then
            MsgBox("Error number at Update=" & Err.Number & vbCrLf & Err.Description)
        End If
        obnetoClose(connSched)

        'Now remove the value from the combobox
        For n = 0 To cmbSchedName.Items.Count - 1
            ' Removes the first entry whose text matches the current name.
            If cmbSchedName.Text = cmbSchedName.Items(n) Then
                cmbSchedName.Items.RemoveAt(n)
                Exit For
            End If
        Next

        SetupNewSched()
        Exit Sub

DeleteFailed:
        obnetoClose(connSched)
        Throw Err.GetException()

    End Sub

    ''' <summary>
    ''' Resets the form to an unsaved schedule with rID = 0, so the next save inserts a new row.
    ''' </summary>
    Private Sub SetupNewSched()

        Dim dayLoop As Short
        Dim timeLoop As Short

        cmbSchedName.Text = "(New Schedule)" 'Name of new schedule
        ' "(New Schedule)" is only a placeholder. UpdateSched refuses to save under this name.
        cmbSchedName.SelectedIndex = -1

        For dayLoop = 1 To 7
            For timeLoop = 1 To 96
                txtarray(dayLoop, timeLoop).BackColor = clearColor
            Next timeLoop
        Next dayLoop
        Buildlist() 'listbox
        ' New schedules start flagged as holiday schedules.
        chkHoliday.Checked = True 'checkbox
        cmbSchedName.Focus() 'set focus

        rID = 0
        szSchedName = cmbSchedName.Text
        lastcmbName = cmbSchedName.Text
        szSchedTimeIndexMap = SetupMap()
        szDesc = "" 'intial desc is blank
        bHoliday = chkHoliday.Checked 'initial holiday flag is 'True
        bReadOnly = False 'new row is not readonly!
        ' Cleared last, because the chkHoliday assignment above sets the flag through
        ' CheckedChanged.
        bDataChanged = False 'toggled to True if there is a datachange and the form needs to be saved when closing
    End Sub

    ''' <summary>
    ''' Returns True only when the row was written. Both early checks return before the connection
    ''' is opened.
    ''' </summary>
    Private Function UpdateSched() As Boolean
        Dim sql As String
        Dim n As Long

        If bReadOnly Then
            obnetoMsg("Sorry - This row is defined as a read-only record - cannot apply changes", PutMsgTypes.gblInfo, 0)
            Return False
        End If

        If cmbSchedName.Text = "" Or cmbSchedName.Text = "(New Schedule)" Then
            obnetoMsg("Need to enter a schedule name before saving", PutMsgTypes.gblError, 0)
            cmbSchedName.Focus()
            Return False
        End If

        szSchedName = cmbSchedName.Text
        szDesc = txtSchedDesc.Text
        bHoliday = chkHoliday.Checked
        szSchedTimeIndexMap = SetupMap()

        obnetoOpen(connSched)

        ' With no known ID, an existing row with the same name is looked up so that a duplicate is
        ' not inserted.
        If rID = 0 Then
            'first check to see if this schedule already exists - (This is just a check in case the user hits F5 while the program is running - which would reset the rID=0)
            sqlCommandSched.CommandText = "SELECT ID FROM tblTable_Schedules WHERE strSchedName = " & obnetoQuote(szSchedName)
            sqlCommandSched.Connection = connSched
            ' When no row matches, ExecuteScalar returns Nothing, which converts to 0, so rID
            ' stays 0.
            rID = sqlCommandSched.ExecuteScalar
            ' Any nonzero ID means the name is taken. Declining resets rID to 0 and saves nothing.
            If rID Then
                'Schedule name already exists - verify user wants to update existing schedule
                If obnetoMsg("Schedule name already exists in database." & vbCrLf & " Do you want to save changes to existing row?", PutMsgTypes.gblCancelOk, 0) <> MsgBoxResult.Ok Then
                    'user doesn't want to save record
                    rID = 0
                    obnetoClose(connSched)
                    Return False
                End If
            End If
        End If

        If rID > 0 Then
            'update an existing row - this row has been viewed by user or the schedule name already exists in db
            sql = "UPDATE tblTable_Schedules"
            sql = sql & " SET strSchedName=" & obnetoQuote(szSchedName) & ","
            sql = sql & " strSchedDesc=" & obnetoQuote(szDesc) & ","
            ' Every save writes the read-only column as False.
            sql = sql & " bitReadOnly=" & False & "," 'NOTE: Readonly field only managed manually by IT - not viewable to users - even admin!
            sql = sql & " booHoliday=" & bHoliday & ","
            sql = sql & " strSchedTimeIndexMap=" & obnetoQuote(szSchedTimeIndexMap) & " "
            sql = sql & " WHERE ID = " & rID
        Else
            'create a brand new row - definitely don't have a matching row already
            sql = "INSERT INTO tblTable_Schedules"
            sql = sql & " (strSchedName, strSchedDesc, bitReadOnly, booHoliday, strSchedTimeIndexMap)"
            sql = sql & " VALUES(" & obnetoQuote(szSchedName) & "," & obnetoQuote(szDesc) & "," & False & "," & bHoliday & "," & obnetoQuote(szSchedTimeIndexMap) & ")" 'NOTE: Readonly field only managed manually by IT - not viewable to users - even admin!
        End If

        sqlCommandSched.CommandText = sql
        ' On failure the connection is closed and False is returned, so bDataChanged keeps its
        ' value.
        Try
            n = sqlCommandSched.ExecuteNonQuery()
        Catch ex As Exception
            obnetoMsg("Error Updating Row - No Changes were saved: " & ex.Message, PutMsgTypes.gblError, 0)
            obnetoClose(connSched)
            Return False
        End Try

        ' rID is still 0 only when the row was just inserted.
        If rID = 0 Then
            'Get the new ID
            cmbSchedName.Items.Add(szSchedName)
            'sql to get the ID for inserting records into many to many table
            sqlCommandSched.CommandText = "SELECT @@Identity"
            ' @@Identity is scoped to the connection, so it must run on connSched before
            ' obnetoClose.
            sqlCommandSched.Connection = connSched
            rID = sqlCommandSched.ExecuteScalar()
        End If

        'Copy Current to Last fields
        lastcmbName = szSchedName

        obnetoClose(connSched)

        bDataChanged = False
        obnetoMainref.StatusBar1.Panels(0).Text = "Schedule was successfully saved to the database."
        Return True
    End Function

    ''' <summary>
    ''' Always returns exactly 672 Y/N characters, because Space(672) sizes the buffer and every
    ''' position is overwritten.
    ''' </summary>
    Private Function SetupMap()

        Dim pmtrIdx As String 'the text rep'n of the map of the schedule 'Y/N' flags
        Dim tmIdx As Short
        Dim dayLoop As Short
        Dim timeLoop As Short

        'Read the 672 timeslice labels and generate text string to store in database
        pmtrIdx = Space(672)
        For dayLoop = 1 To 7
            For timeLoop = 1 To 96
                tmIdx = ((dayLoop - 1) * 96) + timeLoop
                ' Any colour other than clearColor is saved as "Y".
                If txtarray(dayLoop, timeLoop).BackColor.ToString = clearColor.ToString Then
                    Mid(pmtrIdx, tmIdx, 1) = "N"
                Else
                    Mid(pmtrIdx, tmIdx, 1) = "Y"
                End If

            Next timeLoop
        Next dayLoop

        Return (pmtrIdx)

    End Function

#Region " Data change tracking "

    Private Sub txtSchedDesc_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSchedDesc.TextChanged
        bDataChanged = True
    End Sub
    Private Sub chkHoliday_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkHoliday.CheckedChanged
        bDataChanged = True
    End Sub


    Private Sub cmbSchedName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbSchedName.TextChanged
    End Sub

#End Region
End Class
