#Const cDebug = 0
Option Strict
Option Explicit On
Imports System.Data.OleDb
Imports System.Windows.Forms

''' <summary>
''' Aj_61 fills the public fields from one profile row and Aj_73 returns an ID by name; each runs
''' its query between RegTools.Aj_330 and RegTools.Aj_358 on the shared conn.
''' </summary>
Public Class Aj_50

    ' database stuff
    Private conn As New OleDbConnection
    Private sqlcommand As New OleDbCommand

    ' user info
    Private ID As Long
    ''' <summary>
    ''' Aj_61 sets this True only when it found a row for the requested ID.
    ''' </summary>
    Public Status As Boolean
    Public Name As String
    Public Addr As String
    Public Port As Short
    Public Login As String
    Public Password As String
    Public Script As String


    ' get User info
    '
    Public Function Aj_61(ByVal ID As Long) As Long
        ' setup the database
        RegTools.Aj_330(conn)

        ' frame the query
        sqlcommand.CommandText = aj_44.aj_227("aj_63") & CStr(ID)
        ' The ID is appended as decimal text to the aj_63 fragment, so ID 42 sends that fragment
        ' followed by 42.
        sqlcommand.Connection = conn
        Dim DBProfRdr As OleDbDataReader
        DBProfRdr = sqlcommand.ExecuteReader
        Try


        'SQL Local DB
        If DBProfRdr.Read Then
            Me.Status = True
            Me.ID = CInt((DBProfRdr.Item(aj_44.aj_227("aj_64")).ToString))
            Me.Name = DBProfRdr.Item(aj_44.aj_227("aj_65")).ToString
            Me.Addr = DBProfRdr.Item(aj_44.aj_227("aj_67")).ToString
            Me.Login = DBProfRdr.Item(aj_44.aj_227("aj_68")).ToString
            Me.Password = DBProfRdr.Item(aj_44.aj_227("aj_69")).ToString.Trim
            ' CShort throws if the column is DBNull or outside -32768 to 32767.
            Me.Port = CShort(DBProfRdr.Item(aj_44.aj_227("aj_70")))
            Me.Script = DBProfRdr.Item(aj_44.aj_227("aj_71")).ToString
        Else
            ' With no row every field is reset, so nothing from an earlier lookup survives.
            Me.Status = False
            Me.ID = 0
            Me.Name = aj_44.aj_227("aj_48")
            Me.Addr = aj_44.aj_227("aj_48")
            Me.Login = aj_44.aj_227("aj_48")
            Me.Password = aj_44.aj_227("aj_48")
            Me.Port = 0
            Me.Script = aj_44.aj_227("aj_48")
        End If
        Finally
            DBProfRdr.Close()

            ' clean up
            RegTools.Aj_358(conn)
        End Try
        Return Me.ID
    End Function

    ' get User id by name
    '
    Public Function Aj_73(ByVal rName As String) As Long
        ' setup the database
        RegTools.Aj_330(conn)

        ' frame the query
        sqlcommand.CommandText = aj_44.aj_227("aj_74") & RegTools.Aj_360(rName)
        sqlcommand.Connection = conn

        ' get user id
        '
        Dim rID As Long
        ' ExecuteScalar gives Nothing when no row matches and CLng turns that into 0, so an
        ' unknown name returns 0; a DBNull value would make CLng throw.
        rID = CLng(sqlcommand.ExecuteScalar)

        ' clean up
        RegTools.Aj_358(conn)
        Return rID
    End Function
End Class
