Option Strict Off
Option Explicit On
Module Aj_2941
    Public gblRptForm As Aj_2418
    Public gblRptLastView = System.Windows.Forms.View.Details
    Public gblLastCaptions = False
    Public gblCapsVisible = False
    Public gblRptWidth0 = 160
    Public gblRptWidth1 = 120
    Public gblrptwidth2 = 200

    '********************************************************************
    'Description:The function builds a SQL statement the main report window.
    '           It handles the Date, Server and Where clause options
    'Parameters: szDateRange - String passed from the TimeFram combobox
    '            dtStartDate - Start date for custom data selections
    '            dtEndDate - End date for custom data selections
    '            szServerList - a string containing the comma sep list of servers
    'Returns: the SQL statement
    '*********************************************************************
    Public Function Aj_2945(ByVal CurRpt As Aj_1905.Aj_1916, ByVal chkIncludeAll As Boolean, ByVal szDateRange As String, ByVal dtStartDate As Date, ByVal dtEndDate As Date, ByVal szWhereClause As String, ByVal bIncludeServer As Boolean, ByVal szServerList As String) As String
        Dim szSelectSQL, szWhereSQL As String

        szWhereSQL = aj_227("aj_46")
        szSelectSQL = aj_227("aj_2946")

        szWhereSQL = aj_227("aj_1246")

        'Build the Table from... clause
        szSelectSQL = szSelectSQL & aj_227("aj_1247") & aj_909(CurRpt.rptTblName)

        'add the Server selections if needed
        If CurRpt.rptServerNeeded And szServerList <> aj_227("aj_46") Then
            If Not chkIncludeAll Then
                szSelectSQL = szSelectSQL & aj_227("aj_1246") & BuildServerlist(bIncludeServer, szServerList)
                szWhereSQL = aj_227("aj_1248")
            End If
        End If

        'add the Date 'stuff
        If CurRpt.rptDateNeeded Then
            Dim szDateWhere As String = aj_227("aj_46")

            If Not szDateRange = aj_227("aj_1201") Then
                'Case Set Date Start and End Dates for the Selected DateRange
                szDateWhere = Aj_2950(szDateRange, dtStartDate, dtEndDate)
            End If
            If Not szDateWhere.Trim() = aj_227("aj_46") Then
                szSelectSQL = szSelectSQL & szWhereSQL & szDateWhere
                szWhereSQL = aj_227("aj_1248")
            End If
        End If

        'Add the custom Where Clause selection
        If Not Trim(szWhereClause) = aj_227("aj_46") Then
            szSelectSQL = szSelectSQL & szWhereSQL & szWhereClause
        End If

        If CurRpt.rptServerNeeded Then
            szSelectSQL = szSelectSQL & aj_227("aj_2947")
        End If

        Aj_2945 = szSelectSQL

    End Function

    '***************************************************************
    'Description:Create a where clause to limit the selection of
    'server data by the Servers field
    '
    'Parameters: Server name
    'Returns: Where clause to select only server data
    '***************************************************************
    Private Function BuildServerlist(ByVal bInclude As Boolean, ByVal szServerList As String) As String
        Dim szWhereSQL As String
        Dim szConnectorWord As String

        szConnectorWord = aj_227("aj_1250")

        If Not bInclude Then
            szConnectorWord = aj_227("aj_1251")
        End If
        If Not szServerList = aj_227("aj_46") Then
            szWhereSQL = aj_227("aj_1252") & szConnectorWord & aj_227("aj_1253") & szServerList & aj_227("aj_578")
        End If
        BuildServerlist = szWhereSQL
    End Function

    '****************************************************************
    'Description:Create a where clause to limit the selection of
    'record data to that set of records
    '
    'Parameters: String containing the string form the DateRange
    '            combobox
    'Returns: Where clause match the desired date range (or no
    '   where clause for all date ranges)
    '****************************************************************
    Public Function Aj_2950(ByVal szDateRange As String, ByVal dtStart As Date, ByVal dtEnd As Date) As String
        Dim szDateWhere As String
        Dim szdateWhere2 As String

        szDateWhere = aj_227("aj_46")
        szdateWhere2 = aj_227("aj_46")

        ' Set the end date to midnight of the next day to include data entered up to 11:59:59pm of the end date.
        dtEnd = dtEnd.AddDays(1)

        Select Case szDateRange

            Case aj_227("aj_1201")
                szDateWhere = aj_227("aj_46")
                szdateWhere2 = aj_227("aj_46")
            Case aj_227("aj_1202")
                szDateWhere = Date.Today.Date.ToShortDateString()
                szdateWhere2 = aj_227("aj_46")
            Case aj_227("aj_1203")
                szDateWhere = Date.Today.AddDays(-1).ToShortDateString()
                szdateWhere2 = Date.Today.Date.ToShortDateString()
            Case aj_227("aj_1204")
                szDateWhere = Date.Today.AddDays(DayOfWeek.Sunday - Date.Today.DayOfWeek).ToShortDateString()
                szdateWhere2 = aj_227("aj_46")
            Case aj_227("aj_1205")
                szDateWhere = Date.Today.AddDays(-(7 + Date.Today.DayOfWeek)).ToShortDateString()
                szdateWhere2 = Date.Today.AddDays(DayOfWeek.Sunday - Date.Today.DayOfWeek).ToShortDateString()
            Case aj_227("aj_1206")
                szDateWhere = Date.Today.Month.ToString() & aj_227("aj_2953") & Date.Today.Year.ToString()
                szdateWhere2 = aj_227("aj_46")
            Case aj_227("aj_1207")
                If Date.Today.Month = 1 Then 'perform an "end of year" roll - set dates for Dec. last year
                    szDateWhere = aj_227("aj_2954") & (Date.Today.Year() - 1)
                    szdateWhere2 = aj_227("aj_2955") & Date.Today.Year.ToString()
                Else
                    szDateWhere = (Date.Today.Month() - 1).ToString() & aj_227("aj_2953") & Date.Today.Year.ToString()
                    szdateWhere2 = Date.Today.Month().ToString() & aj_227("aj_2953") & Date.Today.Year.ToString()
                End If
            Case aj_227("aj_1208")
                szDateWhere = aj_227("aj_2955") & Date.Today.Year.ToString()
                szdateWhere2 = aj_227("aj_46")
            Case aj_227("aj_1209")
                szDateWhere = aj_227("aj_2955") & (Date.Today.Year() - 1).ToString()
                szdateWhere2 = aj_227("aj_2955") & (Date.Today.Year()).ToString()

            Case Else
                szDateWhere = dtStart.Date.ToShortDateString()
                szdateWhere2 = dtEnd.Date.ToShortDateString()

        End Select

        Aj_2950 = aj_227("aj_137")

        If Not szDateWhere = aj_227("aj_46") Then
            Aj_2950 = Aj_2950 & aj_227("aj_2956") & szDateWhere & aj_227("aj_2957")

            If Not szdateWhere2 = aj_227("aj_46") Then
                Aj_2950 = Aj_2950 & aj_227("aj_2958") & szdateWhere2 & aj_227("aj_2957")
            End If
        Else
            If Not szdateWhere2 = aj_227("aj_46") Then
                Aj_2950 = Aj_2950 & aj_227("aj_2959") & szdateWhere2 & aj_227("aj_2957")
            End If
        End If

    End Function

    Public Function Aj_2960(ByVal szDateRange As String, ByRef sDate As Date, ByRef eDate As Date) As Boolean
        Dim szDateWhere As String
        Dim szdateWhere2 As String

        szDateWhere = aj_227("aj_46")
        szdateWhere2 = aj_227("aj_46")

        Select Case szDateRange
            Case aj_227("aj_1201")
                szDateWhere = aj_227("aj_46")
                szdateWhere2 = aj_227("aj_46")
                Return True
            Case aj_227("aj_1202")
                szDateWhere = Date.Today.Date.ToShortDateString()
                szdateWhere2 = Date.Today.Date.ToShortDateString()
            Case aj_227("aj_1203")
                szDateWhere = Date.Today.AddDays(-1).ToShortDateString()
                szdateWhere2 = Date.Today.AddDays(-1).Date.ToShortDateString()
            Case aj_227("aj_1204")
                szDateWhere = Date.Today.AddDays(DayOfWeek.Sunday - Date.Today.DayOfWeek).ToShortDateString()
                szdateWhere2 = Date.Today.Date.ToShortDateString()
            Case aj_227("aj_1205")
                szDateWhere = Date.Today.AddDays(-(7 + Date.Today.DayOfWeek)).ToShortDateString()
                szdateWhere2 = Date.Today.AddDays(-(1 + Date.Today.DayOfWeek)).ToShortDateString()
            Case aj_227("aj_1206")
                szDateWhere = Date.Today.Month.ToString() & aj_227("aj_2953") & Date.Today.Year.ToString()
                szdateWhere2 = Date.Today.Date.ToShortDateString()
            Case aj_227("aj_1207")
                If Date.Today.Month = 1 Then 'perform an "end of year" roll - set dates for Dec. last year
                    szDateWhere = aj_227("aj_2954") & Date.Today.Year() - 1
                    szdateWhere2 = aj_227("aj_2961") & Date.Today.Year() - 1
                Else
                    szDateWhere = (Date.Today.Month() - 1).ToString() & aj_227("aj_2953") & Date.Today.Year.ToString()
                    On Error Resume Next
                    szdateWhere2 = CDate((Date.Today.Month() - 1).ToString() & aj_227("aj_2962") & Date.Today.Year.ToString()).ToShortDateString()
                    If Err.Number <> 0 Then
                        Err.Clear()
                        szdateWhere2 = CDate((Date.Today.Month() - 1).ToString() & aj_227("aj_2963") & Date.Today.Year.ToString()).ToShortDateString()
                        If Err.Number <> 0 Then
                            Err.Clear()
                            szdateWhere2 = CDate((Date.Today.Month() - 1).ToString() & aj_227("aj_2964") & Date.Today.Year.ToString()).ToShortDateString()
                            If Err.Number <> 0 Then
                                On Error GoTo 0
                                szdateWhere2 = CDate((Date.Today.Month() - 1).ToString() & aj_227("aj_2965") & Date.Today.Year.ToString()).ToShortDateString()
                            End If
                        End If
                    End If
                    On Error GoTo 0
                End If
            Case aj_227("aj_1208")
                szDateWhere = aj_227("aj_2955") & Date.Today.Year.ToString()
                szdateWhere2 = Date.Today.Date.ToShortDateString()
            Case aj_227("aj_1209")
                szDateWhere = aj_227("aj_2955") & (Date.Today.Year() - 1).ToString()
                szdateWhere2 = aj_227("aj_2961") & (Date.Today.Year() - 1).ToString()
            Case Else
                Return True
        End Select
        sDate = CDate(szDateWhere)
        eDate = CDate(szdateWhere2)
        Return True
    End Function
    '
    '****************************************************************
    'Description: The function starts the original file type application to open the
    'saved screen
    '
    'Parameters: szPath - string containing the path and file name of the
    'saved screen report
    'Returns: None
    '****************************************************************
    Public Function Aj_2966(ByVal szPath As String)
        Dim FolderRet As Long
        Dim FolderName As String

        FolderRet = Aj_714.Aj_813.Aj_814()

        FolderName = aj_227("aj_1759")
        RunShellExecute(FolderName, szPath, 0, 0, 1)
    End Function
End Module
