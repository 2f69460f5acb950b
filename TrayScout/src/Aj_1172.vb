Option Explicit On 

Imports System.Threading
Imports System.Collections
Imports System.Data.OleDb
Imports System.Data.SqlClient


''' <summary>
''' Collects due administration tasks from the database and hands them to worker threads through the
''' shared Aj_840.TaskQueue.
''' </summary>
Public Class Aj_1172

#Region "Service Class Threading Timers and Events"

    ' Class Variables
    Private ServiceObjs(5) As Aj_877            ' Array of service objects that run within a thread 

    ' Thread objects (currently defined as an array of threads that run service objects)
    Private Threads(5) As Thread ' Array of threads that run the service objects
    Private CallObj As Aj_1043
    Private CallThread As Thread

#End Region

#Region "Class Code"


    Public Sub SvcStop()

    End Sub

    Public Sub SvcPause()

    End Sub

    Public Sub SvcShutDown()

    End Sub

    Public Sub SvcContinue()

    End Sub

    ''' <summary>
    ''' Shared by every call to QueueWaitingTasks. It is passed to Aj_330 before the query and to
    ''' Aj_358 after it.
    ''' </summary>
    Private connResources As New OleDbConnection
    Private sqlCommandResources As New OleDbCommand

    ''' <summary>
    ''' When Aj_840.ServiceStat is "H", this does nothing and returns False. Otherwise it queues
    ''' every active row whose aj_next_date_time is at or before now, oldest first, and returns True
    ''' even when a row failed.
    ''' </summary>
    Private Function QueueWaitingTasks() As Boolean
        Dim mdrHstEvents As OleDbDataReader
        Dim tWrk As Aj_971


        If Aj_840.ServiceStat <> "H"c Then


            Call Aj_330(connResources)

            Dim strQuery As String = "SELECT * " _
            & "FROM   aj_administration_resources " _
            & "WHERE  aj_administration_status = 'A'"
            strQuery = strQuery _
            & " AND  aj_next_date_time <= " & Aj_360("ddd, d mmm yyyy hh:mm:ss") _
            & "'" & Now _
            & "' ORDER BY aj_next_date_time"

            sqlCommandResources.CommandText = strQuery
            sqlCommandResources.Connection = connResources
            Try

                mdrHstEvents = sqlCommandResources.ExecuteReader
                Do While mdrHstEvents.Read
                    ' This service test is ready.
                    ' Load the test case since we may have already updated it
                    tWrk = New Aj_971()
                    ' A row is queued only when both Aj_61, given the row's id, and Aj_1025 return
                    ' True. A row that throws is logged and skipped, and the later rows are still
                    ' processed.
                    Try
                    If tWrk.Aj_61(CInt(CLng(mdrHstEvents("aj_administration_id").ToString))) = True Then

                        If (tWrk.Aj_1025()) Then        ' *** Must close the connection here or will create a connection loop
                            ' Now lock the thread so no other thread can change these shared resources
                            ' *************** BEGIN SHARED RESOURCE **************
                            SyncLock Aj_840.TaskQueue.SyncRoot
                                ' Locking TaskQueue.SyncRoot keeps this Enqueue from overlapping
                                ' any other code that locks the same object.
                                Aj_840.TaskQueue.Enqueue(tWrk)                ' So long as we have local and remote resources, put it in the queue so threads can process it
                            End SyncLock
                            ' Signalled after the lock is released, once per queued task.
                            Aj_840.TaskQueued.Set() ' Notify the threads a new task has been queued
                            ' Keeps the highest queue length seen so far.
                            Aj_840.MaxQueuedTasks = Math.Max(Aj_840.MaxQueuedTasks, Aj_840.TaskQueue.Count)

                            ' *************** END SHARED RESOURCE **************
                        End If
                    End If
                    Catch excpRow As Exception
                        Aj_840.Aj_854("Error processing task for test case " & tWrk.TestName & " due to error: " & excpRow.Message, PutMsgTypes.gblCriticalError, 0)
                    End Try
                Loop
                mdrHstEvents.Close()

            Catch excpdr As Exception
                Dim szTestName As String = ""
                ' tWrk holds the last task created, so the message names the row being processed
                ' if one had been loaded.
                If Not tWrk Is Nothing Then szTestName = tWrk.TestName
                Aj_840.Aj_854("Error processing task for test case " & szTestName & " due to error: " & excpdr.Message, PutMsgTypes.gblCriticalError, 0)
            End Try


            Call Aj_358(connResources)

            Return (True)

        End If
    End Function

#End Region

End Class
