Option Strict Off
Option Explicit On 
''' <summary>
''' Common shape of a service check. Callers read Status and LogMsgs after ChkMail returns.
''' </summary>
Public Interface I_Service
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
    Function ChkMail() As Boolean
    ''' <summary>
    ''' Sends one message through the Log event.
    ''' </summary>
    Function Lg(ByVal szMsg As String) As Boolean
    Sub OnLog(ByVal e As LogEventArgs)

End Interface

Public Delegate Sub LogEventHandler(ByVal sender As Object, ByVal e As LogEventArgs)
