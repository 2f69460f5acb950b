' Holds the program's shared UI state and handles startup, form setup, message boxes and
' compaction of the database. Main(True) builds the settings object Aj_714.g, shows the splash
' form and creates tt; a later Main(False) disposes that splash, so it needs the earlier call.
' Prologue, run for each form, needs obnetoMainref and tt to be set, reads the database version
' flags and passes the form to SetupHelp, which picks one help keyword that LoadHelp applies, with
' tooltips, to every nested control. Aj_1943 compacts the database file after the user confirms,
' keeps a copy to restore on failure, and sets Aj_714.gblDBBusy while it works.
Option Strict Off
Option Explicit On
Module Aj_1905
    ''' <summary>
    ''' The password is stored reversed, and StrReverse is applied where the connection strings are
    ''' built.
    ''' </summary>
    Private mDBUserID As String = aj_44.aj_227("aj_719")
    Private mDBPassword As String = aj_44.aj_227("aj_721")
    Dim frmsplash As Aj_1
    ''' <summary>
    ''' Prologue takes its icon and Aj_1943 writes to its status bar, so it must be set before
    ''' either runs.
    ''' </summary>
    Public obnetoMainref As Aj_1604
    ''' <summary>
    ''' Created by StartUp; GetToolTip asks it for each control's tooltip text, so Main(True) must
    ''' run before any form calls Prologue.
    ''' </summary>
    Public tt As Aj_706
    Public gbllDisplay As ListView
    Public gblTree As TreeView
    Public gblcSelectedType As String
    Public icoGreen As System.Drawing.Icon
    Public icoRed As System.Drawing.Icon
    Public icoYellow As System.Drawing.Icon
    Public icoMaroon As System.Drawing.Icon

    Structure Aj_1916 ' Name of the report
        Dim rptDispName As String 'The name displayed on the menu
        Dim rptFileName As String ' the RPT file name
        Dim rptTblName As String 'Name to call the temp table
        Dim rptDateNeeded As Boolean ' If date range needs to be asked first
        Dim rptServerNeeded As Boolean 'If Server name need to be asked first
    End Structure

Public Sub Main(ByVal bStartup As Boolean)
    Dim bTrue As Boolean = True
    If bStartup = False Then
        frmsplash.Dispose()
    Else
        If bStartup = bTrue Then
            Aj_714.g = New Aj_1378()
            Aj_714.g.Refresh()
            frmsplash = New Aj_1
            frmsplash.Show()
            frmsplash.Refresh()
            StartUp()
        End If

    End If

End Sub
Private Function StartUp()
    tt = New Aj_706
End Function
Public Function Aj_1923() As MsgBoxResult
' Style 3 is YesNoCancel, so the result is Yes, No or Cancel.
Return MsgBox(aj_44.aj_227("aj_1924"), 3, "quadeTro Network Monitor")
End Function
Public Function Aj_1925() As System.Windows.Forms.ListBox
    Dim progressWindow As Aj_1971
    progressWindow = New Aj_1971
    progressWindow.Show()
    ' Aj_1971 lets a click or key close the window only when this Tag equals its closing value, so
    ' the window stays open until a caller changes the Tag.
    progressWindow.ListBox1.Tag = aj_44.aj_227("aj_46")
    Aj_1925 = progressWindow.ListBox1

End Function

Public Sub Prologue(ByVal f As Form)
    ' obnetoMainref must already be set, or this throws.
    f.Icon = obnetoMainref.Icon
    ' Epilogue later checks this flag and calls Aj_714.Aj_895(True) when it is False.
    Aj_714.bDBVersionID = Aj_714.Aj_841("")
    Aj_714.iVersionKey = Aj_714.Aj_846()
    Dim aa As New HelpProvider
    Dim tt As New ToolTip
    SetupHelp(f, tt, aa)
End Sub
Public Sub Epilogue(ByVal f As Form)
    If Aj_714.bDBVersionID = False Then
        Aj_714.Aj_895(True)
    End If
End Sub
''' <summary>
''' One help keyword is chosen for the whole form: the upper-cased Tag, or the type name when
''' reading Tag fails, cut after the first aj_848 separator and looked up as a resource key.
''' </summary>
Public Sub SetupHelp(ByRef o As Object, ByRef t As ToolTip, ByVal hp As HelpProvider)

    t.ShowAlways = True
    t.AutoPopDelay = Aj_714.g.AutoPopDelay
    t.InitialDelay = Aj_714.g.InitialDelay
    t.ReshowDelay = Aj_714.g.ReshowDelay

    Dim oResManager As New Resources.ResourceManager(aj_44.aj_227("aj_1928") _
        , GetType(Aj_1604).Assembly)
    Dim s As String, sItemToView As String, helpNav As HelpNavigator
    Dim cIndex As Object
    s = o.GetType.ToString()
    Try
        ' A Nothing Tag throws here, so the type name stays as the key and the case is logged as
        ' INFO.
        s = o.Tag.toupper()
    Catch oex As Exception
        Aj_714.Aj_941(aj_44.aj_227("aj_1931") & o.GetType().ToString(), "INFO")
    End Try
    cIndex = s.IndexOf(aj_44.aj_227("aj_848"))
    If cIndex >= 0 Then
        s = s.Substring(cIndex + 1)
    End If


    sItemToView = oResManager.GetObject(s)
    ' For an unknown key the default item is used, opened through the table of contents rather
    ' than as a topic.
    If sItemToView Is Nothing Then
        sItemToView = aj_44.aj_227("aj_1932")
        helpNav = HelpNavigator.TableOfContents
    Else
        helpNav = HelpNavigator.Topic
    End If
    sItemToView = aj_44.aj_227("aj_1933") & sItemToView & aj_44.aj_227("aj_1934")
    hp.HelpNamespace = Aj_714.Aj_925(Aj_714.g.AppPath) & aj_44.aj_227("aj_1797")
    LoadHelp(o, t, hp, sItemToView, helpNav)

