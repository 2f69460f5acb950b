Option Strict On
Option Explicit On

Imports System.Web.Mail
Imports System.Net.Sockets
Imports System.Runtime.Remoting.Messaging
Imports System.Data.SqlClient


Friend Structure IPHeader

    Public h_len As Int16
    Public version As Int16
    Public Tos As Byte
    Public total_len As Int16
    Public ident As Int16
    Public frag_and_flags As Int16
    Public TTL As Byte
    Public proto As Byte
    Public Checksum As Int16
    Public sourceIP As Long
    Public destIP As Long
End Structure

''' <summary>
''' Data holds a variable-length payload and stays Nothing until an array is assigned.
''' </summary>
Friend Structure IcmpPacket
    Public i_type As Byte
    Public i_code As Byte
    Public i_cksum As Int16
    Public i_id As Int16
    Public i_seq As Int16
    Public Data() As Byte
End Structure

''' <summary>
''' Members after Running take the next values, so Stopped is 2 and Abend is 3. The tray form's
''' StatusChange treats every value other than Running as stopped.
''' </summary>
Public Enum ServiceStatus
    Running = 1
    Stopped
    Abend
End Enum

''' <summary>
''' Probe returns a Boolean result, while ElapsedTime, Status, LogMsgs and rData expose its
''' outcome; Lg and OnLog belong with the Log event.
''' </summary>
Public Interface IServerProbe

    Event Log As LogEventHandler

    Property MaxWaitTime() As Integer
    Property Attempts() As Integer
    Property Server() As String
    Property ServerIPAddr() As String
    ReadOnly Property ElapsedTime() As Double
    ReadOnly Property Status() As Char
    ReadOnly Property LogMsgs() As System.Collections.ArrayList
    ReadOnly Property rData() As String
    Function Probe() As Boolean
    Function Lg(ByVal szMsg As String) As Boolean
    Sub OnLog(ByVal e As LogEventArgs)
End Interface

''' <summary>
''' ScoutTrayForm.StatusChange has this signature, so it can be attached as a handler of this
''' delegate type.
''' </summary>
Public Delegate Sub StatusChangeEventHandler(ByVal sender As Object, ByVal e As StatusChangeEventArgs)
Public Delegate Sub LogEventHandler(ByVal sender As Object, ByVal e As LogEventArgs)
