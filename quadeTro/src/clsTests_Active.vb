' Keeps test records in a database in step with a tree node and the shared list view gbllDisplay,
' through one OleDb connection and one command that most methods reuse, opening the connection at
' the start and closing it before they return. GetTestsbyID fills the public fields from the test
' row. A second query adds the server and schedule names, and a third adds the notification rows,
' which go into NotifyList. UpdateTest writes those fields back, updating an existing row or
' inserting a new one, then rewrites the test's notification rows. StopTest and ResumeTest load a
' test, change its dates and save it through that same pair of calls. Tree nodes and list items
' for a test are found by a Tag of "A" followed by the test's ID.
Option Strict Off
Option Explicit On


''' <summary>
''' Binds its methods to IRecordManager: GetTestsbyID is Open, GetIDByName is FindID, TestTest is
''' Update, UpdateTest is Save, DeleteTest is Delete and LoadAllTests is FillList.
''' </summary>
Public Class clsTests_Active
	Implements IRecordManager
	
	''' <summary>
	''' Shared by every method except UpdLViewTest, and opened and closed again on each call rather
	''' than held open.
	''' </summary>
	Dim connResources As New OleDb.OleDbConnection
	''' <summary>
	''' Reused for every statement, so each method sets CommandText, and usually Connection, before
	''' it executes.
	''' </summary>
	Dim sqlCommandResources As New OleDb.OleDbCommand
	''' <summary>
	''' Parent node whose children are the tests. Only the two constructors that take a tree set it,
	''' and UpdateTest and DeleteTest read tNode.TreeView as soon as they start.
	''' </summary>
	Private tNode As TreeNode
    Private ID As Integer

    ''' <summary>
    ''' True after GetTestsbyID finds the row and False when it does not; ResumeTest and StopTest
    ''' only save when it is True.
    ''' </summary>
    Public Status As Boolean
    Public Server As String
    Public ScheduleName As String

	Public TestName As String
    Public ServerID As Long
    Public TimeOut As String

    Public Protocol As String
    Public Attempts As Integer
    Public Comments As String
    ''' <summary>
    ''' UpdateTest sets "R" when the stop date is still ahead and "S" otherwise; the list code also
    ''' shows "I" with its own label.
    ''' </summary>
    Public RunStatus As String
    Public TestStartDate As Date
    Public TestStopDate As Date
    Public Schedule As Long
    ''' <summary>
    ''' Number of minutes that UpdateTest adds to StatusDate to work out NextTestTime.
    ''' </summary>
    Public tInterval As Long
    Public LastTestStatus As String
    ''' <summary>
    ''' Base time for the next run in UpdateTest. It is not part of the update statement, so
    ''' changing it only affects the computed NextTestTime.
    ''' </summary>
    Public StatusDate As Date
    Public NextTestTime As Date
    Public TestCount As Long
    Public UTests As Long
    Public STests As Long
    Public CUTests As Long
    Public CSTests As Long
    Public fld1 As String
    Public fld2 As String
    Public fld3 As String
    Public fld4 As String
    Public fld5 As String
    Public fld6 As String
    Public fld7 As String
    Public fld8 As String
    Public fld9 As String
    Public fld10 As String
    Public fld11 As String
    Public fld12 As String
    Public fld13 As String
    Public fld14 As String
    Public fld15 As String
    Public fld16 As String
    Public fld17 As String
    Public fld18 As String
    Public fld19 As String
    Public fld20 As String
    Public fld21 As String
    Public fld22 As String
    Public fld23 As String
    Public fld24 As String
    Public fld25 As String
    Public fld26 As String
    Public fld27 As String
    Public fld28 As String
    Public fld29 As String
    Public fld30 As String

    ''' <summary>
    ''' One-based Collection of ContactAlerts. GetTestsbyID empties and refills it, and UpdateTest
    ''' replaces the test's notification rows with its contents.
    ''' </summary>
    Public NotifyList As Collection

    ''' <summary>
    ''' Loads every test from the query under key aj_461 as a child of t, with each child named
    ''' after the test.
    ''' </summary>
    Public Sub New(ByVal t As TreeNode)
        ' This is passing in the Tests Node
        ' implies that we are going to add the Tests
        ' to the node
        NotifyList = New Collection
        ' The reader below needs an open connection; CloseDB at the end of the constructor
        ' releases it.
        OpenDB(connResources)

        tNode = t

        sqlCommandResources.CommandText = ResourceStrings.GetString("aj_461") 'select ID, name from Tests order by name"
        sqlCommandResources.Connection = connResources

        Dim drResources As OleDb.OleDbDataReader
        Dim t3 As TreeNode
        drResources = sqlCommandResources.ExecuteReader()
        Dim tvParent As TreeView = tNode.TreeView


        ' Sorting is turned off while children are added and turned back on afterwards, so the
        ' tree sorts once instead of on every Add.
        tvParent.Sorted = False
        While drResources.Read
            t3 = New TreeNode(CStr(drResources(ResourceStrings.GetString("aj_462")))) 'name
            ' For a test with ID 7 the tag is "A7", which UpdateTest and DeleteTest later compare
            ' against.
            t3.Tag = "A" & drResources(ResourceStrings.GetString("aj_308")).ToString 'ID
            tNode.Nodes.Add(t3)
        End While
        drResources.Close()
        CloseDB(connResources)
        tvParent.Sorted = True
        tvParent.EndUpdate()


    End Sub
    ''' <summary>
    ''' Leaves tNode as Nothing. Such an instance can load, look up and list tests, but UpdateTest,
    ''' DeleteTest, StopTest and ResumeTest need tNode.TreeView.
    ''' </summary>
    Public Sub New()
        NotifyList = New Collection
    End Sub

    ''' <summary>
    ''' Points tNode at the top-level node whose Tag equals sType. If no root matches, tNode is
    ''' Nothing.
    ''' </summary>
    Public Sub New(ByVal t As TreeView, ByVal sType As String)
        NotifyList = New Collection
        tNode = GetTopNode(t, sType)
    End Sub


    ''' <summary>
    ''' Loads one test by ID. When the row exists, it fills every field, the server and schedule
    ''' names, and NotifyList. When it does not, it resets the fields to the defaults for a new test
    ''' and sets Status to False.
    ''' </summary>
    Public Function GetTestsbyID(ByVal ID As Integer) As Boolean Implements IRecordManager.Open
        'this gets all the information for one Id

        Dim i As Integer
        Dim drResources As OleDb.OleDbDataReader
        Dim CurrentNotify As ContactAlerts

        OpenDB(connResources)
        ' The numeric ID is appended straight onto the query text.
        sqlCommandResources.CommandText = ResourceStrings.GetString("aj_464") & ID

        sqlCommandResources.Connection = connResources
        drResources = sqlCommandResources.ExecuteReader()
        If drResources.Read Then
            'We Got and ID
            Status = True

            ' This assigns the ID parameter, not the field of the same name; the value read back
            ' is what the next two queries append.
            ID = CInt(drResources(ResourceStrings.GetString("aj_308")).ToString)
            TestName = drResources(ResourceStrings.GetString("aj_462")).ToString
            ServerID = CLng(drResources(ResourceStrings.GetString("aj_465")).ToString)
            TimeOut = drResources(ResourceStrings.GetString("aj_466")).ToString

            Protocol = drResources(ResourceStrings.GetString("aj_467")).ToString
            Attempts = CInt(drResources(ResourceStrings.GetString("aj_468")))
            Comments = drResources(ResourceStrings.GetString("aj_469")).ToString
            RunStatus = drResources(ResourceStrings.GetString("aj_470")).ToString
            LastTestStatus = drResources(ResourceStrings.GetString("aj_471")).ToString
            ' A null or non-date column fails IsDate and falls back to Now(), so a missing date
            ' reads as the current time.
            If IsDate(drResources(ResourceStrings.GetString("aj_472"))) Then
                StatusDate = CDate(drResources(ResourceStrings.GetString("aj_472")).ToString)
            Else
                StatusDate = Now()
            End If
            If IsDate(drResources(ResourceStrings.GetString("aj_473"))) Then
                TestStartDate = CDate(drResources(ResourceStrings.GetString("aj_473")).ToString)
            Else
                TestStartDate = Now()
            End If
            If IsDate(drResources(ResourceStrings.GetString("aj_474"))) Then
                TestStopDate = CDate(drResources(ResourceStrings.GetString("aj_474")).ToString)
            Else
                TestStopDate = Now()
            End If

            ' CLng of ToString on a null column becomes CLng(""), which throws, so these numeric
            ' columns must hold values.
            tInterval = CLng(drResources(ResourceStrings.GetString("aj_475")).ToString)
            Schedule = CLng(drResources(ResourceStrings.GetString("aj_476")).ToString)

            If IsDate(drResources(ResourceStrings.GetString("aj_477"))) Then
                NextTestTime = CDate(drResources(ResourceStrings.GetString("aj_477")).ToString)
            Else
                NextTestTime = Now()
            End If

            TestCount = CLng(drResources(ResourceStrings.GetString("aj_478")).ToString)
            UTests = CLng(drResources(ResourceStrings.GetString("aj_479")).ToString)
            STests = CLng(drResources(ResourceStrings.GetString("aj_480")).ToString)

            CUTests = CLng(drResources(ResourceStrings.GetString("aj_481")).ToString)
            CSTests = CLng(drResources(ResourceStrings.GetString("aj_482")).ToString)
            fld1 = drResources(ResourceStrings.GetString("aj_483")).ToString
            fld2 = drResources(ResourceStrings.GetString("aj_484")).ToString
            fld3 = drResources(ResourceStrings.GetString("aj_485")).ToString
            fld4 = drResources(ResourceStrings.GetString("aj_486")).ToString
            fld5 = drResources(ResourceStrings.GetString("aj_487")).ToString
            fld6 = drResources(ResourceStrings.GetString("aj_488")).ToString
            fld7 = drResources(ResourceStrings.GetString("aj_489")).ToString
            fld8 = drResources(ResourceStrings.GetString("aj_490")).ToString
            fld9 = drResources(ResourceStrings.GetString("aj_491")).ToString
            fld10 = drResources(ResourceStrings.GetString("aj_492")).ToString
            fld11 = drResources(ResourceStrings.GetString("aj_493")).ToString
            fld12 = drResources(ResourceStrings.GetString("aj_494")).ToString
            fld13 = drResources(ResourceStrings.GetString("aj_495")).ToString
            fld14 = drResources(ResourceStrings.GetString("aj_496")).ToString
            fld15 = drResources(ResourceStrings.GetString("aj_497")).ToString
            fld16 = drResources(ResourceStrings.GetString("aj_498")).ToString
            fld17 = drResources(ResourceStrings.GetString("aj_499")).ToString
            fld18 = drResources(ResourceStrings.GetString("aj_500")).ToString
            fld19 = drResources(ResourceStrings.GetString("aj_501")).ToString
            fld20 = drResources(ResourceStrings.GetString("aj_502")).ToString
            fld21 = drResources(ResourceStrings.GetString("aj_503")).ToString
            fld22 = drResources(ResourceStrings.GetString("aj_504")).ToString
            fld23 = drResources(ResourceStrings.GetString("aj_505")).ToString
            fld24 = drResources(ResourceStrings.GetString("aj_506")).ToString
            fld25 = drResources(ResourceStrings.GetString("aj_507")).ToString
            fld26 = drResources(ResourceStrings.GetString("aj_508")).ToString
            fld27 = drResources(ResourceStrings.GetString("aj_509")).ToString
            fld28 = drResources(ResourceStrings.GetString("aj_510")).ToString
            fld29 = drResources(ResourceStrings.GetString("aj_511")).ToString
            fld30 = drResources(ResourceStrings.GetString("aj_512")).ToString
            ' The reader must be closed before the same command runs another query on this
            ' connection.
            drResources.Close()
            'we need to get the Server and Schedule Name
            sqlCommandResources.CommandText = ResourceStrings.GetString("aj_513") & ID
            sqlCommandResources.Connection = connResources

            drResources = sqlCommandResources.ExecuteReader()
            ' If this query returns no row, Server and ScheduleName keep whatever values an
            ' earlier load on this object left in them.
            If drResources.Read Then
                Server = drResources(ResourceStrings.GetString("aj_514")).ToString
                ScheduleName = drResources(ResourceStrings.GetString("aj_515")).ToString
            End If
            drResources.Close()
            'Get a listing of all the notificaitons that this tests has
            For i = 1 To NotifyList.Count
                NotifyList.Remove(1)
            Next

            sqlCommandResources.CommandText = ResourceStrings.GetString("aj_517") & ID
            sqlCommandResources.Connection = connResources
            ' For the rest of the method, errors no longer throw. A failed ExecuteReader shows the
            ' error number and description in a message box, and execution carries on with the
            ' next line.
            On Error Resume Next
            drResources = sqlCommandResources.ExecuteReader()
            If Err.Number Then
                MsgBox(ResourceStrings.GetString("aj_518") & CStr(Err.Number) & ResourceStrings.GetString("aj_137") & Err.Description)
            End If
            While drResources.Read
                CurrentNotify = New ContactAlerts
                ' Each notification row becomes one ContactAlerts with its contact ID and eight
                ' Boolean channel flags.
                CurrentNotify.ContactID = CInt(drResources(ResourceStrings.GetString("aj_520"))) 'Contact
                CurrentNotify.HomePhone = CBool(drResources(ResourceStrings.GetString("aj_315"))) 'Table1View.HomePhone
                CurrentNotify.WorkPhone = CBool(drResources(ResourceStrings.GetString("aj_316"))) 'Table1View.WorkPhone
                CurrentNotify.Pager1 = CBool(drResources(ResourceStrings.GetString("aj_318"))) 'Table1View.Pager1
                CurrentNotify.CellPhone = CBool(drResources(ResourceStrings.GetString("aj_317"))) 'Table1View.CellPhone
                CurrentNotify.Pager2 = CBool(drResources(ResourceStrings.GetString("aj_319"))) 'Table1View.Pager2
                CurrentNotify.Pager3 = CBool(drResources(ResourceStrings.GetString("aj_320"))) 'Table1View.Pager3
                CurrentNotify.email1 = CBool(drResources(ResourceStrings.GetString("aj_322"))) 'Table1View.Email1
                CurrentNotify.email2 = CBool(drResources(ResourceStrings.GetString("aj_323"))) 'Table1View.Email2
                NotifyList.Add(CurrentNotify)
            End While
        Else
            ' When no row is found, the fields get the defaults for a new test, so a form bound to
            ' this object starts clean.
            Status = False
            ID = 0
            TestName = ResourceStrings.GetString("aj_46") '""
            Server = ResourceStrings.GetString("aj_46") '""
            ServerID = 0
            TimeOut = ResourceStrings.GetString("aj_46") '""

            Protocol = ResourceStrings.GetString("aj_46") '""
            Attempts = 1
            Comments = ResourceStrings.GetString("aj_46") '""
            RunStatus = ResourceStrings.GetString("aj_521") 'U
            StatusDate = Now()
            TestStartDate = Now()
            ' A new test stops 30 days after the moment it was loaded; when loaded at noon on some
            ' day, the stop date is noon 30 days later.
            TestStopDate = DateAdd(DateInterval.Day, 30, Now())
            tInterval = 0
            Schedule = 0
            LastTestStatus = ResourceStrings.GetString("aj_46") '""
            StatusDate = Now()
            NextTestTime = Now()
            TestCount = 0
            UTests = 0
            STests = 0
            CUTests = 0
            CSTests = 0
            fld1 = ResourceStrings.GetString("aj_46") '""
            fld2 = ResourceStrings.GetString("aj_46") '""
            fld3 = ResourceStrings.GetString("aj_46") '""
            fld4 = ResourceStrings.GetString("aj_46") '""
            fld5 = ResourceStrings.GetString("aj_46") '""
            fld6 = ResourceStrings.GetString("aj_46") '""
            fld7 = ResourceStrings.GetString("aj_46") '""
            fld8 = ResourceStrings.GetString("aj_46") '""
            fld9 = ResourceStrings.GetString("aj_46") '""
            fld10 = ResourceStrings.GetString("aj_46") '""
            fld11 = ResourceStrings.GetString("aj_46") '""
            fld12 = ResourceStrings.GetString("aj_46") '""
            fld13 = ResourceStrings.GetString("aj_46") '""
            fld14 = ResourceStrings.GetString("aj_46") '""
            fld15 = ResourceStrings.GetString("aj_46") '""
            fld16 = ResourceStrings.GetString("aj_46") '""
            fld17 = ResourceStrings.GetString("aj_46") '""
            fld18 = ResourceStrings.GetString("aj_46") '""
            fld19 = ResourceStrings.GetString("aj_46") '""
            fld20 = ResourceStrings.GetString("aj_46") '""
            fld21 = ResourceStrings.GetString("aj_46") '""
            fld22 = ResourceStrings.GetString("aj_46") '""
            fld23 = ResourceStrings.GetString("aj_46") '""
            fld24 = ResourceStrings.GetString("aj_46") '""
            fld25 = ResourceStrings.GetString("aj_46") '""
            fld26 = ResourceStrings.GetString("aj_46") '""
            fld27 = ResourceStrings.GetString("aj_46") '""
            fld28 = ResourceStrings.GetString("aj_46") '""
            fld29 = ResourceStrings.GetString("aj_46") '""
            fld30 = ResourceStrings.GetString("aj_46") '""

        End If
        ' In the found case this closes the notification reader; otherwise it closes the first
        ' reader.
        drResources.Close()
        CloseDB(connResources)

    End Function
    ''' <summary>
    ''' Returns the ID of the test with this name. ExecuteScalar yields Nothing when no row matches,
    ''' and CInt(Nothing) is 0, so 0 means not found.
    ''' </summary>
    Public Function GetIDByName(ByVal rName As String) As Integer Implements IRecordManager.FindID
        OpenDB(connResources)
        ' The name goes through QuoteText before it is appended to the query text.
        sqlCommandResources.CommandText = ResourceStrings.GetString("aj_522") & QuoteText(rName)

        sqlCommandResources.Connection = connResources

        GetIDByName = CInt(sqlCommandResources.ExecuteScalar())
        CloseDB(connResources)

    End Function

    ''' <summary>
    ''' Restarts a test: the next run becomes now, the stop date is pushed ahead if it has passed,
    ''' and the row is saved. Nothing is written when the ID is not found.
    ''' </summary>
    Public Function ResumeTest(ByVal rID As Integer) As Boolean

        'Converts the "S"topped Test -- we set the next date to now
        GetTestsbyID(rID)
        If Status = True Then
            NextTestTime = Now()
            If TestStartDate > Now() Then TestStartDate = Now() 'If we start in the past we will run 'now-ish'
            ' Without this, UpdateTest would see a stop date in the past and save the test as "S".
            ' Moving the stop date to 60 seconds ahead makes it save as "R".
            If TestStopDate < Now() Then TestStopDate = DateAdd(DateInterval.Second, 60, Now())
            ' Do not let the backend run it
            StatusDate = #1/1/1900#
            UpdateTest(rID)
        End If


    End Function
    ''' <summary>
    ''' Stops a test by setting its stop date to now and saving it. Tests that are missing or
    ''' already "S" are left alone.
    ''' </summary>
    Public Function StopTest(ByVal rID As Integer) As Boolean
        'Converts And active Test to Stopped Test 
        GetTestsbyID(rID)
        If Status = True AndAlso RunStatus <> "S" Then
            TestStopDate = Now()
            ' By the time UpdateTest compares TestStopDate with Now(), the clock has not gone
            ' back, so the comparison fails and RunStatus becomes "S".
            UpdateTest(rID)
        End If

    End Function

    Public Function TestTest(ByVal Obj As Object) As Boolean Implements IRecordManager.Update
        'call back function from TestEvent
        'Runs Test
    End Function

    ''' <summary>
    ''' Saves the fields. An ID of 0 means the test is looked up by name first: an existing name is
    ''' updated after confirmation, and an unknown name is inserted. The notification rows are then
    ''' replaced from NotifyList. Returns True only when every statement runs.
    ''' </summary>
    Public Function UpdateTest(ByVal ID As Integer) As Boolean Implements IRecordManager.Save
        Dim rAffected As long
        Dim sSql As String
        Dim tNodeChild As treenode
        Dim lvItem As ListViewItem
        Dim CurrentNotify As ContactAlerts
        Dim i As Integer
        Dim dr As OleDb.OleDbDataReader
        ' Reads tNode at once, so the instance must have been built with a tree.
        Dim tvParent As TreeView = tNode.TreeView
        OpenDB(connResources)
        sqlCommandResources.Connection = connResources
        ' If another test already has this name, the prompt from Aj_1953 must return Ok. Any other
        ' answer returns False with nothing written; Ok overwrites that test's row.
        If ID = 0 Then
            'if ID = 0 then
            sqlCommandResources.CommandText = ResourceStrings.GetString("aj_522") & QuoteText(TestName)
            ' Object is assigned to Integer here, which Option Strict Off allows. No matching row
            ' gives Nothing, which becomes 0 and leads to the insert branch.
            ID = sqlCommandResources.ExecuteScalar()
            If ID > 0 Then
                If Aj_1953((ResourceStrings.GetString("aj_527") & vbCrLf & ResourceStrings.GetString("aj_332")), PutMsgTypes.gblCancelOk, 0) <> MsgBoxResult.Ok Then
                    ID = 0
                    CloseDB(connResources)
                    UpdateTest = False
                    Exit Function
                End If
            End If

        End If

        If ID > 0 Then
            'Update That Test

            'If the StopTime < Now() then the Test State = "S"
            If TestStopDate > Now() Then
                RunStatus = "R" ' if the Test is not stopped it is running... unless stopped

                ' A test that has not started yet has its next run at its start time.
                If TestStartDate > Now() Then
                    NextTestTime = TestStartDate
                ElseIf NextTestTime <> DateAdd(DateInterval.Minute, tInterval, StatusDate) Then
                    NextTestTime = DateAdd(DateInterval.Minute, tInterval, StatusDate)
                    If NextTestTime < Now() Then NextTestTime = Now()
                End If
            Else
                RunStatus = "S" ' if the Test is stopped it is not running
            End If


            ' The statement is built by joining text: strings pass through QuoteText, and numbers
            ' and dates are appended as their text conversion.
            sSql = ResourceStrings.GetString("aj_528") '"update tblTests set "
            sSql = sSql & ResourceStrings.GetString("aj_529") & QuoteText(TestName) & ResourceStrings.GetString("aj_335") '"Name = '" & & "', "
            sSql = sSql & ResourceStrings.GetString("aj_530") & ServerID & ResourceStrings.GetString("aj_335") '"ServerID = " & ServerID & ", "
            sSql = sSql & ResourceStrings.GetString("aj_531") & QuoteText(TimeOut) & ResourceStrings.GetString("aj_335") '"TimeOut = '" & QuoteText(TimeOut) & "', "
            sSql = sSql & ResourceStrings.GetString("aj_532") & QuoteText(Protocol) & ResourceStrings.GetString("aj_335") '"Protocol = '" & QuoteText(Protocol) & "', "
            sSql = sSql & ResourceStrings.GetString("aj_533") & Attempts & ResourceStrings.GetString("aj_335") '"Attempts = " & Attempts & ", "
            sSql = sSql & ResourceStrings.GetString("aj_534") & QuoteText(Comments) & ResourceStrings.GetString("aj_335") '"Comments = '" & QuoteText(Comments) & "', "
            sSql = sSql & ResourceStrings.GetString("aj_535") & QuoteText(RunStatus) & ResourceStrings.GetString("aj_335") '"RunStatus = '" & QuoteText(RunStatus) & "', "
            sSql = sSql & ResourceStrings.GetString("aj_536") & NextTestTime & ResourceStrings.GetString("aj_537") '"NextTestTime = #" & & "#, "
            sSql = sSql & ResourceStrings.GetString("aj_538") & TestStopDate & ResourceStrings.GetString("aj_537") '"TestStopDate = #" & & "#, "
            sSql = sSql & ResourceStrings.GetString("aj_539") & tInterval & ResourceStrings.GetString("aj_335") '"tInterval = " & tInterval & ", "
            sSql = sSql & ResourceStrings.GetString("aj_540") & Schedule & ResourceStrings.GetString("aj_335") '"Schedule = " & Schedule & ", "
            ' The same NextTestTime is written to this second column as well, so after a save both
            ' columns hold the same time.
            sSql = sSql & ResourceStrings.GetString("aj_541") & NextTestTime & ResourceStrings.GetString("aj_537") '"NextScheduledRun = #" & NextTestTime & "#, "
            sSql = sSql & ResourceStrings.GetString("aj_542") & QuoteText(fld1) & ResourceStrings.GetString("aj_335") '"fld1 = '" & & "', "
            sSql = sSql & ResourceStrings.GetString("aj_543") & QuoteText(fld2) & ResourceStrings.GetString("aj_335") '"fld2 = '" & & "', "
            sSql = sSql & ResourceStrings.GetString("aj_544") & QuoteText(fld3) & ResourceStrings.GetString("aj_335") '"fld3 = '" & & "', "
            sSql = sSql & ResourceStrings.GetString("aj_545") & QuoteText(fld4) & ResourceStrings.GetString("aj_335") '"fld4 = '" & & "', "
            sSql = sSql & ResourceStrings.GetString("aj_546") & QuoteText(fld5) & ResourceStrings.GetString("aj_335") '"fld5 = '" & & "', "
            sSql = sSql & ResourceStrings.GetString("aj_547") & QuoteText(fld6) & ResourceStrings.GetString("aj_335") '"fld6 = '" & & "', "
            sSql = sSql & ResourceStrings.GetString("aj_548") & QuoteText(fld7) & ResourceStrings.GetString("aj_335") '"fld7 = '" & & "', "
            sSql = sSql & ResourceStrings.GetString("aj_549") & QuoteText(fld8) & ResourceStrings.GetString("aj_335") '"fld8 = '" & & "', "
            sSql = sSql & ResourceStrings.GetString("aj_550") & QuoteText(fld9) & ResourceStrings.GetString("aj_335") '"fld9 = '" & & "', "
            sSql = sSql & ResourceStrings.GetString("aj_551") & QuoteText(fld10) & ResourceStrings.GetString("aj_335") '"fld10 = '" & & "', "
            sSql = sSql & ResourceStrings.GetString("aj_552") & QuoteText(fld11) & ResourceStrings.GetString("aj_335") '"fld11 = '" & & "', "
            sSql = sSql & ResourceStrings.GetString("aj_553") & QuoteText(fld12) & ResourceStrings.GetString("aj_335") '"fld12 = '" & & "', "
            sSql = sSql & ResourceStrings.GetString("aj_554") & QuoteText(fld13) & ResourceStrings.GetString("aj_335") '"fld13 = '" & & "', "
            sSql = sSql & ResourceStrings.GetString("aj_555") & QuoteText(fld14) & ResourceStrings.GetString("aj_335") '"fld14 = '" & & "', "
            sSql = sSql & ResourceStrings.GetString("aj_556") & QuoteText(fld15) & ResourceStrings.GetString("aj_335") '"fld15 = '" & & "', "
            sSql = sSql & ResourceStrings.GetString("aj_557") & QuoteText(fld16) & ResourceStrings.GetString("aj_335") '"fld16 = '" & & "', "
            sSql = sSql & ResourceStrings.GetString("aj_558") & QuoteText(fld17) & ResourceStrings.GetString("aj_335") '"fld17 = '" & & "', "
            sSql = sSql & ResourceStrings.GetString("aj_559") & QuoteText(fld18) & ResourceStrings.GetString("aj_335") '"fld18 = '" & & "', "
            sSql = sSql & ResourceStrings.GetString("aj_560") & QuoteText(fld19) & ResourceStrings.GetString("aj_335") '"fld19 = '" & & "', "
            sSql = sSql & ResourceStrings.GetString("aj_561") & QuoteText(fld20) & ResourceStrings.GetString("aj_335") '"fld20 = '" & & "', "
            sSql = sSql & ResourceStrings.GetString("aj_562") & QuoteText(fld21) & ResourceStrings.GetString("aj_335") '"fld21 = '" & & "', "
            sSql = sSql & ResourceStrings.GetString("aj_563") & QuoteText(fld22) & ResourceStrings.GetString("aj_335") '"fld22 = '" & & "', "
            sSql = sSql & ResourceStrings.GetString("aj_564") & QuoteText(fld23) & ResourceStrings.GetString("aj_335") '"fld23 = '" & & "', "
            sSql = sSql & ResourceStrings.GetString("aj_565") & QuoteText(fld24) & ResourceStrings.GetString("aj_335") '"fld24 = '" & & "', "
            sSql = sSql & ResourceStrings.GetString("aj_566") & QuoteText(fld25) & ResourceStrings.GetString("aj_335") '"fld25 = '" & & "', "
            sSql = sSql & ResourceStrings.GetString("aj_567") & QuoteText(fld26) & ResourceStrings.GetString("aj_335") '"fld26 = '" & & "', "
            sSql = sSql & ResourceStrings.GetString("aj_568") & QuoteText(fld27) & ResourceStrings.GetString("aj_335") '"fld27 = '" & & "', "
            sSql = sSql & ResourceStrings.GetString("aj_569") & QuoteText(fld28) & ResourceStrings.GetString("aj_335") '"fld28 = '" & & "', "
            sSql = sSql & ResourceStrings.GetString("aj_570") & QuoteText(fld29) & ResourceStrings.GetString("aj_335") '"fld29 = '" & & "', "
            ' The last column has no separator after it because the where clause follows.
            sSql = sSql & ResourceStrings.GetString("aj_571") & QuoteText(fld30) '"fld30 = '" & & "', "
            sSql = sSql & ResourceStrings.GetString("aj_572") & ID '" where ID = " & ID)

            sqlCommandResources.CommandText = sSql
            Try
                ' On failure, a message is shown, the connection is closed and the method returns
                ' False. The notification rows are not touched.
                rAffected = sqlCommandResources.ExecuteNonQuery()
            Catch tExp As Exception
                Aj_1953(ResourceStrings.GetString("aj_352") & tExp.Message, PutMsgTypes.gblError, 0)
                CloseDB(connResources)
                UpdateTest = False
                Exit Function
            End Try


            ' Take care of the main tree
            For Each tNodeChild In tNode.Nodes
                If tNodeChild.Tag.ToString = "A" & ID.ToString Then
                    tNodeChild.Text = TestName
                    tvParent.EndUpdate()
                    Exit For
                End If
            Next

            ' The list row is refreshed only while the list view holds tests. Mid(Tag, 2) strips
            ' the "A", so "A12" gives 12.
            If gblcSelectedType = "A" Then

                For Each lvItem In gbllDisplay.Items
                    If CInt(Mid(lvItem.Tag.ToString, 2)) = ID Then
                        PlaceItemsinList(lvItem)
                        Exit For
                    End If
                Next

            End If


        Else
            'Insert This Test
            sSql = ResourceStrings.GetString("aj_573") '"insert into tblTests ("
            sSql = sSql & ResourceStrings.GetString("aj_574")
            sSql = sSql & ResourceStrings.GetString("aj_575") & QuoteText(TestName) & ResourceStrings.GetString("aj_128") '"Name, "
            sSql = sSql & ServerID & ResourceStrings.GetString("aj_128") '"ServerID, "
            sSql = sSql & QuoteText(TimeOut) & ResourceStrings.GetString("aj_335") '"TimeOut, "
            sSql = sSql & QuoteText(Protocol) & ResourceStrings.GetString("aj_335") '"Protocol, "
            sSql = sSql & Attempts & ResourceStrings.GetString("aj_335") '"Attempts, "
            sSql = sSql & QuoteText(Comments) & ResourceStrings.GetString("aj_335") '"Comments, "
            sSql = sSql & QuoteText(RunStatus) & ResourceStrings.GetString("aj_576") '"RunStatus, "
            sSql = sSql & TestStartDate & ResourceStrings.GetString("aj_577") '"TestStartDate, "
            sSql = sSql & TestStopDate & ResourceStrings.GetString("aj_537") '"TestStopDate, "
            sSql = sSql & Schedule & ResourceStrings.GetString("aj_335") '"Schedule, "
            sSql = sSql & tInterval & ResourceStrings.GetString("aj_576") '"tInterval, "
            ' The inserted row's next test time is its start date, whatever NextTestTime holds.
            sSql = sSql & TestStartDate & ResourceStrings.GetString("aj_537") '"NextTestTime, "
            sSql = sSql & TestCount & ResourceStrings.GetString("aj_335") '"TestCount, "
            sSql = sSql & UTests & ResourceStrings.GetString("aj_335") '"UTests, "
            sSql = sSql & STests & ResourceStrings.GetString("aj_335") '"STests, "
            sSql = sSql & CUTests & ResourceStrings.GetString("aj_335") '"CUTests, "
            sSql = sSql & CSTests & ResourceStrings.GetString("aj_335") '"CSTests, "
            sSql = sSql & QuoteText(fld1) & ResourceStrings.GetString("aj_335") '"fld1, "
            sSql = sSql & QuoteText(fld2) & ResourceStrings.GetString("aj_335") '"fld2, "
            sSql = sSql & QuoteText(fld3) & ResourceStrings.GetString("aj_335") '"fld3, "
            sSql = sSql & QuoteText(fld4) & ResourceStrings.GetString("aj_335") '"fld4, "
            sSql = sSql & QuoteText(fld5) & ResourceStrings.GetString("aj_335") '"fld5, "
            sSql = sSql & QuoteText(fld6) & ResourceStrings.GetString("aj_335") '"fld6, "
            sSql = sSql & QuoteText(fld7) & ResourceStrings.GetString("aj_335") '"fld7, "
            sSql = sSql & QuoteText(fld8) & ResourceStrings.GetString("aj_335") '"fld8, "
            sSql = sSql & QuoteText(fld9) & ResourceStrings.GetString("aj_335") '"fld9, "
            sSql = sSql & QuoteText(fld10) & ResourceStrings.GetString("aj_335") '"fld10, "
            sSql = sSql & QuoteText(fld11) & ResourceStrings.GetString("aj_335") '"fld11, "
            sSql = sSql & QuoteText(fld12) & ResourceStrings.GetString("aj_335") '"fld12, "
            sSql = sSql & QuoteText(fld13) & ResourceStrings.GetString("aj_335") '"fld13, "
            sSql = sSql & QuoteText(fld14) & ResourceStrings.GetString("aj_335") '"fld14, "
            sSql = sSql & QuoteText(fld15) & ResourceStrings.GetString("aj_335") '"fld15, "
            sSql = sSql & QuoteText(fld16) & ResourceStrings.GetString("aj_335") '"fld16, "
            sSql = sSql & QuoteText(fld17) & ResourceStrings.GetString("aj_335") '"fld17, "
            sSql = sSql & QuoteText(fld18) & ResourceStrings.GetString("aj_335") '"fld18, "
            sSql = sSql & QuoteText(fld19) & ResourceStrings.GetString("aj_335") '"fld19, "
            sSql = sSql & QuoteText(fld20) & ResourceStrings.GetString("aj_578") '"fld20 )"

            sqlCommandResources.CommandText = sSql

            Try
                rAffected = sqlCommandResources.ExecuteNonQuery()
            Catch tExp As Exception
                Aj_1953(ResourceStrings.GetString("aj_352") & tExp.Message, PutMsgTypes.gblError, 0)
                CloseDB(connResources)
                UpdateTest = False
                Exit Function
            End Try

            ' The first row in descending ID order, meaning the highest ID, is taken as the row
            ' just inserted. It supplies the new node and the list item.
            sqlCommandResources.CommandText = ResourceStrings.GetString("aj_579") '"select * from tblTests order by id desc"
            dr = sqlCommandResources.ExecuteReader()
            If dr.Read Then
                tNodeChild = New TreeNode(dr(ResourceStrings.GetString("aj_514")).ToString & ResourceStrings.GetString("aj_335") & dr(ResourceStrings.GetString("aj_467")).ToString) 'Protocol
                tNodeChild.Tag = "A" & dr(ResourceStrings.GetString("aj_308")).ToString
                tNode.Nodes.Add(tNodeChild)
                tvParent.EndUpdate()
                ' The text of the new ID becomes an Integer through implicit conversion, so the
                ' notification rows below are keyed to the new test.
                ID = dr(ResourceStrings.GetString("aj_308")).ToString 'Getting the Test's ID after Update 
            End If

            ' AddItemToList reads the current row of dr, the same row used for the tree node; the
            ' list is then re-sorted to place it.
            If gblcSelectedType = "A" Then AddItemToList(gbllDisplay, dr)
            If gblcSelectedType = "A" Then gbllDisplay.Sort()
            dr.Close()

        End If

        'Notificaiton Records
        sSql = ResourceStrings.GetString("aj_580") 'delete tblTestNotify where testid = "
        sSql = sSql & ID
        sqlCommandResources.CommandText = sSql

        Try
            rAffected = sqlCommandResources.ExecuteNonQuery()
        Catch tExp As Exception
            Aj_1953(ResourceStrings.GetString("aj_352") & tExp.Message, PutMsgTypes.gblError, 0)
            CloseDB(connResources)
            UpdateTest = False
            Exit Function
        End Try

        ' One insert per ContactAlerts; the Boolean flags are appended as the text True or False.
        ' An empty NotifyList leaves the test with no notification rows.
        For i = 1 To NotifyList.Count
            ' Collection items are Object, and this assignment relies on Option Strict Off.
            CurrentNotify = NotifyList.Item(i)
            sSql = ResourceStrings.GetString("aj_581") '"insert into tblTestNotify("
            sSql = sSql & ResourceStrings.GetString("aj_582") & ResourceStrings.GetString("aj_575") & ID & ResourceStrings.GetString("aj_128")
            sSql = sSql & CurrentNotify.ContactID & ResourceStrings.GetString("aj_335") '"ContactID, "
            sSql = sSql & CurrentNotify.HomePhone & ResourceStrings.GetString("aj_335") '"HomePhone, "
            sSql = sSql & CurrentNotify.WorkPhone & ResourceStrings.GetString("aj_335") '"WorkPhone, "
            sSql = sSql & CurrentNotify.Pager1 & ResourceStrings.GetString("aj_335") '"Pager1, "
            sSql = sSql & CurrentNotify.CellPhone & ResourceStrings.GetString("aj_335") '"CellPhone, "
            sSql = sSql & CurrentNotify.Pager2 & ResourceStrings.GetString("aj_335") '"Pager2, "
            sSql = sSql & CurrentNotify.Pager3 & ResourceStrings.GetString("aj_335") '"Pager3, "
            sSql = sSql & CurrentNotify.email1 & ResourceStrings.GetString("aj_335") '"email1, "
            sSql = sSql & CurrentNotify.email2 & ResourceStrings.GetString("aj_578") '"email2 )"

            sqlCommandResources.CommandText = sSql

            Try
                rAffected = sqlCommandResources.ExecuteNonQuery
            Catch tExp As Exception
                Aj_1953(ResourceStrings.GetString("aj_352") & tExp.Message, PutMsgTypes.gblError, 0)
                CloseDB(connResources)
                UpdateTest = False
                Exit Function
            End Try

        Next


        CloseDB(connResources)
        UpdateTest = True

    End Function


    ''' <summary>
    ''' Deletes the test row and its related rows in one transaction, then removes the test from the
    ''' tree and the list. An ID of 0 or less does nothing and returns True. A failure rolls back,
    ''' leaves the UI as it was and returns False.
    ''' </summary>
    Public Function DeleteTest(ByVal ID As Integer) As Boolean Implements IRecordManager.Delete
        'Removes Test records
        'Removes Tests - Date - Help - Testing - Notificicaiton
        Dim rAffected As long
        Dim sSql As String
        Dim tNodeChild As treenode
        Dim lvItem As ListViewItem
        ' tNode is read even when ID is 0, so this also needs an instance built with a tree.
        Dim tvParent As TreeView = tNode.TreeView

        If ID > 0 Then
            OpenDB(connResources)
            sqlCommandResources.Connection = connResources

            Dim sqlTrans As OleDb.OleDbTransaction
            sqlTrans = connResources.BeginTransaction
            ' Joining the command to the transaction makes all four deletes commit together or not
            ' at all.
            sqlCommandResources.Transaction = sqlTrans

            Try
                sSql = ResourceStrings.GetString("aj_583") '"Delete from tblTests where "
                sSql = sSql & ResourceStrings.GetString("aj_351") & ID '"ID=" & ID

                sqlCommandResources.CommandText = sSql
                rAffected = sqlCommandResources.ExecuteNonQuery()

                sSql = ResourceStrings.GetString("aj_584") & ID '"delete tblTestHouses where test = "
                sqlCommandResources.CommandText = sSql
                sqlCommandResources.ExecuteNonQuery()

                sSql = ResourceStrings.GetString("aj_363") & ID '"delete tblTestNotify where testid = "
                sqlCommandResources.CommandText = sSql
                sqlCommandResources.ExecuteNonQuery()

                sSql = ResourceStrings.GetString("aj_585") & ID '"delete tblTestNotifyDetails where "
                sqlCommandResources.CommandText = sSql
                sqlCommandResources.ExecuteNonQuery()

                sqlTrans.Commit()
            Catch tExp As Exception
                ' Rolls back any deletes that already ran in this transaction.
                sqlTrans.Rollback()
                Aj_1953(ResourceStrings.GetString("aj_365") & tExp.Message, PutMsgTypes.gblError, 0)
                DeleteTest = False
                ' Leaving from inside Catch still runs Finally, so the connection is closed on
                ' this path too.
                Exit Function
            Finally
                CloseDB(connResources)
            End Try

            ' Take care of the main tree
            For Each tNodeChild In tNode.Nodes
                If tNodeChild.Tag.ToString = "A" & ID.ToString Then
                    tNodeChild.Remove()
                    tvParent.EndUpdate()
                    Exit For
                End If
            Next

            ' take care of the list if it is loaded
            For Each lvItem In gbllDisplay.Items
                If lvItem.Tag.ToString = "A" & ID.ToString Then
                    lvItem.Remove()
                    Exit For
                End If
            Next

        End If
        DeleteTest = True
    End Function

    ''' <summary>
    ''' Appends one list item per row of the query under key aj_586. The view is not cleared first,
    ''' so callers clear it if they want a fresh list.
    ''' </summary>
    Public Function LoadAllTests(ByVal lv As ListView) As Boolean Implements IRecordManager.FillList
        'Loads all the tests into the ListView for paging
        Dim drResources As OleDb.OleDbDataReader

        OpenDB(connResources)
        'SQL Command
        sqlCommandResources.CommandText = ResourceStrings.GetString("aj_586")
        sqlCommandResources.Connection = connResources

        drResources = sqlCommandResources.ExecuteReader()
        While drResources.Read
            AddItemToList(lv, drResources)
        End While
        drResources.Close()
        CloseDB(connResources)


    End Function

    ''' <summary>
    ''' Builds a ten-column item: name, server, protocol, state, last result, next run, stop date,
    ''' test count, STests and UTests. PlaceItemsinList and UpdItemsAsync address columns 1 to 9 by
    ''' these same positions.
    ''' </summary>
    Private Function AddItemToList(ByVal lv As ListView, ByVal dr As OleDb.OleDbDataReader) As Boolean

        ' Addes an item to a ListView
        AddItemToList = True

        Dim l As New ListViewItem
        l.Text = dr(ResourceStrings.GetString("aj_462")).ToString 'Name
        l.SubItems.Add(dr(ResourceStrings.GetString("aj_514")).ToString) 'Server
        l.SubItems.Add(dr(ResourceStrings.GetString("aj_467")).ToString) 'Protocol
        ' "S" and "I" get their own labels; every other state, including "R" and the new-test
        ' default, gets the aj_589 label.
        If dr(ResourceStrings.GetString("aj_470")).ToString = "S" Then  'State
            l.SubItems.Add(ResourceStrings.GetString("aj_587")) 'Manually Stopped
        ElseIf dr(ResourceStrings.GetString("aj_470")).ToString = "I" Then
            l.SubItems.Add(ResourceStrings.GetString("aj_588")) 'NT Service Intialization
        Else
            l.SubItems.Add(ResourceStrings.GetString("aj_589")) 'Pass Fail
        End If
        ' A result is shown only after at least one run. "P" gets the pass label, any other value
        ' the fail label, and a count of 0 gets N/A.
        If CInt(dr(ResourceStrings.GetString("aj_478")).ToString) > 0 Then 'TestCount
            If dr(ResourceStrings.GetString("aj_471")).ToString = "P" Then 'LastTestStatus
                l.SubItems.Add(ResourceStrings.GetString("aj_590")) 'Pass
            Else
                l.SubItems.Add(ResourceStrings.GetString("aj_591")) 'Fail
            End If
        Else
            l.SubItems.Add(ResourceStrings.GetString("aj_592")) 'N/A
        End If
        ' Stopped tests show N/A instead of a next run time.
        If dr(ResourceStrings.GetString("aj_470")).ToString = "S" Then 'RunSTatus
            l.SubItems.Add(ResourceStrings.GetString("aj_592")) 'N/A
        Else
            l.SubItems.Add(dr(ResourceStrings.GetString("aj_477")).ToString) 'NextTestTime
        End If
        ' Any time on 12/31/2099 counts as having no end, so the stop date is shown with the
        ' aj_593 label.
        If CDate(dr(ResourceStrings.GetString("aj_474"))).Date = #12/31/2099# Then 'TestStopDate
            l.SubItems.Add(ResourceStrings.GetString("aj_593")) 'Never
        Else
            l.SubItems.Add(dr(ResourceStrings.GetString("aj_474")).ToString)
        End If
        l.SubItems.Add(dr(ResourceStrings.GetString("aj_478")).ToString) 'TestCount
        l.SubItems.Add(dr(ResourceStrings.GetString("aj_480")).ToString) 'STests
        l.SubItems.Add(dr(ResourceStrings.GetString("aj_479")).ToString) 'NUTests
        l.Tag = "A" & dr(ResourceStrings.GetString("aj_308")).ToString 'ID
        lv.Items.Add(l)

    End Function

    ''' <summary>
    ''' Writes the in-memory fields into an existing item laid out by AddItemToList, so l must
    ''' already have SubItems 1 to 9. Server shows the name from the last GetTestsbyID.
    ''' </summary>
    Private Function PlaceItemsinList(ByVal l As ListViewItem) As Boolean

        l.SubItems(1).Text = Server 'Server
        l.SubItems(2).Text = Protocol 'Protocol
        If RunStatus = "S" Then  'State
            l.SubItems(3).Text = ResourceStrings.GetString("aj_587") 'Manually Stopped
        ElseIf RunStatus = "I" Then
            l.SubItems(3).Text = ResourceStrings.GetString("aj_588") 'NT Service Intialization
        Else
            l.SubItems(3).Text = ResourceStrings.GetString("aj_589") 'Pass Fail
        End If
        If TestCount > 0 Then 'TestCount
            If LastTestStatus = "P" Then 'LastTestStatus
                l.SubItems(4).Text = ResourceStrings.GetString("aj_590") 'Pass
            Else
                l.SubItems(4).Text = ResourceStrings.GetString("aj_591") 'Fail
            End If
        Else
            l.SubItems(4).Text = ResourceStrings.GetString("aj_592") 'N/A
        End If
        If RunStatus.ToString = "S" Then 'RunSTatus
            l.SubItems(5).Text = ResourceStrings.GetString("aj_592") 'N/A
        Else
            l.SubItems(5).Text = NextTestTime.ToString 'NextTestTime
        End If
        If TestStopDate.Date = #12/31/2099# Then 'TestStopDate
            l.SubItems(6).Text = ResourceStrings.GetString("aj_593") 'Never
        Else
            l.SubItems(6).Text = TestStopDate.ToString
        End If
        l.SubItems(7).Text = TestCount.ToString 'TestCount
        l.SubItems(8).Text = STests.ToString 'STests
        l.SubItems(9).Text = UTests.ToString 'NUTests
        ' The list is re-sorted only when the name changed, not on every save.
        If l.Text <> TestName Then
            l.Text = TestName 'Name
            gbllDisplay.Sort()
        End If

    End Function

    ''' <summary>
    ''' Refreshes one list item from the database using its own connection and command, leaving
    ''' connResources and sqlCommandResources alone. Nothing changes if the test row is gone or no
    ''' item carries its tag.
    ''' </summary>
    Public Function UpdLViewTest(ByVal rID As Integer) As Boolean
        'Update the values in the Listview
        Dim rData As OleDb.OleDbDataReader
        Dim rlv As New OleDb.OleDbConnection
        Dim rSql As New OleDb.OleDbCommand
        Dim lvItem As ListViewItem

        OpenDB(rlv)

        'SQL Command
        rSql.CommandText = ResourceStrings.GetString("aj_513") & rID
        rSql.Connection = rlv


        rData = rSql.ExecuteReader()
        If rData.Read Then 'If the Test still exists
            For Each lvItem In gbllDisplay.Items
                If lvItem.Tag.ToString = "A" & rID.ToString Then
                    UpdItemsAsync(lvItem, rData)
                    Exit For
                End If
            Next
        End If
        rData.Close()
        CloseDB(rlv)

    End Function
    ''' <summary>
    ''' Refreshes an existing item from the reader's current row using the AddItemToList column
    ''' layout. It updates columns 2 to 9 and the name, leaving column 1, the server, as it was.
    ''' </summary>
    Private Function UpdItemsAsync(ByVal l As ListViewItem, ByVal dr As OleDb.OleDbDataReader) As Boolean
        l.SubItems(2).Text = dr(ResourceStrings.GetString("aj_467")).ToString 'Protocol
        If dr(ResourceStrings.GetString("aj_470")).ToString = "S" Then  'State
            l.SubItems(3).Text = ResourceStrings.GetString("aj_587") 'Manually Stopped
        ElseIf dr(ResourceStrings.GetString("aj_470")).ToString = "I" Then
            l.SubItems(3).Text = ResourceStrings.GetString("aj_588") 'NT Service Intialization
        Else
            l.SubItems(3).Text = ResourceStrings.GetString("aj_589") 'Pass Fail
        End If
        If CInt(dr(ResourceStrings.GetString("aj_478")).ToString) > 0 Then 'TestCount
            If dr(ResourceStrings.GetString("aj_471")).ToString = "P" Then 'LastTestStatus
                l.SubItems(4).Text = ResourceStrings.GetString("aj_590") 'Pass
            Else
                l.SubItems(4).Text = ResourceStrings.GetString("aj_591") 'Fail
            End If
        Else
            l.SubItems(4).Text = ResourceStrings.GetString("aj_592") 'N/A
        End If
        If dr(ResourceStrings.GetString("aj_470")).ToString = "S" Then 'RunSTatus
            l.SubItems(5).Text = ResourceStrings.GetString("aj_592") 'N/A
        Else
            l.SubItems(5).Text = dr(ResourceStrings.GetString("aj_477")).ToString 'NextTestTime
        End If
        If CDate(dr(ResourceStrings.GetString("aj_474"))).Date = #12/31/2099# Then 'TestStopDate
            l.SubItems(6).Text = ResourceStrings.GetString("aj_593") 'Never
        Else
            l.SubItems(6).Text = dr(ResourceStrings.GetString("aj_474")).ToString
        End If
        l.SubItems(7).Text = dr(ResourceStrings.GetString("aj_478")).ToString 'TestCount
        l.SubItems(8).Text = dr(ResourceStrings.GetString("aj_480")).ToString 'STests
        l.SubItems(9).Text = dr(ResourceStrings.GetString("aj_479")).ToString 'NUTests
        l.Text = dr(ResourceStrings.GetString("aj_462")).ToString 'Name
    End Function

    ''' <summary>
    ''' Searches only the root nodes of t and returns the first whose Tag equals sType, or Nothing
    ''' when none does. Comparing the Object Tag with a String depends on Option Strict Off.
    ''' </summary>
    Private Function GetTopNode(ByVal t As TreeView, ByVal sType As String) As TreeNode
        Dim n As TreeNode
        For Each n In t.Nodes
            If n.Tag = sType Then
                GetTopNode = n
                Exit Function
            End If
        Next
        Return Nothing
    End Function
End Class
