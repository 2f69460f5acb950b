Public Class Aj_1019

    ''' <summary>
    ''' Worker loop. The lock is held only for the dequeue, so ProcessCall runs without blocking
    ''' other workers.
    ''' </summary>
    Public Sub TaskWait()
        Dim nT As Aj_951

        Do
            Try
                SyncLock Aj_824.CallQueue.SyncRoot
                    nT = CType(Aj_824.CallQueue.Dequeue(), Aj_951)
                End SyncLock
                ProcessCall(nT)
            Catch ex As System.Threading.ThreadInterruptedException
                Exit Do
            Catch ex As InvalidOperationException
                Try
                    Aj_824.CallQueued.WaitOne()
                Catch exx As System.Threading.ThreadInterruptedException
                    Exit Do
                End Try
            End Try
        Loop While Not Aj_824.StopService

    End Sub

    Private Sub ProcessCall(ByVal nT As Aj_951)

    End Sub

End Class
