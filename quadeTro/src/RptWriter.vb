'Create a NEW rptWriter. 6/12/2006

Imports VB = Microsoft.VisualBasic
Imports System.IO
Public Class RptWriter
    '=============================================
    'general:
    '=============================================
    Private mRptName As String           'FName of the report in scoutShare\reports
    Private mRptTitle As String          'Title to be displayed in the report
    Private mRptDateRange As String      'Any report date range. If not assigned,will collect from startDate and endDate
    Private mRptStartDate As Date        'This should be the start date of a report.
    Private mRptEndDate As Date          'This should be the end date of a report
    Private mRptTemplate As String       'Template to use -- ONLY the FName
    Private mRptPath As String           'Path to use for output. May contain the path for templates also.
    Private mRptCreatePath As Boolean    'Create an output path if it does not exists
    Private mSQL As String               'SQL Needed to obtain the data necessary for a report.
    '=============================================
    'outputs
    '=============================================
    Private mRptFileName As String       'Report FName generated
    Private mStatus As Integer           'Status of what happened
    Private mRptMessage As String        'Any message returned on mStatus

    ''' <summary>
    ''' Status codes for RptStatus. 0 means success and is set in ReadTemplate; 1 to 3 mark the
    ''' stage that failed.
    ''' </summary>
    Private Const TEMPLATEERROR As Integer = 1
    Private Const DATABASEERROR As Integer = 2
    Private Const FILEERROR As Integer = 3

    ' Allocate an Array to contain a KeyWord List.
    Private gblFields() As Fields    'Array collecting the requested fields and length
    'NOTE:
    '   gblFields only contains the KEYWORDS that corrispond to DB field names.
    '   All other fields MUST be initialized. CompainyName, Address...etc.
    Private KyWord() As String

    '-----------------------------------------------------------------------------
    'Key words for the tempates: 
    '   !DTSHORT    - Short date
    '   !DTLONG     - Long date
    '   !DTTIME     - <not used>
    '   !DTELIM     - Elimination time
    '   !DTDATERNG  - Date range
    '   !FNAME      - Path & FName of DB
    '   !RPTTITLE   - Report Title
    '   !CNAME      - Company Name from paramaters setup
    '   !CADDR1     - Company address line 1
    '   !CADDR2     - Company address line 2
    '   !CCITYST    - Company city/st/zip
    '-----------------------------------------------------------------------------
    Public Property RptName() As String
        Get
            RptName = mRptName
        End Get
        Set(ByVal Name As String)
            mRptName = Name
        End Set
    End Property
    Public Property RptTitle() As String
        Get
            RptTitle = mRptTitle
        End Get
        Set(ByVal Title As String)
            mRptTitle = Title
        End Set
    End Property
    Public Property RptDateRange() As String
        Get
            RptDateRange = mRptDateRange
        End Get
        Set(ByVal Range As String)
            mRptDateRange = Range
        End Set
    End Property
    Public Property RptStartDate() As Date
        Get
            RptStartDate = mRptStartDate
        End Get
        Set(ByVal vDate As Date)
            mRptStartDate = vDate
        End Set
    End Property
    Public Property RptEndDate() As Date
        Get
            RptEndDate = mRptEndDate
        End Get
        Set(ByVal vDate As Date)
            mRptEndDate = vDate
        End Set
    End Property
    Public Property RptTemplate() As String
        Get
            RptTemplate = mRptTemplate
        End Get
        Set(ByVal Templ As String)
            mRptTemplate = Templ
        End Set
    End Property
    Public Property RptPath() As String
        Get
            RptPath = mRptPath
        End Get
        Set(ByVal Path As String)
            mRptPath = Path
        End Set
    End Property
    Public Property RptCreatePath() As Boolean
        Get
            RptCreatePath = mRptCreatePath
        End Get
        Set(ByVal Create As Boolean)
            mRptCreatePath = Create
        End Set
    End Property
    Public Property RptSQL() As String
        Get
            RptSQL = mSQL
        End Get
        Set(ByVal SQL As String)
            mSQL = SQL
        End Set
    End Property
    '---------------------------------------------------
    'PRIVATE OUTPUTS
    '---------------------------------------------------
    Public ReadOnly Property RptFileName() As String
        Get
            RptFileName = mRptFileName
        End Get
    End Property
    Public ReadOnly Property RptStatus() As Integer
        Get
            RptStatus = mStatus
        End Get
    End Property
    Public ReadOnly Property RptMessage() As String
        Get
            RptMessage = mRptMessage
        End Get
    End Property
    ''' <summary>
    ''' Returns True only when the report was written. ValidateInput always passes, so failures
    ''' come from ExecuteBuild, mostly explained in RptStatus and RptMessage.
    ''' </summary>
    Public Function BuildReport() As Boolean
        Return ValidateInput() AndAlso _
        ExecuteBuild()
    End Function
    Private Function ValidateInput() As Boolean
        With Me
            'write the file to the AppPath\Reports dir. unless specified otherwise
            If Trim(mRptPath) = "" Then
                ' A blank or Nothing RptPath is replaced by a file under the application
                ' folder built from RptName. RptName must then be set, since Trim is called on
                ' it.
                mRptPath = modGlobal.AddSlash(modGlobal.g.AppPath) & StringTable.GetString("aj_2785") & RptName.Trim & StringTable.GetString("aj_1934")
            End If

        End With
        Return True
    End Function
    Private Function ExecuteBuild() As Boolean
        Dim pos1 As Integer
        'Position of found OPEN KeyWord
        Dim pos2 As Integer
        'Position of found CLOSE KeyWord
        Dim A(0) As String

        '-----------------------------------------------------------------------------
        'Key words for the tempates: 
        '   !DTSHORT    - Short date
        '   !DTLONG     - Long date
        '   !DTTIME     - <not used>
        '   !DTELIM     - Elimination time
        '   !DTDATERNG  - Date range
        '   !FNAME      - Path & FName of DB
        '   !RPTTITLE   - Report Title
        '   !CNAME      - Company Name from paramaters setup
        '   !CADDR1     - Company address line 1
        '   !CADDR2     - Company address line 2
        '   !CCITYST    - Company city/st/zip
        '-----------------------------------------------------------------------------
        'NOTE: must be in ASCENDING ORDER for Array.BinarySarch to work correctly
        ReDim KyWord(16)
        ' ReDim KyWord(16) makes 17 slots but only 1 to 16 are filled, so slot 0 holds
        ' Nothing. Array.Sort places Nothing first, which keeps the 16 keywords in slots 1 to
        ' 16 after sorting; StdFieldReplace relies on that by looping from 1. ChkDB uses a
        ' binary search through IsKeyWord, so the sort must stay ahead of ChkDB.
        KyWord(1) = "!DTSHORT"     'Short date
        KyWord(2) = "!DTLONG"      'Long date
        KyWord(3) = "!DTTIME"      '
        KyWord(4) = "!DTELIM"      'Elimination time
        KyWord(5) = "!DTDATERNG"   'Date Range
        KyWord(6) = "!DTRNGLONG"   'Long date range
        KyWord(7) = "!FNAME"       'FName and path to the DB
        KyWord(8) = "!IMG"         'Extract the images only
        KyWord(9) = "!LOGO"        'Logo path
        KyWord(10) = "!RPTTITLE"   'Report Title
        KyWord(11) = "!CNAME"      'Company Name from paramaters setup
        KyWord(12) = "!CADDR1"     'Company address line 1
        KyWord(13) = "!CADDR2"     'Company address line 2
        KyWord(14) = "!CCITYST"    '
        KyWord(15) = "!DATE"       'Date
        KyWord(16) = "!YEAR"       'Present year

        ' Only the folder part of the output path is created.
        If mRptCreatePath Then
            If Not ValidatePath(modGlobal.PathOnly(mRptPath)) Then Return False
        End If

        'Array.Sort must be call to order the Key words in ascending order
        'NOTE: must be in ASCENDING ORDER for Array.BinarySarch to work correctly
        Array.Sort(KyWord)

        ' mRptTemplate is a file name only; the folder comes from the application path.
        Dim TemplateName As String = modGlobal.AddSlash(modGlobal.g.AppPath) & StringTable.GetString("aj_2810") & mRptTemplate
        Dim Template As String = ReadTemplate(TemplateName)

        ' A template that could not be read, or an empty one, skips everything below, and the
        ' function returns the default False. RptStatus is TEMPLATEERROR after a read failure
        ' and stays 0 for an empty file.
        If Template <> "" Then
            '--------------------------------------------
            'LOAD & VERIFY. Get and pare the record template
            'into individual key words.
            '--------------------------------------------
            Dim lenTmp As Long = 0
            'Just a holder to hold the actual length of the current keyword
            Dim InHex As Integer
            'Flag to indicate whether to convert Any HexValues

            InHex = 0      'Initialize hex turnoff
            ' Flips InHex at each delimiter and upper-cases every character while it is on, so
            ' text between an opening and a closing delimiter becomes upper case. Column names
            ' and keywords are matched in upper case later, which makes marker case in the
            ' template irrelevant. The delimiter is compared as a two-character span here and
            ' skipped as two characters below. InHex moves between 0 and -1 because Not on an
            ' Integer is bitwise.
            For pos1 = 1 To Len(Template) - 1
                If (Mid(Template, pos1, 2) = StringTable.GetString("aj_1363")) Then
                    InHex = Not InHex
                End If
                If InHex Then
                    Mid(Template, pos1, 1) = UCase(Mid(Template, pos1, 1))
                End If
            Next

            'Find any Keywords and get a one-based array of any keywords
            'This array is used to access tbe DB later in DoRec
            Dim Ary As Integer       'Array index FOR the list of words from the template
            Ary = 0        'Initialize index to element 0
            ' Delimiters are read in pairs: each opening delimiter is matched with the next
            ' one, and the search resumes after the closing one. An odd count leaves one
            ' unmatched and fails with TEMPLATEERROR. A is one-based; slot 0 stays empty and
            ' ChkDB starts at 1.
            pos1 = InStr(Template, StringTable.GetString("aj_1363"))
            Do Until pos1 = 0    'As long as a fields remain
                pos2 = InStr(pos1 + 1, Template, StringTable.GetString("aj_1363"))
                If pos2 = 0 Then
                    mRptMessage = "Expecting a !Keyword! in template " & TemplateName
                    mStatus = TEMPLATEERROR
                    Return False
                End If
                ' Set aside enough memory to hold the actual
                ' number of elements in the array.
                Ary = Ary + 1
                ReDim Preserve A(Ary)
                ' Takes the text between the two delimiters. With an opening delimiter at 10
                ' and the closing one at 20, this reads 8 characters starting at 12.
                A(Ary) = Mid(Template, pos1 + 2, pos2 - pos1 - 2)
                pos1 = InStr(pos2 + 1, Template, StringTable.GetString("aj_1363"))
            Loop

            'Check the DB fields
            If Not LoadDBFields() Then Return False
            ' LoadDBFields must run first, because ChkDB looks up non-keyword markers in
            ' gblFields. mSQL runs once here for its columns and again in DoRec or DoAllRecs
            ' for the rows, so it must give the same columns both times.
            If Not ChkDB(A) Then Return False
            'Do any replaces needed on template prior to CopyData
            StdFieldReplace(Template)

            ' Standard keywords were already replaced on the whole template, before the
            ' repeated section is cut out, so every copy of that section carries them.
            Try
                pos1 = InStr(Template, StringTable.GetString("aj_2812"))
                If pos1 <> 0 Then   'We DO have a Report instance to repeat...
                    Return DoAllRecs(Template)
                Else
                    Return DoRec(Template)
                End If
            Catch exp As Exception
                ' An exception here is reported through PutMsg only. RptStatus and RptMessage
                ' keep what they held, and the caller gets False.
                modMain.PutMsg("Error executing obneto_cRepo() " & exp.Message, modGlobal.PutMsgTypes.gblError, 0)
                Return False
            Finally
                ' Runs whether the build succeeded, failed or threw, so the images are copied
                ' beside the report path even when no report was written.
                RptCleanUp()
                modMain.obnetoMainref.StatusBar1.Panels(0).Text = StringTable.GetString("aj_2814")
            End Try
        End If
    End Function
    Private Function RptCleanUp()
        '------------------------------------------------------
        'Any clean up needed if there are pictures INSERTed
        '------------------------------------------------------

        CopyImages()
    End Function
    Private Function CopyImages() As Boolean
        '--------------------------------------------
        'Copy any PNG images to the correct directory
        '--------------------------------------------

        Dim SourcePath As String
        Dim DestPath As String
        Dim SzFile As String

        ' SourcePath is both the Dir pattern and the prefix of each copied name, since Dir
        ' returns names without a folder. It must therefore be a folder path ending in a
        ' separator.
        SourcePath = modGlobal.AddSlash(modGlobal.g.AppPath) & StringTable.GetString("aj_2816")
        DestPath = modGlobal.AddSlash(modGlobal.PathOnly(RptPath)) & StringTable.GetString("aj_2818")
        If Not modGlobal.CreatePath(DestPath) Then
            Return False
        End If
        SzFile = Dir(SourcePath, FileAttribute.Normal)  ' Retrieve the first entry.
        Do While SzFile <> ""    ' Start the loop.
            Try
                ' A failed copy is shown, and the loop moves on to the next file.
                FileCopy(SourcePath & SzFile, DestPath & SzFile)
            Catch exp As Exception
                modGlobal.ShowMsg(StringTable.GetString("aj_2819") & SzFile & StringTable.GetString("aj_137") & exp.Message, StringTable.GetString("aj_935"))
            End Try
            SzFile = Dir()
        Loop
    End Function
    ''' <summary>
    ''' Fills the whole template from the query rows and writes it to the output path. wrkReport
    ''' is ByRef, so the caller's template text changes too.
    ''' </summary>
    Private Function DoRec(ByRef wrkReport As String) As Boolean

        '--------------------------------------------
        'Variable dependencies for this record
        '--------------------------------------------
        Dim DBConn As New OleDb.OleDbConnection
        Dim dr As OleDb.OleDbDataReader
        Dim SR As StreamWriter
        Dim cmd As New OleDb.OleDbCommand
        Dim OutName As String   'Report FName for writing

        'First open the DB
        If Not modGlobal.OpenDB(DBConn) Then
            mRptMessage = "Error opening SCDB"
            mStatus = DATABASEERROR
            Return False
        End If

        Try
            'Obtain record to write
            cmd.Connection = DBConn
            cmd.CommandText = mSQL
            dr = cmd.ExecuteReader()

        Catch exp As Exception
            modGlobal.CloseDB(DBConn)
            mRptMessage = "Error retrieving Data with passed SQL" & vbCrLf & exp.Message
            mStatus = DATABASEERROR
            Return False
        End Try

        ' Every row works on the same text. The first row replaces the markers, so later rows
        ' find none of them left. With no rows the template is written with its field markers
        ' still in place.
        While dr.Read()
            CopyReportData(dr, wrkReport)
        End While
        dr.Close()
        modGlobal.CloseDB(DBConn)

        OutName = GetOutName()
        Try
            SR = New StreamWriter(OutName, False)   'Create and OverWrite if necessary
            SR.Write(wrkReport)
            SR.Close()
            ' RptFileName is set only after a successful write.
            mRptFileName = OutName
        Catch exp As Exception
            mRptMessage = StringTable.GetString("aj_2823") & OutName & vbCrLf & exp.Message
            mStatus = FILEERROR
            If SR IsNot Nothing Then SR.Close()
            Return False
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Writes the head once, the body once per row, and the tail once.
    ''' </summary>
    Private Function DoAllRecs(ByRef wrkReport As String) As Boolean
        '---------------------------------------------------------
        'Create and write the report ONLY if the SQL Statement is
        'some select statement that returns multiple rows.
        '---------------------------------------------------------

        '--------------------------------------------
        'Variable dependencies for this record
        '--------------------------------------------
        Dim DBConn As New OleDb.OleDbConnection
        Dim dr As OleDb.OleDbDataReader
        Dim SR As StreamWriter
        Dim cmd As New OleDb.OleDbCommand
        Dim Template As String
        Dim YXBlk As String
        Dim ZBtBlk As String
        Dim pos1 As Long
        Dim pos2 As Long
        Dim AllSQL As String
        Dim TmpTemplate As String


        pos1 = InStr(wrkReport, StringTable.GetString("aj_2812"))
        pos2 = InStr(wrkReport, StringTable.GetString("aj_2830"))
        ' Splits the template into head, repeated body and tail. Neither marker is written:
        ' the head stops before the start marker and the tail begins after the end marker. The
        ' body starts Len(aj_2831) characters after the start marker, so aj_2831 must have the
        ' start marker's length. With the start marker at 101, the end marker at 301 and a
        ' 10-character aj_2831, the body is the 190 characters from 111 to 300. The end marker
        ' must follow the start marker; without it the length goes negative, Mid throws, and
        ' ExecuteBuild's Catch reports it.
        Template = Mid(wrkReport, _
            pos1 + Len(StringTable.GetString("aj_2831")), _
            pos2 - pos1 - Len(StringTable.GetString("aj_2831")))

        'Store the first section for writing
        TmpTemplate = Left(wrkReport, pos1 - 1)
        'Store the third section with the terminating keyword
        ZBtBlk = Mid(wrkReport, pos2 + Len(StringTable.GetString("aj_2830")))

        AllSQL = mSQL

        'First open the DB
        If Not modGlobal.OpenDB(DBConn) Then
            mRptMessage = "Error opening SCDB"
            mStatus = DATABASEERROR
            Return False
        End If
        Try
            'Obtain record to write
            cmd.Connection = DBConn
            cmd.CommandText = mSQL

            dr = cmd.ExecuteReader()

        Catch exp As Exception
            modGlobal.CloseDB(DBConn)
            mRptMessage = "Error retrieving Data with passed SQL" & vbCrLf & exp.Message
            mStatus = DATABASEERROR
            Return False
        End Try

        Dim OutName As String = GetOutName()
        Try
            SR = New StreamWriter(OutName, False)   'Overwrite if found 
            SR.Write(TmpTemplate)
        Catch exp As Exception
            mRptMessage = StringTable.GetString("aj_2823") & OutName & vbCrLf & exp.Message
            mStatus = FILEERROR
            dr.Close()
            modGlobal.CloseDB(DBConn)
            If SR IsNot Nothing Then SR.Close()
            Return False
        End Try
        pos1 = 0
        While dr.Read
            ' Each row starts from a fresh copy of the body, so every row finds all its
            ' markers. With no rows the output is the head followed by the tail.
            YXBlk = Template
            CopyReportData(dr, YXBlk)
            Try
                SR.Write(YXBlk)
            Catch exp As Exception
                mRptMessage = StringTable.GetString("aj_2832") & OutName & vbCrLf & exp.Message
                mStatus = FILEERROR
                dr.Close()
                modGlobal.CloseDB(DBConn)
                SR.Close()
                Return False
            End Try
        End While
        dr.Close()
        modGlobal.CloseDB(DBConn)
        Try
            SR.Write(ZBtBlk)
            SR.Close()
            mRptFileName = OutName
        Catch exp As Exception
            mRptMessage = StringTable.GetString("aj_2832") & OutName & vbCrLf & exp.Message
            mStatus = FILEERROR
            SR.Close()
            Return False
        End Try
        Return True
    End Function
    Private Function CopyReportData(ByVal dr As OleDb.OleDbDataReader, ByRef wrkReport As String) As Boolean
        Dim tmpVal As String    'temp value to extract the actual valkue of the found element
        Dim pos2 As Long       'Length of string to search
        Dim pos3 As Integer
        Dim pos4 As Integer
        For I As Integer = 0 To dr.FieldCount - 1

            ' Column names are upper-cased and everything up to the last dot is dropped, so a
            ' column reported as T.NAME fills the marker for NAME. When two columns reduce to
            ' the same name, the first fills every marker and the later one finds none.
            tmpVal = UCase(dr.GetName(I))  'We only want the element NAME
            'Check for the possibilty of PROVIDER info to the left of the FName.
            While InStr(tmpVal, ".") <> 0
                tmpVal = Mid(tmpVal, InStr(tmpVal, ".") + 1)
            End While

            pos2 = Len(tmpVal)

            'Start searching the wrkReport for the positons of the first Keyword field.
            'ALWAYS starts where the pos3 left off, because the size of the report keeps changing.
            tmpVal = StringTable.GetString("aj_1363") & tmpVal & StringTable.GetString("aj_1363")
            pos3 = InStr(wrkReport, tmpVal)
            While pos3 > 0
                ' The trimmed value and the rest of the report go through ClipBR together. A
                ' leading <br> is therefore removed from the value, or, when the value is
                ' empty, from the text right after the marker. With an empty value followed by
                ' "<BR>Total", the result is "Total".
                wrkReport = Left(wrkReport, pos3 - 1) & ClipBR(Trim(FilterField(dr, I)) & Mid(wrkReport, pos3 + tmpVal.Length))
                pos4 = pos3 + 1        'Increment the pos to start the seak for the NEXT key word of same name.
                pos3 = InStr(pos4, wrkReport, tmpVal)
            End While
        Next
    End Function
    Private Function ClipBR(ByVal sz As String) As String
        If Mid(sz, 1, 4).ToLower = _
           "<br>" Then
            Return Mid(sz, 5)
        Else
            Return sz
        End If
    End Function
    ''' <summary>
    ''' DBNull.ToString returns an empty string, so a null column prints as nothing.
    ''' </summary>
    Private Function FilterField(ByVal dr As OleDb.OleDbDataReader, ByVal i As Integer) As String

        '-------------------------------------------
        'Any special filters and formats can be done/called from here.
        '-------------------------------------------
        Return dr.Item(i).ToString
    End Function
    ''' <summary>
    ''' The report is written to mRptPath itself, so RptPath names a file. Its folder is taken
    ''' with PathOnly for creation and for the images.
    ''' </summary>
    Public Function GetOutName() As String
        Return mRptPath
    End Function
    Public Function ReadTemplate(ByVal FName As String) As String

        ' Status and message are first reset here on each build. Every failure returns an
        ' empty string, which ExecuteBuild tells apart from an empty template only through
        ' RptStatus.
        mStatus = 0 'Assume success. Reset status code
        mRptMessage = "" 'reset outputMessage
        Dim SR As StreamReader
        Try
            SR = New StreamReader(FName)
        Catch exp As Exception
            mRptMessage = StringTable.GetString("aj_2839") & FName & vbCrLf & exp.Message
            mStatus = TEMPLATEERROR
            Return ""
        End Try

        Try
            Return SR.ReadToEnd
        Catch exp As Exception
            mRptMessage = StringTable.GetString("aj_2840") & FName & vbCrLf & exp.Message
            mStatus = TEMPLATEERROR
            Return ""
        Finally
            SR.Close()
        End Try

    End Function
    ''' <summary>
    ''' Every marker must be a standard keyword or a column loaded by LoadDBFields. The first
    ''' marker that is neither stops the build with TEMPLATEERROR.
    ''' </summary>
    Private Function ChkDB(ByVal szKyWords() As String) As Boolean
        Dim i As Long
        'Always call the 1 based Array

        For i = 1 To UBound(szKyWords)
            'We don't HAVE to validate against our keywords here because if any argument provided
            'as a field name is not found in either the RecEntrys() OR the KeyWord() an error condition will occur.
            If Not IsKeyWord(szKyWords(i)) Then     'not a KeyWord which is always allowed
                If Not GetRecEntry(szKyWords(i)) Then    'This should NEVER be nothing!
                    mRptMessage = "Field " & szKyWords(i) & " not a valid name"
                    mStatus = TEMPLATEERROR
                    Return False
                End If
            End If
        Next

        Return True
    End Function
    Function IsKeyWord(ByVal szKy As String) As Boolean

        Return Array.BinarySearch(KyWord, szKy) >= 0

    End Function
    ''' <summary>
    ''' Exact comparison; both sides are upper case. gblFields must be loaded before this is
    ''' called.
    ''' </summary>
    Private Function GetRecEntry(ByVal szFld As String) As Boolean
        'Given the Key Word, FND the appropriated target record data.
        'NOTE: In this case, these targets are fields from a DBset
        Dim I As Integer
        For I = 0 To UBound(gblFields)
            If szFld = gblFields(I).Name Then
                Return True
            End If
        Next
        Return False
    End Function
    Private Function StdFieldReplace(ByRef wrkReport As String)
        '--------------------------------------------------------
        'This function will attempt to replace any variables which
        'could or should alwaysbe present. i.e. TODAYS DATE, YEAR
        'TIME, COMPANY NAME and the like. Just another way of ginning
        '-----------------------------------------------------------

        Dim I As Integer
        Dim szRepl As String    'Replacement string for this keyword
        For I = 1 To UBound(KyWord)
            'Assume no data for current keyword
            szRepl = ""
            Select Case KyWord(I)
                Case "!DATE"
                    szRepl = Now.ToString      'TODAYS DATE/TIME
                Case "!DTSHORT"
                    szRepl = Now.ToShortDateString 'TODAYS DATE
                Case "!DTLONG"
                    szRepl = Now.ToLongDateString   'TODAYS DATE
                Case "!DTELIM"    'elimination... Now not used
                    szRepl = ""    'NOT NEEDED
                Case "!DTDATERNG"
                    ' mRptDateRange is used only when it equals aj_1201. Any other value, set
                    ' or not, is ignored and the range is built from the start and end dates.
                    ' Dates never set keep Date's default of 1 January 0001 and print as that.
                    If mRptDateRange = StringTable.GetString("aj_1201") Then  'Wants dfault..
                        'The Nts version was the OR of ShortDateString. Is LongDateString
                        'MORE appropriate here?
                        szRepl = mRptDateRange
                    Else   'Put the requested range in place
                        szRepl = mRptStartDate.ToShortDateString & _
                        StringTable.GetString("aj_2846") & mRptEndDate.ToShortDateString
                    End If
                Case "!DTRNGLONG"    'Like a date range NOT tested!!
                    If mRptDateRange = StringTable.GetString("aj_1201") Then  'Wants dfault..
                        'The Nts version was the OR of ShortDateString. Is LongDateString
                        'MORE appropriate here?
                        szRepl = mRptDateRange
                    Else   'Put the requested range in place
                        szRepl = mRptStartDate.ToLongDateString & _
                        StringTable.GetString("aj_2846") & mRptEndDate.ToLongDateString
                    End If
                Case "!IMG"
                    szRepl = "" 'NOT NEEDED
                Case "!LOGO"
                    'location of the logo
                    szRepl = modGlobal.AddSlash(modGlobal.g.AppPath) & StringTable.GetString("aj_2847")
                Case "!RPTTITLE"
                    szRepl = mRptTitle
                Case "!CNAME"
                    szRepl = modGlobal.g.C_Info.CompanyName
                Case "!CADDR1"
                    szRepl = modGlobal.g.C_Info.CompanyAddr1
                Case "!CADDR2"
                    szRepl = modGlobal.g.C_Info.CompanyAddr2
                Case "!CCITYST"
                    szRepl = modGlobal.g.C_Info.CompanyCityst
                Case "!YEAR"
                    szRepl = Now.Year
            End Select
            ' Empty replacements are skipped, so !DTELIM, !IMG and any blank title or company
            ' line leave their markers in the output.
            If szRepl <> "" Then
                CopyData(KyWord(I), szRepl, wrkReport)
            End If
        Next I

    End Function
    Private Function CopyData(ByVal SzSource As String, ByVal szValue As String, _
        ByRef wrkReport As String) As Boolean

        Dim tmpVal As String
        Dim pos1 As Integer
        Dim pos4 As Integer

        'Start searching the wrkReport for the positons of the first Keyword field.
        'ALWAYS starts where the pos3 left off, because the size of the report keeps changing.

        tmpVal = StringTable.GetString("aj_1363") & UCase(SzSource) & StringTable.GetString("aj_1363")
        pos1 = InStr(wrkReport, tmpVal)
        While pos1 > 0
            wrkReport = Left(wrkReport, pos1 - 1) & ClipBR(szValue & Mid(wrkReport, pos1 + tmpVal.Length))
            pos4 = pos1 + 1        'Increment the pos to start the seak for the NEXT key word of same name.
            pos1 = InStr(pos4, wrkReport, tmpVal)
        End While
    End Function
    Private Function LoadDBFields() As Boolean
        '------------------------------------------------
        'Load the record layout definitions as an array
        '------------------------------------------------
        Dim DBConn As New OleDb.OleDbConnection
        Dim cmd As New OleDb.OleDbCommand
        Dim dr As OleDb.OleDbDataReader

        'The Arguments to load are in caliing module
        If Not modGlobal.OpenDB(DBConn) Then
            mRptMessage = "Error opening SCDB"
            mStatus = DATABASEERROR
            Return False
        End If
        Try
            'Obtain record to write
            cmd.Connection = DBConn
            cmd.CommandText = mSQL
            ' SchemaOnly returns column information without rows, but mSQL is still sent to
            ' the database.
            dr = cmd.ExecuteReader(CommandBehavior.SchemaOnly)

        Catch exp As Exception
            modGlobal.CloseDB(DBConn)
            mRptMessage = "Error retrieving Data with passed SQL" & vbCrLf & exp.Message
            mStatus = DATABASEERROR
            Return False
        End Try

        ' Get the table schema information. 
        Dim dt As DataTable = dr.GetSchemaTable
        'Number of recs NOT necessarily the number of fields!
        ReDim gblFields(dt.Rows.Count - 1)
        Dim I As Integer
        Dim Row As DataRow

        ' One schema row per result column. Values are read by position (0, 2 and 6), so this
        ' depends on the provider's schema-table layout. A query with no columns leaves
        ' gblFields empty, and every field marker then fails ChkDB.
        For I = 0 To dt.Rows.Count - 1
            Row = dt.Rows(I)

            ' Upper-cased to match the upper-cased template markers in GetRecEntry.
            gblFields(I).Name = UCase(Row(0).ToString)
            ' store the Field name
            gblFields(I).Len = CLng(Row(2).ToString)
            ' store the length
            gblFields(I).Type = CLng(Row(6).ToString)
            ' store datatype
        Next I
        dr.Close()
        modGlobal.CloseDB(DBConn)
        Return True
    End Function
    Public Function ValidatePath(ByVal szPath As String) As Boolean
        '--------------------------------------------
        'Validate that the passed path exists. Create it if requested
        '--------------------------------------------
        If Not modGlobal.CreatePath(szPath) Then
            mRptMessage = StringTable.GetString("aj_2849") & szPath & StringTable.GetString("aj_2850")
            mStatus = FILEERROR
            Return False
        End If
        Return True
    End Function

    Private Structure Fields
        '------------------------------------------------------
        'The Fields structure is used to obtain the information
        'about the fields in the data table as obtained from
        'the DB SELECT statement needed to obtain the data
        'for the report.
        '------------------------------------------------------
        Dim Name As String       'The actual keyword as used in the template file
        Dim db As Integer        'The one-based DB number this file belongs to
        Dim Type As Long         'The type of the data if it is string/numeric etc..
        Dim Len As Long          ' The length of the data field

        '---------------------------------------------
        'Will use the KyWord Array extracted from the
        'SELECT statment(actually from the rowset..)
        'to CopyData into & output file using the standard
        'form of the key as found in the template file.
        '----------------------------------------------
    End Structure

End Class
