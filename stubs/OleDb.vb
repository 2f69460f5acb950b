' Stand-in for System.Data.OleDb with Jet's provider: it hands the work to a SQLite file through Mono.Data.Sqlite.
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Public Class OleDbConnection
        Public ConnectionString As String
        Friend Db As New SqliteConnection

        Public Sub Open()
            Db.ConnectionString = "Data Source=" & DataSource(ConnectionString) & ";FailIfMissing=True"
            Try
                Db.Open()
            Catch ex As SqliteException
                Throw New OleDbException(ex)
            End Try
        End Sub

        Public Sub Close()
            Db.Close()
        End Sub

        Public ReadOnly Property State() As ConnectionState
            Get
                Return Db.State
            End Get
        End Property

        Public Function BeginTransaction() As OleDbTransaction
            Return New OleDbTransaction(Db.BeginTransaction())
        End Function

        ' The file named by "Data Source=", or, where the text has no such key (parts of it read
        ' from the empty string table), the longest leading part of it that names a file.
        Friend Shared Function DataSource(ByVal s As String) As String
            s = Replace(s, "\", "/")
            Dim m As Match = Regex.Match(s, "Data Source\s*=\s*([^;]*)", RegexOptions.IgnoreCase)
            If m.Success Then Return m.Groups(1).Value.Trim
            For n As Integer = Len(s) To 1 Step -1
                If IO.File.Exists(Left(s, n)) Then Return Left(s, n)
            Next
            Return s
        End Function
    End Class

    Public Class OleDbCommand
        Public CommandText As String
        Public Connection As OleDbConnection
        Public Transaction As OleDbTransaction
        Public ReadOnly Parameters As New OleDbParameterCollection

        Public Function ExecuteNonQuery() As Integer
            Return Run("ExecuteNonQuery", Function(c) c.ExecuteNonQuery())
        End Function

        Public Function ExecuteScalar() As Object
            Return Run("ExecuteScalar", Function(c) c.ExecuteScalar())
        End Function

        Public Function ExecuteReader(Optional ByVal behavior As CommandBehavior = CommandBehavior.Default) As OleDbDataReader
            Return Run("ExecuteReader", Function(c) New OleDbDataReader(c, c.ExecuteReader(behavior)))
        End Function

        ' Jet's SQL where SQLite's differs (@@Identity, TOP n); parameters bind by position, as in OLE DB.
        Private Function Run(ByVal method As String, ByVal f As Func(Of SqliteCommand, Object)) As Object
            If CommandText = "" Then Throw New InvalidOperationException(method & ": CommandText property has not been initialized")
            Dim c As SqliteCommand = Connection.Db.CreateCommand()
            Dim r As Object = Nothing
            c.CommandText = Regex.Replace(Regex.Replace(CommandText, "@@identity", "last_insert_rowid()", RegexOptions.IgnoreCase), _
                "^(\s*select\s+)top\s+(\d+)\s+(.*)$", "$1$3 LIMIT $2", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            For Each p As OleDbParameter In Parameters
                c.Parameters.Add(New SqliteParameter With {.Value = p.Value})
            Next
            Try
                r = f(c)
                Return r
            Catch ex As SqliteException
                Throw New OleDbException(ex)
            Finally
                If Not TypeOf r Is OleDbDataReader Then c.Dispose()
            End Try
        End Function
    End Class

    Public Class OleDbDataReader
        Private c As SqliteCommand
        Private r As SqliteDataReader

        Friend Sub New(ByVal cmd As SqliteCommand, ByVal rdr As SqliteDataReader)
            c = cmd : r = rdr
        End Sub

        Public Function Read() As Boolean
            Return r.Read()
        End Function

        Public Sub Close()
            r.Close() : c.Dispose()
        End Sub

        Public ReadOnly Property IsClosed() As Boolean
            Get
                Return r.IsClosed
            End Get
        End Property

        Public ReadOnly Property FieldCount() As Integer
            Get
                Return r.FieldCount
            End Get
        End Property

        Public Function GetName(ByVal i As Integer) As String
            Return r.GetName(i)
        End Function

        Default Public ReadOnly Property Item(ByVal name As String) As Object
            Get
                Return Item(r.GetOrdinal(name))
            End Get
        End Property

        ' Dates are kept as text (ISO from parameters, or as the given SQL writes them); a DATETIME
        ' column reads back as a Date, as from Jet.
        Default Public ReadOnly Property Item(ByVal i As Integer) As Object
            Get
                If r.IsDBNull(i) OrElse r.GetDataTypeName(i) <> "DATETIME" Then Return r.GetValue(i)
                Return Date.Parse(r.GetString(i))
            End Get
        End Property

        ' Jet's schema table holds the OLE DB type number at column 6 (ProviderType); unbounded
        ' SQLite text is Jet's memo.
        Public Function GetSchemaTable() As DataTable
            Dim t As DataTable = r.GetSchemaTable()
            t.Columns("ProviderType").SetOrdinal(6)
            For Each row As DataRow In t.Rows
                Select Case Type.GetTypeCode(row("DataType"))
                    Case TypeCode.Boolean : row(6) = OleDbType.Boolean
                    Case TypeCode.Int16 : row(6) = OleDbType.SmallInt
                    Case TypeCode.Int32, TypeCode.Int64 : row(6) = OleDbType.Integer
                    Case TypeCode.Single : row(6) = OleDbType.Single
                    Case TypeCode.Double : row(6) = OleDbType.Double
                    Case TypeCode.DateTime : row(6) = OleDbType.Date
                    Case TypeCode.String : row(6) = If(row(2) = Integer.MaxValue, OleDbType.LongVarWChar, OleDbType.VarWChar)
                    Case Else : row(6) = OleDbType.LongVarBinary
                End Select
            Next
            Return t
        End Function
    End Class

    Public Class OleDbParameter
        Public Value As Object

        Public Sub New(ByVal name As String, ByVal value As Object)
            Me.Value = value
        End Sub
    End Class

    Public Class OleDbParameterCollection
        Inherits Collections.Generic.List(Of OleDbParameter)

        Public Shadows Function Add(ByVal p As OleDbParameter) As OleDbParameter
            MyBase.Add(p)
            Return p
        End Function

        Public Shadows Function Add(ByVal name As String, ByVal type As OleDbType) As OleDbParameter
            Return Add(New OleDbParameter(name, Nothing))
        End Function

        Public Function AddWithValue(ByVal name As String, ByVal value As Object) As OleDbParameter
            Return Add(New OleDbParameter(name, value))
        End Function
    End Class

    Public Class OleDbTransaction
        Private t As SqliteTransaction

        Friend Sub New(ByVal tx As SqliteTransaction)
            t = tx
        End Sub

        Public Sub Commit()
            t.Commit()
        End Sub

        Public Sub Rollback()
            t.Rollback()
        End Sub
    End Class

    ' The provider's error: SQLite's message, and its result code as the SQL state.
    Public Class OleDbException
        Inherits Exception
        Public ReadOnly Errors As New Collections.Generic.List(Of OleDbError)

        Friend Sub New(ByVal ex As SqliteException)
            MyBase.New(ex.Message, ex)
            Errors.Add(New OleDbError With {.Message = ex.Message, .SQLState = CInt(ex.ErrorCode).ToString})
        End Sub
    End Class

    Public Class OleDbError
        Public Message As String
        Public SQLState As String
    End Class

End Namespace
