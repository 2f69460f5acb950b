' Holds one test record's columns in public fields and moves them between those fields and an
' OleDb data source. LoadRecord fills the fields from a single reader row selected by an integer
' ID, or fills blank defaults when no row comes back. SaveStatus and ResetRunStatus build command
' text by joining aj_227 fragments with field values, and both end that text with the ID that
' LoadRecord stored. LoadRecord should therefore run first; otherwise ID stays 0. All three
' methods reuse the same connection and command objects, passing the connection to Aj_883 before
' the command runs and to Aj_901 afterwards.
Imports System.Data.OleDb

Public Class ServiceTest
''' <summary>
''' Shared by every method in the class; each call re-points the command at it rather than making a
''' new one.
''' </summary>
Private connResources As New OleDbConnection
Private sqlCommandResources As New OleDbCommand
''' <summary>
''' Declared but not referenced by any member shown here.
''' </summary>
Private nT As Aj_779
''' <summary>
''' Only LoadRecord writes this, either from the row or as 0 on the blank path. The update methods
''' append it to their text, so they affect whatever row matches the last loaded ID.
''' </summary>
Private ID As Integer

Public Status As Boolean
Public Notify As Boolean
Public TestName As String
Public Server As String
Public ServerID As Long
Public TimeOut As String
Public Protocol As String
Public Attempts As Integer
Public Comments As String

Public RunStatus As String
''' <summary>
''' Nothing in this class assigns StatusDate. Callers set it before SaveStatus, or the type's
''' default date is written.
''' </summary>
Public StatusDate As Date
Public TestStartDate As Date
Public TestStopDate As Date
Public Schedule As Long
Public tInterval As Long
Public LastTestStatus As String
Public NextTestTime As Date
Public TestCount As Long
Public UTests As Long
Public STests As Long
Public CUTests As Long
Public CSTests As Long

Public fld1 As String
Public fld2 As String
Public fld3 As String
Public fld4 As String
Public fld5 As String
Public fld6 As String
Public fld7 As String
Public fld8 As String
Public fld9 As String
Public fld10 As String
Public fld11 As String
Public fld12 As String
Public fld13 As String
Public fld14 As String
Public fld15 As String
Public fld16 As String
Public fld17 As String
Public fld18 As String
Public fld19 As String
Public fld20 As String
Public fld21 As String
Public fld22 As String
Public fld23 As String
Public fld24 As String
Public fld25 As String
Public fld26 As String
Public fld27 As String
Public fld28 As String
Public fld29 As String
Public fld30 As String

''' <summary>
''' Gives callers read-only access to the loaded ID, so they cannot point later updates at a
''' different row.
''' </summary>
Public ReadOnly Property rID() As Integer
    Get
        Return ID
    End Get
End Property

''' <summary>
''' Returns True when the row exists and False when the blank record was built instead. Only the
''' first row the reader returns is used.
''' </summary>
Function LoadRecord(ByVal lngID As Integer) As Boolean 'loads an object
    Aj_883(connResources)
    sqlCommandResources.CommandText = aj_227("aj_513") & lngID
    sqlCommandResources.Connection = connResources
    Dim dtrReader As OleDbDataReader = sqlCommandResources.ExecuteReader
    If dtrReader.Read Then
        LoadRecord = True
        ' Integer and Long fields are assigned from ToString text through implicit conversion, so
        ' non-numeric column text throws here instead of becoming 0.
        ID = dtrReader(aj_227("aj_308")).ToString
        TestName = dtrReader(aj_227("aj_1981")).ToString
        ServerID = dtrReader(aj_227("aj_465")).ToString
        TimeOut = dtrReader(aj_227("aj_466")).ToString
        Protocol = dtrReader(aj_227("aj_467")).ToString
        ' Val takes the leading number from the text, so empty or non-numeric text yields 0 rather
        ' than an error.
        Attempts = Val(dtrReader(aj_227("aj_468")).ToString)
        Comments = dtrReader(aj_227("aj_469")).ToString
        
        RunStatus = dtrReader(aj_227("aj_470")).ToString
        LastTestStatus = dtrReader(aj_227("aj_471")).ToString
        ' The IsDate guard leaves the field holding its previous value when the column is null or
        ' not a date.
        If IsDate(dtrReader(aj_227("aj_473"))) Then TestStartDate = dtrReader(aj_227("aj_473")).ToString
        If IsDate(dtrReader(aj_227("aj_474"))) Then TestStopDate = dtrReader(aj_227("aj_474")).ToString
        tInterval = dtrReader(aj_227("aj_475")).ToString
        Schedule = dtrReader(aj_227("aj_476")).ToString
        If IsDate(dtrReader(aj_227("aj_477"))) Then NextTestTime = dtrReader(aj_227("aj_477")).ToString
        TestCount = dtrReader(aj_227("aj_478")).ToString
        UTests = dtrReader(aj_227("aj_479")).ToString
        STests = dtrReader(aj_227("aj_480")).ToString
        CUTests = dtrReader(aj_227("aj_481")).ToString
        CSTests = dtrReader(aj_227("aj_482")).ToString

        fld1 = dtrReader(aj_227("aj_483")).ToString
        fld2 = dtrReader(aj_227("aj_484")).ToString
        fld3 = dtrReader(aj_227("aj_485")).ToString
        fld4 = dtrReader(aj_227("aj_486")).ToString
        fld5 = dtrReader(aj_227("aj_487")).ToString
        fld6 = dtrReader(aj_227("aj_488")).ToString
        fld7 = dtrReader(aj_227("aj_489")).ToString
        fld8 = dtrReader(aj_227("aj_490")).ToString
        fld9 = dtrReader(aj_227("aj_491")).ToString
        fld10 = dtrReader(aj_227("aj_492")).ToString
        fld11 = dtrReader(aj_227("aj_493")).ToString
        fld12 = dtrReader(aj_227("aj_494")).ToString
        fld13 = dtrReader(aj_227("aj_495")).ToString
        fld14 = dtrReader(aj_227("aj_496")).ToString
        fld15 = dtrReader(aj_227("aj_497")).ToString
        fld16 = dtrReader(aj_227("aj_498")).ToString
        fld17 = dtrReader(aj_227("aj_499")).ToString
        fld18 = dtrReader(aj_227("aj_500")).ToString
        fld19 = dtrReader(aj_227("aj_501")).ToString
        fld20 = dtrReader(aj_227("aj_502")).ToString
        fld21 = dtrReader(aj_227("aj_503")).ToString
        fld22 = dtrReader(aj_227("aj_504")).ToString
        fld23 = dtrReader(aj_227("aj_505")).ToString
        fld24 = dtrReader(aj_227("aj_506")).ToString
        fld25 = dtrReader(aj_227("aj_507")).ToString
        fld26 = dtrReader(aj_227("aj_508")).ToString
        fld27 = dtrReader(aj_227("aj_509")).ToString
        fld28 = dtrReader(aj_227("aj_510")).ToString
        fld29 = dtrReader(aj_227("aj_511")).ToString
        fld30 = dtrReader(aj_227("aj_512")).ToString
        Server = dtrReader(aj_227("aj_514")).ToString
        Notify = False
       
    Else                             'object not found create a blank one
        ' Attempts and Status are not assigned on this path, so they keep whatever values they
        ' held before the call.
        LoadRecord = False
        
        Notify = False
        ID = 0
        TestName = aj_227("aj_46")
        Server = aj_227("aj_46")
        ServerID = 0
        TimeOut = aj_227("aj_46")
        Protocol = aj_227("aj_46")
        
        Comments = aj_227("aj_46")
       
        RunStatus = aj_227("aj_46")
        TestStartDate = Now
        ' The stop date is set thirty days after the current time. If Now is noon, the stop date
        ' is noon thirty days later.
        TestStopDate = DateAdd(DateInterval.Day, 30, Now)
        tInterval = 0
        Schedule = 0
        LastTestStatus = aj_227("aj_46")
        NextTestTime = Now
        TestCount = 0
        UTests = 0
        STests = 0
        CUTests = 0
        CSTests = 0
            
        fld1 = aj_227("aj_46")
        fld2 = aj_227("aj_46")
        fld3 = aj_227("aj_46")
        fld4 = aj_227("aj_46")
        fld5 = aj_227("aj_46")
        fld6 = aj_227("aj_46")
        fld7 = aj_227("aj_46")
        fld8 = aj_227("aj_46")
        fld9 = aj_227("aj_46")
        fld10 = aj_227("aj_46")
        fld11 = aj_227("aj_46")
        fld12 = aj_227("aj_46")
        fld13 = aj_227("aj_46")
        fld14 = aj_227("aj_46")
        fld15 = aj_227("aj_46")
        fld16 = aj_227("aj_46")
        fld17 = aj_227("aj_46")
        fld18 = aj_227("aj_46")
        fld19 = aj_227("aj_46")
        fld20 = aj_227("aj_46")
        fld21 = aj_227("aj_46")
        fld22 = aj_227("aj_46")
        fld23 = aj_227("aj_46")
        fld24 = aj_227("aj_46")
        fld25 = aj_227("aj_46")
        fld26 = aj_227("aj_46")
        fld27 = aj_227("aj_46")
        fld28 = aj_227("aj_46")
        fld29 = aj_227("aj_46")
        fld30 = aj_227("aj_46")
        Server = aj_227("aj_46")
    End If
    ' The reader is closed before the connection goes to Aj_901, because the connection cannot be
    ' released cleanly while a reader still holds it.
    dtrReader.Close()
    Aj_901(connResources)
End Function

''' <summary>
''' Writes a fixed run status, "I" wrapped by Aj_902, plus the current time for the loaded ID. With
''' no Return statement, the function result stays False, and the affected-row count exists only as
''' a local.
''' </summary>
Function ResetRunStatus() As Boolean ' reset run status of current record
    Aj_883(connResources)
    sqlCommandResources.Connection = connResources
    Dim strSQL As String
   
    strSQL = aj_227("aj_528")
    strSQL = strSQL & aj_227("aj_535") & Aj_902("I") & aj_227("aj_335")
    ' Now is concatenated as text, so the date is formatted by the current culture's default date
    ' conversion.
    strSQL = strSQL & aj_227("aj_1983") & Now & aj_227("aj_117")
    strSQL = strSQL & aj_227("aj_572") & ID
    
    sqlCommandResources.CommandText = strSQL
    Dim lngRecordsChanged As Long = sqlCommandResources.ExecuteNonQuery
    Aj_901(connResources)
