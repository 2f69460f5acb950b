' Stand-in for JRO (Jet and Replication Objects): CompactDatabase compacts the SQLite file into the destination file.
Imports System.Data.OleDb

Namespace Global.JRO

    Public Class JetEngine
        ' Like Jet's, it fails where the destination file already exists.
        Public Sub CompactDatabase(ByVal SourceConnection As String, ByVal Destconnection As String)
            Dim cn As New OleDbConnection With {.ConnectionString = SourceConnection}
            Dim cmd As New OleDbCommand With {.Connection = cn, .CommandText = "VACUUM INTO ?"}
            cmd.Parameters.AddWithValue("", OleDbConnection.DataSource(Destconnection))
            cn.Open()
            Try
                cmd.ExecuteNonQuery()
            Finally
                cn.Close()
            End Try
        End Sub
    End Class

    Public Class JetEngineClass
        Inherits JetEngine
    End Class

End Namespace
