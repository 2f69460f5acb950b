Option Strict Off
Option Explicit On 
''' <summary>
''' Common shape of a service check. Callers read Status and LogMsgs after Aj_535 returns.
''' </summary>
Public Interface Aj_517
    'Service Control Events
    Event Log As LogEventHandler
    'Evented Properties
    Property MaxWaitTime() As Integer
    Property Attempts() As Integer
    Property Server() As String
    Property ServerIPAddr() As String
    ReadOnly Property ElapsedTime() As Double
    ReadOnly Property Status() As Char
    ReadOnly Property LogMsgs() As System.Collections.ArrayList
    ReadOnly Property rData() As String

    'Evented Methods
    Function Aj_535() As Boolean
    ''' <summary>
    ''' Sends one message through the Log event.
    ''' </summary>
    Function Lg(ByVal szMsg As String) As Boolean
    Sub OnLog(ByVal e As Aj_822)

End Interface

Public Delegate Sub LogEventHandler(ByVal sender As Object, ByVal e As Aj_822)
