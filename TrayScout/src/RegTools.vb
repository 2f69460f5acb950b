Option Strict Off
Option Explicit On
Imports System.Data.OleDb

Module RegTools
#Region "Globals "
    Public Const Aj_103 As String = "%0D"

    ' operations Codes
    Public Const Aj_105 As String = "C" 'Monitor
    Public Const Aj_107 As String = "R" 'Monitor
    Public Const Aj_109 As String = "A" 'Monitor

#End Region
#Region "Public Constants for Registry Calls"
    Public Const Aj_111 As String = "quadeTro Network Monitor"
    Public Const Aj_115 As String = "obneto Software"
    Public Const Aj_117 As String = "obneto Software"

    Public Const Aj_119 As String = "Software\\obneto Software\\quadeTro\\"
#End Region

    Public g As AppGlobals
    Public gblDBBusy As Boolean
    Public CurDBConnections, MaxDBConnections As Integer
    Public Const Aj_113 As Date = #12/31/2099#
    Public bTrialVersion = True
    Public bFirstTimeIn As Boolean = False 'False if the db was initialized at this startup
    Public bDBVersionID As Boolean
    Public iVersionKey As Int32
    Friend Const Aj_123 As Char = "R"c
    Friend Const Aj_125 As Char = "N"c
    Friend Const Aj_127 As Char = "H"c
    Friend Const Aj_129 As Char = "P"c
    Friend Const Aj_131 As Char = "F"c
    Friend Const Aj_133 As String = "Test Passed"
    Friend Const Aj_135 As Char = "S"c
    Friend Const Aj_137 As Char = "I"c
    Friend Const Aj_139 As Char = "R"c


    'Private initialization varibles
    Private mDBUserID As String = "<db-user>"
    Private mDBPassword As String = "<db-password>"

    Public Const Aj_141 As Integer = 1
    Public Const Aj_143 As Integer = 2
    Public Const Aj_145 As Integer = 3
    Public Const Aj_147 As Integer = 5000
    Public Const Aj_149 As Integer = 60

    'ContentType
    Public Const Aj_150 As Integer = 0
    Public Const Aj_151 As Integer = 1
    Public Const Aj_152 As Integer = 2
    Public Const Aj_153 As Integer = 3
    Public Const Aj_154 As Integer = 4

    'file/path access
    Public Const Aj_155 As Integer = 0
    Public Const Aj_156 As Integer = 1
    Public Const Aj_157 As Integer = 2
    Public Const Aj_158 As Integer = 1
    Public Const Aj_159 As Integer = 2

    ' for crc32 calc
    Private bCRC32NeedsInitialization As Boolean = True
    Private Crc32Table(255) As Int32
    Private mLogLock As New Object
    Structure Aj_160
        Dim ID As Int64
        Dim Status As Boolean
        Dim Server As String
        Dim ServerID As Int64
        Dim TimeOut As String
        Dim Protocol As String
        Dim Comments As String
        Dim Attempts As Integer
        Dim RunStatus As String
        Dim TestStartDate As Date
        Dim TestStopDate As Date
        Dim Schedule As Int64
        Dim tInterval As Int64
        Dim LastTestStatus As String
        Dim NextTestTime As Date
        Dim TestCount As Int64
        Dim UTests As Int64
        Dim STests As Int64
        Dim CUTests As Int64
        Dim CSTests As Int64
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
    Structure Aj_209
        Dim ContactID As Int32
        Dim HomePhone As Boolean
        Dim WorkPhone As Boolean
        Dim Pager1 As Boolean
        Dim CellPhone As Boolean
        Dim Pager2 As Boolean
        Dim Pager3 As Boolean
        Dim email1 As Boolean
        Dim email2 As Boolean
    End Structure

    'for parse routine
    Public Const DaytimePort As Int16 = 13
    Public Const TimePort As Int16 = 37
    Public Const NtpPort As Int16 = 123

    'for time server
    Structure SystemTimeInfo
        Dim wYear As Int16
        Dim wMonth As Int16
        Dim wDayOfWeek As Int16
        Dim wDay As Int16
        Dim wHour As Int16
        Dim wMinute As Int16
        Dim wSecond As Int16
        Dim wMilliseconds As Int16
    End Structure

    'String Replacement Types
    Public Const Aj_236 As Integer = 0
    Public Const Aj_238 As Integer = 1
    Public Const Aj_240 As Integer = 2
    Public Const Aj_242 As Integer = 3
    Public Const Aj_244 As Integer = 4
    Public Const Aj_246 As Integer = 9
    Public Const Aj_248 As Integer = 10
    Public Const SE_ERR_NOASSOC As Int64 = 31

    Class NativeMethods
        Friend Declare Function GetDesktopWindow Lib "user32" Alias "GetDesktopWindow" () As Integer
        Friend Declare Function ShellExecute Lib "shell32" Alias "ShellExecuteA" (ByVal hwnd As Integer, ByVal lpOperation As String, ByVal lpFile As String, ByVal lpParameters As String, ByVal lpDirectory As String, ByVal nShowCmd As Integer) As Integer
        ' on some Windows NT systems, this must have the SE_SYSTEMTIME_NAME 
        ' privilege enabled for it to succeed. 
        Public Declare Function SetSystemTime Lib "kernel32" Alias "SetSystemTime" (ByRef lpSystemTime As SystemTimeInfo) As Integer
        Public Declare Function GetTickCount Lib "kernel32" Alias "GetTickCount" () As Integer

        Public Declare Function IsIconic Lib "User32" Alias "IsIconic" (ByVal hWnd As IntPtr) As Boolean
        Public Declare Function SetForegroundWindow Lib "User32" Alias "SetForegroundWindow" (ByVal hWnd As IntPtr) As Boolean
        Public Declare Function GetLastActivePopup Lib "User32" Alias "GetLastActivePopup" (ByVal hWnd As IntPtr) As IntPtr
        Public Declare Function ShowWindowAsync Lib "User32" Alias "ShowWindowAsync" (ByVal hWnd As IntPtr, ByVal nCmdShow As Integer) As Boolean
    End Class

