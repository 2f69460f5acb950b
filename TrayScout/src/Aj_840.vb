Imports System.Threading
Module Aj_840
    Public Const Aj_842 As Integer = 5

    Public StopService As Boolean

    Public ServiceStat As Char
    '
    Public TaskQueue As New Queue
    ''' <summary>
    ''' Created unsignaled, so a thread waiting on it blocks until Set is called; as an
    ''' AutoResetEvent it releases one waiter per Set and then resets itself.
    ''' </summary>
    Public TaskQueued As New AutoResetEvent(0)
    '
    Public CallQueue As New Queue
    Public CallQueued As New AutoResetEvent(0)
    '
    Public st As Aj_80
    '
    Public MaxQueuedTasks As Long

    Public CurTasks As Integer

    ''' <summary>
    ''' Sends the message to RegTools.WriteLog under a category chosen by severity. Cancel and yes/no
    ''' levels are logged as ordinary service entries, a level not listed is not logged, and the
    ''' result is always 1.
    ''' </summary>
    Public Function Aj_854(ByVal szMsg As String, ByVal ilevel As RegTools.PutMsgTypes, Optional ByVal bkeys As Integer = 0) As Integer
        '
        '  Severity/Level
        Select Case ilevel
            Case RegTools.PutMsgTypes.gblInfo
                RegTools.WriteLog(szMsg, "Service Log")
            Case RegTools.PutMsgTypes.gblWarning
                RegTools.WriteLog(szMsg, "Warning")
            Case RegTools.PutMsgTypes.gblError
                RegTools.WriteLog(szMsg, "Error")
            Case RegTools.PutMsgTypes.gblCriticalError
                RegTools.WriteLog(szMsg, "Critical Error")
            Case RegTools.PutMsgTypes.gblCancelOk
                RegTools.WriteLog(szMsg, "Service Log")
            Case RegTools.PutMsgTypes.gblYesNo
                RegTools.WriteLog(szMsg, "Service Log")
        End Select
        Aj_854 = 1

    End Function

    ''' <summary>
    ''' Returns True when the delete ran and False when the connection could not be opened or the
    ''' command threw; once RegTools.OpenDB opens the connection, RegTools.CloseDB releases it on every
    ''' path.
    ''' </summary>
    Public Function Aj_858() As Object
        '
        Dim Conn As New OleDb.OleDbConnection
        Dim ret1 As Long
        Dim cmd1 As New OleDb.OleDbCommand
        '
        If RegTools.OpenDB(Conn) Then
            '
            Try
                cmd1.Connection = Conn
                Dim sqlstr As String = ""
                '
                sqlstr = ("Delete from aj_48 " & _
                          "where aj_856 <= @aj_857 and aj_858 = @aj_859")
                '
                cmd1.CommandText = sqlstr
                '
                ret1 = cmd1.ExecuteNonQuery

            Catch ex As Exception
                '
                '  Log Event Data
                RegTools.WriteLog("Error in GrabOTCSummary, " & ex.Message, "Gen Error")
                ' Exit Function inside Catch still runs the Finally block, so the connection is
                ' released before False is returned.
                Aj_858 = False
                Exit Function
            Finally
                RegTools.CloseDB(Conn)
            End Try
            '
            Return True
        End If
        '
        Return False

    End Function
    '
    '

End Module
