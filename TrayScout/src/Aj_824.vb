''' <summary>
''' Holds process-wide state shared between threads: a stop flag, a service status, and two queues.
''' Each queue is paired with an AutoResetEvent that starts unsignaled and releases one waiting
''' thread per Set. It also has helpers that route messages to the log and drop a leftover table.
''' </summary>
Module Aj_824
    Public StopService As Boolean
    Public ServiceStat As Char
    Public st As Aj_80
    Public TaskQueue As New Queue
    Public TaskQueued As New Threading.AutoResetEvent(False)
    Public Const Aj_826 As Int32 = 5

    Public CallQueue As New Queue
    Public CallQueued As New Threading.AutoResetEvent(False)

    ''' <summary>
    ''' Maps a message level to a title for RegTools.WriteLog. A critical error writes nothing, the
    ''' cancel/ok and yes/no levels are only logged with the info title, and 1 is returned in every
    ''' case.
    ''' </summary>
    Public Function Aj_836(ByVal szMsg As String, ByVal ilevel As RegTools.PutMsgTypes, Optional ByVal bkeys As Integer = 0) As Integer
        Select Case ilevel
            Case RegTools.PutMsgTypes.gblInfo : RegTools.WriteLog(szMsg, RegTools.g.msgboxTitle)
            Case RegTools.PutMsgTypes.gblWarning : RegTools.WriteLog(szMsg, RegTools.g.msgboxWarning)
            Case RegTools.PutMsgTypes.gblError : RegTools.WriteLog(szMsg, RegTools.g.msgboxError)
            Case RegTools.PutMsgTypes.gblCriticalError
            Case RegTools.PutMsgTypes.gblCancelOk : RegTools.WriteLog(szMsg, RegTools.g.msgboxTitle)
            Case RegTools.PutMsgTypes.gblYesNo : RegTools.WriteLog(szMsg, RegTools.g.msgboxTitle)
        End Select
        Return 1
    End Function

    ''' <summary>
    ''' Returns True after dropping TxList, and False when the database cannot be opened or the drop
    ''' fails, the failure being logged as a warning; the Finally closes the connection on both
    ''' outcomes.
    ''' </summary>
    Public Function Aj_839()
        '--- drop the leftover table
        Dim con As New OleDb.OleDbConnection
        Dim cmd As New OleDb.OleDbCommand
        Dim i As Long

        If RegTools.OpenDB(con) = True Then
            Try
                cmd.Connection = con
                Dim ttn As String
                ttn = "Drop table TxList"
                cmd.CommandText = ttn
                i = cmd.ExecuteNonQuery()
            Catch ex As Exception
                RegTools.WriteLog("A non-critical error occured while creating table containing servers, error: " & ex.Message, RegTools.g.msgboxWarning)
                Return False
            Finally
                RegTools.CloseDB(con)
            End Try
            Return True
        Else
            Return False
        End If

    End Function


End Module