End Function

Function SaveStatus() As Boolean    'save current record
    Aj_883(connResources)
    sqlCommandResources.Connection = connResources
    
    Dim strSQL As String
   
    strSQL = aj_227("aj_528")
    ' String fields go through Aj_902 before concatenation; dates and counters are appended
    ' directly as text.
    strSQL = strSQL & aj_227("aj_535") & Aj_902(RunStatus) & aj_227("aj_335")
    strSQL = strSQL & aj_227("aj_1983") & StatusDate & aj_227("aj_537")
    strSQL = strSQL & aj_227("aj_538") & TestStopDate & aj_227("aj_537")
    strSQL = strSQL & aj_227("aj_1985") & Aj_902(LastTestStatus) & aj_227("aj_335")
    strSQL = strSQL & aj_227("aj_541") & NextTestTime & aj_227("aj_537")
    strSQL = strSQL & aj_227("aj_1986") & TestCount & aj_227("aj_128")
    strSQL = strSQL & aj_227("aj_1987") & UTests & aj_227("aj_128")
    strSQL = strSQL & aj_227("aj_1988") & STests & aj_227("aj_128")
    strSQL = strSQL & aj_227("aj_1989") & CUTests & aj_227("aj_128")
    strSQL = strSQL & aj_227("aj_1990") & CSTests
    strSQL = strSQL & aj_227("aj_572") & ID
    
    sqlCommandResources.CommandText = strSQL
    Dim lngRecordsChanged As Long = sqlCommandResources.ExecuteNonQuery
    Aj_901(connResources)
    ' The Long count converts to Boolean on return. One changed row gives True, while zero rows,
    ' as when no record has the loaded ID, gives False.
    Return lngRecordsChanged
End Function
End Class
