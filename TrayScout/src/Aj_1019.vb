''' <summary>
''' Runs a worker loop that takes TestTask items off the shared Aj_840.CallQueue under its SyncRoot
''' lock and hands each one to ProcessCall. When Dequeue finds the queue empty, the loop blocks on
''' Aj_840.CallQueued until it is signalled. A thread interrupt ends the loop, and so does
''' Aj_840.StopService being true when a pass finishes.
''' </summary>
Public Class Aj_1019

    Public Sub TaskWait()
        Dim nT As TestTask

        Do
            Try
                SyncLock Aj_840.CallQueue.SyncRoot
                    nT = CType(Aj_840.CallQueue.Dequeue(), TestTask)
                End SyncLock
                ProcessCall(nT)
            Catch ex As System.Threading.ThreadInterruptedException
                Exit Do
            Catch ex As InvalidOperationException
                Try
                    Aj_840.CallQueued.WaitOne()
                Catch exx As System.Threading.ThreadInterruptedException
                    Exit Do
                End Try
            End Try
        Loop While Not Aj_840.StopService

    End Sub

    Private Sub ProcessCall(ByVal nT As TestTask)

    End Sub

End Class
