Option Strict Off
Option Explicit On
Imports System.Data.OleDb
''' <summary>
''' Fills a template's markers with values from the query in RptSQL and with fixed keyword values,
''' then writes the result to RptPath. Callers set the properties, call Run, and read RptStatus,
''' RptMessage and RptFileName afterwards. KyWord and gblFields are shared between the build steps
''' of one instance. IsKeyWord only works after ExecuteBuild has filled and sorted KyWord.
''' </summary>
Public Class ReportBuilder

    'Class to create a document (rpt) from a template (rpt_tmp)

#Region " Properties "

    ''' <summary>
    ''' Used to build the default output file when RptPath is blank. For example, " AR Monthly " is
    ''' trimmed and becomes AR Monthly.rpt in the Reports folder.
    ''' </summary>
    Private mRptName As String                  'the name of the report (ex AR Monthly Invoices)
    ''' <summary>
    ''' Replaces the TITLE marker. A blank title leaves the marker in the text.
    ''' </summary>
    Private mRptTitle As String                 'the nice name of the report (ex: AR Monthly Billing Invoices)
    ''' <summary>
    ''' Only the exact text "N/A" is written into DATERANGE and INVDATE. Any other value, even
    ''' blank, makes those markers show the start and end dates instead.
    ''' </summary>
    Private mRptDateRange As String             'the date description
    ''' <summary>
    ''' Used in DATERANGE in short-date form and in INVDATE in long-date form, joined with the end
    ''' date by " through ".
    ''' </summary>
    Private mRptStartDate As Date               'the report date
    Private mRptEndDate As Date                 'the report end date
    ''' <summary>
    ''' A file name only. ExecuteBuild looks for it in the Reports_TMP folder under Aj_714.Aj_937 of
    ''' the application path.
    ''' </summary>
    Private mRptTemplate As String              'the file name of the template to use
    ''' <summary>
    ''' Holds the full output file path, file name included, because GetFileName returns it
    ''' unchanged and the writers open it directly.
    ''' </summary>
    Private mRptPath As String                  'The path for the finished report
    ''' <summary>
    ''' When True, ExecuteBuild calls ValidatePath on Aj_714.Aj_935 of RptPath before loading the
    ''' template.
    ''' </summary>
    Private mRptCreatePath As Boolean           'if true validate the path
    ''' <summary>
    ''' The query runs twice: schema-only in LoadDBFields to learn the column names, then again in
    ''' DoRec or DoAllRecs to read the rows. It must return the same columns both times.
    ''' </summary>
    Private mSQL As String                      '* holds the pass in report SQL
    Private mRptFileName As String              'name of the final file
    ''' <summary>
    ''' Reset to zero when LoadTemplate starts. After that it holds one of the three error constants
    ''' from the step that failed.
    ''' </summary>
    Private mStatus As Integer                  'exit code of the routine
    Private mRptMessage As String               'exit message for the status

    'report build errors
    Private Const TEMPLATEERROR = 1
    Private Const DATABASEERROR = 2
    Private Const FILEERROR = 3

    'marker delimiter, numbers and texts the build steps compare with
    Private Const gBang As String = "!!"
    Private Const gZero As Integer = 0
    Private Const gOne As Integer = 1
    Private Const gEmpty As String = ""
    Private Const gPeriod As String = "."
    Private Const gMod As String = "ReportBuilder"

    ''' <summary>
    ''' Upper-case column list of the query. LoadDBFields fills it and GetRecEntry searches it.
    ''' </summary>
    Private gblFields() As FieldInfo

    '* report keywords
    Private KyWord() As String

