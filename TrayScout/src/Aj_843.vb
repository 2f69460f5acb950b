' Event arguments carrying a ServiceStatus value, set once by the constructor and exposed
' read-only through Status.
Imports System

Public Class StatusChangeEventArgs : Inherits EventArgs
    Private nStatus As ServiceStatus
    Public Sub New(ByVal iStat As ServiceStatus)
        nStatus = iStat
    End Sub
    Public ReadOnly Property Status() As ServiceStatus
        Get
            Return nStatus
        End Get
    End Property
End Class