#Region " Function Aj_271"

    Public Function Aj_271(ByVal sz As String) As String
        Dim bVal() As Byte
        Dim m_Password(127) As Byte  ' 128-byte hash key; set the key bytes here
        Dim m_HashValue(127) As Int16
        Dim CrLen, KeyLen, SZLen As Integer
        Dim i, j, k, Val As Integer
        Dim sHash As String

        KeyLen = m_Password.Length
        CrLen = m_HashValue.Length
        bVal = System.Text.Encoding.ASCII.GetBytes(sz)
        SZLen = bVal.Length
        m_HashValue.Initialize()
        For i = 0 To Math.Max(SZLen, CrLen)
            j = i Mod CrLen
            m_HashValue(j) += bVal(i Mod SZLen)
            m_HashValue(j) += m_Password(i Mod KeyLen)
        Next

        sHash = ""
        For i = 1 To 16
            Val = 0
            For j = 0 To 7
                If j Mod 2 <> 0 Then
                    Val = Val + m_HashValue((i - 1) * 8 + j)
                Else
                    Val = Val + (m_HashValue((i - 1) * 8 + j)) * 2
                End If
            Next j
            sHash = sHash & Mid$(CStr(Val), CStr(Val).Length)
            If (i Mod 4) = 0 Then
                sHash = sHash & "-"
            End If
        Next i

        Return (Mid$(sHash, 1, sHash.Length - 1))
    End Function

#End Region

#Region "Aj_280 - Valid License Check "
    Public Function Aj_280(Optional ByVal dbversionid As String = "") As Boolean
        Dim idbkey As Double
        'the DBVersionID is encoded so that it is not easy to change
        Dim szVersionID As String
        If dbversionid = "" Then
            szVersionID = g.DBVersionID
        Else
            szVersionID = dbversionid
        End If

        If Mid(szVersionID, 1, 8) = "PASSWORD" Then
            bTrialVersion = False
            Return True
        End If
        bTrialVersion = True
        idbkey = GetDBlKey(szVersionID)
        If idbkey = -1 Then
            Return False
        End If

        'Check for trial period
        If CDate("1-Jan-2002").AddDays(idbkey + 15 + 15 + 5) < Now() Then
            Return False
        End If

        'Check early release
        If CDate("1-Jan-2002").AddDays(idbkey + 15 + 15) < Now Then
            Return False
        Else
            Return True
        End If
    End Function
#End Region

    Public Function Aj_285() As Long
        Dim idbkey As Double
        Dim szVersionID As String
        szVersionID = g.DBVersionID

        idbkey = GetDBlKey(szVersionID)
        If idbkey = -1 Then
            Return 0
        End If

        Aj_285 = DateDiff(DateInterval.Day, Now(), CDate("1-Jan-2002").AddDays(idbkey + 30))
    End Function

#Region "GetDBlKey -- Get Key From Passed String"
    Private Function GetDBlKey(ByVal sza As String) As Double
        ' This routine decodes the passed in string and returns the numeric key value
        ' associated with it.  This function does very simplistic checking to ensure that 
        ' the key is correct.  This function should return a value, not -1, for keys that
        ' have expired as well as keys that are valid.
        Dim I As Integer
        Dim iPos As Integer
        Dim sz As String
        Dim iTemp As Integer

        sz = Mid(sza, 1, 3) & Mid(sza, 5)
        iTemp = 0
        For I = 1 To sz.Length
            If I Mod 2 <> 0 Then
                iTemp = iTemp + Asc(Mid(sz, I, 1))
            Else
                iTemp = iTemp + (Asc(Mid(sz, I, 1)) * 2)
            End If
        Next I
        If Mid$(CStr(iTemp), CStr(iTemp).Length) <> Mid(sza, 4, 1) Then
            Return -1
        End If
        I = Asc(Mid(sz, 6, 1))
        sz = Mid$(sz, 1, 5) & Mid$(sz, 7)
        iPos = InStr(sz, Chr(I + 1))
        If iPos Then
            Mid(sz, iPos) = "-"
        End If
        Return CDbl(sz.Trim) * I
    End Function
#End Region

#Region "Function Aj_289 - Check for 16 bit os "

    Public Function Aj_289() As Boolean
        Return True
    End Function

#End Region

#Region " Function OpenDB -- ConnectToObnetoDB"
    Public Function OpenDB(ByVal C As OleDb.OleDbConnection) As Boolean
        Dim szLoc As String
        Dim szConnect As String
        Dim e As System.Exception

        szLoc = g.dbLocation
        If gblDBBusy Then
            Return False
        End If

        Try
            szConnect = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source = " & szLoc
            szConnect = szConnect + ";" + "persist security info = false;Jet OLEDB:System Database = " + Mid(szLoc, 1, szLoc.Length - 3) + "mdw"
            szConnect = szConnect + ";" + "User ID = " + mDBUserID + ";Password =  " + StrReverse(mDBPassword)

            C.ConnectionString = szConnect
            C.Open()
            Return True

        Catch e
            System.Threading.Thread.Sleep(500)
            Try
                C.Open()
                Return True
            Catch e1 As System.Exception
                Call Aj_840.Aj_854("Unable to connect to database: " + e.Message + vbCrLf + vbCrLf + "Application will shut down.", PutMsgTypes.gblCriticalError, 0)
                End
                Return False
            End Try
        End Try
    End Function
