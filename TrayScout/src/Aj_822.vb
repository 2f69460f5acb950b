' Event arguments holding a single log message, fixed at construction; Aj_772 raises its Log event
' with them.
Imports System

Public Class Aj_822 '--- event args
    Inherits System.EventArgs
    Private nMsg As String
    Public Sub New(ByVal szMsg As String)
        nMsg = szMsg
    End Sub

    Public ReadOnly Property Msg() As String
        Get
            Return nMsg
        End Get
    End Property

End Class
