Imports System.Data.OleDb

Public Class Aj_502

    ''' <summary>
    ''' Both lookups share this connection and command. Each lookup resets the command's text and
    ''' connection before it runs the query.
    ''' </summary>
    Private connContacts As New OleDbConnection
    Private sqlCommandContacts As New OleDbCommand
    'Fields that will be exposed to the class consumer
    Public Status As Boolean
    ''' <summary>
    ''' After construction, Status tells which method filled the fields. True means LoadInfo read a
    ''' row; False means ClearInfo ran, so ID is 0 and every text field holds the same aj_48 key
    ''' text.
    ''' </summary>
    Public ID As Long
    Public cName As String
    Public Org As String
    Public Addr1 As String
    Public Addr2 As String
    Public City As String
    Public State As String
    Public Zip As String
    Public HomePhone As String
    Public WorkPhone As String
    Public CellPhone As String
    Public Pager1 As String
    Public Pager2 As String
    Public Pager3 As String
    Public PrefContact As String
    Public email1 As String
    Public email2 As String


    ''' <summary>
    ''' The overload is chosen by the argument's static type. New(42) looks the contact up by id,
    ''' while New("42") runs the name query even though the text is numeric.
    ''' </summary>
    Sub New(ByVal id As Integer)
        MyBase.New()
        Call GetInfo(id)
    End Sub

    Sub New(ByVal id As String)
        MyBase.New()
        GetInfo(id)
    End Sub

    ''' <summary>
    ''' Only the first row of the reader is used, and any further rows are ignored. The query text
    ''' is the aj_514 key text with the id's digits appended directly.
    ''' </summary>
    Private Function GetInfo(ByVal ID As Integer) As Boolean
        Call ck4Open(connContacts)
        sqlCommandContacts.CommandText = ck4HKey("aj_514") & CStr(ID)
        sqlCommandContacts.Connection = connContacts

        Dim drContacts As OleDb.OleDbDataReader = sqlCommandContacts.ExecuteReader()
        If drContacts.Read() Then
            LoadInfo(drContacts)
        Else
            ClearInfo()
        End If
        ' The reader is closed before the connection is released. An OleDb connection serves only
        ' one open reader at a time, so the shared command could not run again while the reader
        ' stayed open.
        drContacts.Close()
        Call ck4Close(connContacts)

    End Function
    Private Function GetInfo(ByVal szName As String) As Long
        Call ck4Open(connContacts)
        ' Unlike the id query, the name passes through ck4Str before it is appended to the aj_516
        ' key text.
        sqlCommandContacts.CommandText = ck4HKey("aj_516") & ck4Str(szName)
        sqlCommandContacts.Connection = connContacts

        Dim drContacts As OleDb.OleDbDataReader = sqlCommandContacts.ExecuteReader()
        If drContacts.Read() Then
             LoadInfo(drContacts)
        Else
            ClearInfo()
        End If
        drContacts.Close()
        Call ck4Close(connContacts)
    End Function
    ''' <summary>
    ''' Columns are looked up by name through ck4HKey, so a missing column makes the reader throw
    ''' instead of leaving a field empty. Text columns go through ToString, which turns a database
    ''' null into an empty string.
    ''' </summary>
    Private Function LoadInfo(ByVal dr As System.Data.OleDb.OleDbDataReader) As Boolean
        Status = True
        ID = CInt(dr.Item(ck4HKey("aj_64")).ToString())
        cName = dr.Item(ck4HKey("aj_517")).ToString()
        Org = dr.Item(ck4HKey("aj_518")).ToString()
        Addr1 = dr.Item(ck4HKey("aj_519")).ToString()
        Addr2 = dr.Item(ck4HKey("aj_520")).ToString()
        City = dr.Item(ck4HKey("aj_521")).ToString()
        State = dr.Item(ck4HKey("aj_522")).ToString()
        Zip = dr.Item(ck4HKey("aj_523")).ToString()
        HomePhone = dr.Item(ck4HKey("aj_524")).ToString()
        WorkPhone = dr.Item(ck4HKey("aj_525")).ToString()
        CellPhone = dr.Item(ck4HKey("aj_526")).ToString()
        Pager1 = dr.Item(ck4HKey("aj_527")).ToString()
        Pager2 = dr.Item(ck4HKey("aj_528")).ToString()
        Pager3 = dr.Item(ck4HKey("aj_529")).ToString()
        PrefContact = dr.Item(ck4HKey("aj_530")).ToString()
        email1 = dr.Item(ck4HKey("aj_531")).ToString()
        email2 = dr.Item(ck4HKey("aj_532")).ToString()

    End Function
    ''' <summary>
    ''' Callers should test Status, not the fields, to learn that no row matched.
    ''' </summary>
    Private Function ClearInfo() As Boolean
        Status = False
        ID = 0
        cName = ck4HKey("aj_48")
        Org = ck4HKey("aj_48")
        Addr1 = ck4HKey("aj_48")
        Addr2 = ck4HKey("aj_48")
        City = ck4HKey("aj_48")
        State = ck4HKey("aj_48")
        Zip = ck4HKey("aj_48")
        HomePhone = ck4HKey("aj_48")
        WorkPhone = ck4HKey("aj_48")
        CellPhone = ck4HKey("aj_48")
        Pager1 = ck4HKey("aj_48")
        Pager2 = ck4HKey("aj_48")
        Pager3 = ck4HKey("aj_48")
        PrefContact = ck4HKey("aj_48")
        email1 = ck4HKey("aj_48")
        email2 = ck4HKey("aj_48")
    End Function
End Class