#End Region

#Region " Function Aj_339  -- "
    Public Function Aj_339(ByVal bInd As Boolean)
        If bInd Then
            Dim szMsg As String

            szMsg = "Unable to open database." + vbCrLf
            szMsg = szMsg + "Try running obnetoRepair and CompactDB" + vbCrLf
            szMsg = szMsg + "This may correct the database problem." + vbCrLf
            szMsg += "Application will shutdown."
            Call Aj_840.Aj_854(szMsg, PutMsgTypes.gblInfo, 0)
        Else
            WriteLog("Unable to open database.", "INFO")
        End If
        End
    End Function
#End Region

#Region " Function CloseDB -- CloseConn OleDbConnection "
    Public Function CloseDB(ByVal c As OleDb.OleDbConnection) As Integer
        Dim e As System.Exception

        Try
            c.Close()
            Return True
        Catch e
            Return False
        End Try
    End Function

#End Region

#Region " Function QuoteText -- QuoteString "
    Public Function QuoteText(ByVal s As String) As String
        'this function adds quotation marks around the string.  If the string already has
        ' single quotes then double quotes are used.
        Dim szQuote As String = "'"
        If InStr(s, "'") > 0 Then
            szQuote = """"
        End If
        QuoteText = szQuote & Trim(s) & szQuote
        If QuoteText = szQuote & szQuote Then
            QuoteText = "''"
        End If
    End Function
#End Region

#Region "Function Aj_352 -- StrDate() returns date from date in quotes"

    Public Function Aj_352(ByVal d As Date) As String
        Return "'" & d.Date & "'"
    End Function
#End Region
    Public Function Aj_355(ByVal o As Object) As String
        If IsDBNull(o) Then
            Return ""
        Else
            Return o.ToString
        End If
    End Function
    Public Function Aj_352(ByVal o As Object) As Date
        If IsDBNull(o) Then
            Return Now()
        End If

        Try
            Return CDate(o)
        Catch e As System.Exception
            Return Now()
        End Try
    End Function

#Region " Function Aj_357 -- Quote String with single quotes for sql"
    Public Function Aj_357(ByVal szFld As String) As String
        If Trim(szFld) <> "" Then
            Return "'" + Trim(szFld) + "'"
        Else
            Return szFld
        End If
    End Function
#End Region

#Region " Function Aj_360 -- Change Single Quotes in String"
    Public Function Aj_360(ByVal sz As String) As String
        Return Replace(sz, "'", "")
    End Function
#End Region

#Region " Function Aj_362 -- Refresh"
    Public Function Aj_362() As Boolean
        Dim C As New OleDb.OleDbConnection
        Dim liRows As Long
        Dim cmd As New OleDb.OleDbCommand

        If Not OpenDB(C) Then
            Return False
        End If
        Try
            With cmd
                .Connection = C
                Dim sz As String
                sz = "Update MonLog "
                sz = sz + " Set lastloaded = " + CStr(True)
                sz = sz + " where action = " + CStr(False) + ""
                sz = sz + " and UID = " + CStr(1)
                .CommandText = sz
                liRows = .ExecuteNonQuery
            End With
        Catch e As System.Exception
            Call WriteLog("Error updating date for db commit. " + e.Message, "ERROR")
            Return False
        Finally
            Call CloseDB(C)
        End Try
        Return True
    End Function
#End Region

#Region " Function Aj_368 -- Refresh2"
    Public Function Aj_368() As Boolean
        Dim C As New OleDb.OleDbConnection
        Dim liRows As Long
        Dim cmd As New OleDb.OleDbCommand

        If Not OpenDB(C) Then
            Return False
        End If
        Try
            With cmd
                .Connection = C
                Dim sz As String
                sz = "Update MonLog "
                sz = sz + " Set lastloaded = " + CStr(True)
                sz = sz + " where action = " + CStr(False) + ""
                sz = sz + " and UID = " + CStr(1)
                .CommandText = sz
                liRows = .ExecuteNonQuery
            End With
        Catch e As System.Exception
            Call WriteLog("Error updating date for db commit. " + e.Message, "INFO")
            Return False
        Finally
            Call CloseDB(C)
        End Try
        Return True
    End Function
#End Region

#Region " GetFileName, GetFolderName, AddSlash, RemoveSlash, MakePath and PathExists"

    Public Function GetFileName(ByVal szFile As String) As String
        Dim nPos As Integer
        nPos = Math.Max(szFile.LastIndexOf("\"), szFile.LastIndexOf("/"))
        If nPos <= 0 Then
            Return szFile
        End If
        Return szFile.Substring(nPos + 1)
    End Function

    Public Function GetFolderName(ByVal szFile As String) As String
        Dim nPos As Integer
        nPos = Math.Max(szFile.LastIndexOf("\"), szFile.LastIndexOf("/"))
        If nPos <= 0 Then
            Return szFile
        End If
        Return szFile.Substring(0, nPos)
    End Function

    Public Function AddSlash(ByVal szPath As String) As String
        If szPath = "" Then
            Return "/"
        End If
        If szPath.IndexOfAny("\/".ToCharArray, szPath.Length - 1) < 0 Then
            Return szPath & "/"
        End If
        Return szPath
    End Function

    Public Function RemoveSlash(ByVal szPath As String) As String
        If szPath = "" Then
            Return ""
        End If
        If szPath.IndexOfAny("\/".ToCharArray, szPath.Length - 1) >= 0 Then
            Return Mid(szPath, 1, szPath.Length - 1)
        End If
        Return szPath
    End Function

    Public Function MakePath(ByVal szPath As String) As Boolean
        Dim iPos As Integer = 1
        If PathExists(szPath) Then
            Return True
        End If

        szPath = AddSlash(szPath)
        If Mid(szPath, 2, 1) = ":" Then
            iPos = 3
        ElseIf InStr("\\", (Left(szPath, 2))) Then
            iPos = szPath.IndexOfAny("\/".ToCharArray, 3)
            iPos = szPath.IndexOfAny("\/".ToCharArray, iPos + 1)
        ElseIf szPath.IndexOfAny("\/".ToCharArray) Then
            Return False
        End If
        iPos = szPath.IndexOfAny("\/".ToCharArray, iPos + 1)
        While iPos > 0
            If Not PathExists(Left(szPath, iPos)) Then
                Try
                    MkDir(Left(szPath, iPos))
                Catch e As System.Exception
                    Call WriteLog("Error creating directory - " + Left(szPath, iPos) + ". " + e.Message, "ERROR")
                    Return False
                End Try
            End If
            iPos = szPath.IndexOfAny("\/".ToCharArray, iPos + 1)
        End While
        If PathExists(szPath) Then
            Return True
        End If
        Return False
    End Function

    Public Function PathExists(ByVal szPath As String) As Boolean
        Try
            PathExists = ("" <> Dir(RemoveSlash(szPath), FileAttribute.ReadOnly Or FileAttribute.Hidden Or FileAttribute.System Or FileAttribute.Volume Or FileAttribute.Directory Or FileAttribute.Archive))
        Catch e As System.Exception
            Return False
        End Try
    End Function
#End Region

#Region " Function GetDBRunJobs --get record that performs runjobs if set"
    Function Aj_387() As Char
        ' Only runs on one client at a time
        Dim C As New OleDb.OleDbConnection
        Dim RS As OleDb.OleDbDataReader
        Dim cmd As New OleDb.OleDbCommand

        Try
            Call OpenDB(C)
            cmd.CommandText = "Select runjobs as QT from MonLog where UID = 1"
            cmd.Connection = C
            RS = cmd.ExecuteReader()
            If RS.Read Then
                If IsDBNull(RS.Item("QT")) Then
                    Return ""
                Else
                    Return RS.Item("QT")
                End If
            Else
                Exit Function
            End If

        Catch e As System.Exception
            Return ""
        Finally
            Call CloseDB(C)
        End Try
    End Function
#End Region

#Region " Function WriteLog -- WrEr Log File Sub"
    Public Function WriteLog(ByVal szMsg As String, Optional ByVal szID As String = "INFO")
        Dim fs As System.IO.FileStream
        Dim sFileName As String
        Dim sw As System.IO.StreamWriter


        sFileName = AddSlash(g.AppPath) & "TrayScout.log"

        SyncLock mLogLock
            Try
                fs = New System.IO.FileStream(sFileName, System.IO.FileMode.Append, System.IO.FileAccess.Write)
                sw = New System.IO.StreamWriter(fs)
                sw.WriteLine(Now() & " " & szID & " " & szMsg)
                sw.Close()
                fs.Close()
            Catch
                ' Do nothing if an error occurs.  
            End Try
        End SyncLock
    End Function
#End Region

#Region " Function GetSchName -- Get Name of Schedule"
    Public Function Aj_398(ByVal SchedID As Integer) As String
        Dim C As New OleDb.OleDbConnection
        Dim cmd As New OleDb.OleDbCommand
        Dim RS As OleDb.OleDbDataReader

        Try
            Call OpenDB(C)
            cmd.CommandText = "Select * from Schedules where SchedulesPK = " + CStr(SchedID)
            cmd.Connection = C
            RS = cmd.ExecuteReader()
            If RS.Read Then
                Return CStr(RS.Item("SchedName"))
            Else
                Return "Not Found"
            End If

        Catch
            Return "Not Found"
        Finally
            Call CloseDB(C)
        End Try
    End Function
#End Region

    Public Function szParseString(ByVal szString As String, ByVal szDelimiter As String, ByVal nSegmentNumber As Long) As String
        Dim nCtr As Integer
        Dim nPos As Integer
        Dim szTemp As String

        szTemp = szString
        For nCtr = 1 To nSegmentNumber - 1
            nPos = InStr(szTemp, szDelimiter)

            If nPos = 0 Then
                Exit Function
            Else
                szTemp = Mid$(szTemp, nPos + 1)
            End If
        Next nCtr

        nPos = InStr(szTemp, szDelimiter)

        If nPos Then
            szParseString = Left$(szTemp, nPos - 1)
        Else
            szParseString = szTemp
        End If

    End Function

#Region " ReplaceLf Function ReplaceCrLf(ByVal szMsg As String) As String"
    Public Function ReplaceCrLf(ByVal szMsg As String) As String
        Dim szTemp As String
        Dim nPos As Integer
        szTemp = szMsg
        nPos = InStr(szTemp, vbCrLf)

        While nPos > 0
            Mid(szTemp, nPos, 2) = "\n"
            nPos = InStr(szTemp, vbCrLf)
        End While
        Return szTemp
    End Function
#End Region

#Region " Function Aj_412(ByVal szMsg As String) As String --return text between quotes"
    Public Function Aj_412(ByVal szMsg As String) As String
        'return text between quotes

        If szMsg Is Nothing Then
            Return ""
        End If

        Dim szTemp As String
        szTemp = szMsg
        If szTemp.Length < 1 Then
            Return szTemp
        End If
        If szTemp.Substring(0, 1) = "'" Then
            szTemp = szTemp.Substring(1)
        End If
        If szTemp.Length < 1 Then
            Return szTemp
        End If
        If szTemp.Substring(szTemp.Length - 1, 1) = "'" Then
            szTemp = szTemp.Substring(0, szTemp.Length - 1)
        End If
        Return szTemp
    End Function
#End Region

#Region " function Aj_413(szText as string) as boolean --Check if string is numeric"
    Public Function Aj_413(ByVal szText As String) As Boolean
        'Check if string is numeric
        Dim nCtr As Integer
        For nCtr = 1 To Len(szText)
            If InStr("1234567890", Mid(szText, nCtr, 1)) = 0 Then Return False
        Next nCtr
        Return True
    End Function
#End Region

#Region " General Time Functions"

#Region " Function SyncTime  -- Do time syncs if necessary"
    Public Function SyncTime() As Boolean
        'Do time syncs if necessary
        If g.TimeServer1.Trim = "" OrElse Not SetSysTime(g.TimeServer1) Then
            If g.TimeServer2.Trim <> "" AndAlso Not SetSysTime(g.TimeServer2) Then
            End If
        End If
        Return Nothing
    End Function

    Private Function SetSysTime(ByVal szServer As String) As Boolean
        Dim sz As String
        Dim sz2 As String
        Dim buf(1536) As Byte
        Dim nWait As Integer
        Dim iTime As Integer
        Dim ipe As System.Net.IPEndPoint
        Dim nCount As Integer
        Dim iPort As Int16
        Dim ihe As System.Net.IPHostEntry
        Dim oProxy As Aj_50
        Dim s As System.Net.Sockets.Socket
        Dim e As System.Exception

        If g.TSProxy > 0 Then
            oProxy = New Aj_50
            oProxy.Aj_61(g.TSProxy)
            If oProxy.Status Then
                Return SetSysTimeThruProxy(szServer, oProxy)
            End If
        End If

        Try
            ihe = System.Net.Dns.Resolve(szServer)
            iPort = TimePort

            ipe = New System.Net.IPEndPoint(ihe.AddressList(0), iPort)

            s = New System.Net.Sockets.Socket(System.Net.Sockets.AddressFamily.InterNetwork, _
                                                System.Net.Sockets.SocketType.Stream, _
                                                System.Net.Sockets.ProtocolType.Tcp)
            s.SetSocketOption(System.Net.Sockets.SocketOptionLevel.Socket, System.Net.Sockets.SocketOptionName.ReceiveTimeout, Aj_147)
            s.SetSocketOption(System.Net.Sockets.SocketOptionLevel.Socket, System.Net.Sockets.SocketOptionName.SendTimeout, Aj_147)
            s.Connect(ipe)

            Dim nStartTime As Integer
            nStartTime = NativeMethods.GetTickCount

            nCount = s.Receive(buf, 1536, System.Net.Sockets.SocketFlags.None)
            sz2 = Microsoft.VisualBasic.Left(New String(System.Text.Encoding.ASCII.GetChars(buf)), nCount)
            iTime = NativeMethods.GetTickCount - nStartTime
            nWait = iTime \ 2

            s.Shutdown(System.Net.Sockets.SocketShutdown.Both)
            s.Close()

            sz = DecodeTime(buf, nCount, nWait)
            If sz = "" Then
                Err.Raise(-2147221502, , "Invalid Time Response From Time Server." + vbCrLf + sz2)
            End If
            Call WriteLog("Selected timeserver: " + szServer)
            Return True
        Catch e
            Call WriteLog("Could not set time using " + szServer + ". " + e.Message)
            Return False
        Finally
            If Not s Is Nothing Then s.Close()
        End Try
    End Function

    Private Function SetSysTimeThruProxy(ByVal szServer As String, ByVal p As Aj_50) As Boolean
        Dim buf(1536) As Byte
        Dim taez As Integer
        Dim nCount As Integer
        Dim nWait As Integer
        Dim iTime As Integer
        Dim iPort As Int16
        Dim ipe As System.Net.IPEndPoint
        Dim ihe As System.Net.IPHostEntry
        Dim sz As String
        Dim sz2 As String
        Dim sza() As Byte
        Dim s As System.Net.Sockets.Socket

        Try
            ihe = System.Net.Dns.Resolve(p.Addr)    'passes in name minus http://
            iPort = p.Port

            sz = "CONNECT " + szServer + ":" + TimePort.ToString + " HTTP/1.1" + vbCrLf
            If p.Login.Trim() <> "" Then
                sz = sz + "Authorization: BASIC " + Base64Encode(p.Login.Trim() + ":" + p.Password.Trim()) + vbCrLf
                sz = sz + "Proxy-Connection: Keep-Alive" + vbCrLf + "Host: " + szServer + vbCrLf
                sz = sz + "Pragma: no-cache" + vbCrLf
            End If
            sz = sz + vbCrLf        'end with a cr
            ipe = New System.Net.IPEndPoint(ihe.AddressList(0), iPort)

            s = New System.Net.Sockets.Socket(System.Net.Sockets.AddressFamily.InterNetwork, _
                                                System.Net.Sockets.SocketType.Stream, _
                                                System.Net.Sockets.ProtocolType.Tcp)
            s.SetSocketOption(System.Net.Sockets.SocketOptionLevel.Socket, System.Net.Sockets.SocketOptionName.ReceiveTimeout, Aj_147)
            s.SetSocketOption(System.Net.Sockets.SocketOptionLevel.Socket, System.Net.Sockets.SocketOptionName.SendTimeout, Aj_147)

            s.Connect(ipe)

            taez = System.Text.Encoding.ASCII.GetByteCount(sz)
            ReDim sza(taez)
            sza = System.Text.Encoding.ASCII.GetBytes(sz)

            s.Send(sza, taez, System.Net.Sockets.SocketFlags.None)

            Dim nStartTime As Integer
            nStartTime = NativeMethods.GetTickCount
            nCount = s.Receive(buf, 1536, System.Net.Sockets.SocketFlags.None)
            sz2 = Microsoft.VisualBasic.Left(New String(System.Text.Encoding.ASCII.GetChars(buf)), nCount)
            Dim nHdr As Integer = InStr(sz2, vbCrLf & vbCrLf)
            If nHdr > 0 AndAlso nCount > nHdr + 3 Then
                nCount = nCount - (nHdr + 3)
                Array.Copy(buf, nHdr + 3, buf, 0, nCount)
            ElseIf nHdr > 0 Then
                nCount = s.Receive(buf, 1536, System.Net.Sockets.SocketFlags.None)
            End If
            iTime = NativeMethods.GetTickCount - nStartTime
            nWait = iTime \ 2

            s.Shutdown(System.Net.Sockets.SocketShutdown.Both)
            s.Close()

            sz = DecodeTime(buf, nCount, nWait)
            If sz = "" Then
                Err.Raise(-2147221502, , "Invalid Time Response From Time Server." + vbCrLf + sz2)
            End If
            Call WriteLog("Selected timeserver: " + szServer)
            Return True
        Catch e As System.Exception
            Call WriteLog("Could not set time using " + szServer + ". " + e.Message)
            Return False
        Finally
            If Not s Is Nothing Then s.Close()
        End Try
    End Function

    Private Function DecodeTime(ByVal b() As Byte, ByVal count As Integer, ByVal NetWorkDelay As Integer) As String
        'Set time on system
        Dim SecondsSince1970 As Double
        Dim ts1 As SystemTimeInfo
        Dim sd As Date

        If NetWorkDelay < 0 Then
            NetWorkDelay = 0
        End If
        If count <> 4 Then  'Works if count =4
            Return ""
        End If
        SecondsSince1970 = (Val(b(0).ToString) * 256 * 256 * 256) + (Val(b(1).ToString) * 256 * 256) + (Val(b(2).ToString) * 256) + Val(b(3).ToString)
        SecondsSince1970 += CDbl(NetWorkDelay / 1000)   ' Rough estimate of propagation delay
        SecondsSince1970 = SecondsSince1970 - 2208988800#       'Convert to epoch Jan 1, 1970 00:00
        sd = DateAdd(DateInterval.Second, SecondsSince1970, CDate("1/1/1970"))

        ts1.wYear = sd.Year
        ts1.wMonth = sd.Month
        ts1.wDay = sd.Day
        ts1.wHour = sd.Hour
        ts1.wMinute = sd.Minute
        ts1.wSecond = sd.Second
        NativeMethods.SetSystemTime(ts1)

        Return sd.ToString + " (Approx)"
    End Function

#End Region

#End Region

#Region " Test Results Routine"

    Public Function Aj_446(ByVal szText As String, ByVal szFile As String) As Boolean
        Return True
    End Function
#End Region

#Region " BinaryToBase64 Functions"

    Public Function Base64Encode(ByRef szInput As String) As String
        ' Convert text into Base64 string
        Dim i As Short
        Dim szOutput As String
        For i = 1 To Len(szInput) - (Len(szInput) Mod 3) Step 3
            szOutput = szOutput & _
                Mid("ABCDEFGHIJKLMNOPQRSTUVWXYZabcdefghijklmnopqrstuvwxyz0123456789+/", Asc(Mid$(szInput, i, 1)) \ 4 + 1, 1)
            szOutput = szOutput & _
                Mid("ABCDEFGHIJKLMNOPQRSTUVWXYZabcdefghijklmnopqrstuvwxyz0123456789+/", ((Asc(Mid$(szInput, i, 1)) Mod 4) * 16) + (Asc(Mid$(szInput, i + 1, 1)) \ 16) + 1, 1)
            szOutput = szOutput & _
                Mid("ABCDEFGHIJKLMNOPQRSTUVWXYZabcdefghijklmnopqrstuvwxyz0123456789+/", ((Asc(Mid$(szInput, i + 1, 1)) Mod 16) * 4) + (Asc(Mid$(szInput, i + 2, 1)) \ 64) + 1, 1)
            szOutput = szOutput & Mid("ABCDEFGHIJKLMNOPQRSTUVWXYZabcdefghijklmnopqrstuvwxyz0123456789+/", (Asc(Mid$(szInput, i + 2, 1)) Mod 64) + 1, 1)
        Next i

        If Len(szInput) Mod 3 <> 0 Then

            If Len(szInput) Mod 3 = 2 Then
                szOutput = szOutput & _
                    Mid("ABCDEFGHIJKLMNOPQRSTUVWXYZabcdefghijklmnopqrstuvwxyz0123456789+/", (Asc(Mid$(szInput, i, 1)) \ 4) + 1, 1)
                szOutput = szOutput & Mid("ABCDEFGHIJKLMNOPQRSTUVWXYZabcdefghijklmnopqrstuvwxyz0123456789+/", ((Asc(Mid$(szInput, i, 1)) Mod 4) * 16) + (Asc(Mid$(szInput, i + 1, 1)) \ 16) + 1, 1)
                szOutput = szOutput & Mid("ABCDEFGHIJKLMNOPQRSTUVWXYZabcdefghijklmnopqrstuvwxyz0123456789+/", ((Asc(Mid$(szInput, i + 1, 1)) Mod 16) * 4) + 1, 1)
                szOutput = szOutput & "="

            ElseIf Len(szInput) Mod 3 = 1 Then
                szOutput = szOutput & _
                    Mid("ABCDEFGHIJKLMNOPQRSTUVWXYZabcdefghijklmnopqrstuvwxyz0123456789+/", (Asc(Mid$(szInput, i, 1)) \ 4) + 1, 1)
                szOutput = szOutput & Mid("ABCDEFGHIJKLMNOPQRSTUVWXYZabcdefghijklmnopqrstuvwxyz0123456789+/", ((Asc(Mid$(szInput, i, 1)) Mod 4) * 16) + 1, 1)
                szOutput = szOutput & "=="
            End If
        End If

        Return szOutput

    End Function

    Public Function Base64Encode(ByRef szInput() As Byte) As String
        ' Convert text into Base64 string
        Dim sFinal As String = ""
        Dim sAccum As String
        Dim i As Integer, j As Integer
        Dim lValue As Long
        For i = 0 To szInput.Length - (szInput.Length Mod 3) - 1 Step 3
            lValue = szInput(i) * 256 * 256 + szInput(i + 1) * 256 + szInput(i + 2)
            lValue = szInput(i) * 256 * 256 Or szInput(i + 1) * 256 Or szInput(i + 2)
            sAccum = ""
            For j = 1 To 4
                sAccum = "ABCDEFGHIJKLMNOPQRSTUVWXYZabcdefghijklmnopqrstuvwxyz0123456789+/".Substring(lValue Mod 64, 1) + sAccum
                lValue \= 64
            Next
            sFinal += sAccum
        Next

        sAccum = ""
        Select Case szInput.Length Mod 3
            Case 2
                'encode the last two bytes.
                lValue = szInput(szInput.Length - 2) * 256 * 256 + szInput(szInput.Length - 1) * 256
                sAccum = ""
                For j = 1 To 4
                    sAccum = "ABCDEFGHIJKLMNOPQRSTUVWXYZabcdefghijklmnopqrstuvwxyz0123456789+/".Substring(lValue Mod 64, 1) + sAccum
                    lValue \= 64
                Next
                sFinal = sFinal + sAccum.Substring(0, 3) + "="

            Case 1
                'encode the last byte.
                lValue = szInput(szInput.Length - 1) * 256 * 256
                For j = 1 To 4
                    sAccum = "ABCDEFGHIJKLMNOPQRSTUVWXYZabcdefghijklmnopqrstuvwxyz0123456789+/".Substring(lValue Mod 64, 1) + sAccum
                    lValue \= 64
                Next
                sFinal = sFinal + sAccum.Substring(0, 2) + "=="
        End Select
        Return sFinal
    End Function

#End Region

#Region "ReplaceQuotesEtc -- Function"
    Public Function Aj_455(ByVal szData As String) As String
        Dim nCtr As Integer
        Dim nVal As Integer
        Dim szTemp As String
        While InStr(szData, "`")
            Dim i As Integer = InStr(szData, "`")
            szData = Left(szData, i - 1) + "" + Mid(szData, i + 1)
        End While

        For nCtr = 1 To Len(szData) Step 4
            szTemp = szTemp + Chr(((Asc(Mid(szData, nCtr, 1)) - 32) * 4) + ((Asc(Mid(szData, nCtr + 1, 1)) - 32) \ 16))
            szTemp = szTemp + Chr(((Asc(Mid(szData, nCtr + 1, 1)) Mod 16) * 16) + ((Asc(Mid(szData, nCtr + 2, 1)) - 32) \ 4))
            szTemp = szTemp + Chr(((Asc(Mid(szData, nCtr + 2, 1)) Mod 4) * 64) + (Asc(Mid(szData, nCtr + 3, 1)) - 32))
        Next nCtr
        Aj_455 = szTemp
    End Function

    Public Function Aj_460(ByVal szData As String) As String
        Dim nCtr As Integer
        Dim nVal As Integer
        Dim szTemp, sz1 As String
        nVal = szData.Length Mod 3
        If nVal > 0 Then
            nVal = 3 - nVal
        End If
        While nVal > 0
            szData = szData + Chr(0)
            nVal = nVal - 1
        End While

        For nCtr = 1 To szData.Length Step 3
            'This shouldn't be necessary but it is
            sz1 = Chr((Asc(Mid(szData, nCtr, 1)) \ 4) + 32)
            If Asc(sz1) = 32 Then
                szTemp = szTemp & "`"
            Else
                szTemp = szTemp & sz1
            End If
            sz1 = Chr(((Asc(Mid(szData, nCtr, 1)) Mod 4) * 16) + (Asc(Mid(szData, nCtr + 1, 1)) \ 16) + 32)
            If Asc(sz1) = 32 Then
                szTemp = szTemp & "`"
            Else
                szTemp = szTemp + sz1
            End If
            sz1 = Chr(((Asc(Mid(szData, nCtr + 1, 1)) Mod 16) * 4) + (Asc(Mid(szData, nCtr + 2, 1)) \ 64) + 32)
            If Asc(sz1) = 32 Then
                szTemp = szTemp & "`"
            Else
                szTemp = szTemp & sz1
            End If
            sz1 = Chr((Asc(Mid(szData, nCtr + 2, 1)) Mod 64) + 32)
            If Asc(sz1) = 32 Then
                szTemp = szTemp & "`"
            Else
                szTemp = szTemp & sz1
            End If
        Next nCtr
        Aj_460 = szTemp
    End Function
#End Region

    Public Function Crc32(ByVal Item As String) As Int64
        Dim I As Int32
        Dim Char8 As Byte
        Dim BitShift As Int64
        Dim TableIndex As Int64
        Dim Int32key As Int64

        'implementation of RFC1952 - CRC32

        ' Init the CRC table if needed
        If bCRC32NeedsInitialization Then InitCrc32()

        On Error Resume Next

        For I = 1 To Len(Item)
            Char8 = CByte(Asc(Mid(Item, I, 1)))

            ' Shift the crc right by 8 bits
            BitShift = Crc32 And &HFFFFFF00
            BitShift = BitShift \ &H100
            BitShift = BitShift And &HFFFFFF

            ' Take the xor of the char and the lowest 8 bits of the crc32
            ' and use that combined value as an index to the crc32 table
            TableIndex = Crc32 And &HFF
            TableIndex = TableIndex Xor Char8

            ' Get new value from crc table
            Int32key = Crc32Table(TableIndex)

            ' Xor new value with BitShift
            Crc32 = BitShift Xor Int32key

        Next I

    End Function
    Private Function InitCrc32(Optional ByVal Seed As Int64 = -306674912, Optional ByVal Precondition As Int64 = -1) As Int64

        ' Description:
        ' Builds the crc32 table

        On Error Resume Next
        Dim I As Int32
        Dim j As Int32
        Dim CrcVal As Int64

        ' Build crc table based on Seed.
        For I = 0 To &HFF
            CrcVal = I

            For j = 0 To 7
                Dim j2 As Int64 = (CrcVal And -2)
                j2 = j2 \ 2
                j2 = j2 And &H7FFFFFFF
                If (CrcVal And 1) Then
                    CrcVal = j2 Xor Seed
                Else
                    CrcVal = j2
                End If
            Next j

            Crc32Table(I) = CrcVal
        Next I

        InitCrc32 = Precondition
        bCRC32NeedsInitialization = False

    End Function

    Public Function Crc32Final(ByVal Crc32 As Int64) As Int64

        ' Description:
        ' Post computation on a crc32 checksum
        On Error Resume Next
        Crc32Final = Crc32 Xor -1

    End Function

#Region "Function ShellOpen  -- RunShellExecute"
    Public Function ShellOpen(ByVal szPath As String, Optional ByVal sTopic As String = "Open", Optional ByVal sParams As Object = Nothing, Optional ByVal sDirectory As Object = Nothing)
        Dim liHandle As Int64
        liHandle = NativeMethods.GetDesktopWindow()
        RunShellExecute(sTopic, szPath, sParams, sDirectory, 1)
    End Function

#End Region

    Sub RunShellExecute(ByRef sTopic As String, ByRef sFile As Object, ByRef sParams As Object, ByRef sDirectory As Object, ByRef nShowCmd As Integer)
        Dim liHandle As Integer
        Dim liReturn As Integer

        liHandle = NativeMethods.GetDesktopWindow
        liReturn = NativeMethods.ShellExecute(liHandle, sTopic, sFile, sParams, sDirectory, nShowCmd)
        If (liReturn = SE_ERR_NOASSOC) Then
            'Probably failed because the file name is a url.  Open it in browser
            Shell("explorer.exe " & sFile, vbNormalFocus)
        End If
        'SE_ERR_ACCESSDENIED    Access to the specified file is denied.  User rights ??
        ' Sometimes viruses disable access to the registry which causes this error
        'SE_ERR_ASSOCINCOMPLETE The filename association is incomplete or invalid.
        '       appears to come up if .vbs is selected.  Same error occurs if
        '       registry value is deleted.
        'SE_ERR_DDEBUSY The DDE transaction could not be completed because 
        '           other DDE transactions were being processed.	
        'SE_ERR_DDEFAIL The DDE transaction failed.	
        'SE_ERR_DDETIMEOUT The DDE transaction could not be completed 
        '           because the request timed out.	
        'SE_ERR_DLLNOTFOUND The specified dynamic-link library (DLL) was not found.	
        'SE_ERR_FNF The specified file was not found.	
        'SE_ERR_NOASSOC There is no application associated with the given 
        '       filename extension.  Can't find extension in registry or elsewhere.
        'SE_ERR_OOM There was not enough memory to complete the operation.	
        'SE_ERR_PNF The specified path was not found.	
        'SE_ERR_SHARE A sharing violation occurred. 
    End Sub

    Enum PutMsgTypes
        gblInfo = 1
        gblWarning = 2
        gblError = 3
        gblCriticalError = 4
        gblCancelOk = 5
        gblYesNo = 6
    End Enum
End Module
