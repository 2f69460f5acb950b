''' <summary>
''' Library lookup class. Only Delete does any work; the other interface methods have empty bodies
''' and return their type's default, False or 0.
''' </summary>
Public Class Aj_373
    Implements IRecordManager
    'Class for Library.  Currently supports MRU function

    'Private member variables for use by this class
    Private conn As New OleDb.OleDbConnection
    Private sqlcommand As New OleDb.OleDbCommand

    Private ID As Int64
    Public Status As Boolean

    Public Function GetById(ByVal ID As Int32) As Boolean Implements IRecordManager.Open
        'Interface method for use when clicking tree or opening from MRU list
        'Required method because all lookup classes use same method

    End Function

    Public Function GetByName(ByVal rName As String) As Int32 Implements IRecordManager.FindID
        'Interface method for use when adding a new node through the lookup tree

    End Function

    Public Function Save(ByVal ID As Int32) As Boolean Implements IRecordManager.Save
        'Interface method for use when closing a node text box and after double-click edit

    End Function

    ''' <summary>
    ''' For ID above 0, runs aj_376 and aj_377 in one transaction, so both take effect or neither
    ''' does. An error rolls back and is shown, and Finally closes the connection either way.
    ''' </summary>
    Public Function Delete(ByVal ID As Int32) As Boolean Implements IRecordManager.Delete
        'Interface method for use when deleting from the lookup tree.
        Call RegTools.OpenDB(conn)
        sqlcommand.Connection = conn


        If ID > 0 Then
            Dim sSql As String

            'Create the Delete statement and execute
            Dim tx As OleDb.OleDbTransaction = conn.BeginTransaction
            ' The command must be enlisted in the open transaction before it runs.
            sqlcommand.Transaction = tx

            Try
                sSql = Aj_44.aj_227("aj_376") & ID
                sqlcommand.CommandText = sSql
                sqlcommand.ExecuteNonQuery()

                sSql = Aj_44.aj_227("aj_377") & ID
                sqlcommand.CommandText = sSql
                sqlcommand.ExecuteNonQuery()

                tx.Commit()
            Catch ex As Exception
                tx.Rollback()
                Call Aj_1921.Aj_1953(Aj_44.aj_227("aj_365") & ex.Message, RegTools.PutMsgTypes.gblError, 0)

            Finally
                Call RegTools.CloseDB(conn)
            End Try


        Else
            Call RegTools.CloseDB(conn)
        End If
    End Function

    Public Function PopChildren(ByVal obj As Object) As Boolean Implements IRecordManager.Update
        'Interface method for use when expanding a selected table or tree projItem

    End Function

    Public Function GetMRUs(ByVal lv As System.Windows.Forms.ListView) As Boolean Implements IRecordManager.FillList
        'Interface method for use when expanding the MRU in a tree or table

    End Function

    Public Sub New()
        'nothing needed
    End Sub
End Class
