Option Strict Off
Option Explicit On 

Imports System.IO.Ports
Imports Microsoft.Win32
Imports Microsoft.VisualBasic

''' <summary>
''' Each method rebuilds szSQL from decrypted fragments, runs it with ExecuteNonQuery and does its
''' work between RegTools.Aj_330 and RegTools.Aj_358 on the shared conn.
''' </summary>
Public Class Aj_80
    ' DB variables
    '----------------------------------

    Private conn As New OleDb.OleDbConnection
    Private sqlCommand As New OleDb.OleDbCommand
    Private szSQL As String

    '---------------------------------------
    Public Sub stStart()
        '---------------------------------------------------------
        ' Insert SOLP
        ' set up the parameters directly
        '---------------------------------------------------------
        RegTools.Aj_330(conn)
        Try

        ' Every statement starts with the aj_83 fragment; stStart then adds an aj_84 to aj_86 part
        ' holding the current time, before the status, time and aj_91 ending that all three
        ' methods share.
        szSQL = aj_44.aj_227("aj_83")

        '---------------------------------------------
        szSQL = szSQL & aj_44.aj_227("aj_84") & Now & aj_44.aj_227("aj_85")
        szSQL = szSQL & aj_44.aj_227("aj_86")

        ' Status R goes through RegTools.Aj_360 before it is joined in; stStop uses N, and stUpdate
        ' uses the Char it is given.
        szSQL = szSQL & aj_44.aj_227("aj_87") & RegTools.Aj_360("R") & aj_44.aj_227("aj_88")
        ' Now is read again here, so this time can differ from the one above, and each time
        ' becomes text in the current culture's date format.
        szSQL = szSQL & aj_44.aj_227("aj_89") & Now & aj_44.aj_227("aj_90")
        ' All three methods end with aj_91 followed by 1, so they all target the same value 1.
        szSQL = szSQL & aj_44.aj_227("aj_91") & 1

        '---------------------------------------
        sqlCommand.CommandText = szSQL
        sqlCommand.Connection = conn
        sqlCommand.ExecuteNonQuery()

        Finally
            RegTools.Aj_358(conn)
        End Try
    End Sub

    ''' <summary>
    ''' Writes only the status, time and aj_91 ending, leaving out the opening part that stStart and
    ''' stStop add.
    ''' </summary>
    Public Sub stUpdate(ByVal stat As Char)
        '---------------------------------------------------------
        ' Update SOLP
        ' set up the parameters directly
        '---------------------------------------------------------
        RegTools.Aj_330(conn)
        Try

        szSQL = aj_44.aj_227("aj_83")

        '----------------------------------------------------------------------------------------
        szSQL = szSQL & aj_44.aj_227("aj_87") & RegTools.Aj_360(stat) & aj_44.aj_227("aj_88")
        szSQL = szSQL & aj_44.aj_227("aj_89") & Now() & aj_44.aj_227("aj_90")
        szSQL = szSQL & aj_44.aj_227("aj_91") & 1

        '---------------------------------------
        sqlCommand.CommandText = szSQL
        sqlCommand.Connection = conn
        sqlCommand.ExecuteNonQuery()

        Finally
            RegTools.Aj_358(conn)
        End Try
    End Sub
    '---------------------------------------
    Public Sub stStop()
        '---------------------------------------------------------
        ' Insert SOLP
        ' set up the parameters directly
        '---------------------------------------------------------
        RegTools.Aj_330(conn)
        Try

        szSQL = aj_44.aj_227("aj_83")

        '----------------------------------------------------------------------------------------
        szSQL = szSQL & aj_44.aj_227("aj_93") & Now & aj_44.aj_227("aj_85")
        ' stStop swaps in aj_93 and aj_94 where stStart uses aj_84 and aj_86, with the time placed
        ' between aj_93 and aj_85.
        szSQL = szSQL & aj_44.aj_227("aj_94")

        '----------------------------------------------------------------------------------------
        szSQL = szSQL & aj_44.aj_227("aj_87") & RegTools.Aj_360("N") & aj_44.aj_227("aj_88")
        szSQL = szSQL & aj_44.aj_227("aj_89") & Now() & aj_44.aj_227("aj_90")
        szSQL = szSQL & aj_44.aj_227("aj_91") & 1

        '---------------------------------------
        sqlCommand.CommandText = szSQL
        sqlCommand.Connection = conn
        sqlCommand.ExecuteNonQuery()

        Finally
            RegTools.Aj_358(conn)
        End Try
    End Sub
End Class
