''' <summary>
''' Contact lookup class. Each contact appears as a child of tNode whose Tag is "C" followed by the
''' record ID, so ID 42 gives "C42". Save, Delete and the list items all find records by rebuilding
''' that exact string, so the prefix and format must stay the same everywhere.
''' </summary>
Public Class Aj_282
    Implements IRecordManager
    'Class for contacts

    'There are two interface methods for use by the lookup tree (see aj_1089 for property definitions).
    'They are GetByID and AddByName.  GetByID begins with an ID that should be an int32 and 
    'retrieves the data you indicate in member variables.  AddByName begins with a name.  If the name 
    'does not exist in the datastore, a record is added and the ID is returned.  If it already 
    'exists, ID is retrieved and returned with the existing record.

    'Private member variables for use by this class
    Private connContacts As New OleDb.OleDbConnection
    ''' <summary>
    ''' This one command object is shared by every method. Each method sets CommandText and
    ''' Connection before it runs, so no method should rely on text left over from an earlier call.
    ''' </summary>
    Private sqlCommandContacts As New OleDb.OleDbCommand

    ''' <summary>
    ''' Only GetById sets this: True when the record was found, False otherwise.
    ''' </summary>
    Public Status As Boolean
    Private ID As Int32
    ''' <summary>
    ''' The branch holding one child node per contact. Save and Delete search its children to rename
    ''' or remove a node.
    ''' </summary>
    Private tNode As System.Windows.Forms.TreeNode

    Public cName As String
    Public Org As String
    Public Addr1 As String
    Public Addr2 As String
    Public City As String
    Public State As String
    Public Zip As String
    Public HomePhone As String
    Public WorkPhone As String
    Public CellPhone As String

    Public Pager1 As String
    Public Pager2 As String
    Public Pager3 As String
    Public PrefContact As String
    Public email1 As String
    Public email2 As String


    ''' <summary>
    ''' Opens the connection, reads every contact and adds one child node per row under t. t must
    ''' already belong to a TreeView, because its TreeView is used to switch sorting.
    ''' </summary>
    Public Sub New(ByVal t As System.Windows.Forms.TreeNode)
        'Constructor.
        'First, use the support function to pass an open connection.

        Call RegTools.OpenDB(connContacts)

        'Now populate the tree from the data store
        'Pass a reference to the tree

        'Get all the records

        tNode = t
        sqlCommandContacts.CommandText = Aj_44.aj_227("aj_304")
        sqlCommandContacts.Connection = connContacts
        Dim dr As OleDb.OleDbDataReader = sqlCommandContacts.ExecuteReader()

        Dim tv As System.Windows.Forms.TreeView = tNode.TreeView
        ' Sorting is off while nodes are added, so each Add does not re-sort. Turning it back on
        ' after the loop sorts all the nodes once.
        tv.Sorted = False

        'Loop, creating a new node for each, and adding to the specified branch of the tree
        Dim nchild As System.Windows.Forms.TreeNode
        'Tag the new node using the type code "C" and then the ID
        While dr.Read
            nchild = New System.Windows.Forms.TreeNode(dr(Aj_44.aj_227("aj_307")).ToString)
            nchild.Tag = "C" & dr(Aj_44.aj_227("aj_308")).ToString
            tNode.Nodes.Add(nchild)
        End While

        ' The reader is closed before the connection is closed by the helper.
        dr.Close()

        'Close the connection
        Call RegTools.CloseDB(connContacts)
        tv.Sorted = True
        tv.EndUpdate()

    End Sub

    ''' <summary>
    ''' Fills the public fields from the record with this ID. When no row matches, Status is False
    ''' and every field gets the same aj_46 value, so values from an earlier lookup are not left
    ''' behind.
    ''' </summary>
    Public Function GetById(ByVal ID As Int32) As Boolean Implements IRecordManager.Open
        'Interface method for use when clicking tree or opening from MRU list
        'Required method because all lookup classes use same method

        'Populate class variables
        'Status is True if the record was found (don't throw error)

        'Make sure the connection is open
        Call RegTools.OpenDB(connContacts)

        'use that ID parameter to get the record we need.
        sqlCommandContacts.CommandText = Aj_44.aj_227("aj_310") & ID
        sqlCommandContacts.Connection = connContacts
        Dim res As Boolean
        ' The query text is the stored prefix followed by the numeric ID, so no quoting is
        ' involved.
        Dim dr As OleDb.OleDbDataReader = sqlCommandContacts.ExecuteReader()
        ' Only the first row is read; any further rows are ignored.
        If dr.Read Then

            Status = True
            res = True
            ID = CInt(dr(Aj_44.aj_227("aj_308")).ToString)
            Me.cName = dr(Aj_44.aj_227("aj_307")).ToString
            Me.Org = dr(Aj_44.aj_227("aj_311")).ToString
            Me.Addr1 = dr(Aj_44.aj_227("aj_312")).ToString
            Me.Addr2 = dr(Aj_44.aj_227("aj_313")).ToString
            Me.City = dr(Aj_44.aj_227("aj_197")).ToString
            Me.State = dr(Aj_44.aj_227("aj_314")).ToString
            Me.Zip = dr(Aj_44.aj_227("aj_187")).ToString
            Me.HomePhone = dr(Aj_44.aj_227("aj_315")).ToString
            Me.WorkPhone = dr(Aj_44.aj_227("aj_316")).ToString
            Me.CellPhone = dr(Aj_44.aj_227("aj_317")).ToString
            Me.Pager1 = dr(Aj_44.aj_227("aj_318")).ToString
            Me.Pager2 = dr(Aj_44.aj_227("aj_319")).ToString
            Me.Pager3 = dr(Aj_44.aj_227("aj_320")).ToString
            Me.PrefContact = dr(Aj_44.aj_227("aj_321")).ToString
            Me.email1 = dr(Aj_44.aj_227("aj_322")).ToString
            Me.email2 = dr(Aj_44.aj_227("aj_323")).ToString

            'end result is populated class variables.
        Else
            Status = False
            ID = False
            Me.cName = Aj_44.aj_227("aj_46")
            Me.Org = Aj_44.aj_227("aj_46")
            Me.Addr1 = Aj_44.aj_227("aj_46")
            Me.Addr2 = Aj_44.aj_227("aj_46")
            Me.City = Aj_44.aj_227("aj_46")
            Me.State = Aj_44.aj_227("aj_46")
            Me.Zip = Aj_44.aj_227("aj_46")
            Me.HomePhone = Aj_44.aj_227("aj_46")
            Me.WorkPhone = Aj_44.aj_227("aj_46")
            Me.CellPhone = Aj_44.aj_227("aj_46")
            Me.Pager1 = Aj_44.aj_227("aj_46")
            Me.Pager2 = Aj_44.aj_227("aj_46")
            Me.Pager3 = Aj_44.aj_227("aj_46")
            Me.PrefContact = Aj_44.aj_227("aj_46")
            Me.email1 = Aj_44.aj_227("aj_46")
            Me.email2 = Aj_44.aj_227("aj_46")

        End If
        dr.Close()
        'Close the connection
        Call RegTools.CloseDB(connContacts)
        Return res

    End Function

    ''' <summary>
    ''' Returns the ID the scalar query yields for this name. When no row matches, ExecuteScalar
    ''' returns Nothing and CInt turns that into 0, so 0 means not found.
    ''' </summary>
    Public Function GetByName(ByVal szName As String) As Int32 Implements IRecordManager.FindID
        'Interface method for use when adding a new node through the lookup tree

        'Look up the name in the datastore and return the ID.

        Call RegTools.OpenDB(connContacts)

        sqlCommandContacts.CommandText = Aj_44.aj_227("aj_326") & RegTools.QuoteText(szName)
        sqlCommandContacts.Connection = connContacts
        Dim iRes As Int32

        iRes = CInt(sqlCommandContacts.ExecuteScalar())

        'Close the connection
        Call RegTools.CloseDB(connContacts)

        Return iRes

    End Function

    ''' <summary>
    ''' ID 0 means a new contact. cName is looked up first, and if a record with that name exists
    ''' the user is asked; OK turns this save into an update of that record. ID above 0 updates that
    ''' record. A negative ID skips the name check and goes to the insert branch. Returns False on
    ''' cancel or database error.
    ''' </summary>
    Public Function Save(ByVal ID As Int32) As Boolean Implements IRecordManager.Save
        'Interface method for use when closing a node text box and after double-click edit
        'ID = 0 always inserts a new record.

        'This method is always called when the text box is closed.

        'Use ID to identify new versus existing records.
        'If ID > 0, we've populated that record already and can simply
        ' update the record.

        'If ID = 0, we must first check for cName in the database.

        'Get a reference to the treeview
        Dim tv As System.Windows.Forms.TreeView = tNode.TreeView

        'Open the DB connection; get reference from the support module
        Call RegTools.OpenDB(connContacts)

        'Check for a record with the same cName in the database.
        'If found, ask the user whether to go on
        sqlCommandContacts.Connection = connContacts

        ' The duplicate check reuses ID, so a match found here changes which branch runs below.
        If ID = 0 Then
            sqlCommandContacts.CommandText = Aj_44.aj_227("aj_330") & RegTools.QuoteText(cName)
            ID = CInt(sqlCommandContacts.ExecuteScalar())

            If ID > 0 Then
                Dim strChoice As String
                strChoice = Aj_44.aj_227("aj_331") & vbCrLf _
                & Aj_44.aj_227("aj_332")
                ' Any answer but 1 abandons the save. The connection is closed here because this
                ' return skips the close at the end of the function.
                If Aj_1921.Aj_1953(strChoice, RegTools.PutMsgTypes.gblCancelOk, 0) <> 1 Then
                    ID = 0
                    Call RegTools.CloseDB(connContacts)
                    Return False
                End If
            End If
        End If

        'Next step is to figure out whether to update or insert the record

        Dim sSql As String
        Dim tnode2 As System.Windows.Forms.TreeNode

        'ID>0 means the record already exists so we are updating
        If ID > 0 Then
            ' Each column is a fragment, the value passed through Aj_714.Aj_902, then the aj_335
            ' separator. The last column, PrefContact, ends with aj_137 instead, and aj_351 plus
            ' the ID closes the statement. A new column must go before the PrefContact line.
            sSql = Aj_44.aj_227("aj_333")

            sSql &= Aj_44.aj_227("aj_334") & RegTools.QuoteText(cName) & Aj_44.aj_227("aj_335")
            sSql &= Aj_44.aj_227("aj_336") & RegTools.QuoteText(Org) & Aj_44.aj_227("aj_335")
            sSql &= Aj_44.aj_227("aj_337") & RegTools.QuoteText(Addr1) & Aj_44.aj_227("aj_335")
            sSql &= Aj_44.aj_227("aj_338") & RegTools.QuoteText(Addr2) & Aj_44.aj_227("aj_335")
            sSql &= Aj_44.aj_227("aj_339") & RegTools.QuoteText(City) & Aj_44.aj_227("aj_335")
            sSql &= Aj_44.aj_227("aj_340") & RegTools.QuoteText(State) & Aj_44.aj_227("aj_335")
            sSql &= Aj_44.aj_227("aj_341") & RegTools.QuoteText(Zip) & Aj_44.aj_227("aj_335")
            sSql &= Aj_44.aj_227("aj_342") & RegTools.QuoteText(HomePhone) & Aj_44.aj_227("aj_335")
            sSql &= Aj_44.aj_227("aj_343") & RegTools.QuoteText(WorkPhone) & Aj_44.aj_227("aj_335")
            sSql &= Aj_44.aj_227("aj_344") & RegTools.QuoteText(CellPhone) & Aj_44.aj_227("aj_335")
            sSql &= Aj_44.aj_227("aj_345") & RegTools.QuoteText(Pager1) & Aj_44.aj_227("aj_335")
            sSql &= Aj_44.aj_227("aj_346") & RegTools.QuoteText(Pager2) & Aj_44.aj_227("aj_335")
            sSql &= Aj_44.aj_227("aj_347") & RegTools.QuoteText(Pager3) & Aj_44.aj_227("aj_335")
            sSql &= Aj_44.aj_227("aj_348") & RegTools.QuoteText(email1) & Aj_44.aj_227("aj_335")
            sSql &= Aj_44.aj_227("aj_349") & RegTools.QuoteText(email2) & Aj_44.aj_227("aj_335")
            sSql &= Aj_44.aj_227("aj_350") & RegTools.QuoteText(PrefContact) & Aj_44.aj_227("aj_137")
            sSql &= Aj_44.aj_227("aj_351") & ID

            'Execute the built string
            'Note that this method returns a count to get-ExecuteNonQuery
            sqlCommandContacts.CommandText = sSql
            Dim iTemp As Long
            Try
                ' On failure the message is shown, the connection is closed and False is returned;
                ' the tree and list are left unchanged.
                iTemp = sqlCommandContacts.ExecuteNonQuery()
            Catch ex As Exception
                Call Aj_1921.Aj_1953(Aj_44.aj_227("aj_352") & ex.Message, RegTools.PutMsgTypes.gblError, 0)
                Call RegTools.CloseDB(connContacts)
                Return False
            End Try

            'Locate the proper tnode
            For Each tnode2 In tNode.Nodes
                ' When the name is unchanged, the tree is left alone.
                If tnode2.Tag.ToString() = "C" & ID.ToString() Then
                    If tnode2.Text = cName Then
                        'Exit the loop after updating if already ok - i.e., there has been no text change.
                        Exit For
                    End If
                    ' Switching Sorted off and back on re-sorts the tree, so the renamed node
                    ' moves to its new place.
                    tv.BeginUpdate()
                    tv.Sorted = False
                    tnode2.Text = cName

                    tv.Sorted = True

                    tv.EndUpdate()
                    Exit For
                End If
            Next

            ' The list view is only updated while it is showing contacts (type "C").
            If Aj_1921.gblcSelectedType = "C" Then
                Dim lvWork As ListViewItem

                For Each lvWork In Aj_1921.gbllDisplay.Items
                    ' Mid(tag, 2) drops the leading "C": "C42" leaves "42". SubItems 1 to 5 follow
                    ' the column order used by AddItemToList: home, work, cell, email1, email2.
                    If CInt(Mid(lvWork.Tag.ToString(), 2)) = CDbl(ID.ToString()) Then
                        'Next lines move updates to the listview.
                        'Load all the items we know about
                        lvWork.SubItems(1).Text = HomePhone
                        lvWork.SubItems(2).Text = WorkPhone
                        lvWork.SubItems(3).Text = CellPhone
                        lvWork.SubItems(4).Text = email1
                        lvWork.SubItems(5).Text = email2
                        ' Phones and e-mails are always copied. Renaming and re-sorting happen
                        ' only when the name differs.
                        If lvWork.Text = cName Then Exit For

                        lvWork.Text = cName
                        Aj_1921.gbllDisplay.Sort()
                        Exit For
                    End If
                Next

            End If

        Else
            'Insert a new record

            sSql = Aj_44.aj_227("aj_354")

            ' The values below must follow the column order set by these fragments. aj_128
            ' separates them and aj_357 ends the list. Here PrefContact comes before email1 and
            ' email2, unlike the update.
            sSql &= Aj_44.aj_227("aj_355")

            'Name, organization, 
            'Address 1, Address 2, City, State, ZIP
            'HomePhone, WorkPhone, CellPhone, 
            'Pager1, Pager2, Pager3, Pref Contact, email1, email 2

            sSql &= Aj_44.aj_227("aj_356") & RegTools.QuoteText(Me.cName) & Aj_44.aj_227("aj_128")
            sSql &= RegTools.QuoteText(Me.Org) & Aj_44.aj_227("aj_128")
            sSql &= RegTools.QuoteText(Me.Addr1) & Aj_44.aj_227("aj_128")
            sSql &= RegTools.QuoteText(Me.Addr2) & Aj_44.aj_227("aj_128")
            sSql &= RegTools.QuoteText(Me.City) & Aj_44.aj_227("aj_128")
            sSql &= RegTools.QuoteText(Me.State) & Aj_44.aj_227("aj_128")
            sSql &= RegTools.QuoteText(Me.Zip) & Aj_44.aj_227("aj_128")
            sSql &= RegTools.QuoteText(Me.HomePhone) & Aj_44.aj_227("aj_128")
            sSql &= RegTools.QuoteText(Me.WorkPhone) & Aj_44.aj_227("aj_128")
            sSql &= RegTools.QuoteText(Me.CellPhone) & Aj_44.aj_227("aj_128")
            sSql &= RegTools.QuoteText(Me.Pager1) & Aj_44.aj_227("aj_128")
            sSql &= RegTools.QuoteText(Me.Pager2) & Aj_44.aj_227("aj_128")
            sSql &= RegTools.QuoteText(Me.Pager3) & Aj_44.aj_227("aj_128")
            sSql &= RegTools.QuoteText(Me.PrefContact) & Aj_44.aj_227("aj_128")
            sSql &= RegTools.QuoteText(Me.email1) & Aj_44.aj_227("aj_128")
            sSql &= RegTools.QuoteText(Me.email2) & Aj_44.aj_227("aj_357")

            sqlCommandContacts.CommandText = sSql

            'Note that whenever we use executenonquery for insert, the row count int32 is returned
            Dim iTemp As Long
            Try
                iTemp = sqlCommandContacts.ExecuteNonQuery()

            Catch ex As Exception
                Call Aj_1921.Aj_1953(Aj_44.aj_227("aj_352") & ex.Message, RegTools.PutMsgTypes.gblError, 0)
                Call RegTools.CloseDB(connContacts)
                Return False
            End Try

            'Retrieve the inserted ID number for use below.  Must call this within same connection
            sqlCommandContacts.CommandText = Aj_44.aj_227("aj_358")
            ' Only the one row describing the new record is needed. The same reader supplies both
            ' the tree node and the list item.
            Dim dr As OleDb.OleDbDataReader = sqlCommandContacts.ExecuteReader(CommandBehavior.SingleRow)

            If dr.Read Then
                tnode2 = New TreeNode(dr(Aj_44.aj_227("aj_359")).ToString)
                tnode2.Tag = "C" & dr(Aj_44.aj_227("aj_308")).ToString
                tNode.Nodes.Add(tnode2)
                tv.EndUpdate()

                ' From here on, ID is the new record's ID.
                ID = CInt(dr(Aj_44.aj_227("aj_308")).ToString)
                If Aj_1921.gblcSelectedType = "C" Then
                    ' AddItemToList reads the current row of dr, so it must run while dr is still
                    ' on that row.
                    AddItemToList(Aj_1921.gbllDisplay, dr)
                    Aj_1921.gbllDisplay.Sort()

                End If

            End If

        End If
        'Close the connection
        Call RegTools.CloseDB(connContacts)
        Return True

    End Function


    ''' <summary>
    ''' For ID above 0, runs three delete statements in one transaction, so either all take effect
    ''' or none do. It then removes the matching tree node and list item. An ID of 0 or less changes
    ''' nothing and returns True.
    ''' </summary>
    Public Function Delete(ByVal ID As Int32) As Boolean Implements IRecordManager.Delete
        'Interface method for use when deleting from the lookup tree.

        'Now, delete the record if possible.

        'Open the DB connection; get reference from the support module
        Call RegTools.OpenDB(connContacts)
        sqlCommandContacts.Connection = connContacts

        If ID > 0 Then
            Dim sSql As String

            'Create the Delete statement and execute
            Dim tx As OleDb.OleDbTransaction = connContacts.BeginTransaction()
            ' The command must be enlisted in the transaction; OleDb refuses to run a command on a
            ' connection with a pending transaction unless its Transaction is set.
            sqlCommandContacts.Transaction = tx

            Try
                sSql = Aj_44.aj_227("aj_362")
                sSql &= Aj_44.aj_227("aj_351") & ID
                sqlCommandContacts.CommandText = sSql
                Dim iTemp As Long = sqlCommandContacts.ExecuteNonQuery

                'Create the Delete statement and execute
                sSql = Aj_44.aj_227("aj_363") & ID
                sqlCommandContacts.CommandText = sSql
                sqlCommandContacts.ExecuteNonQuery()
                'Create the Delete statement and execute
                sSql = Aj_44.aj_227("aj_364") & ID
                sqlCommandContacts.CommandText = sSql
                sqlCommandContacts.ExecuteNonQuery()

                ' Commit only after all three statements succeed.
                tx.Commit()
            Catch ex As Exception
                tx.Rollback()
                Call Aj_1921.Aj_1953(Aj_44.aj_227("aj_365") & ex.Message, RegTools.PutMsgTypes.gblError, 0)
                ' The Finally block still closes the connection on this return.
                Return False

            Finally
                'Close the connection
                Call RegTools.CloseDB(connContacts)

            End Try

            'Remove from tree.
            Dim tv As System.Windows.Forms.TreeView = tNode.TreeView
            Dim tnode2 As TreeNode

            For Each tnode2 In tNode.Nodes
                If CStr(tnode2.Tag.ToString()) = "C" & ID.ToString() Then
                    tnode2.Remove()
                    tv.EndUpdate()
                    Exit For
                End If
            Next

            Dim lvWork As ListViewItem

            ' Unlike Save, this loop runs whatever type the list shows and matches on the full
            ' tag.
            For Each lvWork In Aj_1921.gbllDisplay.Items
                If CStr(lvWork.Tag.ToString()) = "C" & ID.ToString() Then
                    lvWork.Remove()
                    Exit For
                End If
            Next

        Else
            'Close the connection
            Call RegTools.CloseDB(connContacts)
        End If

        Return True
    End Function

    ''' <summary>
    ''' obj is late bound: it must have an add method that takes a string, or the call fails at run
    ''' time. Each contact node's text is passed in tree order.
    ''' </summary>
    Public Function PopChildren(ByVal obj As Object) As Boolean Implements IRecordManager.Update
        'Interface method for use when expanding a selected table or tree tableItem

        'Required method for all classes that are children of a lookup class 
        'Pass in a listview object if the items should populate the listview
        'Or pass a treenode object to populate the tree

        Dim tnode2 As System.Windows.Forms.TreeNode

        For Each tnode2 In tNode.Nodes
            obj.add(tnode2.Text)
        Next


    End Function

    ''' <summary>
    ''' Adds one item per record: the name, then eight aj_370/aj_371 flags showing whether each
    ''' field, trimmed, equals aj_46. The ID is added as the last subitem, and no tag is set.
    ''' </summary>
    Public Function GetMRUs(ByVal lv As ListView) As Boolean
        'Method for use when expanding the MRU in a tree or table

        'Open a connection
        Call RegTools.OpenDB(connContacts)

        'Get all the records

        sqlCommandContacts.CommandText = Aj_44.aj_227("aj_369")
        sqlCommandContacts.Connection = connContacts
        Dim res As Boolean
        Dim dr As OleDb.OleDbDataReader = sqlCommandContacts.ExecuteReader()

        'Loop, creating a new tableItem object for each, and adding to the lv 
        While dr.Read
            Dim lv3 As New ListViewItem
            lv3.Text = dr(Aj_44.aj_227("aj_307")).ToString
            ' The flag order differs from AddItemToList: email1 comes second here.
            If dr(Aj_44.aj_227("aj_315")).ToString.Trim = Aj_44.aj_227("aj_46") Then lv3.SubItems.Add(Aj_44.aj_227("aj_370")) Else lv3.SubItems.Add(Aj_44.aj_227("aj_371"))
            If dr(Aj_44.aj_227("aj_322")).ToString.Trim = Aj_44.aj_227("aj_46") Then lv3.SubItems.Add(Aj_44.aj_227("aj_370")) Else lv3.SubItems.Add(Aj_44.aj_227("aj_371"))
            If dr(Aj_44.aj_227("aj_316")).ToString.Trim = Aj_44.aj_227("aj_46") Then lv3.SubItems.Add(Aj_44.aj_227("aj_370")) Else lv3.SubItems.Add(Aj_44.aj_227("aj_371"))
            If dr(Aj_44.aj_227("aj_317")).ToString.Trim = Aj_44.aj_227("aj_46") Then lv3.SubItems.Add(Aj_44.aj_227("aj_370")) Else lv3.SubItems.Add(Aj_44.aj_227("aj_371"))
            If dr(Aj_44.aj_227("aj_318")).ToString.Trim = Aj_44.aj_227("aj_46") Then lv3.SubItems.Add(Aj_44.aj_227("aj_370")) Else lv3.SubItems.Add(Aj_44.aj_227("aj_371"))
            If dr(Aj_44.aj_227("aj_319")).ToString.Trim = Aj_44.aj_227("aj_46") Then lv3.SubItems.Add(Aj_44.aj_227("aj_370")) Else lv3.SubItems.Add(Aj_44.aj_227("aj_371"))
            If dr(Aj_44.aj_227("aj_320")).ToString.Trim = Aj_44.aj_227("aj_46") Then lv3.SubItems.Add(Aj_44.aj_227("aj_370")) Else lv3.SubItems.Add(Aj_44.aj_227("aj_371"))
            If dr(Aj_44.aj_227("aj_323")).ToString.Trim = Aj_44.aj_227("aj_46") Then lv3.SubItems.Add(Aj_44.aj_227("aj_370")) Else lv3.SubItems.Add(Aj_44.aj_227("aj_371"))

            lv3.SubItems.Add(dr(Aj_44.aj_227("aj_308")).ToString)
            lv.Items.Add(lv3)

        End While

        dr.Close()

        'Close the connection
        Call RegTools.CloseDB(connContacts)

        Return res

    End Function

    ''' <summary>
    ''' Loads every record through AddItemToList, then sorts once after the loop.
    ''' </summary>
    Public Function GetAll(ByVal lv As System.Windows.Forms.ListView) As Boolean Implements IRecordManager.FillList
        'Interface method for use when expanding the MRU in a lookup table

        'Required for tables only

        'Open a connection
        Call RegTools.OpenDB(connContacts)

        'Get all the records

        sqlCommandContacts.CommandText = Aj_44.aj_227("aj_369")
        sqlCommandContacts.Connection = connContacts
        Dim res As Boolean
        Dim dr As OleDb.OleDbDataReader = sqlCommandContacts.ExecuteReader()

        'Loop, adding each record to the lv 
        While dr.Read
            Call AddItemToList(lv, dr)

        End While
        lv.Sort()

        dr.Close()

        'Close the connection
        Call RegTools.CloseDB(connContacts)

        Return res

    End Function

    ''' <summary>
    ''' Builds one row from dr's current record: name, home, work, cell, email1, email2, and the "C"
    ''' &amp; ID tag that Save and Delete match. lv3 is Object, so Text, SubItems and tag are late
    ''' bound.
    ''' </summary>
    Private Function AddItemToList(ByVal lv As ListView, ByVal dr As OleDb.OleDbDataReader) As Boolean
        Dim blnRes As Boolean = True
        Dim lv3 As Object = New ListViewItem
        lv3.Text = dr(Aj_44.aj_227("aj_307")).ToString
        lv3.SubItems.Add(dr(Aj_44.aj_227("aj_315")).ToString)
        lv3.SubItems.Add(dr(Aj_44.aj_227("aj_316")).ToString)
        lv3.SubItems.Add(dr(Aj_44.aj_227("aj_317")).ToString)
        lv3.SubItems.Add(dr(Aj_44.aj_227("aj_322")).ToString)
        lv3.SubItems.Add(dr(Aj_44.aj_227("aj_323")).ToString)
        lv3.tag = "C" & dr(Aj_44.aj_227("aj_308")).ToString
        lv.Items.Add(lv3)

        Return blnRes

    End Function

End Class
