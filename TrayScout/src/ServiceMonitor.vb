' Polls a database for notice flags and acts on them: a refresh request reloads the settings, and
' stop and restart requests change ServiceStat, report it through st and raise StatusChange.
' mntStart runs the constructor-prepared objects in a loop: it calls CheckActivity and then sleeps
' for g.PollingInterval. After handling any flag, CheckActivity clears all three flags. It also
' pushes the status on a fixed schedule and resyncs the clock on another.
Option Strict Off
Option Explicit On 
Imports System.Data.OleDb
Public Class ServiceMonitor

    Event StatusChange(ByVal sender As Object, ByVal e As StatusChangeEventArgs)

    Dim conn As New OleDbConnection
    Dim sqlCommand As New OleDbCommand
    Dim szSQL As String
    ''' <summary>
    ''' Seconds between routine status pushes; a check at 10:00:00 schedules the next push for
    ''' 10:01:00.
    ''' </summary>
    Dim StatusInterval As Double = 60
    Dim NextStatusTime As Date
    Dim NextTimeSyncTime As Date

    Public Sub New()
        'Load global variables
        g = New AppGlobals
        g.Refresh()
        'Load Status object
        st = New Aj_80
    End Sub


    Public Sub mntStart()
        'Signal Status Object that we have started
        st.stStart()
        ServiceStat = "R"c
        ' SyncTime runs once at start, and the next sync is scheduled g.TimeSyncFreq hours later.
        NextStatusTime = DateAdd(DateInterval.Second, StatusInterval, Now)
        SyncTime()
        NextTimeSyncTime = DateAdd(DateInterval.Hour, g.TimeSyncFreq, Now)
        ' CheckActivity never sets StopService, so the loop ends only when other code sets it.
        While StopService = False
            CheckActivity()
            Threading.Thread.Sleep(g.PollingInterval)
        End While
    End Sub

    Protected Overridable Sub OnStatusChange(ByVal s As Boolean)
        ' True maps to Stopped and False to Running.
        Dim e As New StatusChangeEventArgs(IIf(s, ServiceStatus.Stopped, ServiceStatus.Running))
        RaiseEvent StatusChange(Me, e)
    End Sub


    Private Function CheckActivity() As Boolean
        Dim PublishChanges As Boolean = False
        Try
            OpenDB(conn)
            'Check for activity notices for this component.
            szSQL = aj_227("aj_852")
            sqlCommand.CommandText = szSQL
            sqlCommand.Connection = conn
            Dim srNotices As OleDbDataReader = sqlCommand.ExecuteReader()
            ' Only the first row's flags are examined.
            srNotices.Read()
            'RefreshConfig Request
            If srNotices(aj_227("aj_853")) Then
                'Refresh Config
                g.Refresh()
                ' Marks that a flag was handled, so that all flags are reset below.
                PublishChanges = True
            End If
            'StopService Request
            If srNotices(aj_227("aj_854")) Then
                'Stop Service
                ServiceStat = "H"c
                ' The new status is pushed at once instead of waiting for the timed push.
                st.stUpdate(ServiceStat)
                PublishChanges = True
                Dim stoppedArgs As New StatusChangeEventArgs(ServiceStatus.Stopped)
                RaiseEvent StatusChange(Me, stoppedArgs)
                stoppedArgs = Nothing
            End If
            'Restart Service Request
            If srNotices(aj_227("aj_855")) Then
                'Resart Service
                ServiceStat = "R"c
                st.stUpdate(ServiceStat)
                PublishChanges = True
                Dim runningArgs As New StatusChangeEventArgs(ServiceStatus.Running)
                RaiseEvent StatusChange(Me, runningArgs)
                runningArgs = Nothing
            End If
            ' The reader is closed before the same command and connection run the update.
            srNotices.Close()
            'If activity noted turn if off
            If PublishChanges Then
                szSQL = aj_227("aj_363")
                ' Every flag is written as False, and the row is selected by the value 1.
                szSQL = szSQL & aj_227("aj_856") & (False) & aj_227("aj_88")
                szSQL = szSQL & aj_227("aj_364") & (False) & aj_227("aj_88")
                szSQL = szSQL & aj_227("aj_365") & (False) & aj_227("aj_361")
                szSQL = szSQL & aj_227("aj_91") & 1
                sqlCommand.CommandText = szSQL
                sqlCommand.ExecuteNonQuery()
            End If
            ' The connection is closed before the timed status and sync steps run.
            CloseDB(conn)
            'Check if it is time to update service status
            If Now >= NextStatusTime Then
                st.stUpdate(ServiceStat)
                NextStatusTime = DateAdd(DateInterval.Second, StatusInterval, Now)
            End If
            'Check if it is time to resync with timesrver
            If Now >= NextTimeSyncTime Then
                SyncTime()
                NextTimeSyncTime = DateAdd(DateInterval.Hour, g.TimeSyncFreq, Now)
            End If
        Catch ex As Exception
            ' Errors are logged and swallowed, so polling carries on.
            Call WriteLog(aj_227("aj_857") & ex.Message, aj_227("aj_385"))
        Finally
            Try
                ' CloseDB may run a second time here, and any error it raises is ignored.
                CloseDB(conn)
            Catch e As Exception
            End Try
        End Try
    End Function

End Class