End Sub
''' <summary>
''' Walks all child controls depth-first and gives each the same keyword and navigator; the form
''' itself gets none. It returns the default False.
''' </summary>
Private Function LoadHelp(ByVal o As Object, ByVal t As ToolTip, ByVal hp As HelpProvider, ByVal Ref As String, ByVal Topic As HelpNavigator) As Boolean
    Dim ctl As Control
    For Each ctl In o.Controls
        GetToolTip(ctl, t)

        hp.SetHelpNavigator(ctl, Topic)
        hp.SetHelpKeyword(ctl, Ref)
        hp.SetShowHelp(ctl, True)
        If ctl.Controls.Count > 0 Then
            LoadHelp(ctl, t, hp, Ref, Topic)
        End If

    Next
End Function
Private Function GetToolTip(ByVal c As Control, ByVal t As ToolTip) As Boolean

    t.SetToolTip(c, tt.Aj_708(c))
    Return True

End Function
Public Function Aj_1937(ByVal szMsg As String, ByVal ilevel As Aj_714.PutMsgTypes, Optional ByVal bkeys As Integer = 0) As Integer
    Dim iAttribs As Long

    ' iAttribs is 0 either way; &= then appends bkeys as text, so a bkeys of 4 gives "04", which
    ' converts back to 4 for the Or below.
    If ilevel = 0 Then
        iAttribs = 0
    End If
    iAttribs &= bkeys

    ' Error and critical levels use the same Exclamation icon as warnings; a level not listed
    ' shows nothing and returns 0.
    Select Case ilevel
        Case Aj_714.PutMsgTypes.gblInfo
            Aj_1937 = MsgBox(szMsg, iAttribs Or MsgBoxStyle.Information, "quadeTro Network Monitor")

        Case Aj_714.PutMsgTypes.gblWarning
            Aj_1937 = MsgBox(szMsg, iAttribs Or MsgBoxStyle.Exclamation, "quadeTro Network Monitor")

        Case Aj_714.PutMsgTypes.gblError
            Aj_1937 = MsgBox(szMsg, iAttribs Or MsgBoxStyle.Exclamation, "quadeTro Network Monitor")

        Case Aj_714.PutMsgTypes.gblCriticalError
            Aj_1937 = MsgBox(szMsg, iAttribs Or MsgBoxStyle.Exclamation, "quadeTro Network Monitor")

        Case Aj_714.PutMsgTypes.gblCancelOk
            Aj_1937 = MsgBox(szMsg, iAttribs Or MsgBoxStyle.OkCancel Or MsgBoxStyle.Question, "quadeTro Network Monitor")

        Case Aj_714.PutMsgTypes.gblYesNo
            Aj_1937 = MsgBox(szMsg, iAttribs Or MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "quadeTro Network Monitor")

    End Select
End Function

Public Function Aj_1941(ByVal ex As Exception, Optional ByVal szName As String = "", Optional ByVal bBackGround As Boolean = False)
    Dim Result As Long
    ' Shows the prefix, the optional name and the exception message as an error box; the function
    ' itself returns nothing.
    Result = Aj_1937(aj_44.aj_227("aj_1942") & szName & vbCrLf & ex.Message, Aj_714.PutMsgTypes.gblError)
