Option Strict On
Option Explicit On 

Imports VB = Microsoft.VisualBasic
''' <summary>
''' Shows the application's log file, Log.rtf in the folder built by Aj_937 from the application
''' path, in a read-only box and lets the user wipe it. Load sets SysLogFile, which Clear later
''' overwrites, so clearing relies on Load having run first. Prologue in Load and Epilogue in
''' Closing bracket the form's life.
''' </summary>
Public Class ViewSysLog

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    Private SysLogFile As String

    Private Sub ViewSysLog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Aj_1921.Prologue(Me)
        Dim FLen As Long = 0
        Me.Cursor = Cursors.AppStarting
        SysLogFile = RegTools.AddSlash(RegTools.g.AppPath) & "Log.rtf"
        Try
            FLen = FileLen(SysLogFile)
            ' Sizes are divided by 1,000,000 with integer division: 25,400,000 bytes reports 25Mb
            ' and is refused, while 3,700,000 bytes reports 3Mb and asks before loading.
            If FLen > 20000000 Then
                Aj_1921.Aj_1953("The system log is " + Format((FLen \ 1000000).ToString, "General Number") + "Mb in length." & vbCrLf _
                    & "No file < 20Mb (the current size), can be imported." & vbCrLf _
                    & "Viewing this file is disabled.", RegTools.PutMsgTypes.gblInfo, 0) : Exit Sub
            ElseIf FLen > 1000000 Then
                ' Exit Sub inside Try still runs Finally, so the cursor is restored on every early
                ' return.
                If Aj_1921.Aj_1953("The system log exceeds " + Format((FLen \ 1000000).ToString, "General Number") + "Mb and may take a long time to load." & vbCrLf & "Are you sure you want to continue?", RegTools.PutMsgTypes.gblCancelOk, 0) <> DialogResult.OK Then Exit Sub
            End If
            RichTextBox1.LoadFile(SysLogFile, RichTextBoxStreamType.PlainText)
        Catch Ex As System.Exception
            ' Error 53 is Visual Basic's file-not-found code, so a missing log leaves the box
            ' empty with no message.
            If Err.Number <> 53 Then Aj_1921.Aj_1953("A problem has been encountered in loading the file." & vbNewLine & Ex.Message, RegTools.PutMsgTypes.gblInfo, 0)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub cmdClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClear.Click
        If Aj_1921.Aj_1953("This action will permanently delete all entries from the system log." & vbCrLf & "Would you like to continue?", RegTools.PutMsgTypes.gblCancelOk, 0) <> DialogResult.OK Then Exit Sub
        Me.Cursor = Cursors.WaitCursor
        Try
            RichTextBox1.Clear()
            ' The emptied box is written over the log file, which also empties a file that Load
            ' refused or the user declined to view, since the box was never filled.
            RichTextBox1.SaveFile(SysLogFile, RichTextBoxStreamType.PlainText)
        Catch Ex As System.Exception
            Aj_1921.Aj_1953("Error clearing file: " & Ex.Message, RegTools.PutMsgTypes.gblError, 0)
        Finally
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    Private Sub ViewSysLog_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        If Me.Height < 100 Then Me.Height = 80
        ' The box is docked at the top, so its height is the form height less 80 for the buttons:
        ' a height of 548 gives 468.
        RichTextBox1.Height = Me.Height - RichTextBox1.Top - 80
    End Sub

    Private Sub ViewSysLog_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Aj_1921.Epilogue(Me)
    End Sub

End Class
