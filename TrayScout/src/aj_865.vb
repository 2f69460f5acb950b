''' <summary>
''' Carries the ServiceStatus passed to StatusChange handlers; the value is fixed in the
''' constructor and can only be read afterwards.
''' </summary>
Public Class ServiceStatusEventArgs
    Inherits EventArgs

    Private nStatus As ServiceStatus

    Public Sub New(ByVal iStat As ServiceStatus)
        nStatus = iStat
    End Sub

    Public ReadOnly Property Status() As ServiceStatus
        Get
            Status = nStatus
        End Get
    End Property

End Class

''' <summary>
''' Service runs a blocking poll loop in mntStart, and each pass of CheckActivity reads control
''' flags from the database, applies them, clears them, then does the timed status and clock
''' work.
''' </summary>
Public Class Service

    Public Event StatusChange As StatusChangeEventHandler

    ''' <summary>
    ''' The one connection and command are reused by every poll pass; the connection is opened
    ''' and closed again on each pass.
    ''' </summary>
    Private conn As New System.Data.OleDb.OleDbConnection
    Private sqlCommand As New System.Data.OleDb.OleDbCommand

    Private szSQL As String

    ''' <summary>
    ''' Gap between periodic status writes; with 60 a status is written at most about once a
    ''' minute, and only when a pass runs after the deadline.
    ''' </summary>
    Private StatusInterval As Double = 60 'Seconds

    'These variables are used for internal service operations
    Private NextStatusTime As DateTime
    Private NextTimeSyncTime As DateTime

    ''' <summary>
    ''' Settings are loaded here so that g.TimeSyncFreq and g.PollingInterval hold values before
    ''' mntStart reads them.
    ''' </summary>
    Public Sub New()
        g = New TrayScoutGlobal
        g.Refresh()
        st = New SVC_Status
    End Sub

    ''' <summary>
    ''' Blocks the calling thread until StopService is True; the flag is checked only between
    ''' passes, so a stop can wait up to one CheckActivity pass plus one sleep.
    ''' </summary>
    Public Sub mntStart()

        'Start Service Statistics
        st.stStart()
        ServiceStat = "R"c

        'initialize the next time to check status
        NextStatusTime = DateAdd(DateInterval.Second, StatusInterval, Now)

        'Initialize the next time to sync the time
        TimeSync()
        ' With TimeSyncFreq of 6, the first sync happens at start and the next is due six
        ' hours later.
        NextTimeSyncTime = DateAdd(DateInterval.Hour, g.TimeSyncFreq, Now)

        Do Until StopService = True
            CheckActivity()
            ' Thread.Sleep treats this value as milliseconds.
            System.Threading.Thread.Sleep(g.PollingInterval)
        Loop

    End Sub

    'This event is raised when the status changes
    Protected Overridable Sub OnStatusChange(ByVal s As Boolean)

        'The boolean tells whether the status is stopped or not
        Dim objService As ServiceStatusEventArgs
        ' True maps to Stopped and False maps to Running.
        If s Then
            objService = New ServiceStatusEventArgs(ServiceStatus.Stopped)
        Else
            objService = New ServiceStatusEventArgs(ServiceStatus.Running)
        End If

        RaiseEvent StatusChange(Me, objService)

    End Sub

    ''' <summary>
    ''' One poll pass, made of reading the flags, acting on them, clearing them, and then
    ''' running the timed tasks.
    ''' </summary>
    Private Function CheckActivity() As Boolean

        Dim sqlReader As System.Data.OleDb.OleDbDataReader
        Dim macStatusUpdated As Boolean
        macStatusUpdated = False

        Try

            'Check the manager settings
            Connect(conn)

            'See if a manager update set
            szSQL = LoadText("aj_871")

            sqlCommand.CommandText = szSQL
            sqlCommand.Connection = conn
            ' The reader uses the same connection as the later update, so it has to be closed
            ' before ExecuteNonQuery runs on that connection.
            sqlReader = sqlCommand.ExecuteReader

            'Only get single record (they are all the same)
            sqlReader.Read()

            ' The reload flag re-reads the settings, so a changed PollingInterval or
            ' TimeSyncFreq takes effect from the next sleep or the next sync.
            If CType(sqlReader.Item(LoadText("aj_872")), Boolean) Then

                'Update the settings in memory
                g.Refresh()
                macStatusUpdated = True

            End If

            ' When the halt and run flags are both set, Stopped is raised and then Running,
            ' which leaves ServiceStat at "R".
            If CType(sqlReader.Item(LoadText("aj_873")), Boolean) Then
                ServiceStat = "H"c
                st.stUpdate(ServiceStat)
                'Change the service status in memory
                macStatusUpdated = True

                Dim objArg As New ServiceStatusEventArgs(ServiceStatus.Stopped)
                RaiseEvent StatusChange(Me, objArg)
                objArg = Nothing

            End If

            If CType(sqlReader.Item(LoadText("aj_874")), Boolean) Then
                ServiceStat = "R"c
                st.stUpdate(ServiceStat)
                'Change the service status in memory
                macStatusUpdated = True

                Dim objArg As New ServiceStatusEventArgs(ServiceStatus.Running)
                RaiseEvent StatusChange(Me, objArg)
                objArg = Nothing

            End If

            sqlReader.Close()

            'If the manager settings have any changes then reset them to false so they don't get run again
            If macStatusUpdated Then

                ' The statement is built from stored text fragments and writes False into
                ' three fields, with 1 as the condition value; it runs only when some flag was
                ' acted on.
                szSQL = LoadText("aj_375")
                szSQL = szSQL & LoadText("aj_875") & CStr(False) & LoadText("aj_88")
                szSQL = szSQL & LoadText("aj_376") & CStr(False) & LoadText("aj_88")
                szSQL = szSQL & LoadText("aj_377") & CStr(False) & LoadText("aj_345")
                szSQL = szSQL & LoadText("aj_91") & CStr(1)

                sqlCommand.CommandText = szSQL
                sqlCommand.ExecuteNonQuery()

            End If

            Disconnect(conn)

            'Check the status interval and see if the Status should update
            If Now >= NextStatusTime Then
                ' Writes the current status again even when it has not changed since the last
                ' write.
                st.stUpdate(ServiceStat)
                NextStatusTime = DateAdd(DateInterval.Second, StatusInterval, Now)
            End If

            'Check the Time Sync interval and update the time if necessary
            If Now >= NextTimeSyncTime Then
                TimeSync()
                NextTimeSyncTime = DateAdd(DateInterval.Hour, g.TimeSyncFreq, Now)
            End If

        Catch ex As Exception
            ' Any failure is logged and the pass ends without clearing the flags, so flags
            ' already read are acted on again on the next pass.
            logError(LoadText("aj_876") & ex.Message, LoadText("aj_397"))
        Finally
            Try
                ' The connection is closed here when an exception left it open.
                If conn.State <> System.Data.ConnectionState.Closed Then
                    Disconnect(conn)
                End If
            Catch
                'This is okay. the catch is here because the previous function may have
                'thrown an exception. It may have already closed the connection.
            End Try
        End Try

    End Function ' CheckActivity

End Class
