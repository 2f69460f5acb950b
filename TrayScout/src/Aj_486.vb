''' <summary>
''' Holds one contact row. Status is True only when a matching row was found; otherwise every field
''' is reset by ClearInfo.
''' </summary>
Public Class Aj_486 'Contacts
    Private connContacts As New OleDb.OleDbConnection
    Private sqlCommandContacts As New OleDb.OleDbCommand
    Public Status As Boolean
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
    ''' The Integer constructor looks up by ID and the String constructor looks up by name. Neither
    ''' throws on no match; check Status instead.
    ''' </summary>
    Public Sub New(ByVal nID As Integer)
        Call GetContactByID(nID)
    End Sub

    Public Sub New(ByVal szID As String)
        Call GetContactByName(szID)
    End Sub

    Private Function GetContactByID(ByVal ID As Int32) As Boolean   'Get Contacts
        RegTools.OpenDB(connContacts)
        sqlCommandContacts.CommandText = aj_44.aj_227("aj_498") & ID
        sqlCommandContacts.Connection = connContacts
        Dim drContact As OleDb.OleDbDataReader = sqlCommandContacts.ExecuteReader
        ' Only the first returned row is used; any further matches are ignored.
        If drContact.Read Then
            LoadInfo(drContact)
        Else
            Call ClearInfo()
        End If
        ' The reader is closed before RegTools.CloseDB runs on the connection, since the connection
        ' cannot be released while a reader is still open on it.
        drContact.Close()
        RegTools.CloseDB(connContacts)
    End Function

    Private Function GetContactByName(ByVal szName As String) As Long   'Get Contacts
        RegTools.OpenDB(connContacts)
        ' The name is appended after passing through RegTools.QuoteText, unlike the ID lookup, which
        ' appends the number directly.
        sqlCommandContacts.CommandText = aj_44.aj_227("aj_500") & RegTools.QuoteText(szName)
        sqlCommandContacts.Connection = connContacts
        Dim drContact As OleDb.OleDbDataReader = sqlCommandContacts.ExecuteReader
        If drContact.Read Then
            LoadInfo(drContact)
        Else
            Call ClearInfo()
        End If
        drContact.Close()
        RegTools.CloseDB(connContacts)
    End Function

    Private Function LoadInfo(ByVal dr As OleDb.OleDbDataReader) As Boolean      'Load data from db
        Status = True
        ' CInt on this text raises an exception when the column is empty or not numeric, and the
        ' caller's constructor then fails.
        ID = CInt(dr.Item(aj_44.aj_227("aj_64")).ToString)
        cName = dr.Item(aj_44.aj_227("aj_501")).ToString
        Org = dr.Item(aj_44.aj_227("aj_502")).ToString
        Addr1 = dr.Item(aj_44.aj_227("aj_503")).ToString
        Addr2 = dr.Item(aj_44.aj_227("aj_504")).ToString
        City = dr.Item(aj_44.aj_227("aj_505")).ToString
        State = dr.Item(aj_44.aj_227("aj_506")).ToString
        Zip = dr.Item(aj_44.aj_227("aj_507")).ToString
        HomePhone = dr.Item(aj_44.aj_227("aj_508")).ToString
        WorkPhone = dr.Item(aj_44.aj_227("aj_509")).ToString
        CellPhone = dr.Item(aj_44.aj_227("aj_510")).ToString
        Pager1 = dr.Item(aj_44.aj_227("aj_511")).ToString
        Pager2 = dr.Item(aj_44.aj_227("aj_512")).ToString
        Pager3 = dr.Item(aj_44.aj_227("aj_513")).ToString
        PrefContact = dr.Item(aj_44.aj_227("aj_514")).ToString
        email1 = dr.Item(aj_44.aj_227("aj_515")).ToString
        email2 = dr.Item(aj_44.aj_227("aj_516")).ToString
    End Function

    ''' <summary>
    ''' Puts the same aj_48 value in every text field so callers never see leftovers from an earlier
    ''' lookup.
    ''' </summary>
    Private Function ClearInfo() As Boolean 'Clear all values
        Status = False
        ID = 0
        cName = aj_44.aj_227("aj_48")
        Org = aj_44.aj_227("aj_48")
        Addr1 = aj_44.aj_227("aj_48")
        Addr2 = aj_44.aj_227("aj_48")
        City = aj_44.aj_227("aj_48")
        State = aj_44.aj_227("aj_48")
        Zip = aj_44.aj_227("aj_48")
        HomePhone = aj_44.aj_227("aj_48")
        WorkPhone = aj_44.aj_227("aj_48")
        CellPhone = aj_44.aj_227("aj_48")
        Pager1 = aj_44.aj_227("aj_48")
        Pager2 = aj_44.aj_227("aj_48")
        Pager3 = aj_44.aj_227("aj_48")
        PrefContact = aj_44.aj_227("aj_48")
        email1 = aj_44.aj_227("aj_48")
        email2 = aj_44.aj_227("aj_48")
    End Function

End Class
