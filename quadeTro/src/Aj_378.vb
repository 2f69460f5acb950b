' Reads, looks up, saves and deletes one kind of database record through OleDb, and lists record
' names into a caller's collection. Every SQL statement is built by joining text fragments
' returned by aj_44.aj_227 with values from the public fields or the arguments. Each method opens
' the shared connection with RegTools.OpenDB, points the shared command at it, runs one statement
' and closes the connection again with RegTools.CloseDB. Aj_309 fills the public fields from one
' row, and Aj_327 writes those same fields back, so callers set or load the fields before saving.
Imports System.Data.OleDb

Public Class Aj_378
    Implements IRecordManager
    '------------------------------------------------------------------------------
    '	Purpose: Class to define the access to queues
    '------------------------------------------------------------------------------

    Dim conn As New OleDbConnection
    ''' <summary>
    ''' A single command object is reused by every method, so its CommandText is replaced before
    ''' each execution.
    ''' </summary>
    Dim sqlcommand As New OleDbCommand
    Dim tNode As TreeNode
    Dim ID As Int64

    ''' <summary>
    ''' Aj_309 sets this to True when a row was found, and Aj_327 sets it to True when its statement
    ''' ran without an exception. The methods report their outcome here, not through their Boolean
    ''' results.
    ''' </summary>
    Public Status As Boolean
    Public Name As String
    Public Addr As String
    Public Port As Int16
    Public Login As String
    Public Password As String
    Public Script As String

    '------------------------------------------------------------------------------
    'Aj_309
    '  Desc: Retreiving the record corresponding to provided ID
    '------------------------------------------------------------------------------
    Public Function Aj_309(ByVal ID As Integer) As Boolean Implements IRecordManager.Open
        Dim strSQLtxt As String
        Dim reader As OleDbDataReader

        RegTools.OpenDB(conn)

        ' The ID is appended as bare digits to the query fragment, so the statement filters on a
        ' numeric value. For example, ID 7 adds the text "7".
        strSQLtxt = aj_44.aj_227("aj_385") & ID.ToString

        sqlcommand.CommandText = strSQLtxt
        sqlcommand.Connection = conn
        reader = sqlcommand.ExecuteReader()

        If reader.Read() Then
            Me.Status = True

            ' This assigns the ID argument, which shadows the class field of the same name.
            ID = CInt(reader(aj_44.aj_227("aj_308")).ToString())
            Name = reader(aj_44.aj_227("aj_386")).ToString()
            Addr = reader(aj_44.aj_227("aj_387")).ToString()
            Login = reader(aj_44.aj_227("aj_388")).ToString()
            ' Only the password is trimmed, which drops any padding the column returns around the
            ' stored value.
            Password = reader(aj_44.aj_227("aj_389")).ToString().Trim()
            ' CShort throws if the value is DBNull or lies outside -32768 to 32767.
            Port = CShort(reader(aj_44.aj_227("aj_390")))
            Script = reader(aj_44.aj_227("aj_391")).ToString()
        Else
            ' When no row matches, every text field gets the same aj_46 text and Port becomes 0.
            ' Values from an earlier load therefore do not linger.
            Status = False

            ID = 0
            Name = aj_44.aj_227("aj_46")
            Addr = aj_44.aj_227("aj_46")
            Login = aj_44.aj_227("aj_46")
            Password = aj_44.aj_227("aj_46")
            Port = 0
            Script = aj_44.aj_227("aj_46")
        End If
        ' The reader is closed before the connection, because an open reader keeps the connection
        ' busy.
        reader.Close()
        RegTools.CloseDB(conn)

    End Function


    '------------------------------------------------------------------------------
    'Aj_325
    '  Desc: Retreiving the ID for a given name
    '------------------------------------------------------------------------------
    Public Function Aj_325(ByVal rName As String) As Integer Implements IRecordManager.FindID
        Dim strSQLtxt As String

        RegTools.OpenDB(conn)

        ' QuoteText wraps the name before it is appended, so the name is compared as a text
        ' literal.
        strSQLtxt = aj_44.aj_227("aj_392") & RegTools.QuoteText(rName)

        sqlcommand.CommandText = strSQLtxt
        sqlcommand.Connection = conn
        ' If no row matches, ExecuteScalar returns Nothing, and CInt(Nothing) gives 0. A DBNull
        ' value would make CInt throw instead.
        Aj_325 = CInt(sqlcommand.ExecuteScalar())

        RegTools.CloseDB(conn)

    End Function

    '------------------------------------------------------------------------------
    'Aj_327
    '  Desc: Creating new Queue or Updating existing over provided ID
    '------------------------------------------------------------------------------
    Public Function Aj_327(ByVal ID As Integer) As Boolean Implements IRecordManager.Save
        Dim intRes As Int64
        Dim strSqlTxt As String
        Try
            RegTools.OpenDB(conn)
            sqlcommand.Connection = conn

            ' A positive ID updates that row. Zero or a negative value inserts a new row, so ID 5
            ' updates row 5 and ID 0 adds a record.
            If ID > 0 Then
                strSqlTxt = aj_44.aj_227("aj_393")
                ' Each text value is passed through QuoteText. The aj_335 fragment separates one
                ' column assignment from the next.
                strSqlTxt = strSqlTxt & aj_44.aj_227("aj_394") & RegTools.QuoteText(Name) & aj_44.aj_227("aj_335")
                strSqlTxt = strSqlTxt & aj_44.aj_227("aj_395") & RegTools.QuoteText(Addr) & aj_44.aj_227("aj_335")
                ' Port is appended unquoted because it is numeric.
                strSqlTxt = strSqlTxt & aj_44.aj_227("aj_396") & CStr(Port) & aj_44.aj_227("aj_335")
                strSqlTxt = strSqlTxt & aj_44.aj_227("aj_397") & RegTools.QuoteText(Login) & aj_44.aj_227("aj_335")
                strSqlTxt = strSqlTxt & aj_44.aj_227("aj_398") & RegTools.QuoteText(Password) & aj_44.aj_227("aj_335")
                strSqlTxt = strSqlTxt & aj_44.aj_227("aj_399") & RegTools.QuoteText(Script)
                ' The aj_351 fragment, followed by the ID, restricts the update to one row. Aj_360
                ' uses the same fragment.
                strSqlTxt = strSqlTxt & aj_44.aj_227("aj_351") & CStr(ID)

                sqlcommand.CommandText = strSqlTxt
                intRes = sqlcommand.ExecuteNonQuery()

            Else
                strSqlTxt = aj_44.aj_227("aj_400")
                strSqlTxt = strSqlTxt & aj_44.aj_227("aj_401")
                ' The values must appear in the same column order as the fragments before them:
                ' name, address, port, login, password, script.
                strSqlTxt = strSqlTxt & aj_44.aj_227("aj_356") & RegTools.QuoteText(Name) & aj_44.aj_227("aj_128") & RegTools.QuoteText(Addr) & aj_44.aj_227("aj_128") & CStr(Port) & aj_44.aj_227("aj_128") & RegTools.QuoteText(Login) & aj_44.aj_227("aj_128") & RegTools.QuoteText(Password) & aj_44.aj_227("aj_128") & RegTools.QuoteText(Script) & aj_44.aj_227("aj_357")

                sqlcommand.CommandText = strSqlTxt
                intRes = sqlcommand.ExecuteNonQuery()
            End If
            Status = True

        Catch ex As Exception
            ' A failure is reported through Aj_1921.Aj_1953 as an error message, and Status
            ' becomes False. The Finally block still closes the connection.
            Aj_1921.Aj_1953(aj_44.aj_227("aj_402") & ex.Message, RegTools.PutMsgTypes.gblError, 0)
            Status = False

        Finally
            RegTools.CloseDB(conn)

        End Try
    End Function


    '------------------------------------------------------------------------------
    'Aj_360
    '  Desc: Deleting Queue record from database
    '------------------------------------------------------------------------------
    Public Function Aj_360(ByVal ID As Integer) As Boolean Implements IRecordManager.Delete
        Dim intRes As Int64
        Dim strSqlText As String

        RegTools.OpenDB(conn)
        sqlcommand.Connection = conn

        ' A zero or negative ID runs no statement, but the connection is still opened and closed.
        If ID > 0 Then
            strSqlText = aj_44.aj_227("aj_403")
            strSqlText = strSqlText & aj_44.aj_227("aj_351") & CStr(ID)

            sqlcommand.CommandText = strSqlText
            intRes = sqlcommand.ExecuteNonQuery()
        End If
        RegTools.CloseDB(conn)
    End Function

    '------------------------------------------------------------------------------
    'Aj_367
    '  Desc: Populationg comboBox object with Queue names
    '------------------------------------------------------------------------------
    Public Function Aj_367(ByVal obj As Object) As Boolean Implements IRecordManager.Update
        Dim reader As OleDbDataReader

        Try
            RegTools.OpenDB(conn)
            sqlcommand.CommandText = aj_44.aj_227("aj_404")
            sqlcommand.Connection = conn
            reader = sqlcommand.ExecuteReader()

            While reader.Read()
                ' The obj argument is late-bound, so any object with an add method that accepts a
                ' string works. It receives one name per row, in the order the query returns them.
                obj.add(reader(aj_44.aj_227("aj_386")).ToString())
            End While
            reader.Close()
        Catch ex As Exception
        Finally
            RegTools.CloseDB(conn)
        End Try
    End Function

    '------------------------------------------------------------------------------
    'Aj_372
    '  Desc: Populationg listView object with Queue names
    '------------------------------------------------------------------------------
    Public Function Aj_372(ByVal lv As ListView) As Boolean Implements IRecordManager.FillList

    End Function


End Class
