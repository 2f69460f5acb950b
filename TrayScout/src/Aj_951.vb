''' <summary>
''' Holds one test record, read from and written to an OleDb database through this instance's own
''' connection and command. Aj_61 runs a query formed from a stored text plus the given ID. If a row
''' is found, it copies every column into the public fields, setting dates only where IsDate accepts
''' them, and returns True. Otherwise it resets the fields to defaults, with the start date now and
''' the stop date 30 days later, and returns False. Aj_1005 and Aj_1010 build non-query statements
''' that end with the ID that Aj_61 set, so Aj_61 must run first. Each method closes its connection
''' in Finally, and each returns True when the row count is nonzero.
''' </summary>
Public Class TestTask
    Private connResources As New OleDb.OleDbConnection
    Private sqlCommandResources As New OleDb.OleDbCommand
    Private nT As RegTools.Aj_160
    Private ID As Integer
    Public ReadOnly Property rID() As Integer
        Get
            Return ID
        End Get
    End Property
    Public Status As Boolean
    Public Notify As Boolean

    Public TestName As String
    Public Server As String
    Public ServerID As Long
    Public TimeOut As String
    Public Protocol As String '(dial, connect, retrieve, replace)
    Public Attempts As Integer
    Public Comments As String

    Public RunStatus As String 'active, stopping, off
    Public StatusDate As Date

    Public TestStartDate As Date
    Public TestStopDate As Date
    Public Schedule As Long  'constant
    Public tInterval As Long 'Constant
    Public LastTestStatus As String
    Public NextTestTime As Date
    Public TestCount As Long
    Public UTests As Long
    Public STests As Long
    Public CUTests As Long
    Public CSTests As Long

    Public fld1, fld2, fld3, fld4, fld5, fld6, fld7, fld8, fld9, fld10, fld11, fld12 As String
    Public fld13, fld14, fld15, fld16, fld17, fld18, fld19, fld20, fld21, fld22, fld23, fld24 As String
    Public fld25, fld26, fld27, fld28, fld29, fld30 As String

    Public Function Aj_61(ByVal lngID As Integer) As Boolean


        Dim sqlReader As System.Data.OleDb.OleDbDataReader = Nothing

        RegTools.OpenDB(connResources)
        Try
        sqlCommandResources.CommandText = aj_44.aj_227("aj_956") & lngID
        sqlCommandResources.Connection = connResources

        sqlReader = sqlCommandResources.ExecuteReader()

        If sqlReader.Read Then
            Aj_61 = True
            ID = sqlReader.Item(aj_44.aj_227("aj_64")).ToString
            TestName = sqlReader.Item(aj_44.aj_227("aj_957")).ToString
            ServerID = CLng(sqlReader.Item(aj_44.aj_227("aj_958")).ToString)
            TimeOut = sqlReader.Item(aj_44.aj_227("aj_959")).ToString
            Protocol = sqlReader.Item(aj_44.aj_227("aj_960")).ToString
            Attempts = Val(sqlReader.Item(aj_44.aj_227("aj_961")).ToString)
            Comments = sqlReader.Item(aj_44.aj_227("aj_962")).ToString
            RunStatus = sqlReader.Item(aj_44.aj_227("aj_963")).ToString
            LastTestStatus = sqlReader.Item(aj_44.aj_227("aj_964")).ToString
            If IsDate(sqlReader.Item(aj_44.aj_227("aj_965"))) Then
                TestStartDate = CDate(sqlReader.Item(aj_44.aj_227("aj_965")).ToString)
            End If
            If IsDate(sqlReader.Item(aj_44.aj_227("aj_966"))) Then
                TestStopDate = CDate(sqlReader.Item(aj_44.aj_227("aj_966")).ToString)
            End If
            tInterval = CLng(sqlReader.Item(aj_44.aj_227("aj_967")).ToString)
            Schedule = CLng(sqlReader.Item(aj_44.aj_227("aj_968")).ToString)
            If IsDate(sqlReader.Item(aj_44.aj_227("aj_969"))) Then
                NextTestTime = CDate(sqlReader.Item(aj_44.aj_227("aj_969")).ToString)
            End If
            TestCount = CLng(sqlReader.Item(aj_44.aj_227("aj_970")).ToString)
            UTests = CLng(sqlReader.Item(aj_44.aj_227("aj_971")).ToString)
            STests = CLng(sqlReader.Item(aj_44.aj_227("aj_972")).ToString)
            CUTests = CLng(sqlReader.Item(aj_44.aj_227("aj_973")).ToString)
            CSTests = CLng(sqlReader.Item(aj_44.aj_227("aj_974")).ToString)
            fld1 = sqlReader.Item(aj_44.aj_227("aj_975")).ToString
            fld2 = sqlReader.Item(aj_44.aj_227("aj_976")).ToString
            fld3 = sqlReader.Item(aj_44.aj_227("aj_977")).ToString
            fld4 = sqlReader.Item(aj_44.aj_227("aj_978")).ToString
            fld5 = sqlReader.Item(aj_44.aj_227("aj_979")).ToString
            fld6 = sqlReader.Item(aj_44.aj_227("aj_980")).ToString
            fld7 = sqlReader.Item(aj_44.aj_227("aj_981")).ToString
            fld8 = sqlReader.Item(aj_44.aj_227("aj_982")).ToString
            fld9 = sqlReader.Item(aj_44.aj_227("aj_983")).ToString
            fld10 = sqlReader.Item(aj_44.aj_227("aj_984")).ToString
            fld11 = sqlReader.Item(aj_44.aj_227("aj_985")).ToString
            fld12 = sqlReader.Item(aj_44.aj_227("aj_986")).ToString
            fld13 = sqlReader.Item(aj_44.aj_227("aj_987")).ToString
            fld14 = sqlReader.Item(aj_44.aj_227("aj_988")).ToString
            fld15 = sqlReader.Item(aj_44.aj_227("aj_989")).ToString
            fld16 = sqlReader.Item(aj_44.aj_227("aj_990")).ToString
            fld17 = sqlReader.Item(aj_44.aj_227("aj_991")).ToString
            fld18 = sqlReader.Item(aj_44.aj_227("aj_992")).ToString
            fld19 = sqlReader.Item(aj_44.aj_227("aj_993")).ToString
            fld20 = sqlReader.Item(aj_44.aj_227("aj_994")).ToString
            fld21 = sqlReader.Item(aj_44.aj_227("aj_995")).ToString
            fld22 = sqlReader.Item(aj_44.aj_227("aj_996")).ToString
            fld23 = sqlReader.Item(aj_44.aj_227("aj_997")).ToString
            fld24 = sqlReader.Item(aj_44.aj_227("aj_998")).ToString
            fld25 = sqlReader.Item(aj_44.aj_227("aj_999")).ToString
            fld26 = sqlReader.Item(aj_44.aj_227("aj_1000")).ToString
            fld27 = sqlReader.Item(aj_44.aj_227("aj_1001")).ToString
            fld28 = sqlReader.Item(aj_44.aj_227("aj_1002")).ToString
            fld29 = sqlReader.Item(aj_44.aj_227("aj_1003")).ToString
            fld30 = sqlReader.Item(aj_44.aj_227("aj_1004")).ToString
            Server = sqlReader.Item(aj_44.aj_227("aj_755")).ToString
            Notify = False
        Else
            Aj_61 = False
            Notify = False
            ID = 0
            TestName = aj_44.aj_227("aj_48")
            Server = aj_44.aj_227("aj_48")
            ServerID = 0
            TimeOut = aj_44.aj_227("aj_48")
            Protocol = aj_44.aj_227("aj_48")
            Comments = aj_44.aj_227("aj_48")
            RunStatus = aj_44.aj_227("aj_48")
            TestStartDate = Now
            TestStopDate = DateAdd(DateInterval.Day, 30, Now)
            tInterval = 0
            Schedule = 0
            LastTestStatus = aj_44.aj_227("aj_48")
            NextTestTime = Now
            TestCount = 0
            UTests = 0
            STests = 0
            CUTests = 0
            CSTests = 0
            fld1 = aj_44.aj_227("aj_48")
            fld2 = aj_44.aj_227("aj_48")
            fld3 = aj_44.aj_227("aj_48")
            fld4 = aj_44.aj_227("aj_48")
            fld5 = aj_44.aj_227("aj_48")
            fld6 = aj_44.aj_227("aj_48")
            fld7 = aj_44.aj_227("aj_48")
            fld8 = aj_44.aj_227("aj_48")
            fld9 = aj_44.aj_227("aj_48")
            fld10 = aj_44.aj_227("aj_48")
            fld11 = aj_44.aj_227("aj_48")
            fld12 = aj_44.aj_227("aj_48")
            fld13 = aj_44.aj_227("aj_48")
            fld14 = aj_44.aj_227("aj_48")
            fld15 = aj_44.aj_227("aj_48")
            fld16 = aj_44.aj_227("aj_48")
            fld17 = aj_44.aj_227("aj_48")
            fld18 = aj_44.aj_227("aj_48")
            fld19 = aj_44.aj_227("aj_48")
            fld20 = aj_44.aj_227("aj_48")
            fld21 = aj_44.aj_227("aj_48")
            fld22 = aj_44.aj_227("aj_48")
            fld23 = aj_44.aj_227("aj_48")
            fld24 = aj_44.aj_227("aj_48")
            fld25 = aj_44.aj_227("aj_48")
            fld26 = aj_44.aj_227("aj_48")
            fld27 = aj_44.aj_227("aj_48")
            fld28 = aj_44.aj_227("aj_48")
            fld29 = aj_44.aj_227("aj_48")
            fld30 = aj_44.aj_227("aj_48")
            Server = aj_44.aj_227("aj_48")
        End If
        Finally
            If sqlReader IsNot Nothing Then sqlReader.Close()
            RegTools.CloseDB(connResources)
        End Try
    End Function

    Public Function Aj_1005() As Boolean
        Dim sSQL As String
        Dim r As Long
        RegTools.OpenDB(connResources)
        Try
        sqlCommandResources.Connection = connResources

        sSQL = aj_44.aj_227("aj_1006")
        sSQL = sSQL & aj_44.aj_227("aj_1007") & RegTools.QuoteText("I") & aj_44.aj_227("aj_88")
        ' The date is inserted as ISO text, which reads the same under every culture.
        sSQL = sSQL & aj_44.aj_227("aj_1008") & Now().ToString("yyyy-MM-dd HH:mm:ss", Globalization.CultureInfo.InvariantCulture) & aj_44.aj_227("aj_353")
        sSQL = sSQL & aj_44.aj_227("aj_1009") & ID
        sqlCommandResources.CommandText = sSQL

        r = sqlCommandResources.ExecuteNonQuery()
        Finally
            RegTools.CloseDB(connResources)
        End Try
        Return r
    End Function

    Public Function Aj_1010() As Boolean
        Dim sSQL As String
        Dim r As Long

        RegTools.OpenDB(connResources)
        Try
        sqlCommandResources.Connection = connResources

        sSQL = aj_44.aj_227("aj_1006")
        sSQL = sSQL & aj_44.aj_227("aj_1007") & RegTools.QuoteText(RunStatus) & aj_44.aj_227("aj_88")
        ' StatusDate, TestStopDate and NextTestTime are written as ISO text, like the date in
        ' Aj_1005.
        sSQL = sSQL & aj_44.aj_227("aj_1008") & StatusDate.ToString("yyyy-MM-dd HH:mm:ss", Globalization.CultureInfo.InvariantCulture) & aj_44.aj_227("aj_85")
        sSQL = sSQL & aj_44.aj_227("aj_1011") & TestStopDate.ToString("yyyy-MM-dd HH:mm:ss", Globalization.CultureInfo.InvariantCulture) & aj_44.aj_227("aj_85")
        sSQL = sSQL & aj_44.aj_227("aj_1012") & RegTools.QuoteText(LastTestStatus) & aj_44.aj_227("aj_88")
        sSQL = sSQL & aj_44.aj_227("aj_1013") & NextTestTime.ToString("yyyy-MM-dd HH:mm:ss", Globalization.CultureInfo.InvariantCulture) & aj_44.aj_227("aj_85")
        sSQL = sSQL & aj_44.aj_227("aj_1014") & TestCount & aj_44.aj_227("aj_880")
        sSQL = sSQL & aj_44.aj_227("aj_1015") & UTests & aj_44.aj_227("aj_880")
        sSQL = sSQL & aj_44.aj_227("aj_1016") & STests & aj_44.aj_227("aj_880")
        sSQL = sSQL & aj_44.aj_227("aj_1017") & CUTests & aj_44.aj_227("aj_880")
        sSQL = sSQL & aj_44.aj_227("aj_1018") & CSTests
        sSQL = sSQL & aj_44.aj_227("aj_1009") & ID
        sqlCommandResources.CommandText = sSQL

        r = sqlCommandResources.ExecuteNonQuery()
        Finally
            RegTools.CloseDB(connResources)
        End Try
        Return r
    End Function

End Class
