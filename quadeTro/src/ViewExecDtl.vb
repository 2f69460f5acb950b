Imports System.Data.OleDb

''' <summary>
''' Shows one monitor run, chosen by the ID given to the constructor. On load it reads that run's
''' record into the read-only boxes and lists, then lists every notification whose Host matches the
''' same ID. Both queries reuse one connection and one command. Aj_1921.Prologue on load is
''' paired with Aj_1921.Epilogue on closing.
''' </summary>
Public Class ViewExecDtl
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Public Sub New(ByVal ID As Integer)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        rID = ID

    End Sub

    ''' <summary>
    ''' Record ID from the constructor. It is set after InitializeComponent, so it is ready before
    ''' Load runs.
    ''' </summary>
    Private rID As Integer

    Private c As New OleDbConnection
    Private sqlCommandC As New OleDbCommand

#End Region

    Private Sub ExecDtl_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call Aj_1921.Prologue(Me)
        Cursor = Cursors.WaitCursor
        'get the execution details
        sqlCommandC.CommandText = "SELECT Resource.Name AS ServerName, Log.CheckName AS ServiceProtocol, Log.dtAdded AS LastRunTime, Log.ElapsedTime, Log.cType AS LastStatus, Log.CheckResult AS MonSuccess, Log.Data FROM [Log] LEFT JOIN Resource ON Log.ResID = Resource.ResID WHERE Log.LogID = " & rID
        sqlCommandC.Connection = c
        Dim dr As OleDbDataReader = Nothing
        Try
            Call RegTools.OpenDB(c)
            dr = sqlCommandC.ExecuteReader
            ' If no record matches, nothing is filled and no notifications are queried.
            If dr.Read Then
                'put the record elements into the text boxes
                FormatMonitorRecord(dr)
                ' The reader must be closed before the same command and connection run the
                ' notification query.
                dr.Close()
                'get the notifications
                sqlCommandC.CommandText = "SELECT Addressee AS Notification, ContactMedia AS Type, ErrorMessage AS Msg, Status, NotifyDT AS Occurred FROM TestNotification WHERE LogID = " & rID
                sqlCommandC.Connection = c
                dr = sqlCommandC.ExecuteReader
                Dim s As String
                Dim FoundOne As Boolean = False
                Do While dr.Read
                    FoundOne = True
                    ' Val turns a non-numeric Type into 0, which MsgTypeTxt shows as NetSend.
                    s = dr("Notification") & ": " & MsgTypeTxt(CInt(Val(dr("Type").ToString))) & ", " & dr("Msg") & "; " & MsgStatusTxt(CBool(dr("Status").ToString))
                    ' The Occurred date is added only for unresolved notifications.
                    If Not CBool(dr("Status")) Then
                        s += "; " & RegTools.DbDate(dr("Occurred"))
                    End If
                    lstNotifications.Items.Add(s)
                Loop
                If Not FoundOne Then
                    lstNotifications.Items.Add("No notifications Required")
                End If
            End If
        Catch err As Exception
            ' The error is reported but the form stays open, showing whatever was filled before
            ' the failure.
            MsgBox("Error opening execution details." & vbCrLf & err.Message, 0, "quadeTro Network Monitor")
        Finally
            Me.Cursor = Cursors.Default
            Cursor.Current = Cursors.Default
            ' This closes the reader when an exception skips the close inside the Try.
            If dr IsNot Nothing Then dr.Close()
            Call RegTools.CloseDB(c)
        End Try
    End Sub
    Private Sub FormatMonitorRecord(ByVal dr As OleDbDataReader)
        txtServer.Text = dr("ServerName").ToString
        txtProtocol.Text = dr("ServiceProtocol").ToString
        txtRunTime.Text = dr("LastRunTime").ToString
        txtElapsedTime.Text = Format(dr("ElapsedTime"), "#####0.00")
        ' Any LastStatus other than "P" is shown as a red Fail.
        If dr("LastStatus") = "P"c Then
            txtStatus.Text = "Pass"
            txtStatus.ForeColor = Color.Green
        Else
            txtStatus.Text = "Fail"
            txtStatus.ForeColor = Color.Red
        End If
        LoadBox(lstResults, dr("MonSuccess").ToString)
        LoadBox(lstData, dr("Data").ToString)
    End Sub
    ''' <summary>
    ''' Adds each CRLF-separated line of txt as a tab-indented item. For example, "a" &amp; vbCrLf
    ''' &amp; "b" &amp; vbCrLf adds "a" and "b", and the empty remainder after the last CRLF adds
    ''' nothing. Blank or whitespace-only text shows a placeholder instead.
    ''' </summary>
    Private Sub LoadBox(ByVal lb As ListBox, ByVal txt As String)
        If Trim$(txt) = "" Then
            lb.Items.Add("* None Recorded")
            Exit Sub
        End If
        Dim i As Int16
        i = InStr(txt, vbCrLf)
        While i > 0
            lb.Items.Add(vbTab & Mid$(txt, 1, i - 1))
            txt = Mid$(txt, i + 2)
            i = InStr(txt, vbCrLf)
        End While
        If txt = "" Then Exit Sub
        lb.Items.Add(vbTab & txt)
    End Sub
    Private Function MsgStatusTxt(ByVal t As Boolean) As String
        If t Then
            Return "Resolved"
        End If
        Return "Not Resolved"
    End Function
    ''' <summary>
    ''' Types 1, 2 and 3 have names. Every other value, including 0, is shown as NetSend.
    ''' </summary>
    Private Function MsgTypeTxt(ByVal t As Integer) As String
        Select Case t
            Case 1
                Return "Email"
            Case 3
                Return "Event Log Warning"
            Case 2
                Return "Event Log Error"
            Case Else
                Return "NetSend"
        End Select
    End Function

    Private Sub CmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdClose.Click
        Close()
    End Sub

    Private Sub ViewExecDtl_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Call Aj_1921.Epilogue(Me)
    End Sub
End Class
