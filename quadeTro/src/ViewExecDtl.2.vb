' Shows one execution record and its notifications in a form. The constructor stores the record
' ID. On load, the form opens its connection and fills the text and list boxes from the tblEXECS
' row with that ID. Only if that row exists does it also list each tblNOTIFICATIONS row for the
' same ID. Any exception during loading is shown in a message box, and the Finally block resets
' the cursor, closes the reader and closes the connection. FormMgr.Prologue on load and
' FormMgr.Epilogue on closing bracket the form's lifetime.
Option Strict Off
Option Explicit On

Imports System.ComponentModel
Public Class ViewExecDtl
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Record ID set by the constructor and read by both queries in the Load handler.
    ''' </summary>
    Dim rID As Integer
    Dim c As New Data.OleDb.OleDbConnection
    '***************************************
    ' GLOBAL DECLARATIONS
    '***************************************

    Private sqlCommandC As New Data.OleDb.OleDbCommand()

    Public Sub New(ByVal ID As Integer)
        InitializeComponent()

        rID = ID
    End Sub


    '**********************************************************************
    ' Load method of FORM
    '
    ' Performs the initial setup for the form.
    '**********************************************************************
    Private Sub ExecDtl_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load


        FormMgr.Prologue(Me)
        Cursor = Cursors.WaitCursor

        ' Get execution detail information.
        sqlCommandC.CommandText = "Select * from tblEXECS where ID= " & rID
        sqlCommandC.Connection = c

        ' Stays Nothing if opening the connection throws, which is why the Finally block checks it
        ' before closing.
        Dim ExecRs As Data.OleDb.OleDbDataReader

        Try
            DbUtil.OpenConnection(c)
            ExecRs = sqlCommandC.ExecuteReader()

            If ExecRs.Read Then
                FormatMonitorRecord(ExecRs)

                ' The first reader is closed before the command runs again on the same connection,
                ' because OleDb allows one open reader per connection.
                ExecRs.Close()

                sqlCommandC.CommandText = "Select * from tblNOTIFICATIONS where ExecID = " & rID

                sqlCommandC.Connection = c

                ExecRs = sqlCommandC.ExecuteReader()
                Dim Nmsg As String
                Dim Chked As Boolean = False
                ' Each notification becomes one line of time, type text, body and status, so a row
                ' with MsgTypeID 3 reads "Cell Msg".
                Do While (ExecRs.Read = True)
                    Chked = True
                    Nmsg = ExecRs("TimeSent") & " " & MsgTypeTxt(Val(ExecRs("MsgTypeID").ToString)) & " " & ExecRs("MsgBody") & " " & MsgStatusTxt(CBool(ExecRs("sent").ToString))
                    ' Only unsent rows get the formatted error message appended.
                    If Not CBool(ExecRs("sent")) Then
                        Nmsg = Nmsg & " " & DbUtil.FormatErrMsg(ExecRs("ErrMsg"))
                    End If
                    lstNotifications.Items.Add(Nmsg)
                Loop
                ' Chked is still False when the query returned no rows, so a placeholder line is
                ' shown instead.
                If Not Chked Then
                    lstNotifications.Items.Add("There are no notifications for this execution record.")
                End If
            End If
        Catch err As Exception
            MsgBox("Problems processing Execution Details function." & vbCrLf & err.Message, vbOKOnly, "quadeTro Network Monitor")
        Finally
            Cursor = Cursors.Default
            System.Windows.Forms.Cursor.Current = Cursors.Default
            If Not ExecRs Is Nothing Then
                ExecRs.Close()
            End If
            DbUtil.CloseConnection(c)
        End Try

    End Sub

    '==================================================
    ' Display the execution record on the form.
    '==================================================
    Private Sub FormatMonitorRecord(ByVal dr As Data.OleDb.OleDbDataReader)

        txtServer.Text = dr("ServerName").ToString
        txtProtocol.Text = dr("Protocol").ToString
        txtRunTime.Text = dr("RunDateTime").ToString
        ' Formats to two decimals, so 12.5 shows as "12.50".
        txtElapsedTime.Text = Format(dr("ElapsedSeconds"), "#####0.00")
        ' Only the status 'P' shows PASS, and any other value shows FAIL.
        If dr("Status") = "P"c Then
            txtStatus.Text = "PASS"
            txtStatus.ForeColor = Color.Green

        Else
            txtStatus.Text = "FAIL"
            txtStatus.ForeColor = Color.Red
        End If
        LoadBox(lstResults, dr("MonitorOutput").ToString)
        LoadBox(lstData, dr("DataReturn").ToString)

    End Sub

    Private Sub LoadBox(ByVal lb As ListBox, ByVal txt As String)
        '
        ' separate records in the databound field and load into the
        ' corresponding
        Dim closept As Short

        ' Blank or whitespace-only text gets a placeholder instead of lines.
        If Trim(txt) = "" Then
            lb.Items.Add("No data returned.")
            Exit Sub
        End If

        ' Splits on CRLF and adds each piece with one leading space; for "a CRLF b CRLF" this adds
        ' " a" and " b", and the empty remainder is skipped.
        closept = InStr(txt, Chr(13) & Chr(10))
        Do Until closept <= 0
            lb.Items.Add(Space(1) & Mid(txt, 1, closept - 1))
            txt = Mid(txt, closept + 2)
            closept = InStr(txt, Chr(13) & Chr(10))
        Loop
        If txt = "" Then Exit Sub
        lb.Items.Add(Space(1) & txt)

    End Sub

    '==========================================
    ' display appropriate message status description
    '==========================================
    Private Function MsgStatusTxt(ByVal t As Boolean) As String
        If t Then
            MsgStatusTxt = "SENT"
        Else
            MsgStatusTxt = "FAILED"
        End If

    End Function
    '==========================================
    ' display appropriate message type description
    '==========================================
    Private Function MsgTypeTxt(ByVal t As Integer) As String
        ' MsgTypeID 1 maps to Email, 2 to Pager and 3 to Cell Msg, and any other value gives "No
        ' Type".
        Select Case t
            Case 1
                MsgTypeTxt = "Email"
            Case 3
                MsgTypeTxt = "Cell Msg"
            Case 2
                MsgTypeTxt = "Pager"
            Case Else
                MsgTypeTxt = "No Type"
        End Select
    End Function

    Private Sub CmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdClose.Click
        Me.Close()
    End Sub

    Private Sub ViewExecDtl_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

        ' Pairs with the Prologue call made in the Load handler.
        FormMgr.Epilogue(Me)

    End Sub

End Class
