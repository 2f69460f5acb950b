' Holds one settings record in public fields: web site, timeouts, log lengths, mail options, time
' servers and an FTP password. Construction calls Open(1), which sets defaults, overwrites them
' from the first row the query returns, then rebuilds Proxies through Aj_378. Save writes every
' field back as an update or an insert, then runs a second fixed statement against record 1.
' FindID always answers 1, Delete always raises an error, and Update and FillList do nothing; they
' exist to satisfy IRecordManager.
Option Strict Off
Option Explicit On
Imports System.Data.OleDb

Public Class Aj_619

    Implements IRecordManager

#Region "Module Level Variables"

    ''' <summary>
    ''' Connection and command shared by Open and Save; each sets the command's Connection before
    ''' executing.
    ''' </summary>
    Private connStatic As New OleDbConnection
    Private sqlCommandStatic As New OleDbCommand
    Private ID As Long

#End Region

#Region "Class Level Public Variables"

    ''' <summary>
    ''' True only when Open read a row; defaults are kept when there is none.
    ''' </summary>
    Public Status As Boolean

    Public WebSite As String

    Public DateDispUTC As Boolean

    Public DefTimeOut As Integer
    Public LogLength As Short
    Public MaxLogLength As Short
    Public emServer As String
    Public emAddr As String
    Public emUseCDO As Boolean
    Public emUseLogon As Boolean
    Public emAccount As String
    Public emPassword As String
    Public emUseSPA As Boolean
    Public emPort As Long
    Public emSecure As Boolean
    Public emTimeOut As Long
    ''' <summary>
    ''' Replaced by a new Collection on every Open.
    ''' </summary>
    Public Proxies As Collection
    Public TimeServer1 As String
    Public TimeServer2 As String
    Public TimeSyncFreq As Short
    Public TSProxy As Short
    Public FTPAnonPW As String

#End Region

#Region "Class Routines"

    ''' <summary>
    ''' Loads the settings as soon as the object is created, so callers can read the fields without
    ''' calling Open themselves.
    ''' </summary>
    Public Sub New()

        'Populate object instance properties automaticaly
        Call Aj_309(1)
    End Sub

#End Region

