' Shared helpers and state for the rest of the program: the global settings object g, record
' structures, Win32 imports and constants, trial-key checks, OleDb connection handling, path and
' string utilities, a clock synchroniser, Base64 and UU encoders, and a CRC-32. Most database
' helpers follow one pattern: OpenDB fills and opens a new connection, one command runs, and
' CloseDB runs in a Finally block. Time sync runs SyncTime, then SetSysTime or
' SetSysTimeThruProxy, then SkipProxyReply on the proxy path, then DecodeTime, which sets the
' clock through SetSystemTime. Crc32 builds its table lazily through InitCrc32 on first use. g
' must be assigned before nearly any function here runs, since they read its database location,
' application path, key and server settings.
Option Strict Off
Option Explicit On

Module RegTools
''' <summary>
''' Read by OpenDB, WriteLog, the trial checks and the time sync; while it is Nothing those calls
''' throw NullReferenceException.
''' </summary>
Public g As ScoutSettings

''' <summary>
''' One test's settings and counters as a flat value type; fld1 to fld30 are untyped string slots
''' whose meaning is set by whichever code fills them.
''' </summary>
Public Structure TestInfo
    Dim ID As Long
    Dim Status As Boolean
    Dim Server As String
    Dim ServerID As Long
    Dim TimeOut As String
    Dim Protocol As String
    Dim Comments As String
    Dim Attempts As Integer
    Dim RunStatus As String
    Dim TestStartDate As Date
    Dim TestStopDate As Date
    Dim Schedule As Long
    Dim tInterval As Long
    Dim LastTestStatus As String
    Dim NextTestTime As Date
    Dim TestCount As Long
    Dim UTests As Long
    Dim STests As Long
    Dim CUTests As Long
    Dim CSTests As Long
    Dim fld1 As String
    Dim fld2 As String
    Dim fld3 As String
    Dim fld4 As String
    Dim fld5 As String
    Dim fld6 As String
    Dim fld7 As String
    Dim fld8 As String
    Dim fld9 As String
    Dim fld10 As String
    Dim fld11 As String
    Dim fld12 As String
    Dim fld13 As String
    Dim fld14 As String
    Dim fld15 As String
    Dim fld16 As String
    Dim fld17 As String
    Dim fld18 As String
    Dim fld19 As String
    Dim fld20 As String
    Dim fld21 As String
    Dim fld22 As String
    Dim fld23 As String
    Dim fld24 As String
    Dim fld25 As String
    Dim fld26 As String
    Dim fld27 As String
    Dim fld28 As String
    Dim fld29 As String
    Dim fld30 As String
End Structure

''' <summary>
''' One flag per contact channel for the contact identified by ContactID.
''' </summary>
Public Structure ContactAlerts
    Dim ContactID As Integer
    Dim HomePhone As Boolean
    Dim WorkPhone As Boolean
    Dim Pager1 As Boolean
    Dim CellPhone As Boolean
    Dim Pager2 As Boolean
    Dim Pager3 As Boolean
    Dim email1 As Boolean
    Dim email2 As Boolean
End Structure

''' <summary>
''' Passed to Aj_1921.Aj_1953 as the kind of message; within this module only gblInfo and
''' gblCriticalError are used.
''' </summary>
Public Enum PutMsgTypes
    gblInfo = 1
    gblWarning = 2
    gblError = 3
    gblCriticalError = 4
    gblCancelOk = 5
    gblYesNo = 6
End Enum
''' <summary>
''' Field order and 16-bit sizes match the Win32 SYSTEMTIME layout that SetSystemTime reads by
''' reference, so fields must not be reordered or retyped.
''' </summary>
Public Structure SystemTimeInfo
    Dim wYear As Short
    Dim wMonth As Short
    Dim wDayOfWeek As Short
    Dim wDay As Short
    Dim wHour As Short
    Dim wMinute As Short
    Dim wSecond As Short
    Dim wMilliseconds As Short
End Structure

''' <summary>
''' ShellExecute is bound to the ANSI entry point, so its strings are marshalled as ANSI;
''' GetTickCount returns milliseconds since boot and wraps around.
''' </summary>
Public Class NativeMethods
    Friend Declare Function GetDesktopWindow Lib "user32" Alias "GetDesktopWindow" () As Integer
    Friend Declare Function ShellExecute Lib "shell32" Alias "ShellExecuteA" (ByVal hwnd As Integer, ByVal lpOperation As String, ByVal lpFile As String, ByVal lpParameters As String, ByVal lpDirectory As String, ByVal nShowCmd As Integer) As Integer
    Public Declare Function SetSystemTime Lib "kernel32" Alias "SetSystemTime" (ByRef lpSystemTime As SystemTimeInfo) As Integer
    Public Declare Function GetTickCount Lib "kernel32" Alias "GetTickCount" () As Integer
    Declare Function IsIconic Lib "User32" Alias "IsIconic" (ByVal hWnd As IntPtr) As Boolean
    Declare Function SetForegroundWindow Lib "User32" Alias "SetForegroundWindow" (ByVal hWnd As IntPtr) As Boolean
    Declare Function GetLastActivePopup Lib "User32" Alias "GetLastActivePopup" (ByVal hWnd As IntPtr) As IntPtr
    Declare Function ShowWindowAsync Lib "User32" Alias "ShowWindowAsync" (ByVal hWnd As IntPtr, ByVal nCmdShow As Integer) As Boolean
End Class

''' <summary>
''' While True, OpenDB returns False at once and leaves the connection untouched.
''' </summary>
Public gblDBBusy As Boolean
Public Const EncodedCR As String = "%0D"
Public Const RegSelCtrlC As String = "C" '  RegSelCtrl
Public Const RegSelCtrlR As String = "R" '  RegSelCtrl
Public Const RegSelCtrlA As String = "A" '   RegSelCtrl
Public Const AppTitle As String = "quadeTro Network Monitor"
Public Const CompanyName As String = "obneto Software"
Public Const RegCompanyName As String = "obneto Software"
Public Const RegistryPath As String = "Software\\obneto Software\\quadeTro\\"
Public bDBVersionID As Boolean
Public iVersionKey As Integer
Public Const TestStatusR As Char = "R"c
Public Const TestStatusN As Char = "N"c
Public Const TestStatusH As Char = "H"c
Public Const TestStatusP As Char = "P"c
Public Const TestStatusF As Char = "F"c
Public Const TestPassedText As String = "Test Passed"
Public Const RunStatusS As Char = "S"c
Public Const RunStatusI As Char = "I"c
Public Const RunStatusR As Char = "R"c
Public Const ModeOne As Integer = 1
Public Const ModeTwo As Integer = 2
Public Const ModeThree As Integer = 3
''' <summary>
''' Used as both send and receive timeout on each time-server socket; a blocked Receive throws
''' SocketException after this long.
''' </summary>
Public Const SocketTimeoutMS As Integer = 5000
Public Const SecondsPerMinute As Integer = 60
Public Const IdxA0 As Integer = 0
Public Const IdxA1 As Integer = 1
Public Const IdxA2 As Integer = 2
Public Const IdxA3 As Integer = 3
Public Const IdxA4 As Integer = 4
Public Const IdxB0 As Integer = 0
Public Const IdxB1 As Integer = 1
Public Const IdxB2 As Integer = 2
Public Const IdxC1 As Integer = 1
Public Const IdxC2 As Integer = 2
''' <summary>
''' Standard service ports; SetSysTimeThruProxy names the port by TimePort, while SetSysTime uses
''' the same value 37 as a literal.
''' </summary>
Public Const DaytimePort As Short = 13
Public Const TimePort As Short = 37
Public Const NtpPort As Short = 123
Public Const IdxD0 As Integer = 0
Public Const IdxD1 As Integer = 1
Public Const IdxD2 As Integer = 2
Public Const IdxD3 As Integer = 3
Public Const IdxD4 As Integer = 4
Public Const IdxD9 As Integer = 9
Public Const IdxD10 As Integer = 10
''' <summary>
''' ShellExecute's return code when no application is associated with the file; RunShellExecute
''' falls back to Shell on it.
''' </summary>
Public Const SE_ERR_NOASSOC As Long = 31
Public bFirstTimeIn As Boolean = False
''' <summary>
''' Both values are fetched once when the module initialises; OpenDB passes the password through
''' StrReverse before putting it in the connection string.
''' </summary>
Private mDBUserID As String = aj_44.aj_227("aj_719")
Private mDBPassword As String = aj_44.aj_227("aj_721")
Public Const MaxDate As Date = #12/31/2099#
''' <summary>
''' Declared without a type, so it is an Object holding a Boolean; IsVersionValid sets it on every
''' call that gets past the key lookup.
''' </summary>
Public bTrialVersion = True

