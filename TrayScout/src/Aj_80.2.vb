Imports Microsoft.Win32
Public Class Aj_80
  Private conn As OleDb.OleDbConnection = New OleDb.OleDbConnection()
  Private sqlCommand As OleDb.OleDbCommand = New OleDb.OleDbCommand()
  Private szSQL As String

  Public Sub stStart()
    Call RegTools.OpenDB(conn)
    Try

    szSQL = aj_44.aj_227("aj_83")
    ' Now is turned into text with the current culture's date format, so the stored text follows
    ' the machine's settings.
    szSQL &= aj_44.aj_227("aj_84") & CType(Now, Date) & aj_44.aj_227("aj_85")
    szSQL &= aj_44.aj_227("aj_86")
    szSQL &= aj_44.aj_227("aj_87") & RegTools.QuoteText("R") & aj_44.aj_227("aj_88")
    szSQL &= aj_44.aj_227("aj_89") & CType(Now, Date) & aj_44.aj_227("aj_90")
    ' All three methods end with the same aj_91 clause and the value 1.
    szSQL &= aj_44.aj_227("aj_91") & CType(1, Integer)

    sqlCommand.CommandText = szSQL
    sqlCommand.Connection = conn
    sqlCommand.ExecuteNonQuery()

    Finally
    Call RegTools.CloseDB(conn)
    End Try
  End Sub

  ''' <summary>
  ''' The status goes in as a one-character parameter, which is cleared afterwards so stStart and
  ''' stStop, sharing this command, send none.
  ''' </summary>
  Public Sub stUpdate(ByVal stat As Char)
    Call RegTools.OpenDB(conn)
    Try

    szSQL = aj_44.aj_227("aj_83")
    szSQL &= aj_44.aj_227("aj_87") & "?" & aj_44.aj_227("aj_88")
    szSQL &= aj_44.aj_227("aj_89") & CType(Now, Date) & aj_44.aj_227("aj_90")
    szSQL &= aj_44.aj_227("aj_91") & CType(1, Integer)

    sqlCommand.CommandText = szSQL
    sqlCommand.Connection = conn
    sqlCommand.Parameters.Clear()
    sqlCommand.Parameters.AddWithValue("?", CType(stat, String))
    sqlCommand.ExecuteNonQuery()
    sqlCommand.Parameters.Clear()

    Finally
    Call RegTools.CloseDB(conn)
    End Try
  End Sub

  Public Sub stStop()
    Call RegTools.OpenDB(conn)
    Try

    szSQL = aj_44.aj_227("aj_83")
    szSQL &= aj_44.aj_227("aj_93") & CType(Now, Date) & aj_44.aj_227("aj_85")
    szSQL &= aj_44.aj_227("aj_94")
    szSQL &= aj_44.aj_227("aj_87") & RegTools.QuoteText("N") & aj_44.aj_227("aj_88")
    szSQL &= aj_44.aj_227("aj_89") & CType(Now, Date) & aj_44.aj_227("aj_90")
    szSQL &= aj_44.aj_227("aj_91") & CType(1, Integer)

    sqlCommand.CommandText = szSQL
    sqlCommand.Connection = conn
    sqlCommand.ExecuteNonQuery()

    Finally
    Call RegTools.CloseDB(conn)
    End Try
  End Sub

End Class
