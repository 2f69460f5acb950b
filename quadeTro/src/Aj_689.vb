Option Strict Off
Option Explicit On
Public Class Aj_689
    Implements IRecordManager

    Dim conn As New OleDb.OleDbConnection
    Dim sqlcommand As New OleDb.OleDbCommand

    Dim tNode As TreeNode
    Dim ID As Integer

#Region "INTERFACE TO FORM"
    Public Status As Boolean
    Public Server As String
    Public Contact As String
    Public Location As String
    Public Policy As String
#End Region

#Region "FORM FUNCTIONS"
#Region "DATABASE ENTRIES"
    Public Function Aj_309(ByVal ID As Integer) As Boolean Implements IRecordManager.Open
        ' getRecord
        ' Abstract: 	Populates properites from the database for the 
        '			desired scout
        ' Parameters: 
        '		ID - Required - Integer
        ' Return Value:	True - Completed, False - Not completed
        ' Preconditions: 	ID exists
        ' Postconditions: 	All properites are filled
        '-----------------------------------------------------------------
        Dim dr As OleDb.OleDbDataReader


        ' initialize the conn connect to the database

        RegTools.OpenDB(conn)

        ' Create the sql statement.
        sqlcommand.CommandText = Aj_44.aj_227("aj_692") & CStr(ID)

        sqlcommand.Connection = conn

        dr = sqlcommand.ExecuteReader

        Try
            If dr.Read Then
                ' Place records from dr into Aj_689 class
                Status = True
                ID = dr.Item(Aj_44.aj_227("aj_308")).ToString
                Server = dr.Item(Aj_44.aj_227("aj_514")).ToString
                Contact = dr.Item(Aj_44.aj_227("aj_693")).ToString
                Location = dr.Item(Aj_44.aj_227("aj_602")).ToString
                Policy = dr.Item(Aj_44.aj_227("aj_694")).ToString

                Return True
            Else
                ' No record found.
                Status = False
                ID = 0
                Server = Aj_44.aj_227("aj_46")
                Contact = Aj_44.aj_227("aj_46")
                Policy = Aj_44.aj_227("aj_46")
                Location = Aj_44.aj_227("aj_46")

                Return False
            End If

        Catch ex As Exception
            RegTools.WriteLog(Aj_44.aj_227("aj_695") & CStr(ID) & Aj_44.aj_227("aj_696") & ex.Message, Aj_44.aj_227("aj_697"))
        Finally
            dr.Close()
            RegTools.CloseDB(conn)

        End Try


    End Function
    Public Function Aj_325(ByVal rName As String) As Integer Implements IRecordManager.FindID
        RegTools.OpenDB(conn)

        sqlcommand.CommandText = Aj_44.aj_227("aj_698") & RegTools.QuoteText(rName)

        sqlcommand.Connection = conn
        Aj_325 = sqlcommand.ExecuteScalar

        RegTools.CloseDB(conn)
    End Function


    Public Function Aj_327(ByVal ID As Integer) As Boolean Implements IRecordManager.Save
        ' putRecord 
        ' Abstract: 	Chooses to put a new record or update an existing one.
        ' Parameters: 
        '		ID - Optional - Integer
        ' Return Value:	False, Status holds the result
        ' Preconditions: 	ID exists, if not, a new record is allocated
        ' Postconditions: 	The record is saved or updated.
        '-----------------------------------------------------------------
        Dim x As Integer
        Dim sl As String

        Try
            RegTools.OpenDB(conn)

            sqlcommand.Connection = conn
            ' either save or update
            If ID > 0 Then
                'update
                sl = Aj_44.aj_227("aj_699")
                sl = sl & Aj_44.aj_227("aj_608") & RegTools.QuoteText(Server) & Aj_44.aj_227("aj_335")
                sl = sl & Aj_44.aj_227("aj_700") & RegTools.QuoteText(Contact) & Aj_44.aj_227("aj_335")
                sl = sl & Aj_44.aj_227("aj_609") & RegTools.QuoteText(Location) & Aj_44.aj_227("aj_335")
                sl = sl & Aj_44.aj_227("aj_701") & RegTools.QuoteText(Policy)
                sl = sl & Aj_44.aj_227("aj_351") & CStr(ID)

                sqlcommand.CommandText = sl
                x = sqlcommand.ExecuteNonQuery()
            Else
                ' Save
                sl = Aj_44.aj_227("aj_702")

                sl = sl & Aj_44.aj_227("aj_703")

                sl = sl & Aj_44.aj_227("aj_356") & RegTools.QuoteText(Server) & Aj_44.aj_227("aj_128") & RegTools.QuoteText(Contact) & Aj_44.aj_227("aj_128") & RegTools.QuoteText(Location) & Aj_44.aj_227("aj_128") & RegTools.QuoteText(Policy) & Aj_44.aj_227("aj_357")

                ' save record
                sqlcommand.CommandText = sl
                x = sqlcommand.ExecuteNonQuery()

            End If
            Status = True
        Catch ex As Exception
            Aj_1921.Aj_1953(Aj_44.aj_227("aj_402") & ex.Message, RegTools.PutMsgTypes.gblError, 0)
            Status = False
        Finally
            RegTools.CloseDB(conn)
        End Try

    End Function
    Public Function Aj_360(ByVal ID As Integer) As Boolean Implements IRecordManager.Delete
        ' deleteRecord
        ' Abstract: 	deletes the record by the specified ID
        ' Parameters: 
        '		ID - Required - Integer
        ' Return Value:	False
        ' Preconditions: 	none
        ' Postconditions: 	record is cleared from table
        '-----------------------------------------------------------------

        Dim x As Integer
        Dim sl As String

        RegTools.OpenDB(conn)
        'Create the sql statement. 
        sqlcommand.Connection = conn

        If ID > 0 Then
            sl = Aj_44.aj_227("aj_704")
            sl = sl & Aj_44.aj_227("aj_351") & CStr(ID)

            sqlcommand.CommandText = sl
            x = sqlcommand.ExecuteNonQuery()
        End If

        RegTools.CloseDB(conn)
    End Function
#End Region
#Region "COLLECTION BUILDERS"
    Public Function Aj_367(ByVal obj As Object) As Boolean Implements IRecordManager.Update
        ' populateCollection 
        ' Abstract: 	Adds the server names from the database to a collection
        ' Parameters: 
        '		obj - Required - collection
        ' Return Value:	False
        ' Preconditions: 	none
        ' Postconditions: 	none
        '-----------------------------------------------------------------
        Dim drOrg As OleDb.OleDbDataReader

        Try

            RegTools.OpenDB(conn)

            ' Create the sql statement.
            sqlcommand.CommandText = Aj_44.aj_227("aj_705")

            sqlcommand.Connection = conn

            drOrg = sqlcommand.ExecuteReader

            Do While drOrg.Read
                obj.add(drOrg.Item(Aj_44.aj_227("aj_514")).ToString)
            Loop
            drOrg.Close()

        Catch ex As Exception

        Finally
            RegTools.CloseDB(conn)
        End Try
    End Function
    Public Function Aj_372(ByVal lv As ListView) As Boolean Implements IRecordManager.FillList
    End Function
#End Region
#End Region
End Class
