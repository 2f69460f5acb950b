' Manages records shown as child nodes of one tree node. The database, that tree branch and the
' shared list view gbllDisplay are kept in step, with each node and list item tagged "R" plus the
' record ID. The constructor fills the branch once. Open loads one record into the public fields,
' and Save writes those fields back as an update or an insert, then mirrors the change in the tree
' and, when gblcSelectedType is "R", in the list. Delete removes the record and its dependent
' tests inside one transaction before dropping the matching node and list item. Every database
' method opens the connection through OpenDB and closes it through CloseDB around one shared
' command.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Data.OleDb


Public Class Aj_597
    Implements IRecordManager

#Region "Module Level Variables"
    ''' <summary>
    ''' Connection and command shared by every method; each method resets CommandText and Connection
    ''' before executing, so no call depends on what a previous one left there.
    ''' </summary>
    Private connResources As New OleDbConnection
    Private sqlCommandResources As New OleDbCommand
    ''' <summary>
    ''' Parent node given to the constructor; Save, Delete and Update work on its children, and its
    ''' TreeView is used to switch sorting and end updates.
    ''' </summary>
    Private tNode As System.Windows.Forms.TreeNode

    Private ID As Long
#End Region

    ''' <summary>
    ''' Filled by Open and read by Save, so a caller edits these fields between the two calls;
    ''' Status is True only when Open found a row.
    ''' </summary>
    Public Status As Boolean
    Public Server As String
    Public Location As String
    Public Description As String

    ''' <summary>
    ''' Reads every row of the aj_600 query and adds one child node per row under t, with the text
    ''' from the aj_514 column and the ID from the aj_308 column.
    ''' </summary>
    Public Sub New(ByVal t As System.Windows.Forms.TreeNode)
        Dim tNode2 As System.Windows.Forms.TreeNode

        Call OpenDB(connResources)

        tNode = t
        sqlCommandResources.CommandText = aj_227("aj_600")
        sqlCommandResources.Connection = connResources
        Dim myReaderResources As OleDbDataReader = sqlCommandResources.ExecuteReader

        Dim tview As System.Windows.Forms.TreeView = tNode.TreeView
        ' Sorting is off while nodes are added and turned back on after the loop, so the branch is
        ' sorted once rather than on every add.
        tview.Sorted = False
        Do While myReaderResources.Read = True
            tNode2 = New System.Windows.Forms.TreeNode(myReaderResources.Item(aj_227("aj_514")).ToString)
            ' Tag format shared with list items: ID 7 gives "R7"; Save and Delete find the node by
            ' rebuilding this exact string.
            tNode2.Tag = "R" & myReaderResources.Item(aj_227("aj_308")).ToString
            Call tNode.Nodes.Add(tNode2)
        Loop
        myReaderResources.Close()
        CloseDB(connResources)
        tview.Sorted = True
        tview.EndUpdate()
    End Sub