#End Region

    '/// <summary>
    '/// RptName ~ 
    '/// </summary>
    Public Property RptName() As String
        Get
            Return mRptName
        End Get
        Set(ByVal Value As String)
            mRptName = Value
        End Set
    End Property

    '/// <summary>
    '/// RptTitle ~ 
    '/// </summary>
    Public Property RptTitle() As String
        Get
            Return mRptTitle
        End Get
        Set(ByVal Value As String)
            mRptTitle = Value
        End Set
    End Property

    '/// <summary>
    '/// RptDateRange ~ 
    '/// </summary>
    Public Property RptDateRange() As String
        Get
            Return mRptDateRange
        End Get
        Set(ByVal Value As String)
            mRptDateRange = Value
        End Set
    End Property

    '/// <summary>
    '/// RptStartDate ~ 
    '/// </summary>
    Public Property RptStartDate() As Date
        Get
            Return mRptStartDate
        End Get
        Set(ByVal Value As Date)
            mRptStartDate = Value
        End Set
    End Property

    '/// <summary>
    '/// RptEndDate ~ 
    '/// </summary>
    Public Property RptEndDate() As Date
        Get
            Return mRptEndDate
        End Get
        Set(ByVal Value As Date)
            mRptEndDate = Value
        End Set
    End Property

    '/// <summary>
    '/// RptTemplate ~ 
    '/// </summary>
    Public Property RptTemplate() As String
        Get
            Return mRptTemplate
        End Get
        Set(ByVal Value As String)
            mRptTemplate = Value
        End Set
    End Property

    '/// <summary>
    '/// RptPath ~ 
    '/// </summary>
    Public Property RptPath() As String
        Get
            Return mRptPath
        End Get
        Set(ByVal Value As String)
            mRptPath = Value
        End Set
    End Property

    '/// <summary>
    '/// RptCreatePath ~ 
    '/// </summary>
    Public Property RptCreatePath() As Boolean
        Get
            Return mRptCreatePath
        End Get
        Set(ByVal Value As Boolean)
            mRptCreatePath = Value
        End Set
    End Property

    '/// <summary>
    '/// RptSQL ~ 
    '/// </summary>
    Public Property RptSQL() As String
        Get
            Return mSQL
        End Get
        Set(ByVal Value As String)
            mSQL = Value
        End Set
    End Property

    '/// <summary>
    '/// RptFileName ~ Set upon completion
    '/// </summary>
    Public ReadOnly Property RptFileName() As String
        Get
            ' Set only after a writer has finished and closed the file. A failed build leaves
            ' whatever value it held before.
            Return mRptFileName
        End Get
    End Property

    '/// <summary>
    '/// RptStatus ~ 
    '/// </summary>
    Public ReadOnly Property RptStatus() As Integer
        Get
            Return mStatus
        End Get
    End Property

    '/// <summary>
    '/// RptMessage ~ 
    '/// </summary>
    Public ReadOnly Property RptMessage() As String
        Get
            Return mRptMessage
        End Get
    End Property

    '/// <summary>
    '/// ReportBuilder ~ Standard Initialization Routine
    '/// </summary>
    Public Sub New()
        MyBase.New()

    End Sub

    '/// <summary>
    '/// Run ~ Public Run Method
    '/// </summary>
    Public Function Run() As Boolean

        ' Returns True only when both steps succeed. Every other path reaches End Function and
        ' returns the default False, so the reason must be read from RptStatus and RptMessage.
        If ValidateInput() Then
            If ExecuteBuild() Then
                Return True
            End If
        End If

    End Function

    '/// <summary>
    '/// ValidateInput ~ 
    '/// </summary>
    Private Function ValidateInput() As Boolean

        '* Make sure Output Path is set
        If Trim(mRptPath) = gEmpty Then

            '* default to the apps reports folder
            mRptPath = RegTools.AddSlash(RegTools.g.AppPath) & "\Reports\" & RptName.Trim & ".rpt"

        End If

        ' Always succeeds, because a blank path is replaced with a default rather than rejected.
        Return True

    End Function

    '/// <summary>
    '/// ExecuteBuild ~ 
    '/// </summary>
    Private Function ExecuteBuild() As Boolean

        ' Holds the whole template text, which each later step edits in place.
        Dim s_Rpt As String
        ' First used as the scan position in the upper-casing loop, then reused as the count of
        ' extracted marker words.
        Dim i_p1 As Integer
        Dim i_p2 As Integer
        Dim i_cnt As Integer
        ' Filled from index 1 upward, so index 0 stays unset (a template without markers keeps
        ' only that slot).
        Dim wKeWords(0) As String
        Dim L_DocSz As Long
        Dim L_Loc As Long


        '* create keywords
        ReDim KyWord(16)
        ' Slot 0 is left unset. Array.Sort puts that Nothing entry first, so after sorting the
        ' sixteen names still fill slots 1 to 16 in ascending order, which IsKeyWord's binary
        ' search relies on.
        KyWord(1) = "SHORTDATE"
        KyWord(2) = "LONGDATE"
        KyWord(3) = "PERIOD"
        KyWord(4) = "DAYS"
        KyWord(5) = "DATERANGE"
        KyWord(6) = "INVDATE"
        KyWord(7) = "TIME"
        KyWord(8) = "INVRANGE"
        KyWord(9) = "KEYCHAR"
        KyWord(10) = "TITLE"
        KyWord(11) = "COMPANYNAME"
        KyWord(12) = "COMPANYADDRESS"
        KyWord(13) = "COMPANYADDRESS2"
        KyWord(14) = "COMPANYCITYSTATE"
        KyWord(15) = "DATETIME"
        KyWord(16) = "YEAR"

        ' ValidatePath records a FILEERROR status and message, and the build stops there.
        If mRptCreatePath Then
            If Not ValidatePath(RegTools.GetFolderName(mRptPath)) Then Return False
        End If

        '* make sure wordlist is in order
        Array.Sort(KyWord)

        '* get report templates
        Dim s_Rtp As String = RegTools.AddSlash(RegTools.g.AppPath) & "\Reports_TMP\" & mRptTemplate

        '* put template into a string
        s_Rpt = LoadTemplate(s_Rtp)

        '* if there what happened above?
        If Not s_Rpt = "" Then

            L_DocSz = gZero
            ' The same variable serves first as an on/off flag in the loop below and later holds
            ' the position of [REPEATRECORD].
            Dim inserts As Integer = 0

            '* make USERNAME upper case, not utilizing UCase because the
            '* string contains vb char returns making UCase See's that there
            '* is more than one line in the string.
            For i_p1 = 1 To Len(s_Rpt) - 1

                ' Each "!!" pair flips the flag between 0 and -1 (Not on an Integer). Characters
                ' between an opening pair and a closing pair are upper-cased one at a time. For
                ' example, "!!name!!" becomes "!!NAME!!": the toggle fires at position 1 and again
                ' at position 7. Marker words then match the upper-case column names and keywords,
                ' while text outside markers keeps its case.
                If Mid(s_Rpt, i_p1, 2) = "!!" Then inserts = Not inserts

                If inserts Then
                    Mid(s_Rpt, i_p1, 1) = UCase(Mid(s_Rpt, i_p1, 1))
                End If

            Next i_p1

            '=====================================================================
            '   Get the array of substitution values that are needed from the DB
            '=====================================================================

            'set the array count
            i_p1 = 0

            '* New function
            i_p2 = InStr(s_Rpt, gBang)

            '* Find the substitution constant for a database field
            While Not i_p2 = 0

                '* Find the end of the substitution constant
                i_cnt = InStr(i_p2 + 1, s_Rpt, gBang)

                ' With no closing delimiter, the build stops with TEMPLATEERROR before any
                ' database work. Each word is taken from two characters after the opening gBang up
                ' to just before the closing one. The next search starts past the closing
                ' delimiter, so markers are read in pairs.
                If i_cnt = gZero Then
                    mRptMessage = "Malformed substitution constant in report template: " & s_Rtp
                    mStatus = TEMPLATEERROR
                    Return False '/// EXIT
                End If

                '* Increment count
                i_p1 = i_p1 + 1

                '* Redimension array
                ReDim Preserve wKeWords(i_p1)

                '* the replacement word
                wKeWords(i_p1) = Mid(s_Rpt, i_p2 + 2, i_cnt - i_p2 - 2)

                '* Find Next constant in the string
                i_p2 = InStr(i_cnt + 1, s_Rpt, gBang)

            End While

            '* Get field list of database tables
            If Not LoadDBFields() Then
                ' LoadDBFields sets its own status and message when it fails.
                Return False
            End If

            '* see if templates keywords are in the db
            If Not ChkDB(wKeWords) Then
                ' Stops at the first marker word that is neither a keyword nor a query column, so
                ' the template is never filled while any marker is unknown.
                Return False
            End If

            '* insert the standard fields into the report template
            StdFieldReplace(s_Rpt)

            ' InStr is case-sensitive here, so [REPEATRECORD] must already be upper case in the
            ' template. A hit at, say, position 120 sends the build to DoAllRecs; zero sends it to
            ' DoRec. The Finally block runs even after these Returns, so images are copied and the
            ' status bar is reset on success and failure alike.
            Try
                '* get all reports or single record
                inserts = InStr(s_Rpt, "[REPEATRECORD]")
                '* execure the report
                If inserts <> gZero Then Return DoAllRecs(s_Rpt) Else Return DoRec(s_Rpt)

            Catch ex As Exception

                ' An exception escaping DoRec or DoAllRecs is reported through Aj_1921.Aj_1953 and
                ' leaves mStatus and mRptMessage as they were.
                Call Aj_1921.Aj_1953("Error Building Report : " & ex.Message, RegTools.PutMsgTypes.gblError, 0)
                Return False

            Finally

                '* cleanup temp files
                Call RptCleanUp()

                '* reset the status bar
                Aj_1921.obnetoMainref.StatusBar1.Panels(0).Text = "Ready"

            End Try


        End If '/// error on loading the rpt template?

    End Function

    '/// <summary>
    '/// RptCleanUp ~ 
    '/// </summary>
    Private Function RptCleanUp()
        '* copy logo to start build destination
        Call CopyImages()
    End Function

    '/// <summary>
    '/// CopyImages ~ 
    '/// </summary>
    Private Function CopyImages() As Boolean

        Dim szResult As String
        Dim FromHolder As String
        Dim ToHolder As String
        Dim szIMGX As String

        '* from here
        FromHolder = RegTools.AddSlash(RegTools.g.AppPath) & "\Reports_TMP\images\"
        ' The ReportImages folder is built from Aj_714.Aj_935 of RptPath. When Aj_714.Aj_940
        ' returns False for it, no image is copied.
        ToHolder = RegTools.AddSlash(RegTools.GetFolderName(RptPath)) & "\ReportImages\"

        '* if not directory exists do nothing
        If RegTools.MakePath(ToHolder) = False Then Exit Function

        ' Dir with a folder and FileAttribute.Normal starts a listing of the plain files in that
        ' folder. The argument-free Dir() at the end of the loop continues the same listing until
        ' it returns an empty name.
        szResult = Dir(FromHolder, FileAttribute.Normal)

        While Not szResult = gEmpty

            ' A failed copy is reported through Aj_714.Aj_953, and the loop goes on with the next
            ' file.
            Try
                FileCopy(FromHolder & szResult, ToHolder & szResult)
            Catch ex As Exception
                RegTools.WriteLog("Error Copying Image File : " & szResult & vbCrLf & ex.Message, gMod)
            End Try

            szResult = Dir()

        End While

    End Function

    '/// <summary>
    '/// DoRec ~ Function Single Record
    '/// </summary>
    Private Function DoRec(ByRef wrkReport As String) As Boolean

        ' Writes the template as one file. Every row passes through CopyReportData on the same
        ' text, but the first row replaces the markers it fills, so later rows find none of them
        ' and change nothing. With no rows, the file is written with its database markers still in
        ' place.
        Dim cn_Temp As New OleDbConnection
        Dim cm_Temp As New OleDbCommand
        Dim dr As OleDbDataReader
        Dim sw As System.IO.StreamWriter

        '* get a db connection for rec list
        If RegTools.OpenDB(cn_Temp) = False Then
            ' Aj_714.Aj_886 supplies the connection. When it fails, no file is touched.
            mRptMessage = "Error Connecting to Database."
            mStatus = DATABASEERROR
            Return False
        End If

        Try
            '* init the command
            cm_Temp.Connection = cn_Temp
            cm_Temp.CommandText = mSQL
            '* execute
            dr = cm_Temp.ExecuteReader
        Catch ex As Exception
            ' On a query failure the connection goes to Aj_714.Aj_913 before returning.
            RegTools.CloseDB(cn_Temp)
            mRptMessage = "Error Executing Database Query." & vbNewLine & ex.Message
            mStatus = DATABASEERROR
            Return False
        End Try

        '* each record in the data is equavalent to a report file
        While dr.Read

            '* copy fld data to the doc
            CopyReportData(dr, wrkReport)

        End While
        dr.Close()
        RegTools.CloseDB(cn_Temp)

        '* FileName out
        Dim FileOut As String = GetFileName()

        ' StreamWriter with append set to False replaces any existing file at that path.
        Try

            '* setup the writer
            sw = New System.IO.StreamWriter(FileOut, False)
            '* write report out
            sw.Write(wrkReport)
            '* closeout
            sw.Close()
            '* set public name to location of the report
            mRptFileName = FileOut

        Catch ex As Exception
            ' RptFileName keeps its earlier value on this path.
            mRptMessage = "Error Writting the Report File : " & FileOut & vbNewLine & ex.Message
            mStatus = FILEERROR
            If sw IsNot Nothing Then sw.Close()
            Return False

        End Try

        Return True

    End Function

    '/// <summary>
    '/// DoAllRecs ~ Sub to do a total file of records
    '/// </summary>
    Private Function DoAllRecs(ByRef wrkReport As String) As Boolean

        Dim cn_Temp As New OleDbConnection
        Dim cm_Temp As New OleDbCommand
        Dim dr As OleDbDataReader
        Dim sw As System.IO.StreamWriter
        Dim wrkRec As String
        Dim FirstAt As Long
        Dim SecondAt As Long
        Dim wrkSQL As String
        Dim i_p1 As Integer
        Dim FileOut As String
        Dim wrkTitle As String
        Dim wrkCopyRight As String
        Dim SQL As String

        '* get the report region
        FirstAt = InStr(wrkReport, "[REPEATRECORD]")
        ' Example: with [REPEATRECORD] (14 characters) at position 11 and [ENDREPEATRECORD] (17
        ' characters) at position 40, the header is characters 1 to 10, the repeated segment is
        ' characters 25 to 39, and the trailer starts at 57. Neither marker is written out. The
        ' end marker is expected after the start marker.
        SecondAt = InStr(wrkReport, "[ENDREPEATRECORD]")
        '* the repeat report segment
        wrkRec = Mid(wrkReport, FirstAt + Len("[REPEATRECORD]"), SecondAt - FirstAt - Len("[REPEATRECORD]"))
        '* the header portion of the report
        wrkTitle = Left(wrkReport, FirstAt - 1)
        wrkCopyRight = Mid(wrkReport, SecondAt + Len("[ENDREPEATRECORD]"))

        '* backup the sql
        wrkSQL = mSQL

        '* get a db connection for rec list
        If RegTools.OpenDB(cn_Temp) = False Then
            mRptMessage = "Error Connecting to Database."
            mStatus = DATABASEERROR
            Return False
        End If

        Try
            '* init the command
            cm_Temp.Connection = cn_Temp
            cm_Temp.CommandText = mSQL
            '* execute
            dr = cm_Temp.ExecuteReader
        Catch ex As Exception
            RegTools.CloseDB(cn_Temp)
            mRptMessage = "Error Executing Database Query." & vbNewLine & ex.Message
            mStatus = DATABASEERROR
            Return False
        End Try

        '* FileName out
        FileOut = GetFileName()

        ' The header is written before any row is read. A query returning no rows therefore still
        ' produces a file with the header and trailer.
        Try

            '* setup the writer
            sw = New System.IO.StreamWriter(FileOut, False)
            '* write report header to file
            sw.Write(wrkTitle)

        Catch ex As Exception
            mRptMessage = "Error Writting the Report File : " & FileOut & vbNewLine & ex.Message
            mStatus = FILEERROR
            dr.Close()
            RegTools.CloseDB(cn_Temp)
            If sw IsNot Nothing Then sw.Close()
            Return False

        End Try

        '* for the loop
        FirstAt = gZero

        '* each record in the data is equavalent to a repeatable report segment
        While dr.Read

            '* SQL
            SQL = wrkRec

            '* copy fld data to the doc
            CopyReportData(dr, SQL)

            ' Each row fills a fresh copy of the segment; the variable named SQL holds report text
            ' here, not a query. For example, three rows give the header, three filled segments,
            ' then the trailer.
            Try
                '* write the report segment out
                sw.Write(SQL)

            Catch ex As Exception
                mRptMessage = "Error Copying the last segment of the Report to : " & FileOut & vbNewLine & ex.Message
                mStatus = FILEERROR
                ' Returning here leaves the file holding only the header and the segments written
                ' so far.
                dr.Close()
                RegTools.CloseDB(cn_Temp)
                sw.Close()
                Return False

            End Try

        End While

        '* close the connection
        dr.Close()
        '* release the db
        RegTools.CloseDB(cn_Temp)

        '* write the closing segment of the report
        Try

            ' The trailer is written and the file closed only after all rows are done. RptFileName
            ' is set only at that point.
            sw.Write(wrkCopyRight)
            sw.Close()
            mRptFileName = FileOut


        Catch ex As Exception
            mRptMessage = "Error Copying the last segment of the Report to : " & FileOut & vbNewLine & ex.Message
            mStatus = FILEERROR
            sw.Close()
            Return False

        End Try

        Return True

    End Function

    '/// <summary>
    '/// CopyReportData ~ Copy the report data from DB to template
    '/// </summary>
    Private Function CopyReportData(ByVal dr As OleDb.OleDbDataReader, ByRef wrkReport As String) As Boolean

        Dim x As Integer
        Dim wrkName As String
        Dim nLen As Long
        Dim b As Integer
        Dim at As Integer


        ' Each column name is upper-cased, cut down to the part after its last period, and wrapped
        ' in gBang to form the marker. Every occurrence of that marker is then replaced with the
        ' trimmed string value of the column.
        For x = 0 To dr.FieldCount - 1

            '* get the name and uppercase it for searching
            wrkName = UCase(dr.GetName(x))

            '* strip tablename off of field name if there
            While InStr(wrkName, gPeriod) <> gZero
                ' Repeats until no period remains, so "A.B.C" becomes "B.C" and then "C".
                ' "ORDERS.CUSTNAME" becomes "CUSTNAME".
                wrkName = Mid(wrkName, InStr(wrkName, gPeriod) + 1)
            End While

            '* the length of the field name
            nLen = Len(wrkName)

            '* put bangs around the field name
            wrkName = gBang & wrkName & gBang

            '* find the first occurence
            b = InStr(wrkReport, wrkName)

            While Not b = gZero '/// found report format spec

                '* concatenate the buffer back together with doc value
                wrkReport = Left(wrkReport, b - 1) & ClipBR(Trim(FilterField(dr, x)) & Mid(wrkReport, b + wrkName.Length))
                ' ClipBR runs on the value joined with the rest of the text. A leading "<br>" is
                ' dropped from the value, or from the text that follows when the value is empty.
                ' The next search starts one past where the value begins.
                at = b + 1
                b = InStr(at, wrkReport, wrkName)

            End While

        Next

    End Function

    '/// <summary>
    '/// ClipBR ~ 
    '/// </summary>
    Private Function ClipBR(ByVal sz As String) As String
        '* help deter coders using DB with <BR> tags...
        If Mid(sz, 1, 4).ToLower = "<br>" Then
            '* starting a 5th char to end is return
            Return Mid(sz, 5)
        Else
            ' ToLower makes the test case-insensitive, so "<BR>Main St" returns "Main St". Only
            ' one leading tag is removed.
            Return sz
        End If
    End Function

    '/// <summary>
    '/// FilterField ~ Change the field value according to type
    '/// </summary>
    Private Function FilterField(ByVal dr As OleDb.OleDbDataReader, ByVal i As Integer) As String

        '* pull the data as a string
        Return dr.Item(i).ToString

    End Function

    '/// <summary>
    '/// GetFileName ~ Create the file name
    '/// </summary>
    Public Function GetFileName() As String

        'Path & "\" & Report File Name
        Return mRptPath

    End Function

    '/// <summary>
    '/// LoadTemplate ~ return the template.. if empty there was a problem and the message/status is set
    '/// </summary>
    Public Function LoadTemplate(ByVal FName As String) As String

        '* reset the public status and msg
        mStatus = gZero
        ' Clearing these on every load discards any status or message set earlier in the build.
        mRptMessage = gEmpty

        '* read the report template

        Dim sr As System.IO.StreamReader

        '* open the template for reading
        Try
            ' A missing or unreadable file gives empty text with TEMPLATEERROR. ExecuteBuild
            ' treats empty text as failure, so an empty template file also stops the build, but
            ' with status 0 and no message.
            sr = New System.IO.StreamReader(FName)

        Catch ex As Exception
            '* set the notice
            mRptMessage = "Error Loading the Template File : " & FName & vbNewLine & ex.Message
            '* Template error
            mStatus = TEMPLATEERROR
            LoadTemplate = gEmpty
            Exit Function
        End Try

        '* eatup the template to a buffer
        Try
            '* the templates contents
            LoadTemplate = sr.ReadToEnd

        Catch ex As Exception
            '* set the notice
            mRptMessage = "Error Loading the Template File : " & FName & vbNewLine & ex.Message
            '* Template error
            mStatus = TEMPLATEERROR
            ' The Finally block still closes the reader on this path.
            LoadTemplate = gEmpty
            Exit Function

        Finally
            '* release the file
            sr.Close()

        End Try

    End Function

    '/// <summary>
    '/// ChkDB ~ Routine to make sure the template fields are in the DB
    '/// </summary>
    Private Function ChkDB(ByVal szKyWords() As String) As Boolean

        ' Words are checked from gOne upward, matching the extraction that fills from index 1.
        ' Keywords such as TITLE are skipped because StdFieldReplace fills them.
        Dim fldErr As Long
        Dim fldName As String
        Dim fldType As Long

        '* for each keyword in the report template
        For fldErr = gOne To UBound(szKyWords)

            '* ignore keyword requests also
            If Not IsKeyWord(szKyWords(fldErr)) Then

                '* verify the fld and get the fld info also
                If Not GetRecEntry(szKyWords(fldErr)) Then
                    '* set the notice
                    mRptMessage = "Table Is Missing the Field : " & szKyWords(fldErr) & "."
                    '* Template error
                    mStatus = TEMPLATEERROR
                    Return False
                End If

            End If

        Next '/// until all keywords verified

        Return True

    End Function

    '/// <summary>
    '/// IsKeyWord ~ 
    '/// </summary>
    Public Function IsKeyWord(ByVal szKy As String) As Boolean

        ' A binary search gives meaningful results only on the sorted KyWord array built in
        ' ExecuteBuild.
        Return Array.BinarySearch(KyWord, szKy) >= gZero

    End Function

    '/// <summary>
    '/// GetRecEntry ~ 
    '/// </summary>
    Private Function GetRecEntry(ByVal szFld As String) As Boolean

        Dim b As Integer

        ' A linear, case-sensitive exact match. It works because both template words and stored
        ' names are upper case.
        For b = 0 To UBound(gblFields)

            If szFld = gblFields(b).Name Then
                Return True  '/// got a match

            End If

        Next

        Return False

    End Function

    '/// <summary>
    '/// StdFieldReplace ~ Routine to replace common keywords
    '/// </summary>
    Private Function StdFieldReplace(ByRef wrkReport As String)

        Dim wrkValue As String
        Dim keyPtr As Integer

        '* replace the keywords with their values
        For keyPtr = gOne To UBound(KyWord)

            '* initialize the keyword
            wrkValue = gEmpty

            ' DAYS and INVRANGE get an empty value, and empty values are skipped below, so those
            ' markers stay in the text. The same happens when any other value, such as a company
            ' field, is blank.
            Select Case KyWord(keyPtr)

                '* DATETIME
                Case "DATETIME"
                    ' Now.ToString, ToShortDateString and ToLongDateString all format with the
                    ' current culture.
                    wrkValue = Now.ToString()

                    '* SHORTDATE
                Case "SHORTDATE"
                    wrkValue = Now.ToShortDateString

                    '* LONGDATE
                Case "LONGDATE"
                    wrkValue = Now.ToLongDateString

                    '* DAYS from month start to when run
                Case "DAYS"
                    wrkValue = gEmpty

                    '* DATERANGE
                Case "DATERANGE"

                    '* if no range spec, make one
                    If mRptDateRange = "N/A" Then

                        ' The "N/A" text itself is written into the report.
                        wrkValue = mRptDateRange

                    Else

                        ' Joins the short-date strings of RptStartDate and RptEndDate with "
                        ' through ".
                        wrkValue = mRptStartDate.ToShortDateString & " through " & mRptEndDate.ToShortDateString

                    End If

                    '* INVDATE
                Case "INVDATE"

                    '* if no range spec, make one
                    If mRptDateRange = "N/A" Then

                        wrkValue = mRptDateRange

                    Else

                        wrkValue = mRptStartDate.ToLongDateString & " through " & mRptEndDate.ToLongDateString

                    End If

                Case "INVRANGE"
                    wrkValue = gEmpty

                Case "KEYCHAR"
                    ' A file path under the application's Reports\Images folder, not the folder
                    ' CopyImages fills.
                    wrkValue = RegTools.AddSlash(RegTools.g.AppPath) & "\Reports\Images\Keychar.gif"

                    '* TITLE
                Case "TITLE"
                    wrkValue = mRptTitle

                    '* COMPANYNAME
                Case "COMPANYNAME"

                    ' Company values come from Aj_714.g.C_Info.
                    wrkValue = RegTools.g.C_Info.CompanyName

                    '* COMPANYADDRESS
                Case "COMPANYADDRESS"

                    wrkValue = RegTools.g.C_Info.CompanyAddr1

                    '* COMPANYADDRESS2
                Case "COMPANYADDRESS2"

                    wrkValue = RegTools.g.C_Info.CompanyAddr2

                    '* COMPANYCITYSTATE
                Case "COMPANYCITYSTATE"

                    wrkValue = RegTools.g.C_Info.CompanyCityst

                ' Now.Year is an Integer, turned into text by the implicit conversion that Option
                ' Strict Off permits.
                Case "YEAR" : wrkValue = Now.Year

            End Select
            '/// end replacment case

            '* did we get a value?
            If wrkValue <> gEmpty Then

                '/// put Value in the data stream
                CopyData(KyWord(keyPtr), wrkValue, wrkReport)

            End If

        Next

    End Function

    '/// <summary>
    '/// CopyData ~ filed name based standard data copy
    '/// </summary>
    Private Function CopyData(ByVal SzSource As String, ByVal szValue As String, ByRef wrkReport As String) As Boolean

        '* bang the string
        Dim szBang As String = gBang & UCase(SzSource) & gBang

        '* find the first occurence
        Dim b As Integer = InStr(wrkReport, szBang)

        ' Replaces every occurrence of the upper-cased keyword marker with the value, applying the
        ' same ClipBR step as CopyReportData.
        While Not b = gZero

            '* concatenate the buffer back together with doc value
            wrkReport = Left(wrkReport, b - 1) & ClipBR(szValue & Mid(wrkReport, b + szBang.Length))
            ' Searching resumes one past where the inserted value begins.
            Dim at As Integer = b + 1
            '* find the second occurence?
            b = InStr(at, wrkReport, szBang)

        End While

    End Function

    '/// <summary>
    '/// LoadDBFields ~ Load the list of fields from DB
    '/// </summary>
    Private Function LoadDBFields() As Boolean

        Dim cn_Temp As New OleDbConnection
        Dim cm_Temp As New OleDbCommand
        Dim dr As OleDbDataReader
        Dim dtTemp As DataTable
        Dim NumRecs As Integer
        Dim oRow As DataRow

        If RegTools.OpenDB(cn_Temp) = False Then
            mRptMessage = "Error Connecting to Database."
            mStatus = DATABASEERROR
            Return False
        End If

        ' SchemaOnly returns column information without reading any rows.
        Try
            '* init the command
            cm_Temp.Connection = cn_Temp
            cm_Temp.CommandText = mSQL
            '* execute
            dr = cm_Temp.ExecuteReader(CommandBehavior.SchemaOnly)
        Catch ex As Exception
            RegTools.CloseDB(cn_Temp)
            mRptMessage = "Error Executing Database Query." & vbNewLine & ex.Message
            mStatus = DATABASEERROR
            Return False
        End Try

        '* copy the field info out so we can close the datareader
        dtTemp = dr.GetSchemaTable

        ' One entry per column returned by the query.
        ReDim gblFields(dtTemp.Rows.Count - 1)

        '* get the field list
        For NumRecs = gZero To dtTemp.Rows.Count - 1
            oRow = dtTemp.Rows(NumRecs)
            ' In the standard schema table, column 0 is the column name and column 2 its size. The
            ' name is upper-cased so it matches the upper-cased template words.
            gblFields(NumRecs).Name = UCase(oRow.Item(0).ToString)
            gblFields(NumRecs).Len = CLng(oRow.Item(2).ToString)
            gblFields(NumRecs).Type = CLng(oRow.Item(6).ToString)
        Next

        '/// release the db
        dr.Close()
        ' The reader is closed before the connection is released.
        RegTools.CloseDB(cn_Temp)
        Return True

    End Function

    '/// <summary>
    '/// ValidatePath ~ 
    '/// </summary>
    Public Function ValidatePath(ByVal szPath As String) As Boolean

        ' Returns the result of Aj_714.Aj_940 for the path and records FILEERROR when that result
        ' is False.
        If Not RegTools.MakePath(szPath) Then
            mRptMessage = "Os Error - Cannot Validate Path : " & szPath & "."
            mStatus = FILEERROR
            Return False
        End If
        Return True

    End Function

    ''' <summary>
    ''' Name is the only member GetRecEntry compares. Type and Len are filled from the schema by
    ''' LoadDBFields.
    ''' </summary>
    Private Structure FieldInfo
        Public Name As String
        Public db As Integer           ' type    ie: woilist.db   ,  0=clientmaster.db   , 1=wo.db    , 2=cds.db

        Public Type As Long
        Public Len As Long

    End Structure


End Class
