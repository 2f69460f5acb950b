''' <summary>
''' Shows the application's scout.log in a rich text box and lets the user empty it. Loading checks
''' the file size first: above 20,000,000 bytes it refuses and advises clearing, and above 1,000,000
''' it asks for confirmation. Clearing writes the emptied box back over the same path, so it depends
''' on Load having set SysLogFile. Utils.Prologue runs on load and Utils.Epilogue on closing.
''' </summary>
Public Class ViewSysLog

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Full path to scout.log under the application path; set in Load and reused by Clear to
    ''' overwrite the file.
    ''' </summary>
    Dim SysLogFile As String

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    Private Sub ViewSysLog_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Utils.Prologue(Me)
        Dim iBytes As Long = 0
        Me.Cursor = Cursors.AppStarting
        SysLogFile = Globals.AddBackslash(Globals.g.AppPath) & "scout.log"
        Try
            iBytes = FileLen(SysLogFile)

            ' Integer division reports whole megabytes, e.g. 25,400,000 bytes shows 25; in this
            ' case the file is not loaded at all.
            If iBytes > 20000000 Then
                Utils.PutMsg("The system log exceeds " & Format(CStr(iBytes \ 1000000), "General Number") & _
                          "Mb and may take a long time to load." & vbNewLine & "Please clear the system log (use the Clear" & _
                          " button below)" & vbNewLine & _
                          "and try again." & vbNewLine & _
                          "Note: ScoutWare errors are saved in " & vbNewLine & _
                          "  "".\log\errors.log""" & vbNewLine & _
                          "Note: ScoutWare event log is saved in " & vbNewLine & _
                          "  "".\log\scout.log""", Globals.PutMsgTypes.gblInfo, 0)
                Exit Sub
            End If

            ' Between 1,000,000 and 20,000,000 bytes the load goes on only when PutMsg returns 1
            ' from the Cancel/OK prompt.
            If iBytes > 1000000 Then
                If Utils.PutMsg("The system log exceeds " & Format(CStr(iBytes \ 1000000), "General Number") & _
                          "Mb and may take a long time to load." & vbNewLine & "Are you sure you want to continue?", _
                          Globals.PutMsgTypes.gblCancelOk, 0) <> 1 Then
                    Exit Sub
                End If
            End If

            RichTextBox1.LoadFile(SysLogFile, RichTextBoxStreamType.PlainText)
        Catch ex As Exception
            ' Error 53 is VB's File not found, so a missing log leaves the box empty without any
            ' message.
            If Err.Number <> 53 Then
                Utils.PutMsg("File Error: " & ex.Message, Globals.PutMsgTypes.gblInfo, 0)
            End If
        Finally
            ' Restores the cursor on every path, including the early Exit Sub returns inside the
            ' Try.
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub cmdClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClear.Click
        If Utils.PutMsg("This action will permanently delete all entries from the system log." & _
                        vbNewLine & "Would you like to continue?", Globals.PutMsgTypes.gblCancelOk, 0) <> 1 Then
            Exit Sub
        End If
        Me.Cursor = Cursors.WaitCursor
        Try
            RichTextBox1.Clear()
            ' Saving the emptied box truncates the file on disk; this runs only after the
            ' confirmation prompt returned 1.
            RichTextBox1.SaveFile(SysLogFile, RichTextBoxStreamType.PlainText)
        Catch ex As Exception
            Utils.PutMsg("Clear Log Error: " & ex.Message, Globals.PutMsgTypes.gblError, 0)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub ViewSysLog_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' Keeps the text box 80 pixels above the form's bottom edge; heights under 100 snap to 80
        ' first, e.g. 90 becomes 80.
        If Me.Height < 100 Then
            Me.Height = 80
        End If
        RichTextBox1.Height = Me.Height - RichTextBox1.Top - 80
    End Sub

    Private Sub ViewSysLog_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Utils.Epilogue(Me)
    End Sub

End Class