#Region "Public Functions"
    ''' <summary>
    ''' Appends the ID to the aj_601 text and reads the first row. With no match, Status becomes
    ''' False and the text fields are reset to aj_227("aj_46"), so values from an earlier Open do
    ''' not remain.
    ''' </summary>
    Public Function Aj_309(ByVal ID As Integer) As Boolean Implements IRecordManager.Open

        Call OpenDB(connResources)
        sqlCommandResources.CommandText = aj_227("aj_601") & CStr(ID)
        sqlCommandResources.Connection = connResources

        Dim myReaderResources As OleDbDataReader = sqlCommandResources.ExecuteReader

        If myReaderResources.Read Then
            Me.Status = True
            ID = CInt(myReaderResources.Item(aj_227("aj_308")).ToString)
            Me.Server = myReaderResources.Item(aj_227("aj_514")).ToString
            Me.Location = myReaderResources.Item(aj_227("aj_602")).ToString
            Me.Description = myReaderResources.Item(aj_227("aj_603")).ToString
        Else
            Me.Status = False
            ID = 0
            Me.Server = aj_227("aj_46")
            Me.Location = aj_227("aj_46")
            Me.Description = aj_227("aj_46")
        End If
        myReaderResources.Close()
        CloseDB(connResources)

    End Function

    ''' <summary>
    ''' Runs the aj_604 text with the QuoteText-quoted name and converts the first column of the
    ''' first row with CInt; when there is no row, ExecuteScalar gives Nothing and CInt turns that
    ''' into 0.
    ''' </summary>
    Public Function Aj_325(ByVal rName As String) As Integer Implements IRecordManager.FindID

        Call OpenDB(connResources)
        sqlCommandResources.CommandText = aj_227("aj_604") & QuoteText(rName)
        sqlCommandResources.Connection = connResources
        Aj_325 = CInt(sqlCommandResources.ExecuteScalar)
        CloseDB(connResources)
    End Function

    ''' <summary>
    ''' ID greater than 0 updates that record; ID 0 inserts a new one. Returns False when the user
    ''' cancels or a statement throws, after showing the error and closing the connection.
    ''' </summary>
    Public Function Aj_327(ByVal ID As Integer) As Boolean Implements IRecordManager.Save
        Dim tNode2 As System.Windows.Forms.TreeNode
        Dim qryStr As String
        Dim lRecordsAffected As Long

        Dim tview As System.Windows.Forms.TreeView = tNode.TreeView

        Call OpenDB(connResources)
        sqlCommandResources.Connection = connResources
        ' A new record is first checked against existing ones with the same Server. If one is
        ' found, the user is asked; Cancel returns False, and OK keeps the found ID so the update
        ' branch overwrites that record instead of adding a second one with the same name.
        If ID = 0 Then
            sqlCommandResources.CommandText = aj_227("aj_605") & QuoteText(Server)
            ID = sqlCommandResources.ExecuteScalar
            If ID > 0 Then
                If Aj_1953(aj_227("aj_606") & vbCrLf _
                    & aj_227("aj_332"), PutMsgTypes.gblCancelOk, 0) <> vbOK Then
                    ID = 0
                    CloseDB(connResources)
                    Return False
                End If
            End If
        End If

        If ID > 0 Then
            qryStr = aj_227("aj_607")
            qryStr = qryStr & aj_227("aj_608") & QuoteText(Server) & aj_227("aj_335")
            qryStr = qryStr & aj_227("aj_609") & QuoteText(Location) & aj_227("aj_335")
            qryStr = qryStr & aj_227("aj_610") & QuoteText(Description)
            ' The ID is appended last, after Server, Location and Description, so it closes the
            ' statement built from aj_607.
            qryStr = qryStr & aj_227("aj_351") & ID
            sqlCommandResources.CommandText = qryStr
            Try
                lRecordsAffected = sqlCommandResources.ExecuteNonQuery
            Catch e As System.Exception
                Call Aj_1953(aj_227("aj_352") & e.Message, PutMsgTypes.gblError, 0)
                CloseDB(connResources)
                Return False
            End Try
            'Update Existing Treenode
            For Each tNode2 In tNode.Nodes
                ' Renames only the node whose tag matches and whose text differs; toggling Sorted
                ' off and on re-sorts the renamed node into place.
                If tNode2.Tag.ToString = "R" & ID.ToString AndAlso tNode2.Text <> Server Then
                    tview.BeginUpdate()
                    tview.Sorted = False
                    tNode2.Text = Server
                    tview.Sorted = True
                    tview.EndUpdate()
                    Exit For
                End If
            Next tNode2
            ' The list is only touched when it is showing these records, which gblcSelectedType
            ' marks as "R".
            If gblcSelectedType = "R" Then
                'Update Existing Listview
                Dim lItemX As System.Windows.Forms.ListViewItem
                For Each lItemX In gbllDisplay.Items
                    ' Tag "R12" gives Mid from position 2 = "12", which CInt turns into 12 and
                    ' compares with ID 12. Sub-items 1 and 2 hold Location and Description, in the
                    ' order AddItemToList creates them.
                    If CInt(VB.Mid(lItemX.Tag.ToString, 2)) = ID.ToString Then
                        lItemX.SubItems(1).Text = Location
                        lItemX.SubItems(2).Text = Description
                        ' The list is re-sorted only when the name changed, since only the item
                        ' text affects the order.
                        If lItemX.Text = Server Then
                            Exit For
                        Else
                            lItemX.Text = Server
                            gbllDisplay.Sort()
                            Exit For
                        End If
                    End If
                Next lItemX
            End If
        Else

            'Insert into resources
            qryStr = aj_227("aj_611")
            qryStr = qryStr & aj_227("aj_612")
            qryStr = qryStr & aj_227("aj_356") & QuoteText(Server) & aj_227("aj_128") _
                & QuoteText(Location) & aj_227("aj_128") & QuoteText(Description) _
                & aj_227("aj_357")
            sqlCommandResources.CommandText = qryStr
            Try
                lRecordsAffected = sqlCommandResources.ExecuteNonQuery
            Catch e As System.Exception
                Call Aj_1953(aj_227("aj_352") & e.Message, PutMsgTypes.gblError, 0)
                CloseDB(connResources)
                Return False
            End Try
            ' After the insert, one row is read back through aj_613. Its ID and values give the
            ' new node and, when the list shows these records, the new list item.
            sqlCommandResources.CommandText = aj_227("aj_613")
            Dim drRes As OleDbDataReader
            drRes = sqlCommandResources.ExecuteReader(CommandBehavior.SingleRow)
            If drRes.Read Then
                tNode2 = New System.Windows.Forms.TreeNode(drRes.Item(aj_227("aj_514")).ToString)
                tNode2.Tag = "R" & drRes.Item(aj_227("aj_308")).ToString
                Call tNode.Nodes.Add(tNode2)
                tview.EndUpdate()
                ID = CInt(drRes.Item(aj_227("aj_308")).ToString)
                If gblcSelectedType = "R" Then
                    Call AddItemToList(gbllDisplay, drRes) 'Add Child to lView
                    gbllDisplay.Sort()
                End If
            End If
        End If
        Call CloseDB(connResources)
        Return True
    End Function

    ''' <summary>
    ''' Does nothing and returns True when ID is 0 or less. Otherwise deletes inside a transaction
    ''' and then removes the node and list item tagged "R" plus the ID.
    ''' </summary>
    Public Function Aj_360(ByVal ID As Integer) As Boolean Implements IRecordManager.Delete
        Dim tNode2 As System.Windows.Forms.TreeNode
        Dim qryStr As String
        Dim lRecordsAffected As Long

        Dim tview As System.Windows.Forms.TreeView = tNode.TreeView
        If ID > 0 Then

            Call OpenDB(connResources)
            sqlCommandResources.Connection = connResources

            ' The transaction ties the record's deletion to the deletion of each related test, so
            ' a failure undoes both.
            Dim resTrans As OleDbTransaction = connResources.BeginTransaction
            sqlCommandResources.Transaction = resTrans

            Try
                qryStr = aj_227("aj_614")
                qryStr = qryStr & aj_227("aj_351") & ID
                sqlCommandResources.CommandText = qryStr
                lRecordsAffected = sqlCommandResources.ExecuteNonQuery
                'Now delete from registry
                sqlCommandResources.CommandText = aj_227("aj_615") & ID
                sqlCommandResources.Connection = connResources
                Dim myReaderResources As OleDbDataReader = sqlCommandResources.ExecuteReader()

                ' Each row of the aj_615 query supplies an ID that is passed to
                ' clsTests_Active.DeleteTest while the transaction is open.
                Dim tRes As clsTests_Active = New clsTests_Active(gblTree, "A")
                Do While myReaderResources.Read
                    Status = True
                    Dim lResID As Long = CInt(myReaderResources.Item(aj_227("aj_308")).ToString)
                    tRes.DeleteTest(CInt(lResID))
                Loop
                myReaderResources.Close()
                resTrans.Commit()
            Catch e As System.Exception
                ' Any exception rolls back, shows the message and returns False; Finally still
                ' closes the connection, and the tree and list are left unchanged.
                resTrans.Rollback()
                Call Aj_1953(aj_227("aj_365") & e.Message, PutMsgTypes.gblError, 0)
                Return False
            Finally
                Call CloseDB(connResources)
            End Try

            'Now delete from treenode
            For Each tNode2 In tNode.Nodes
                If tNode2.Tag.ToString = "R" & ID.ToString Then
                    tNode2.Remove()
                    tview.EndUpdate()
                    Exit For
                End If
            Next tNode2

            'Lastly delete from listview
            Dim lItemX As System.Windows.Forms.ListViewItem
            For Each lItemX In gbllDisplay.Items
                ' Exact tag match, for example "R12" for ID 12, the format AddItemToList writes.
                If lItemX.Tag.ToString = "R" & ID.ToString Then
                    lItemX.Remove()
                    Exit For
                End If
            Next lItemX

        End If
        Return True
    End Function


    ''' <summary>
    ''' Passes each child node's text to obj.add through late binding (Option Strict Off), so obj
    ''' needs an add method that accepts a string, such as a Collection.
    ''' </summary>
    Public Function Aj_367(ByVal obj As Object) As Boolean Implements IRecordManager.Update
        Dim tNode2 As System.Windows.Forms.TreeNode
        For Each tNode2 In tNode.Nodes
            obj.add(tNode2.Text)
        Next

    End Function

    ''' <summary>
    ''' Appends one item per row of the aj_618 query to lv without clearing items already there.
    ''' </summary>
    Public Function Aj_372(ByVal lv As System.Windows.Forms.ListView) As Boolean Implements IRecordManager.FillList

        Call OpenDB(connResources)
        sqlCommandResources.CommandText = aj_227("aj_618")
        sqlCommandResources.Connection = connResources

        Dim myReaderResources As OleDbDataReader = sqlCommandResources.ExecuteReader
        Do While myReaderResources.Read = True
            Call AddItemToList(lv, myReaderResources)
        Loop

        myReaderResources.Close()
        CloseDB(connResources)
    End Function

#End Region

#Region "Private Functions"
    Private Function AddItemToList(ByVal lv As System.Windows.Forms.ListView, ByVal dr As OleDbDataReader) As Boolean

        'Purpose:   Appends an item to the listview with the data from
        '           the current row of the reader passed in

        AddItemToList = True

        ' Declared Object, so Text, SubItems and tag are resolved by late binding at run time.
        Dim Item As Object = New System.Windows.Forms.ListViewItem
        Item.Text = dr.Item(aj_227("aj_514")).ToString
        Item.SubItems.Add(dr.Item(aj_227("aj_602")).ToString)
        Item.SubItems.Add(dr.Item(aj_227("aj_603")).ToString)
        ' Same "R" plus ID format as the tree node tags, which lets Save and Delete find this
        ' item.
        Item.tag = "R" & dr.Item(aj_227("aj_308")).ToString

        lv.Items.Add(Item)

    End Function

#End Region

End Class