End Function
Public Function Aj_1943() As Boolean
    Dim bRestartTrackingService As Boolean = False
    Dim sMsg As String
    Dim bOkCopy As Boolean = False
    Dim UserResponse As Integer
    Dim sDriveChar As Char


    Aj_1943 = False
    sMsg = aj_44.aj_227("aj_1946") & vbCrLf
    sMsg &= aj_44.aj_227("aj_1947") & vbCrLf
    sMsg &= aj_44.aj_227("aj_1948") & vbCrLf
    sMsg &= aj_44.aj_227("aj_1949") & vbCrLf & vbCrLf
    sMsg &= aj_44.aj_227("aj_1950") & vbCrLf & vbCrLf
    sMsg &= aj_44.aj_227("aj_1951")

    UserResponse = Aj_1937(sMsg, Aj_714.PutMsgTypes.gblCancelOk)
    ' 1 is the OK result; Cancel or closing the box leaves the database untouched.
    If UserResponse <> 1 Then Exit Function

    'recreate the quadeTro database
    sDriveChar = Aj_714.Aj_937()
    ' On drive R the user gets a second prompt (style 33 is OKCancel plus Question, and 2 means
    ' Cancel), and Aj_714.Aj_913 is called after success.
    If sDriveChar = "R" Then
        sMsg = aj_44.aj_227("aj_1952")
        sMsg &= vbCrLf & aj_44.aj_227("aj_1953")
        If MsgBox(sMsg, 33, "quadeTro Network Monitor") = 2 Then
            Exit Function
        End If
        bRestartTrackingService = True
    End If
    Aj_714.gblDBBusy = True
    Cursor.Current = Cursors.WaitCursor
    Aj_714.Aj_941(aj_44.aj_227("aj_1954"), "INFO")

    Try
        Dim oJet As JRO.JetEngine
        oJet = New JRO.JetEngineClass

        ' Removes a leftover compaction target, because CompactDatabase needs a destination file
        ' that does not exist yet.
        If Dir(Aj_714.g.dbLocation & aj_44.aj_227("aj_1956"), 0) <> aj_44.aj_227("aj_46") Then
            Kill(Aj_714.g.dbLocation & aj_44.aj_227("aj_1956"))
        End If
        ' bOkCopy tells the Catch block that this backup exists and can be restored.
        FileCopy(Aj_714.g.dbLocation, Aj_714.g.dbLocation & aj_44.aj_227("aj_1957"))
        bOkCopy = True
        Dim M As Long
        M = Len(Aj_714.g.dbLocation)
        ' Scans back from the end for the last aj_857 character; if none is found, M ends at 0.
        Do While M >= 1
            If Mid(Aj_714.g.dbLocation, M, 1) = aj_44.aj_227("aj_857") Then
                GoTo OkFound
            End If
            M -= 1
        Loop
OkFound:
        Dim OldProvider As String
        Dim szCompact As String
        Dim szNew As String
        szNew = Left(Aj_714.g.dbLocation, M) & aj_44.aj_227("aj_1958")

        OldProvider = aj_44.aj_227("aj_1961") & Aj_714.g.dbLocation
        ' Mid drops the last three characters of the path, so "data.mdb" becomes "data." before
        ' the suffix is added.
        OldProvider &= aj_44.aj_227("aj_886") & aj_44.aj_227("aj_887") & Mid(Aj_714.g.dbLocation, 1, Aj_714.g.dbLocation.Length - 3) & aj_44.aj_227("aj_888")
        OldProvider &= aj_44.aj_227("aj_886") & aj_44.aj_227("aj_889") & mDBUserID & aj_44.aj_227("aj_890") & StrReverse(mDBPassword)

        szCompact = aj_44.aj_227("aj_1961") & Aj_714.g.dbLocation & aj_44.aj_227("aj_1956")
        szCompact &= aj_44.aj_227("aj_886") & aj_44.aj_227("aj_887") & Mid(Aj_714.g.dbLocation, 1, Aj_714.g.dbLocation.Length - 3) & aj_44.aj_227("aj_888")
        szCompact &= aj_44.aj_227("aj_886") & aj_44.aj_227("aj_889") & mDBUserID & aj_44.aj_227("aj_890") & StrReverse(mDBPassword)
        szCompact &= aj_44.aj_227("aj_886") & aj_44.aj_227("aj_1962")

        ' Compacts into the temporary file; the original is deleted only after this call succeeds.
        oJet.CompactDatabase(OldProvider, szCompact & aj_44.aj_227("aj_1963"))

        Kill(Aj_714.g.dbLocation)
        Rename(Aj_714.g.dbLocation & aj_44.aj_227("aj_1956"), Aj_714.g.dbLocation)

        obnetoMainref.StatusBar1.Panels(0).Text = aj_44.aj_227("aj_1964")
        sMsg = aj_44.aj_227("aj_1965")
        Aj_714.Aj_941(sMsg, "INFO")
        If bRestartTrackingService = True Then
            If Aj_714.Aj_913() = True Then
                sMsg &= vbCrLf & aj_44.aj_227("aj_1966")
            End If
        End If

        System.Windows.Forms.Cursor.Current = Cursors.Default
        MsgBox(sMsg, , "quadeTro Network Monitor")
        Return True
    Catch ex As Exception
        sMsg = aj_44.aj_227("aj_1967")
        ' Restores the backup only if the copy was made; an error during the restore is swallowed
        ' so the first error is still reported.
        If bOkCopy = True Then
            Try
                If System.IO.File.Exists(Aj_714.g.dbLocation) Then Kill(Aj_714.g.dbLocation)
                Rename(Aj_714.g.dbLocation & aj_44.aj_227("aj_1957"), Aj_714.g.dbLocation)
                sMsg &= vbCrLf & aj_44.aj_227("aj_1968")
            Catch asex As Exception

            End Try
        End If
        sMsg &= vbCrLf & ex.Message.ToString
        Aj_714.Aj_941(sMsg, aj_44.aj_227("aj_1970"))
        MsgBox(sMsg, , "quadeTro Network Monitor")
        Return False

    Finally
        ' Clears the busy flag after both success and failure.
        Aj_714.gblDBBusy = False
    End Try
End Function
End Module