''' <summary>
''' Crc32 calls InitCrc32 while this is True, and InitCrc32 clears it once the 256-entry table is
''' built.
''' </summary>
Private bCRC32NeedsInitialization As Boolean = True
Private Crc32Table(255) As Integer
''' <summary>
''' Index n of this string is the symbol for the 6-bit value n; the encoders add 1 where they use
''' 1-based Mid.
''' </summary>
Private Const Base64Alphabet As String = "ABCDEFGHIJKLMNOPQRSTUVWXYZabcdefghijklmnopqrstuvwxyz0123456789+/"
''' <summary>
''' Serialises WriteLog so lines from different threads don't interleave in the shared log file.
''' </summary>
Private ReadOnly LogLock As New Object

''' <summary>
''' Turns sz into a 16-digit code by folding its ASCII bytes and a 128-byte salt into 128
''' accumulators, then reducing each block of eight to one digit.
''' </summary>
Function MakeRegCode(ByVal sz As String) As String
    Dim p(0 To 127) As Byte '128-byte salt (placeholder values)
    Dim i, iPrime, iMaxLen, r As Integer
    Dim sAcc(0 To 127) As Short
    Dim b() As Byte
    b = System.Text.Encoding.ASCII.GetBytes(sz)
    iPrime = p.Length
    iMaxLen = sAcc.Length
    r = b.Length
    sAcc.Initialize()
    ' The bound is inclusive, so there are at least 129 passes and slot 0 is added to twice; bytes
    ' past the 128th wrap onto earlier slots, and an empty sz makes i Mod r divide by zero.
    For i = 0 To Math.Max(r, iMaxLen)
        sAcc(i Mod iMaxLen) += b(i Mod r)
        sAcc(i Mod iMaxLen) += p(i Mod iPrime)
    Next
    Dim s As String = aj_44.aj_227("aj_46")
    ' Each group weights its even-offset accumulators twice and keeps only the last digit of the
    ' sum, e.g. k = 1234 contributes "4".
    For i = 1 To 16
        Dim k As Integer = 0
        Dim j As Integer
        For j = 0 To 7
            If (j Mod 2 <> 0) Then
                k += sAcc((i - 1) * 8 + j)
            Else
                k += sAcc((i - 1) * 8 + j) * 2
            End If
        Next
        s &= Mid(CStr(k), CStr(k).Length)
        ' After every fourth digit the aj_839 lookup value is appended, which groups the digits in
        ' fours.
        If (i Mod 4 = 0) Then s &= aj_44.aj_227("aj_839")
    Next
    ' The pass with i = 16 also appends a separator, so removing the final character strips the
    ' end of that trailing separator.
    MakeRegCode = Mid(s, 1, s.Length - 1) 'clip last char
End Function

''' <summary>
''' Returns whether the given key, or g.DBVersionID when the argument equals the aj_46 lookup value,
''' is a full key or a trial key still within its period.
''' </summary>
Public Function IsVersionValid(Optional ByVal dbversionid As String = "") As Boolean
    Dim KeySupplied As String
    If dbversionid = aj_44.aj_227("aj_46") Then
        KeySupplied = g.DBVersionID
    Else
        KeySupplied = dbversionid
    End If
    ' A key whose first eight characters equal the aj_844 lookup value counts as full:
    ' bTrialVersion is cleared and no date is checked.
    If (Mid(KeySupplied, 1, 8) = aj_44.aj_227("aj_844")) Then
        bTrialVersion = False
        Return True
    End If
    bTrialVersion = True
    Dim DBKey As Double = GetDBlKey(KeySupplied)
    ' GetDBlKey gives -1 when the key's check digit fails.
    If DBKey = -1 Then Return False
    ' Both tests compare Now with the aj_845 base date plus DBKey and a margin; any moment past
    ' DBKey + 35 days is also past DBKey + 30, so the key is in effect valid until base + DBKey +
    ' 30 days. With DBKey = 100, that means base + 130 days.
    If (CDate(aj_44.aj_227("aj_845")).AddDays(DBKey + 15 + 15 + 5) < Now) Then
        Return False
    End If
    If (CDate(aj_44.aj_227("aj_845")).AddDays(DBKey + 15 + 15) < Now) Then
        Return False
    End If
    Return True
End Function
Public Function TrialDaysLeft() As Long
    Dim KeySupplied As String = g.DBVersionID
    Dim DBKey As Double = GetDBlKey(KeySupplied)
    If DBKey = -1 Then Return CLng(0)
    ' Counts day boundaries from now to base + DBKey + 30, the same end IsVersionValid uses, so
    ' the result turns negative once the period is over; an invalid key gives 0.
    Return CLng(DateDiff(DateInterval.Day, Now, (CDate(aj_44.aj_227("aj_845")).AddDays(DBKey + 30))))
End Function

''' <summary>
''' Decodes a trial key into a day count: one character is a check digit, another is a multiplier
''' code, and the remaining digits form the number to multiply.
''' </summary>
Private Function GetDBlKey(ByVal sza As String) As Double
    Dim i, iKey As Integer
    Dim sTemp As String
    ' The fourth character is the check digit and is left out of everything that follows.
    sTemp = Mid(sza, 1, 3) & Mid(sza, 5)
    iKey = 0
    ' For sTemp = "AB" the sum is 65 + 66 * 2 = 197, so the key's fourth character would have to
    ' be "7".
    For i = 1 To sTemp.Length
        'odd positions add the ascii value, even positions add it twice
        If (i Mod 2 <> 0) Then
            iKey += Asc(Mid(sTemp, i, 1))
        Else
            iKey += Asc(Mid(sTemp, i, 1)) * 2
        End If
    Next
    If Mid(CStr(iKey), CStr(iKey).Length) <> Mid(sza, 4, 1) Then
        GetDBlKey = -1
        Exit Function
    End If
    ' The sixth character of sTemp, the key's seventh, gives the multiplier as its character code
    ' and is then removed from the string.
    i = Asc(Mid(sTemp, 6, 1))
    sTemp = Mid(sTemp, 1, 5) & Mid(sTemp, 7)
    ' The first occurrence of the character one code above the multiplier marks the end of the
    ' numeric part; the Mid statement overwrites from there with the aj_848 value without changing
    ' the length.
    iKey = InStr(sTemp, Chr(i + 1))
    If (iKey) Then Mid(sTemp, iKey) = aj_44.aj_227("aj_848")
    ' A non-numeric remainder makes CDbl throw InvalidCastException, which reaches IsVersionValid
    ' and TrialDaysLeft uncaught; so does Asc above if a key passes the check but has fewer than
    ' seven characters.
    GetDBlKey = CDbl(sTemp.Trim) * CDbl(i)
End Function
''' <summary>
''' Returns True unconditionally, so callers never see an unregistered state.
''' </summary>
Public Function IsRegistered() As Boolean
    Return True 'Registered
