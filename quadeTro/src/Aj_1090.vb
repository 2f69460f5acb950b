''' <summary>
''' Signature shared by the Log event and OnLog.
''' </summary>
Public Delegate Sub LogEventHandler(ByVal sender As Object, ByVal e As LogEventArgs)

''' <summary>
''' Contract for a peer session. Server and ServerIPAddr may be set before Login, which fills them
''' only if they are empty. ElapsedTime, Status and rData are read-only and are available after the
''' session or request. Treat rData as usable only when Status is "k" or "w". "U" means still in
''' progress and "n" means no data.
''' </summary>
Public Interface IPeerSession

    '=====================================================================
    'Required properties
    '=====================================================================
    '---------------------------------------------------------------------
    ' a delegate to address the Log event
    '---------------------------------------------------------------------
    Event Log As LogEventHandler  'It is preferred to have a logging eventhandler.

    '---------------------------------------------------------------------
    ' Connection timeout (in milliseconds)
    '---------------------------------------------------------------------
    Property MaxWaitTime() As Integer


    '---------------------------------------------------------------------
    ' # of tries when attempting a recombination and/or retrieval
    '---------------------------------------------------------------------
    Property Attempts() As Integer


    '---------------------------------------------------------------------
    ' This is a string that is populated when the Login method is called.
    ' if not already populated
    '---------------------------------------------------------------------
    Property Server() As String


    '---------------------------------------------------------------------
    ' This is a string that is populated when the Login method is called.
    ' if not already populated
    '---------------------------------------------------------------------
    Property ServerIPAddr() As String


    '---------------------------------------------------------------------
    ' ElapsedTime--
    '   This is a double that is populated after DStar session
    '---------------------------------------------------------------------
    ReadOnly Property ElapsedTime() As Double


    '---------------------------------------------------------------------
    ' Status--
    '   This character is populated after request to reunite with single
    '       part of data to be returned from the request.
    '
    ' "U" = unknown, in progress
    ' "k" = ok to retrieve request
    ' "w" = response contains warning, but is OK to retrieve
    ' "n" = NO: error condition, no data available
    '---------------------------------------------------------------------
    ReadOnly Property Status() As Char


    '---------------------------------------------------------------------
    ' Peer-to-peer  logging ---
    '   These messages are meant to be useful only during development
    '   debugging
    '---------------------------------------------------------------------
    ReadOnly Property LogMsgs() As System.Collections.ArrayList


    '---------------------------------------------------------------------
    ' Peer-to-peer data after made available by server after establishing
    ' session using peer-to-peer net message protocol.
    '---------------------------------------------------------------------
    ReadOnly Property rData() As String


    '=====================================================================
    'Required methods
    '=====================================================================
    Function Login() As Boolean

    ''' <summary>
    ''' Takes the message text and returns success as a Boolean.
    ''' </summary>
    Function Lg(ByVal szMsg As String) As Boolean

    ''' <summary>
    ''' Takes ready-made LogEventArgs, the same type the Log event carries.
    ''' </summary>
    Sub OnLog(ByVal e As LogEventArgs)


End Interface
