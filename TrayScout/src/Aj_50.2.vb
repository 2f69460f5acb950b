Imports System.Data.OleDb
Imports Microsoft.Win32

Public Class Aj_50
  Private conn As OleDbConnection = New OleDbConnection()
  Private sqlcommand As OleDbCommand = New OleDbCommand()
  Private ID As Long

  Public Status As Boolean
  Public Name As String
  Public Addr As String
  Public Port As Short
  Public Login As String
  Public Password As String
  Public Script As String

  ''' <summary>
  ''' Loads the record with this ID into the public fields. When no row matches, Status is False and
  ''' the other fields are reset.
  ''' </summary>
  Public Function Aj_61(ByVal ID As Long) As Long
    Call RegTools.OpenDB(conn)

    ' ID is a Long, so only digits and a sign reach the SQL text.
    sqlcommand.CommandText = aj_44.aj_227("aj_63") & ID
    sqlcommand.Connection = conn
    Dim rowcount As Long

    Dim sqlreader As OleDbDataReader = sqlcommand.ExecuteReader
    Try

    If sqlreader.Read() Then
      Status = True
      Me.ID = CType(sqlreader(aj_44.aj_227("aj_64")).ToString(), Integer)
      Name = sqlreader(aj_44.aj_227("aj_65")).ToString()
      Addr = sqlreader(aj_44.aj_227("aj_67")).ToString()
      Login = sqlreader(aj_44.aj_227("aj_68")).ToString()
      Password = sqlreader(aj_44.aj_227("aj_69")).ToString.Trim()
      ' Throws if the column is null or outside the Short range.
      Port = CType(sqlreader(aj_44.aj_227("aj_70")), Short)
      Script = sqlreader(aj_44.aj_227("aj_71")).ToString()
    Else
      Status = False
      Me.ID = CType(0, Long)
      Name = aj_44.aj_227("aj_48")
      Addr = aj_44.aj_227("aj_48")
      Login = aj_44.aj_227("aj_48")
      Password = aj_44.aj_227("aj_48")
      Port = CType(0, Short)
      Script = aj_44.aj_227("aj_48")
    End If

    Finally
    sqlreader.Close()
    Call RegTools.CloseDB(conn)
    End Try
    Return Me.ID
  End Function

  Public Function Aj_73(ByVal rName As String) As Long
    Call RegTools.OpenDB(conn)

    sqlcommand.CommandText = aj_44.aj_227("aj_74") & "?"
    sqlcommand.Connection = conn
    sqlcommand.Parameters.Clear()
    sqlcommand.Parameters.AddWithValue("?", If(rName, String.Empty))

    ' When no row is found the result is Nothing, which converts to 0.
    Dim computer As Long = CType(sqlcommand.ExecuteScalar, Long)
    sqlcommand.Parameters.Clear()

    Call RegTools.CloseDB(conn)
    Return computer
  End Function

End Class