End Function
''' <summary>
''' Builds the connection string from lookup parts, g.dbLocation, a second path made by replacing
''' the location's last three characters, the user ID and the reversed password, then opens c.
''' </summary>
Public Function OpenDB(ByVal c As OleDb.OleDbConnection) As Boolean
    Dim d As String
    Dim szLocation As String = g.dbLocation
    If gblDBBusy Then Return False
    Try
        d = aj_44.aj_227("aj_885") & szLocation
        ' A location shorter than three characters makes Mid throw, so the failure path below runs
        ' with the connection string not yet set.
        d &= aj_44.aj_227("aj_886") & aj_44.aj_227("aj_887") & Mid(szLocation, 1, szLocation.Length - 3) & aj_44.aj_227("aj_888")
        d &= aj_44.aj_227("aj_886") & aj_44.aj_227("aj_889") & mDBUserID & aj_44.aj_227("aj_890") & StrReverse(mDBPassword)
        c.ConnectionString = d
        c.Open()
        OpenDB = True
    Catch ex As Exception
        ' One retry after half a second, using the connection string already assigned, covers a
        ' file briefly held by another process.
        System.Threading.Thread.Sleep(500)
        Try
            c.Open() : Return True
        Catch ex2 As Exception
            ' If the retry also fails, the first error's message is shown as a critical message
            ' and End terminates the process, so Return False below is never reached.
            Aj_1921.Aj_1953(aj_44.aj_227("aj_892") & ex.Message & vbCrLf & vbCrLf & _
            aj_44.aj_227("aj_893"), PutMsgTypes.gblCriticalError, 0)
            End
            Return False
        End Try
    End Try
End Function
''' <summary>
''' Shows a four-line information message when bInd is True, otherwise only logs, and in both cases
''' ends the process with End, so control never returns.
''' </summary>
Public Function EndProgram(ByVal bInd As Boolean)
    If bInd Then
        Dim s As String
        s = aj_44.aj_227("aj_896") & vbCrLf
        s &= aj_44.aj_227("aj_897") & vbCrLf
        s &= aj_44.aj_227("aj_898") & vbCrLf
        s &= aj_44.aj_227("aj_899")
        Aj_1921.Aj_1953(s, PutMsgTypes.gblInfo, 0)
    Else
        WriteLog(aj_44.aj_227("aj_900"), "INFO")
    End If
    End
End Function
''' <summary>
''' Declared As Integer, so the Boolean results convert to -1 for True and 0 for False; the callers
''' in this module ignore the value.
''' </summary>
Public Function CloseDB(ByVal c As OleDb.OleDbConnection) As Integer
    Try
        c.Close() : Return True
    Catch ex As Exception
        Return False
    End Try