#Region "Public Routines"

    ''' <summary>
    ''' The ID argument is overwritten with 1 before use. Defaults are set first so every field has
    ''' a value even when no row is read or a column cannot be converted.
    ''' </summary>
    Public Function Aj_309(ByVal ID As Integer) As Boolean Implements IRecordManager.Open

        ID = 1
        WebSite = aj_227("aj_46")
        DefTimeOut = 5000
        LogLength = 200
        MaxLogLength = 200

        DateDispUTC = False

        emServer = aj_227("aj_46")
        emAddr = aj_227("aj_46")
        emUseCDO = False
        emUseLogon = False
        emAccount = aj_227("aj_46")
        emPassword = aj_227("aj_46")
        emUseSPA = False
        emPort = 25
        emSecure = False
        emTimeOut = 60
        TimeServer1 = aj_227("aj_46")
        TimeServer2 = aj_227("aj_46")
        TimeSyncFreq = 24
        TSProxy = 0
        FTPAnonPW = aj_227("aj_46")

        Call OpenDB(connStatic)
        sqlCommandStatic.CommandText = aj_227("aj_643")
        sqlCommandStatic.Connection = connStatic
        Dim myReaderStatic As OleDbDataReader
        myReaderStatic = sqlCommandStatic.ExecuteReader

        ' Resume Next skips only the failing assignment. For example, if the aj_656 column cannot
        ' be converted by CLng, emPort keeps its default 25 and the remaining fields are still
        ' read.
        On Error Resume Next
        With myReaderStatic
            If .Read = True Then
                Status = True
                ID = CInt(.Item(aj_227("aj_308")).ToString)
                WebSite = .Item(aj_227("aj_644")).ToString
                DefTimeOut = CInt(.Item(aj_227("aj_645")))
                LogLength = CShort(.Item(aj_227("aj_646")))
                MaxLogLength = CShort(.Item(aj_227("aj_647")))
                DateDispUTC = CBool(.Item(aj_227("aj_648")))
                emServer = .Item(aj_227("aj_649")).ToString
                emAddr = .Item(aj_227("aj_650")).ToString
                emUseCDO = CBool(.Item(aj_227("aj_651")))
                emUseLogon = CBool(.Item(aj_227("aj_652")))
                emAccount = .Item(aj_227("aj_653")).ToString
                ' Only the password is trimmed of surrounding spaces; the other text fields are
                ' kept as read.
                emPassword = .Item(aj_227("aj_654")).ToString.Trim
                emUseSPA = CBool(.Item(aj_227("aj_655")))
                emPort = CLng(.Item(aj_227("aj_656")))
                emSecure = CBool(.Item(aj_227("aj_657")))
                emTimeOut = CLng(.Item(aj_227("aj_658")))
                TimeServer1 = .Item(aj_227("aj_659")).ToString
                TimeServer2 = .Item(aj_227("aj_660")).ToString
                TimeSyncFreq = CShort(.Item(aj_227("aj_661")))
                TSProxy = CShort(.Item(aj_227("aj_662")))
                FTPAnonPW = .Item(aj_227("aj_663")).ToString
            Else
                Status = False
            End If

        End With
        ' Restores normal error handling so failures while closing the reader or building Proxies
        ' raise errors.
        On Error GoTo 0

        myReaderStatic.Close()
        Call CloseDB(connStatic)

        ' Proxies is rebuilt on every Open by handing a new Collection to Aj_378's Aj_367.
        Dim oProxy As New Aj_378
        Proxies = New Collection
        Call oProxy.Aj_367(Proxies)

    End Function

    ''' <summary>
    ''' The name is ignored; there is a single settings record and its ID is 1.
    ''' </summary>
    Public Function Aj_325(ByVal szName As String) As Integer Implements IRecordManager.FindID

        Return 1
    End Function

    ''' <summary>
    ''' ID greater than 0 updates that record with every field; otherwise all fields are inserted in
    ''' the same order. Booleans are written as CStr text ("True" or "False"), numbers as their CStr
    ''' text, and strings go through QuoteText. Always returns True once both statements have run.
    ''' </summary>
    Public Function Aj_327(ByVal ID As Integer) As Boolean Implements IRecordManager.Save

        Call OpenDB(connStatic)
        sqlCommandStatic.Connection = connStatic

        Dim lRecordsAffected As Long
        Dim szAction As String
        If ID > 0 Then
            szAction = aj_227("aj_664")
            szAction = szAction & aj_227("aj_665") & QuoteText(WebSite) & aj_227("aj_335")
            szAction = szAction & aj_227("aj_666") & CStr(DefTimeOut) & aj_227("aj_335")
            szAction = szAction & aj_227("aj_667") & CStr(LogLength) & aj_227("aj_335")
            szAction = szAction & aj_227("aj_668") & CStr(MaxLogLength) & aj_227("aj_335")
            szAction = szAction & aj_227("aj_669") & CStr(DateDispUTC) & aj_227("aj_335")
            szAction = szAction & aj_227("aj_670") & QuoteText(emServer) & aj_227("aj_335")
            szAction = szAction & aj_227("aj_671") & QuoteText(emAddr) & aj_227("aj_335")
            szAction = szAction & aj_227("aj_672") & CStr(emUseCDO) & aj_227("aj_335")
            szAction = szAction & aj_227("aj_673") & CStr(emUseLogon) & aj_227("aj_335")
            szAction = szAction & aj_227("aj_674") & QuoteText(emAccount) & aj_227("aj_335")
            szAction = szAction & aj_227("aj_675") & QuoteText(emPassword) & aj_227("aj_335")
            szAction = szAction & aj_227("aj_676") & CStr(emUseSPA) & aj_227("aj_335")
            szAction = szAction & aj_227("aj_677") & CStr(emPort) & aj_227("aj_335")
            szAction = szAction & aj_227("aj_678") & CStr(emSecure) & aj_227("aj_335")
            szAction = szAction & aj_227("aj_679") & CStr(emTimeOut) & aj_227("aj_335")
            szAction = szAction & aj_227("aj_680") & QuoteText(TimeServer1) & aj_227("aj_335")
            szAction = szAction & aj_227("aj_681") & QuoteText(TimeServer2) & aj_227("aj_335")
            szAction = szAction & aj_227("aj_682") & CStr(TimeSyncFreq) & aj_227("aj_335")
            szAction = szAction & aj_227("aj_683") & CStr(TSProxy) & aj_227("aj_335")
            szAction = szAction & aj_227("aj_684") & QuoteText(FTPAnonPW) & aj_227("aj_137")
            szAction = szAction & aj_227("aj_351") & CStr(ID)
        Else
            szAction = aj_227("aj_354")
            szAction = szAction & aj_227("aj_685")
            szAction = szAction & aj_227("aj_356") & QuoteText(WebSite) & aj_227("aj_128") & CStr(DefTimeOut) & aj_227("aj_128") _
                                & CStr(LogLength) & aj_227("aj_128") & CStr(MaxLogLength) & aj_227("aj_128") _
                                & CStr(DateDispUTC) & aj_227("aj_128") _
                                & QuoteText(emServer) & aj_227("aj_128") & QuoteText(emAddr) & aj_227("aj_128") & CStr(emUseCDO) _
                                & aj_227("aj_128") _
                                & CStr(emUseLogon) & aj_227("aj_128") & QuoteText(emAccount) & aj_227("aj_128") _
                                & QuoteText(emPassword) & aj_227("aj_128") _
                                & CStr(emUseSPA) & aj_227("aj_128") & CStr(emPort) & aj_227("aj_128") _
                                & CStr(emSecure) & aj_227("aj_128") _
                                & CStr(emTimeOut) & aj_227("aj_128") _
                                & QuoteText(TimeServer1) & aj_227("aj_128") & QuoteText(TimeServer2) & aj_227("aj_128") _
                                & CStr(TimeSyncFreq) _
                                & aj_227("aj_128") & CStr(TSProxy) & aj_227("aj_128") & QuoteText(FTPAnonPW) & aj_227("aj_357")
        End If
        sqlCommandStatic.CommandText = szAction
        lRecordsAffected = sqlCommandStatic.ExecuteNonQuery()

        ' Runs after either branch, with the value True and the fixed record ID 1, independent of
        ' the ID passed in.
        szAction = aj_227("aj_686")
        szAction = szAction & aj_227("aj_687") & CStr(True) & aj_227("aj_137")
        szAction = szAction & aj_227("aj_351") & CStr(1)
        sqlCommandStatic.CommandText = szAction
        lRecordsAffected = sqlCommandStatic.ExecuteNonQuery()

        Call CloseDB(connStatic)
        g.Refresh()

        Return True
    End Function

    ''' <summary>
    ''' Every call raises this error with aj_227("aj_688") as its source, so the settings record
    ''' cannot be removed through this class.
    ''' </summary>
    Public Function Aj_360(ByVal ID As Integer) As Boolean Implements IRecordManager.Delete
        Err.Raise(-2147221503, aj_227("aj_688"))
    End Function


    Public Function Aj_367(ByVal obj As Object) As Boolean Implements IRecordManager.Update
        'dummy to keep calling classes happy

    End Function

    Public Function Aj_372(ByVal lv As System.Windows.Forms.ListView) As Boolean Implements IRecordManager.FillList
        'dummy to keep calling classes happy

    End Function

#End Region

End Class
