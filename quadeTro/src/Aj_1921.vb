Option Strict Off
Option Explicit On 
Friend Module Aj_1921
    Public obnetoMainref As Aj_1620
    Public tt As Aj_706
    Public gbllDisplay As ListView
    Public gblTree As TreeView
    Public gblcSelectedType As String
    Public icoGreen As Icon
    Public icoRed As Icon
    Public icoYellow As Icon
    Public icoMaroon As Icon
    ''' <summary>
    ''' Kept between the two Main calls so that Main(False) can dispose the splash that Main(True)
    ''' created.
    ''' </summary>
    Private frmsplash As Aj_1
    Private mDBUserID As String = "Admin"
    Private mDBPassword As String = "<DB_PASSWORD>"
    Public Structure Rptinfo
        Dim rptDispName As String
        Dim rptFileName As String
        Dim rptTblName As String
        Dim rptDateNeeded As Boolean
        Dim rptServerNeeded As Boolean
    End Structure

    ''' <summary>
    ''' Main(True) must run first: it creates g and tt, which SetupHelp and GetToolTip read.
    ''' Main(False) then disposes the splash, so it needs that earlier call.
    ''' </summary>
    Public Sub Main(ByVal bStartup As Boolean)
        Const cbStart As Boolean = True
        If bStartup = False Then
            frmsplash.Dispose()
        ElseIf bStartup = cbStart Then
            g = New ScoutSettings
            g.Refresh()
            frmsplash = New Aj_1
            frmsplash.Show()
            frmsplash.Refresh()
            StartUp()
        End If
    End Sub

    Private Function StartUp()

        tt = New Aj_706

    End Function
    Public Function Aj_1939() As MsgBoxResult

        Aj_1939 = MsgBox("Date in Data Base too big to Display" & vbCrLf & "Refine your Display filter.", MsgBoxStyle.YesNoCancel, "quadeTro Network Monitor")

    End Function

    ''' <summary>
    ''' Opens a new Aj_1987 and hands back its list box so the caller can add lines to it. Clearing
    ''' Tag keeps the window open on clicks until Tag becomes "Done".
    ''' </summary>
    Public Function Aj_1941() As ListBox

        Dim a2 As New Aj_1987
        a2.Show()
        a2.ListBox1.Tag = ""
        Aj_1941 = a2.ListBox1

    End Function
    ''' <summary>
    ''' Uses obnetoMainref, so the main form must already be assigned. The bDBVersionID set here is
    ''' what Epilogue checks.
    ''' </summary>
    Public Sub Prologue(ByVal f As Form)
        f.Icon = obnetoMainref.Icon
        bDBVersionID = IsVersionValid("")
        iVersionKey = TrialDaysLeft()
        'Have to setup Help here.....
        Dim namedhelp As New HelpProvider
        Dim t As New ToolTip
        SetupHelp(f, t, namedhelp)


    End Sub

    Public Sub Epilogue(ByVal f As Form)
        If bDBVersionID = False Then
            EndProgram(True)
        End If

    End Sub

    Public Sub SetupHelp(ByRef o As Object, ByRef t As ToolTip, ByVal hp As HelpProvider)
        Dim rm As Resources.ResourceManager
        Dim Ref As String
        Dim Resource As String
        Dim Topic As System.Windows.Forms.HelpNavigator
        Dim Pos As Object
        t.ShowAlways = True
        ' The delays come from g, so this fails if Main(True) has not run.
        t.AutoPopDelay = CInt(g.AutoPopDelay)
        t.InitialDelay = CInt(g.InitialDelay)
        t.ReshowDelay = CInt(g.ReshowDelay)

        rm = New System.Resources.ResourceManager("quadeTro.Aj_1620", GetType(Aj_1620).Assembly)
        ' The type name is the default key. An uppercased Tag replaces it. If Tag is missing, the
        ' failed late-bound call is logged and the type name is kept.
        Ref = o.GetType.ToString
        Try
            Ref = CStr(o.tag.toupper)
        Catch e As Exception
            WriteLog("Help Ref not defined on " & o.GetType.ToString, "INFO")
        End Try
        ' Drops everything up to the first dot. Example: Tag "quadeTro.Options" becomes
        ' "QUADETRO.OPTIONS" and then "OPTIONS".
        Pos = ref.indexof(".")
        If Pos >= 0 Then
            Ref = Ref.Substring(Pos + 1)
        End If
        Resource = rm.GetObject(Ref)
        ' With no matching resource, a placeholder text is used and help opens at the table of
        ' contents instead of a topic.
        If Resource Is Nothing Then
            Resource = "No help information available at this time.  New information is being added Every day.  Check Back again."
            Topic = System.Windows.Forms.HelpNavigator.TableOfContents
        Else
            Topic = System.Windows.Forms.HelpNavigator.Topic
        End If
        ' This HTML text becomes the help keyword for every child control.
        Resource = "<HTML> <body bgcolor=" & Chr(34) & "#B9D5FF" & Chr(34) & ">" & Resource & " </body></HTML>"
        hp.HelpNamespace = AddSlash(g.AppPath) & "\quadeTroHelp.chm"
        LoadHelp(o, t, hp, Resource, Topic)
    End Sub
    ''' <summary>
    ''' Recurses into containers, so nested controls get the same navigator and keyword as the
    ''' top-level ones. The form passed in gets none itself.
    ''' </summary>
    Private Function LoadHelp(ByVal o As Object, ByVal t As ToolTip, ByVal hp As HelpProvider, ByVal Ref As String, ByVal Topic As System.Windows.Forms.HelpNavigator) As Boolean

        Dim c As Control

        For Each c In o.Controls
            GetToolTip(c, t)
            hp.SetHelpNavigator(c, Topic)
            hp.SetHelpKeyword(c, Ref)
            hp.SetShowHelp(c, True)
            If c.Controls.Count > 0 Then
                LoadHelp(c, t, hp, Ref, Topic)
            End If
        Next

    End Function

    Private Function GetToolTip(ByVal c As Control, ByVal t As ToolTip) As Boolean

        ' The tooltip text comes from tt, so StartUp must have run.
        t.SetToolTip(c, tt.Aj_708(c))
        Return True
    End Function
    Public Function Aj_1953(ByVal szMsg As String, ByVal ilevel As PutMsgTypes, Optional ByVal bkeys As Integer = 0) As Integer
        Dim ikeys As Long
        If ilevel = 0 Then ikeys = 0
        ' The two values are joined as strings and converted back to a number. Example: bkeys 4
        ' gives "04", which becomes 4, so ikeys ends up equal to bkeys.
        ikeys = CStr(ikeys) + CStr(bkeys)

        ' Warning, error and critical levels all show the exclamation icon. A level not listed
        ' returns 0 without showing anything.
        Select Case ilevel
            Case PutMsgTypes.gblInfo
                Aj_1953 = MsgBox(szMsg, ikeys Or MsgBoxStyle.Information, "quadeTro Network Monitor")
            Case PutMsgTypes.gblWarning
                Aj_1953 = MsgBox(szMsg, ikeys Or MsgBoxStyle.Exclamation, "quadeTro Network Monitor")
            Case PutMsgTypes.gblError
                Aj_1953 = MsgBox(szMsg, ikeys Or MsgBoxStyle.Exclamation, "quadeTro Network Monitor")
            Case PutMsgTypes.gblCriticalError
                Aj_1953 = MsgBox(szMsg, ikeys Or MsgBoxStyle.Exclamation, "quadeTro Network Monitor")
            Case PutMsgTypes.gblCancelOk
                Aj_1953 = MsgBox(szMsg, ikeys Or MsgBoxStyle.OkCancel Or MsgBoxStyle.Question, "quadeTro Network Monitor")
            Case PutMsgTypes.gblYesNo
                Aj_1953 = MsgBox(szMsg, ikeys Or MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "quadeTro Network Monitor")
        End Select
    End Function
    Public Function Aj_1957(ByVal ex As Exception, Optional ByVal szName As String = "", Optional ByVal bBackGround As Boolean = False)

        Aj_1953("Error in exception code " & szName & vbCrLf & ex.Message, PutMsgTypes.gblError)

    End Function

    Public Function Aj_1959() As Boolean
        Dim fromSel As Boolean = False 'Assume that it is not selective repair
        Dim Backedup As Boolean = False
        Dim szMsg As String
        Dim iResult As Integer
        szMsg = "Warning!!  This is a Repair function" & vbCrLf
        szMsg = szMsg & "DO NOT Perform this Repair unless you are absolutely certain" & vbCrLf
        szMsg = szMsg & "that your database is the problem.  The failure to make corrections" & vbCrLf
        szMsg = szMsg & "to a database is the number one reason data gets corrupted and" & vbCrLf & vbCrLf
        szMsg = szMsg & "may cause the loss of your retained Usage Data." & vbCrLf & vbCrLf
        szMsg = szMsg & "Are you sure that you want to proceed?"
        iResult = Aj_1953(szMsg, PutMsgTypes.gblCancelOk)
        ' Cancelling returns the default False.
        If iResult <> MsgBoxResult.Ok Then Exit Function
        Dim c As Char
        c = ReadConfigChar()
        ' When Aj_949 returns "R", the message treats a repair as already scheduled for next
        ' startup. Doing it now sets fromSel, which later triggers Aj_925.
        If c = "R"c Then
            szMsg = "Your Database is currently scheduled for Repair"
            szMsg = szMsg & vbCrLf & "during your next startup.  Do you want to do that Repair now instead?"
            iResult = MsgBox(szMsg, MsgBoxStyle.OkCancel Or MsgBoxStyle.Question, "quadeTro Network Monitor")
            ' 2 is the Cancel result.
            If iResult = 2 Then
                Exit Function
            Else
                fromSel = True
            End If
        End If
        ' Stays set while the repair runs. Finally clears it on every path.
        gblDBBusy = True
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Dim i As Int64

        WriteLog("Starting Repair", "INFO")
        Try
            Dim jetEngine As New JRO.JetEngineClass
            Dim destinationconnect As String
            Dim backupconnect As String
            Dim fromfile As String

            ' A leftover temporary file is removed because CompactDatabase needs a destination
            ' that does not exist yet.
            If Dir(g.dbLocation + ".tmp") <> "" Then
                Kill(g.dbLocation + ".tmp")
            End If
            ' The backup is made before anything else changes. Backedup tells the Catch block
            ' whether a restore is possible.
            FileCopy(g.dbLocation, g.dbLocation + ".bak")
            Backedup = True
            ' Finds the last backslash. Example: "C:\data\mon.mdb" stops at 8 and gives
            ' "C:\data\newdummy.mdb".
            For i = Len(g.dbLocation) To 1 Step -1
                If Mid(g.dbLocation, i, 1) = "\" Then Exit For
            Next
            fromfile = Left(g.dbLocation, i) + "newdummy.mdb"
            backupconnect = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & g.dbLocation
            ' The workgroup file is found by replacing the last three characters with "mdw", so
            ' "mon.mdb" becomes "mon.mdw".
            backupconnect = backupconnect & ";" & "Jet OLEDB:System database=" & Mid(g.dbLocation, 1, g.dbLocation.Length - 3) & "mdw"
            backupconnect = backupconnect & ";" & "User ID=" & mDBUserID & ";Password=" & StrReverse(mDBPassword)
            destinationconnect = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & g.dbLocation & ".tmp"
            destinationconnect = destinationconnect & ";" & "Jet OLEDB:System database=" & Mid(g.dbLocation, 1, g.dbLocation.Length - 3) & "mdw"
            destinationconnect = destinationconnect & ";" & "User ID=" & mDBUserID & ";Password=" & StrReverse(mDBPassword)
            ' Engine Type 5 writes the Jet 4.0 format. Encryption is requested only for the
            ' destination.
            destinationconnect = destinationconnect & ";" & "Jet OLEDB:Engine Type=5"

            jetEngine.CompactDatabase(backupconnect, destinationconnect + ";Jet OLEDB:Encrypt Database")
            'Now I have a file that is compacted and repaired.
            'need to kill the original and change the name of the new one.
            Kill(g.dbLocation)
            Rename(g.dbLocation + ".tmp", g.dbLocation)
            obnetoMainref.StatusBar1.Panels(0).Text = "Repair Complete"
            szMsg = "Repair Complete"
            WriteLog(szMsg, "INFO")
            If fromSel = True Then
                If PauseScheduler() = True Then
                    szMsg = szMsg & vbCrLf & "Remove repair schedule from Registry"
                End If
            End If
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            MsgBox(szMsg, MsgBoxStyle.OkOnly, "quadeTro Network Monitor")
            Aj_1959 = True
        Catch ex As Exception
            szMsg = "Repair was unsuccessful."
            ' The restore moves the .bak over the original. If the restore fails, its error is
            ' ignored and the message does not claim a restore.
            If Backedup = True Then
                Try
                    If Dir(g.dbLocation) <> "" Then
                        Kill(g.dbLocation)
                    End If
                    Rename(g.dbLocation + ".bak", g.dbLocation)
                    szMsg = szMsg & vbCrLf & "Original Data Base Was restored"
                Catch exb As Exception

                End Try
            End If
            szMsg = szMsg & vbCrLf + ex.Message.ToString
            WriteLog(szMsg, "WARNING")
            MsgBox(szMsg, MsgBoxStyle.OkOnly, "quadeTro Network Monitor")
            Aj_1959 = False
        Finally
            gblDBBusy = False

        End Try
    End Function

    ' Names of the pager and e-mail channels, offered as preferred contact methods (Aj_1041).
    Public Const gblPagerTyp1 As String = "Pager 1", gblPagerTyp2 As String = "Pager 2", gblPagerTyp3 As String = "Pager 3"
    Public Const gblEmailTyp1 As String = "Email 1", gblEmailTyp2 As String = "Email 2"
End Module
