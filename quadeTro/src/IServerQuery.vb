''' <summary>
''' Contract for a server probe. Execute takes no arguments, so the target and its limits come from
''' the settable properties, and results come back through the read-only ones and the Log event.
''' </summary>
Public Interface IServerQuery
    Event Log As LogEventHandler

    ReadOnly Property ElapsedTime() As Double
    Property MaxWaitTime() As Integer
    Property Attempts() As Integer
    Property Verbose() As Boolean
    Property Server() As String
    Property ServerIPAddr() As String
    ReadOnly Property Status() As Char
    ReadOnly Property LogMsgs() As ArrayList

    ReadOnly Property rData() As String
    Sub OnLog(ByVal e As Aj_1618)
    Function Execute() As Boolean
    Function Lg(ByVal szMsg As String) As Boolean
End Interface