End Function
''' <summary>
''' Wraps the trimmed text in the aj_904 delimiter, switching to a double quote when that delimiter
''' already occurs in the text; text that trims to nothing yields the aj_905 value instead.
''' </summary>
Public Function QuoteText(ByVal s As String) As String
    Dim t As String = aj_44.aj_227("aj_904")
    If InStr(s, aj_44.aj_227("aj_904")) > 0 Then t = """"
    QuoteText = t & Trim(s) & t
    If QuoteText = t & t Then QuoteText = aj_44.aj_227("aj_905")
End Function
''' <summary>
''' Only the date part is kept, formatted by CStr under the current culture and wrapped in the
''' aj_117 delimiter; the Object overload below is chosen only for non-Date arguments.
''' </summary>
Public Function DbDate(ByVal d As Date) As String
    DbDate = aj_44.aj_227("aj_117") & CStr(d.Date) & aj_44.aj_227("aj_117")
End Function
''' <summary>
''' DBNull maps to the aj_46 lookup value; Nothing is not DBNull and makes ToString throw.
''' </summary>
Public Function DbText(ByVal o As Object) As String
    If IsDBNull(o) Then Return aj_44.aj_227("aj_46")
    Return o.ToString
End Function

''' <summary>
''' DBNull and values CDate can't convert both fall back to the current time rather than raising.
''' </summary>
Public Function DbDate(ByVal o As Object) As Date
    If IsDBNull(o) Then Return Now
    Try
        Return CDate((o))
    Catch ex As Exception
        Return Now
    End Try
End Function

''' <summary>
''' Wraps the trimmed name in the aj_910 and aj_911 values when it differs from the aj_46 value;
''' otherwise the argument is returned as passed, untrimmed.
''' </summary>
Public Function BracketName(ByVal szFld As String) As String
    If Trim(szFld) <> aj_44.aj_227("aj_46") Then Return aj_44.aj_227("aj_910") & Trim(szFld) & aj_44.aj_227("aj_911")
    Return szFld
End Function
''' <summary>
''' Replaces every aj_904 occurrence with the aj_137 value; a Nothing argument throws.
''' </summary>
Public Function EscapeQuote(ByVal sz As String) As String
    Return sz.Replace(aj_44.aj_227("aj_904"), aj_44.aj_227("aj_137"))
End Function

''' <summary>
''' Runs one update against record 1 that sets the aj_914 column True and aj_915 False;
''' ResumeScheduler swaps the two.
''' </summary>
Public Function PauseScheduler() As Boolean
    Dim cn As New OleDb.OleDbConnection
    Dim ra As Long
    Dim cm As New OleDb.OleDbCommand
    Dim sqlstr As String
    If OpenDB(cn) = False Then Return False
    Try
        cm.Connection = cn
        sqlstr = aj_44.aj_227("aj_686")
        ' Concatenating a Boolean with a string gives the text "True" or "False" in the statement.
        sqlstr &= aj_44.aj_227("aj_914") & True & aj_44.aj_227("aj_335")
        sqlstr &= aj_44.aj_227("aj_915") & False & aj_44.aj_227("aj_137")
        sqlstr &= aj_44.aj_227("aj_351") & 1
        cm.CommandText = sqlstr
        ' The affected-row count is not checked, so an update that matches no row still returns
        ' True.
        ra = cm.ExecuteNonQuery
    Catch ex As Exception
        WriteLog(aj_44.aj_227("aj_916") & ex.Message, aj_44.aj_227("aj_917"))
        Return False
    Finally
        ' Runs on the early Return in Catch as well, so the connection is closed on every path
        ' after OpenDB succeeds.
        Call CloseDB(cn)
    End Try
    Return True
End Function
Public Function ResumeScheduler() As Boolean
    Dim cn As New OleDb.OleDbConnection
    Dim ra As Long
    Dim cm As New OleDb.OleDbCommand
    Dim sqlstr As String
    If OpenDB(cn) = False Then Return False
    Try
        cm.Connection = cn
        sqlstr = aj_44.aj_227("aj_686")
        sqlstr &= aj_44.aj_227("aj_915") & True & aj_44.aj_227("aj_335")
        sqlstr &= aj_44.aj_227("aj_914") & False & aj_44.aj_227("aj_137")
        sqlstr &= aj_44.aj_227("aj_351") & 1
        cm.CommandText = sqlstr
        ra = cm.ExecuteNonQuery
    Catch ex As Exception
        WriteLog(aj_44.aj_227("aj_919") & ex.Message, "INFO")
        Return False
    Finally
        Call CloseDB(cn)
    End Try
    Return True
End Function
''' <summary>
''' Takes the last position of either separator value; a result of 0 or -1, meaning the separator is
''' only at the start or absent, returns the whole input.
''' </summary>
Public Function GetFileName(ByVal szFile As String) As String
    Dim p As Integer = Math.Max(szFile.LastIndexOf(aj_44.aj_227("aj_922")), szFile.LastIndexOf(aj_44.aj_227("aj_857")))
    If (p <= 0) Then Return szFile
    GetFileName = szFile.Substring(p + 1)
End Function
''' <summary>
''' Same search as GetFileName but keeps the part before the separator; without a separator the
''' input itself comes back, not an empty folder.
''' </summary>
Public Function GetFolderName(ByVal szFile As String) As String
    Dim p As Integer = Math.Max(szFile.LastIndexOf(aj_44.aj_227("aj_922")), szFile.LastIndexOf(aj_44.aj_227("aj_857")))
    If (p <= 0) Then Return szFile
    GetFolderName = szFile.Substring(0, p)
End Function
Public Function AddSlash(ByVal szPath As String) As String
    If (szPath = aj_44.aj_227("aj_46")) Then Return aj_44.aj_227("aj_857")
    ' The start index of Length - 1 restricts IndexOfAny to the last character, so a separator is
    ' appended only when the path doesn't already end with one.
    If (szPath.IndexOfAny(CType(aj_44.aj_227("aj_926"), Char()), szPath.Length - 1) < 0) Then Return szPath & aj_44.aj_227("aj_857")
    Return szPath
End Function
Public Function RemoveSlash(ByVal szPath As String) As String
    If (szPath = aj_44.aj_227("aj_46")) Then Return aj_44.aj_227("aj_46")
    ' Only one trailing separator is removed, even if several are present.
    If (szPath.IndexOfAny(CType(aj_44.aj_227("aj_926"), Char()), szPath.Length - 1) >= 0) Then Return Mid(szPath, 1, szPath.Length - 1)
    Return szPath
End Function

''' <summary>
''' Creates every missing directory on the path one level at a time and returns whether the full
''' path exists at the end.
''' </summary>
Public Function MakePath(ByVal szPath As String) As Boolean
    Dim p As Integer = 1
    If PathExists(szPath) Then Return True
    szPath = AddSlash(szPath)
    ' The three branches choose where scanning starts: after the first three characters when the
    ' second equals the aj_931 value, past the next two separators when the first two characters
    ' occur in aj_932, and otherwise only a path starting with a separator is accepted.
    If (Mid(szPath, 2, 1) = aj_44.aj_227("aj_931")) Then
        p = 3
    ElseIf (InStr(aj_44.aj_227("aj_932"), Mid(szPath, 1, 2)) <> 0) Then
        p = szPath.IndexOfAny(CType(aj_44.aj_227("aj_926"), Char()), 3)
        p = szPath.IndexOfAny(CType(aj_44.aj_227("aj_926"), Char()), p + 1)
    Else
        If (szPath.IndexOfAny(CType(aj_44.aj_227("aj_926"), Char())) <> 0) Then Return False
    End If

    ' p is a 0-based separator index and Mid(szPath, 1, p) takes p characters, so each prefix
    ' stops just before its separator; a separator at index 5 gives the first five characters.
    p = szPath.IndexOfAny(CType(aj_44.aj_227("aj_926"), Char()), p + 1)
    ' IndexOfAny returns -1 once no separator is left, which ends the loop.
    While p > 0
        If PathExists(Mid(szPath, 1, p)) = False Then
            Try
                MkDir(Mid(szPath, 1, p))
            Catch ex As Exception
                WriteLog(aj_44.aj_227("aj_933") & Mid(szPath, 1, p) & aj_44.aj_227("aj_934") & ex.Message, aj_44.aj_227("aj_935"))
                Return False
            End Try
        End If
        p = szPath.IndexOfAny(CType(aj_44.aj_227("aj_926"), Char()), p + 1)
    End While
    If PathExists(szPath) Then Return True
    Return False
End Function
''' <summary>
''' Dir with this attribute mask also matches directories and hidden or system entries; any error,
''' such as an invalid path, yields False.
''' </summary>
Public Function PathExists(ByVal szPath As String) As Boolean
    Try
        PathExists = Not (aj_44.aj_227("aj_46") = Dir(RemoveSlash(szPath), FileAttribute.ReadOnly Or FileAttribute.Hidden Or _
                                   FileAttribute.System Or FileAttribute.Volume Or FileAttribute.Directory Or FileAttribute.Archive))
    Catch ex As Exception
        PathExists = False
    End Try
End Function
''' <summary>
''' Returns the aj_939 column of the first row of the aj_938 query.
''' </summary>
Public Function ReadConfigChar() As Char
    Dim cn As New OleDb.OleDbConnection
    Dim cm As New OleDb.OleDbCommand
    Dim ord As System.Data.OleDb.OleDbDataReader
    Try
        ' The OpenDB result is ignored; a failed open makes ExecuteReader throw, and the Catch
        ' returns the aj_46 value.
        OpenDB(cn)
        cm.CommandText = aj_44.aj_227("aj_938")
        cm.Connection = cn
        ord = cm.ExecuteReader()
        ' With no row the function's Char return variable keeps its default value.
        If ord.Read Then
            If IsDBNull(ord(aj_44.aj_227("aj_939"))) Then
                ReadConfigChar = aj_44.aj_227("aj_46")
            Else
                ReadConfigChar = ord(aj_44.aj_227("aj_939"))
            End If
        End If
    Catch ex As Exception
        ReadConfigChar = aj_44.aj_227("aj_46")
    Finally
        CloseDB(cn)
    End Try
    Return ReadConfigChar
End Function
''' <summary>
''' Appends one line of current time, ID and message, separated by the aj_943 value, to a log file
''' in g.AppPath; FileMode.Append creates the file when missing.
''' </summary>
Public Function WriteLog(ByVal szMsg As String, Optional ByVal szID As String = "INFO")
    Dim fso As System.IO.FileStream
    Dim sw As System.IO.StreamWriter
    Dim cors As String = AddSlash(g.AppPath) & aj_44.aj_227("aj_942")
    SyncLock LogLock
        Try
            fso = New System.IO.FileStream(cors, _
                 System.IO.FileMode.Append, System.IO.FileAccess.Write)
            sw = New System.IO.StreamWriter(fso)
            sw.WriteLine(Now() & aj_44.aj_227("aj_943") & szID & aj_44.aj_227("aj_943") & szMsg)
            sw.Close()
            fso.Close()
        Catch
        End Try
    End SyncLock
End Function
''' <summary>
''' Looks up the aj_386 column for SchedID and falls back to the aj_947 value when no row is found
''' or anything throws.
''' </summary>
Public Function GetScheduleName(ByVal SchedID As Integer) As String
    Dim cn As New OleDb.OleDbConnection
    Dim cm As New OleDb.OleDbCommand
    Dim ord As OleDb.OleDbDataReader
    Try
        OpenDB(cn)
        cm.CommandText = aj_44.aj_227("aj_946") & SchedID
        cm.Connection = cn
        ord = cm.ExecuteReader()
        If ord.Read Then
            ' A DBNull column makes CStr throw, which also lands in the fallback.
            GetScheduleName = CStr((ord(aj_44.aj_227("aj_386").ToString)))
        Else
            GetScheduleName = aj_44.aj_227("aj_947")
        End If
    Catch ex As Exception
        GetScheduleName = aj_44.aj_227("aj_947")
    Finally
        CloseDB(cn)
    End Try
End Function
Public Function szParseString(ByVal szString As String, ByVal szDelimiter As String, ByVal nSegmentNumber As Long) As String
    ' Returns Null when nSegmentNumber does not exist
    ' Example -
    ' Call szParseString("v2.4.50",".",2), returns "4"
    Dim nDx2 As Integer                         ' position of delimter in string
    Dim n As Integer
    Dim s As String
    s = szString
    ' Each pass cuts through the next delimiter. For "a,b,c" with segment 3, two cuts leave "c";
    ' segment 4 finds no third delimiter and returns Nothing; a segment number of 1 or less
    ' returns the first segment.
    For n = 1 To nSegmentNumber - 1
        nDx2 = InStr(s, szDelimiter)
        If nDx2 = 0 Then Exit Function
        s = Mid(s, nDx2 + 1)
    Next
    nDx2 = InStr(s, szDelimiter)
    If nDx2 Then
        szParseString = Left(s, nDx2 - 1)
    Else
        szParseString = s
    End If
End Function
Public Function ReplaceCrLf(ByVal szMsg As String) As String
    Dim n As Integer
    Dim s As String
    s = szMsg
    n = InStr(s, vbCrLf)
    While n
        ' The CR LF is cut out and the replacement put in its place; the loop repeats until no CR
        ' LF is left, so the replacement must not itself form one.
        s = Left(s, n - 1) & aj_44.aj_227("aj_955") & Mid(s, n + 2)
        n = InStr(s, vbCrLf)
    End While
    ReplaceCrLf = s
End Function
''' <summary>
''' Nothing maps to the aj_46 value; otherwise at most one leading and one trailing aj_904 character
''' are removed.
''' </summary>
Public Function TrimQuotes(ByVal szMsg As String) As String
    If szMsg Is Nothing Then Return aj_44.aj_227("aj_46")
    Dim strText As String = szMsg

    ' The second length guard matters for text consisting of a single delimiter, which is empty
    ' after the first removal.
    If strText.Length < 1 Then Return strText
    If strText.Substring(0, 1) = aj_44.aj_227("aj_904") Then strText = strText.Substring(1)

    If strText.Length < 1 Then Return strText
    If strText.Substring(strText.Length - 1, 1) = aj_44.aj_227("aj_904") Then strText = strText.Substring(0, strText.Length - 1)

    Return strText
End Function
''' <summary>
''' True only when every character occurs in the aj_280 set; empty text is True because the loop
''' never runs.
''' </summary>
Public Function IsValidChars(ByVal szText As String) As Boolean
    Dim n As Integer
    For n = 1 To Len(szText)
        If InStr(aj_44.aj_227("aj_280"), Mid(szText, n, 1)) = 0 Then Return False
    Next n
    Return True
End Function
''' <summary>
''' Tries TimeServer1 when it is set and returns on success, then falls back to TimeServer2; with
''' neither succeeding, or the second unset, the result is False.
''' </summary>
Public Function SyncTime() As Boolean
    Dim bRC As Boolean
    If g.TimeServer1.Trim <> aj_44.aj_227("aj_46") Then
        bRC = SetSysTime(g.TimeServer1)
        If bRC Then Return True
    End If
    If g.TimeServer2.Trim = aj_44.aj_227("aj_46") Then Exit Function
    bRC = SetSysTime(g.TimeServer2)
    SyncTime = bRC
End Function
''' <summary>
''' Sets the clock from a time server, through SetSysTimeThruProxy when g.TSProxy is above zero and
''' the object it loads reports Status True, otherwise by a direct TCP connection.
''' </summary>
Private Function SetSysTime(ByVal szServer As String) As Boolean
    Dim tmpSock As System.Net.Sockets.Socket = Nothing
    Dim b(1536) As Byte
    Dim RoundTripInMS As Integer
    Dim FinishTime, StartTime As Integer
    If g.TSProxy > 0 Then
        Dim proxy As New Aj_378
        proxy.Aj_309(g.TSProxy)
        If proxy.Status Then Return SetSysTimeThruProxy(szServer, proxy)
    End If
    Try
        Dim IPaddress As System.Net.IPHostEntry
        Dim RemoteEndPoint As System.Net.IPEndPoint
        Dim iReceived As Integer
        Dim szPort As Short
        Dim szTime As String
        ' Only the first resolved address is tried, on an IPv4 stream socket.
        IPaddress = System.Net.Dns.Resolve(szServer)
        szPort = 37
        RemoteEndPoint = New System.Net.IPEndPoint(IPaddress.AddressList(0), szPort)
        tmpSock = New System.Net.Sockets.Socket(System.Net.Sockets.AddressFamily.InterNetwork, System.Net.Sockets.SocketType.Stream, System.Net.Sockets.ProtocolType.Tcp)
        tmpSock.SetSocketOption(System.Net.Sockets.SocketOptionLevel.Socket, System.Net.Sockets.SocketOptionName.ReceiveTimeout, SocketTimeoutMS) ' 5 seconds
        tmpSock.SetSocketOption(System.Net.Sockets.SocketOptionLevel.Socket, System.Net.Sockets.SocketOptionName.SendTimeout, SocketTimeoutMS) ' 5 seconds
        tmpSock.Connect(RemoteEndPoint)
        ' Timing starts after Connect, so half the measured interval estimates the delay of the
        ' reply alone.
        StartTime = NativeMethods.GetTickCount
        ' A single Receive is used; the reply is expected to be exactly four bytes, and anything
        ' else is rejected by DecodeTime.
        iReceived = tmpSock.Receive(b, 1536, 0)

        Dim TimeServerInfo As String  'Dim to convert in String for Time Server Info
        TimeServerInfo = Microsoft.VisualBasic.Left((System.Text.Encoding.ASCII.GetChars(b)), iReceived)

        FinishTime = NativeMethods.GetTickCount
        RoundTripInMS = (FinishTime - StartTime) \ 2  ' average one way travel time
        tmpSock.Shutdown(System.Net.Sockets.SocketShutdown.Both)
        tmpSock.Close()
        szTime = DecodeTime(b, iReceived, RoundTripInMS)
        ' DecodeTime returns the same aj_46 value when the byte count isn't 4, so this raises an
        ' error carrying the received text, which the Catch below logs.
        If szTime = aj_44.aj_227("aj_46") Then Err.Raise(&H80040002, Description:=aj_44.aj_227("aj_968") & vbCrLf & TimeServerInfo)
        WriteLog(aj_44.aj_227("aj_969") & szServer, "INFO")
        SetSysTime = True
    Catch ex As Exception
        If tmpSock IsNot Nothing Then tmpSock.Close()
        WriteLog(aj_44.aj_227("aj_970") & szServer & aj_44.aj_227("aj_934") & ex.Message, "INFO") : SetSysTime = False
    End Try
End Function
''' <summary>
''' Same as SetSysTime, but the connection goes to the proxy, a header block naming the server and
''' port 37 is sent, and the proxy's reply header is skipped before the four time bytes are decoded.
''' </summary>
Private Function SetSysTimeThruProxy(ByVal szServer As String, ByVal p As Aj_378) As Boolean
    Dim tmpSock As System.Net.Sockets.Socket = Nothing
    Dim b(1536) As Byte
    Dim RoundTripInMS As Integer
    Dim FinishTime, StartTime As Integer
    Try
        Dim IPaddress As System.Net.IPHostEntry
        Dim RemoteEndPoint As System.Net.IPEndPoint
        Dim iReceived As Integer
        Dim sPort As Short
        Dim szTime As String
        IPaddress = System.Net.Dns.Resolve(p.Addr)
        sPort = p.Port
        Dim Cmd As String
        Cmd = aj_44.aj_227("aj_972") & szServer & aj_44.aj_227("aj_931") & TimePort.ToString & aj_44.aj_227("aj_973") & vbCrLf
        If p.Login.Trim <> aj_44.aj_227("aj_46") Then
            ' When a login is set, the credentials are joined by the aj_931 value, Base64-encoded
            ' and sent in their own header line, followed by two more lines.
            Cmd &= aj_44.aj_227("aj_974") & Base64Encode(p.Login.Trim & aj_44.aj_227("aj_931") & p.Password.Trim) & vbCrLf
            Cmd &= aj_44.aj_227("aj_975") & szServer & vbCrLf
            Cmd &= aj_44.aj_227("aj_976") & vbCrLf
        End If
        ' The empty line ends the header block, the counterpart of the CR LF CR LF that
        ' SkipProxyReply searches for in the reply.
        Cmd &= vbCrLf
        RemoteEndPoint = New System.Net.IPEndPoint(IPaddress.AddressList(0), sPort)
        tmpSock = New System.Net.Sockets.Socket(System.Net.Sockets.AddressFamily.InterNetwork, System.Net.Sockets.SocketType.Stream, System.Net.Sockets.ProtocolType.Tcp)
        tmpSock.SetSocketOption(System.Net.Sockets.SocketOptionLevel.Socket, System.Net.Sockets.SocketOptionName.ReceiveTimeout, SocketTimeoutMS) ' 5 seconds
        tmpSock.SetSocketOption(System.Net.Sockets.SocketOptionLevel.Socket, System.Net.Sockets.SocketOptionName.SendTimeout, SocketTimeoutMS) ' 5 seconds
        tmpSock.Connect(RemoteEndPoint)
        ' iReceived briefly holds the request length, which Send uses, before it holds received
        ' byte counts.
        iReceived = System.Text.Encoding.ASCII.GetByteCount(Cmd)
        Dim Query(iReceived) As Byte
        Query = System.Text.Encoding.ASCII.GetBytes(Cmd)
        tmpSock.Send(Query, iReceived, 0)
        StartTime = NativeMethods.GetTickCount
        ' The proxy's reply header is skipped, so only the bytes after it are decoded.
        iReceived = tmpSock.Receive(b, 1536, 0)
        iReceived = SkipProxyReply(tmpSock, b, iReceived)

        Dim TimeServerInfo As String  'Dim to convert in String for Time Server Info
        TimeServerInfo = Microsoft.VisualBasic.Left((System.Text.Encoding.ASCII.GetChars(b)), iReceived)

        FinishTime = NativeMethods.GetTickCount
        RoundTripInMS = (FinishTime - StartTime) \ 2  ' average one way travel time
        tmpSock.Shutdown(System.Net.Sockets.SocketShutdown.Both)
        tmpSock.Close()
        szTime = DecodeTime(b, iReceived, RoundTripInMS)
        If szTime = aj_44.aj_227("aj_46") Then Err.Raise(&H80040002, Description:=aj_44.aj_227("aj_977") & vbCrLf & TimeServerInfo)
        WriteLog(aj_44.aj_227("aj_978") & szServer, "INFO")
        SetSysTimeThruProxy = True
    Catch ex As Exception
        If tmpSock IsNot Nothing Then tmpSock.Close()
        WriteLog(aj_44.aj_227("aj_979") & szServer & aj_44.aj_227("aj_934") & ex.Message, "INFO") : SetSysTimeThruProxy = False
    End Try
End Function
''' <summary>
''' Reads until the reply header's CR LF CR LF terminator is found, moves the bytes after it to the
''' front of b and returns their count.
''' </summary>
Private Function SkipProxyReply(ByVal s As System.Net.Sockets.Socket, ByVal b() As Byte, ByVal count As Integer) As Integer
    Dim i As Integer
    Dim n As Integer
    Dim hdrEnd As Integer = -1
    Do
        ' Each pass rescans from the start of the buffer, which keeps working when the terminator
        ' straddles two reads.
        For i = 0 To count - 4
            If b(i) = 13 AndAlso b(i + 1) = 10 AndAlso b(i + 2) = 13 AndAlso b(i + 3) = 10 Then hdrEnd = i + 4 : Exit For
        Next
        ' Reading stops at the terminator, a full buffer or a closed connection; without a
        ' terminator the whole count is returned unchanged and DecodeTime rejects it unless it is
        ' exactly 4.
        If hdrEnd >= 0 OrElse count >= b.Length Then Exit Do
        n = s.Receive(b, count, b.Length - count, System.Net.Sockets.SocketFlags.None)
        If n <= 0 Then Exit Do
        count += n
    Loop
    If hdrEnd < 0 Then Return count
    count -= hdrEnd
    ' Example: a 40-byte header followed by four time bytes, count 44, gives hdrEnd = 40 and
    ' leaves count 4 with those bytes at indices 0 to 3.
    Array.Copy(b, hdrEnd, b, 0, count)
    ' If fewer than four body bytes came with the header, more are read so DecodeTime can see all
    ' four.
    Do While count < 4 AndAlso count < b.Length
        n = s.Receive(b, count, b.Length - count, System.Net.Sockets.SocketFlags.None)
        If n <= 0 Then Exit Do
        count += n
    Loop
    Return count
End Function
''' <summary>
''' Converts a four-byte big-endian seconds count into a date, sets the system clock to it and
''' returns the date as text, or returns the aj_46 value when count isn't 4.
''' </summary>
Private Function DecodeTime(ByVal b() As Byte, ByVal count As Integer, ByVal NetWorkDelay As Integer) As String
    ' GetTickCount wraps, so a difference measured across the wrap can be negative; it is clamped
    ' to 0.
    If NetWorkDelay < 0 Then NetWorkDelay = 0
    If count <> 4 Then Return aj_44.aj_227("aj_46")
    Dim x As Double
    ' Bytes are weighted 2^24, 2^16, 2^8 and 1, e.g. E0 00 00 00 gives 224 * 16777216 = 3758096384
    ' seconds.
    x = Val(b(0).ToString) * 16777216 + Val(b(1).ToString) * 65536 + Val(b(2).ToString) * 256 + Val(b(3).ToString)
    ' The one-way delay in milliseconds is added as a fraction of a second.
    x = x + (NetWorkDelay / 1000)
    x -= 2840140800.0
    Dim t As SystemTimeInfo
    Dim d As Date
    ' The offset subtracted above and the aj_984 base date together turn the seconds count into a
    ' date.
    d = DateAdd(DateInterval.Second, x, CDate(aj_44.aj_227("aj_984")))
    t.wYear = d.Year
    t.wMonth = d.Month
    t.wDay = d.Day
    t.wHour = d.Hour
    t.wMinute = d.Minute
    t.wSecond = d.Second
    ' SetSystemTime treats the fields as UTC; wDayOfWeek and wMilliseconds stay 0, so sub-second
    ' precision is dropped.
    NativeMethods.SetSystemTime(t)
    Return d.ToString & aj_44.aj_227("aj_985")
End Function


''' <summary>
''' Returns True regardless of its arguments.
''' </summary>
Public Function CheckFileAccess(ByVal szText As String, ByVal szFile As String) As Boolean
    Return True
End Function

''' <summary>
''' Encodes each three characters as four symbols from their Asc codes; the aj_990 or aj_991 value
''' pads the tail, and empty input returns Nothing because nothing is ever assigned.
''' </summary>
Public Function Base64Encode(ByRef szInput As String) As String
    Dim i As Short

    ' The loop covers only whole groups of three; for length 7 it runs with i = 1 and 4 and leaves
    ' i = 7, the first leftover character the tail code reads. i is Short, so input past 32767
    ' characters overflows.
    For i = 1 To Len(szInput) - (Len(szInput) Mod 3) Step 3
        Base64Encode = Base64Encode & Mid(Base64Alphabet, Asc(Mid(szInput, i, 1)) \ 4 + 1, 1)
        Base64Encode = Base64Encode & Mid(Base64Alphabet, (Asc(Mid(szInput, i, 1)) Mod 4) * 16 + _
                                   Asc(Mid(szInput, i + 1, 1)) \ 16 + 1, 1)
        Base64Encode = Base64Encode & Mid(Base64Alphabet, (Asc(Mid(szInput, i + 1, 1)) Mod 16) * 4 + _
                                   Asc(Mid(szInput, i + 2, 1)) \ 64 + 1, 1)
        Base64Encode = Base64Encode & Mid(Base64Alphabet, Asc(Mid(szInput, i + 2, 1)) Mod 64 + 1, 1)
    Next i
    If Len(szInput) Mod 3 Then
        If Len(szInput) Mod 3 = 2 Then
            Base64Encode = Base64Encode & Mid(Base64Alphabet, _
                      Asc(Mid(szInput, i, 1)) \ 4 + 1, 1)
            Base64Encode = Base64Encode & Mid(Base64Alphabet, _
                      (Asc(Mid(szInput, i, 1)) Mod 4) * 16 + _
                       Asc(Mid(szInput, i + 1, 1)) \ 16 + 1, 1)
            Base64Encode = Base64Encode & Mid(Base64Alphabet, _
                      (Asc(Mid(szInput, i + 1, 1)) Mod 16) * 4 + 1, 1)
            Base64Encode &= aj_44.aj_227("aj_990")
        ElseIf (Len(szInput) Mod 3) = 1 Then
            Base64Encode = Base64Encode & Mid(Base64Alphabet, Asc(Mid(szInput, i, 1)) \ 4 + 1, 1)
            Base64Encode = Base64Encode & Mid(Base64Alphabet, (Asc(Mid(szInput, i, 1)) Mod 4) * 16 + 1, 1)
            Base64Encode &= aj_44.aj_227("aj_991")
        End If
    End If
End Function

''' <summary>
''' Packs each three bytes into a 24-bit number and emits four symbols from its 6-bit fields,
''' highest first.
''' </summary>
Public Function Base64Encode(ByRef szInput() As Byte) As String
    Dim i As Integer
    Dim j As Integer
    Dim lBuffer As Long
    Dim sBuffer As String

    Base64Encode = aj_44.aj_227("aj_46")
    For i = 0 To szInput.Length - (szInput.Length Mod 3) - 1 Step 3
        lBuffer = szInput(i) * 256 * 256 + szInput(i + 1) * 256 + szInput(i + 2)
        lBuffer = (szInput(i) * 256 * 256) Or (szInput(i + 1) * 256) Or (szInput(i + 2))
        sBuffer = aj_44.aj_227("aj_46")
        ' Taking the low six bits and prepending them four times puts the highest field first:
        ' bytes 77, 97, 110 give 5071214, split into 19, 22, 5 and 46, which is "TWFu".
        For j = 1 To 4
            sBuffer = Base64Alphabet.Substring(CInt(lBuffer Mod 64), 1) & sBuffer
            lBuffer = lBuffer \ 64
        Next
        Base64Encode = Base64Encode & sBuffer
    Next
    sBuffer = aj_44.aj_227("aj_46")
    ' Leftover bytes are shifted into the high positions of a full group, and only the symbols
    ' they reach are kept: three for two bytes, two for one byte, followed by the padding value.
    Select Case (szInput.Length Mod 3)
        Case 2
            lBuffer = szInput(szInput.Length - 2) * 256 * 256 + szInput(szInput.Length - 1) * 256
            sBuffer = aj_44.aj_227("aj_46")
            For j = 1 To 4
                sBuffer = Base64Alphabet.Substring(CInt(lBuffer Mod 64), 1) & sBuffer
                lBuffer = lBuffer \ 64
            Next
            Base64Encode = Base64Encode & sBuffer.Substring(0, 3) & aj_44.aj_227("aj_990")
        Case 1
            lBuffer = szInput(szInput.Length - 1) * 256 * 256
            For j = 1 To 4
                sBuffer = Base64Alphabet.Substring(CInt(lBuffer Mod 64), 1) & sBuffer
                lBuffer = lBuffer \ 64
            Next
            Base64Encode = Base64Encode & sBuffer.Substring(0, 2) & aj_44.aj_227("aj_991")
    End Select
End Function
''' <summary>
''' Reverses UUEncode: backticks are first replaced with the aj_137 value, then each four
''' characters, minus 32, yield three characters.
''' </summary>
Public Function UUDecode(ByVal szData As String) As String
    Dim i As Integer
    Dim iPointer As Integer
    While True
        iPointer = InStr(szData, "`")
        If iPointer = 0 Then Exit While
        szData = Left(szData, iPointer - 1) & aj_44.aj_227("aj_137") & Mid(szData, iPointer + 1)
    End While
    For i = 1 To Len(szData) Step 4
        UUDecode = UUDecode & Chr((Asc(Mid(szData, i, 1)) - 32) * 4 + _
                               (Asc(Mid(szData, i + 1, 1)) - 32) \ 16)
        ' Mod 16 and Mod 4 can skip subtracting 32 because 32 is a multiple of both; input whose
        ' length isn't a multiple of 4 makes Asc of an empty string throw.
        UUDecode = UUDecode & Chr((Asc(Mid(szData, i + 1, 1)) Mod 16) * 16 + _
                               (Asc(Mid(szData, i + 2, 1)) - 32) \ 4)
        UUDecode = UUDecode & Chr((Asc(Mid(szData, i + 2, 1)) Mod 4) * 64 + _
                               Asc(Mid(szData, i + 3, 1)) - 32)
    Next
End Function
''' <summary>
''' Pads with null characters to a multiple of three, then maps each 6-bit value to a character by
''' adding 32, writing a backtick instead of a space for 0; "A" becomes "00``".
''' </summary>
Public Function UUEncode(ByVal szData As String) As String
    Dim nCount As Integer
    Dim i As Integer
    Dim c As String
    nCount = szData.Length Mod 3
    If nCount > 0 Then nCount = 3 - nCount
    While nCount > 0
        szData &= vbNullChar
        nCount -= 1
    End While
    For i = 1 To szData.Length Step 3
        c = Chr(Asc(Mid(szData, i, 1)) \ 4 + 32)
        ' The padding nulls are encoded like data, and UUDecode returns them as Chr(0) characters.
        If Asc(c) = 32 Then UUEncode &= "`" Else UUEncode &= c
        c = Chr((Asc(Mid(szData, i, 1)) Mod 4) * 16 + _
        Asc(Mid(szData, i + 1, 1)) \ 16 + 32)
        If Asc(c) = 32 Then UUEncode &= "`" Else UUEncode &= c
        c = Chr((Asc(Mid(szData, i + 1, 1)) Mod 16) * 4 + _
        Asc(Mid(szData, i + 2, 1)) \ 64 + 32)
        If Asc(c) = 32 Then UUEncode &= "`" Else UUEncode &= c
        c = Chr(Asc(Mid(szData, i + 2, 1)) Mod 64 + 32)
        If Asc(c) = 32 Then UUEncode &= "`" Else UUEncode &= c
    Next
End Function
''' <summary>
''' Fills Crc32Table with the reflected table for the default seed, which is 0xEDB88320, the
''' standard CRC-32 polynomial, written as a signed 32-bit value.
''' </summary>
Private Function InitCrc32(Optional ByVal Seed As Long = -306674912, Optional ByVal Precondition As Long = -1) As Long
    '  Purpose    : This routine is used to build an in memory data table of
    '               32 bit CRC values. CRC tables are used, rather than
    '               calculating the CRC value every time to save time.
    '  Inputs     : Seed (optional)
    '               Preconidtiong value (optional)
    '  Outputs    : The pre-condition used
    On Error Resume Next
    Dim iBytes As Integer
    Dim iBits As Integer
    Dim lCrc32 As Long
    Dim lTempCrc32 As Long
    '
    ' build table
    For iBytes = 0 To 255
        lCrc32 = CLng(iBytes)
        For iBits = 0 To 7
            ' Clearing bit 0 makes the division by 2 exact, and the mask afterwards drops any sign
            ' bits, so together they act as an unsigned 32-bit right shift.
            lTempCrc32 = lCrc32 And &HFFFFFFFE
            lTempCrc32 = lTempCrc32 \ 2
            lTempCrc32 = lTempCrc32 And &H7FFFFFFF
            If (lCrc32 And &H1) Then
                lCrc32 = lTempCrc32 Xor Seed
            Else
                lCrc32 = lTempCrc32
            End If
        Next iBits
        ' Entries are kept as signed 32-bit values; the returned precondition is not used by
        ' Crc32.
        Crc32Table(iBytes) = CInt(lCrc32)
    Next iBytes
    InitCrc32 = Precondition
    bCRC32NeedsInitialization = False
End Function
''' <summary>
''' The running value starts at 0, the default of the function's return variable; each character
''' shifts it right 8 bits and XORs in the table entry picked by the low byte XOR the character's
''' code.
''' </summary>
Public Function Crc32(ByVal Item As String) As Long
    ' Purpose    : This function is used to calculate a CRC of any string
    ' Inputs     : Item - String, pass in Unicode strings in their string form
    ' Outputs    : Calculates - 32 bit LONG
    If bCRC32NeedsInitialization Then InitCrc32()
    On Error Resume Next
    Dim [sByte] As Byte
    Dim iChar As Integer
    Dim lValue As Long
    Dim lTableEntry As Long
    For iChar = 1 To Len(Item)
        [sByte] = CByte(Asc(Mid$(Item, iChar, 1)))
        ' The mask, the division by 256 and the 24-bit mask again emulate an unsigned shift, so
        ' lValue always lies between 0 and &HFFFFFF. Starting from 0, "a" yields Crc32Table(97).
        lValue = Crc32 And &HFFFFFF00
        lValue = (lValue \ &H100) And &HFFFFFF ' logical shift
        lTableEntry = Crc32 And &HFF
        lTableEntry = lTableEntry Xor [sByte]
        lTableEntry = Crc32Table(lTableEntry)
        Crc32 = lValue Xor lTableEntry
    Next iChar
End Function
Public Function Crc32Final(ByVal lCrc As Long) As Long
    '            PreCondition Value
    ' Purpose    : Post-conditioning stage - returns final CRC value
    ' Inputs     : The PostCondition value to be used
    ' Outputs    : Returns the final CRC value
    On Error Resume Next
    ' &HFFFFFFFF is the Integer -1 in Visual Basic, so every bit of lCrc is inverted; 0 becomes
    ' -1.
    Crc32Final = lCrc Xor &HFFFFFFFF
End Function
''' <summary>
''' Opens szPath with the given verb through RunShellExecute, using show mode 1, a normal window.
''' </summary>
Public Function ShellOpen(ByVal szPath As String, Optional ByVal sTopic As String = "Open", Optional ByVal sParams As Object = Nothing, Optional ByVal sDirectory As Object = Nothing)
    Dim lhWndTop As Long
    lhWndTop = NativeMethods.GetDesktopWindow()
    Call RunShellExecute(sTopic, szPath, sParams, sDirectory, 1)
End Function
Public Sub RunShellExecute(ByRef sTopic As String, ByRef sFile As Object, ByRef sParams As Object, ByRef sDirectory As Object, ByRef nShowCmd As Integer)
    Dim lR As Integer
    Dim lWnd As Integer
    lWnd = NativeMethods.GetDesktopWindow
    ' ShellExecute returns a value above 32 on success; of the lower error codes only
    ' SE_ERR_NOASSOC gets a fallback.
    lR = NativeMethods.ShellExecute(lWnd, sTopic, CStr(sFile), CStr(sParams), CStr(sDirectory), nShowCmd)

    If lR = SE_ERR_NOASSOC Then
        ' The fallback runs the aj_1024 command with the file appended; other failures pass
        ' silently, while an exception from Shell reaches the caller.
        Shell(aj_44.aj_227("aj_1024") & sFile, AppWinStyle.NormalFocus)
    End If
End Sub
' Test editor (Aj_2544): the "no firewall/proxy" entry, the check mark of a notify cell (a check in
' the symbol font of txtWingding), the anonymous FTP logon, and the prompt on closing unsaved.
Public Const NODEFINED As String = "(not defined)"
Public ReadOnly USEER_CHECK As String = Chr(252)
Public Const CANONLOG As String = "anonymous"
Public Const CLOSE_WINDOW_SAVE_CHANGES As String = "Do you want to save your changes?"
' The provider's errors of ex, one line each (clsTestData.UpdateRec).
Public Function FormatOleDbError(ByVal ex As OleDb.OleDbException) As String
    ' Each line ends with CR LF, including the last; an exception with no errors gives an empty
    ' string.
    Dim s As String = ""
    For Each er As OleDb.OleDbError In ex.Errors
        s &= er.SQLState & ": " & er.Message & vbCrLf
    Next
    Return s
End Function
' The start's database backup (Aj_1620 Load, as the trial runs short; gblBackupDatabase in the
' Aj_1604 copy): the database file copied beside itself under the .bak name of the repair (Aj_1959).
Public Function BackupDatabase() As Boolean
    ' Failure to copy is logged as a warning and reported as False, so no exception reaches the
    ' caller.
    Try
        FileCopy(g.dbLocation, g.dbLocation + ".bak")
        Return True
    Catch ex As Exception
        WriteLog("Backup failed: " & ex.Message, "WARNING")
        Return False
    End Try
End Function
End Module
