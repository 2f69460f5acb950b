Imports ADODB

Module Aj_2961
    Public gblRptForm As Aj_2438
    Public gblRptLastView As Object = View.Details
    Public gblLastCaptions As Object = False
    Public gblCapsVisible As Object = False

    Public gblRptWidth0 As Object = 160
    Public gblRptWidth1 As Object = 120
    Public gblrptwidth2 As Object = 200

#Region "Write Where Clause With Date Range Script"
    Public Function Aj_2965(ByVal CurRpt As Aj_1921.Rptinfo, _
                                  ByVal chkIncludeAll As Boolean, _
                                  ByVal szDateRange As String, _
                                  ByVal dtStartDate As Date, _
                                  ByVal dtEndDate As Date, _
                                  ByVal szWhereClause As String, _
                                  ByVal bIncludeServer As Boolean, _
                                  ByVal szServerList As String) As String
        Dim strWhereClause As String
        Dim strReturnClause As String
        Dim szFirstDelim = "aj_46"
        strWhereClause = "aj_2966"
        szFirstDelim = "aj_1262"
        strWhereClause = strWhereClause + "aj_1263" & RegTools.BracketName(CurRpt.rptTblName)

        If CurRpt.rptServerNeeded And (szServerList <> "aj_46") And (chkIncludeAll = False) Then
            strWhereClause = strWhereClause + "aj_1262" & BuildServerlist(bIncludeServer, szServerList)
            szFirstDelim = "aj_1264"
        End If

        If CurRpt.rptDateNeeded Then
            Dim strDateWhere As String = "aj_46"
            If szDateRange <> "aj_1217" Then
                strDateWhere = Aj_2970(szDateRange, dtStartDate, dtEndDate)
            End If

            If strDateWhere.Trim <> "aj_46" Then
                strWhereClause = strWhereClause + szFirstDelim + strDateWhere
                szFirstDelim = "aj_1264"
            End If
        End If

        If Trim(szWhereClause) <> "aj_46" Then
            strWhereClause = strWhereClause + szFirstDelim + szWhereClause

        End If

        If CurRpt.rptServerNeeded = True Then
            strWhereClause = strWhereClause + "aj_2967"
        End If

        strReturnClause = strWhereClause

        Return strReturnClause

    End Function
    Private Function BuildServerlist(ByVal bInclude As Boolean, ByVal szServerList As String) As String
        Dim strReturnServerlist As String
        Dim strBuildString As String = "aj_1266"

        If bInclude = False Then
            strBuildString = "aj_1267"
        End If

        If szServerList <> "aj_46" Then
            strReturnServerlist = "aj_1268" & strBuildString & "aj_1269" & szServerList & "aj_578"
        End If

        Return strReturnServerlist
    End Function
    Public Function Aj_2970(ByVal szDateRange As String, _
                                    ByVal dtStart As Date, _
                                    ByVal dtEnd As Date) As String
        Dim strReturnDate As String
        Dim dtFirstDate As String = "aj_46"
        Dim dtSecondDate As String = "aj_46"

        dtEnd = dtEnd.AddDays(1)

        Select Case szDateRange
            'All
            Case "aj_1217"
                dtFirstDate = "aj_46"
                dtSecondDate = "aj_46"
                'Today
            Case "aj_1218"
                dtFirstDate = Date.Today.Date.ToShortDateString
                dtSecondDate = "aj_46"
                'Yesterday
            Case "aj_1219"
                dtFirstDate = Date.Today.AddDays(-1).ToShortDateString
                dtSecondDate = Date.Today.Date.ToShortDateString
                'This Week
            Case "aj_1220"
                dtFirstDate = Date.Today.AddDays(Date.Today.DayOfWeek * -1).ToShortDateString
                dtSecondDate = "aj_46"
                'Last Week
            Case "aj_1221"
                dtFirstDate = Date.Today.AddDays((7 + Date.Today.DayOfWeek) * -1).ToShortDateString
                dtSecondDate = Date.Today.AddDays((Date.Today.DayOfWeek) * -1).ToShortDateString
                'This Month
            Case "aj_1222"
                dtFirstDate = Date.Today.Month.ToString & "aj_2973" & Date.Today.Year.ToString
                dtSecondDate = "aj_46"
                'Last Month
            Case "aj_1223"
                If Date.Today.Month = 1 Then
                    dtFirstDate = "aj_2974" & Date.Today.Year - 1
                    dtSecondDate = "aj_2975" & Date.Today.Year
                Else
                    dtFirstDate = Date.Today.Month - 1 & "aj_2973" & Date.Today.Year.ToString
                    dtSecondDate = Date.Today.Month.ToString & "aj_2973" & Date.Today.Year.ToString
                End If
                'This Year
            Case "aj_1224"
                dtFirstDate = "aj_2975" & Date.Today.Year.ToString
                dtSecondDate = "aj_46"
                'Last Year
            Case "aj_1225"
                dtFirstDate = "aj_2975" & CType(Date.Today.Year - 1, String)
                dtSecondDate = "aj_2975" & Date.Today.Year.ToString
            Case Else
                dtFirstDate = dtStart.Date.ToShortDateString
                dtSecondDate = dtEnd.Date.ToShortDateString
        End Select

        strReturnDate = "aj_137"
        If dtFirstDate <> "aj_46" Then
            strReturnDate = strReturnDate & "aj_2976" & dtFirstDate & "aj_2977"
            If dtSecondDate <> "aj_46" Then
                strReturnDate = strReturnDate & "aj_2978" & dtSecondDate & "aj_2977"
            End If
        ElseIf dtSecondDate <> "aj_46" Then
            strReturnDate = strReturnDate & "aj_2979" & dtSecondDate & "aj_2977"
        End If

        Return strReturnDate
    End Function
    Public Function Aj_2980(ByVal szDateRange As String, _
                                    ByRef sDate As Date, _
                                    ByRef eDate As Date) As Boolean
        Dim dtFirstDate As String = "aj_46"
        Dim dtSecondDate As String = "aj_46"

        Select Case szDateRange
            'All
            Case "aj_1217"
                dtFirstDate = "aj_46"
                dtSecondDate = "aj_46"
                'Today
            Case "aj_1218"
                dtFirstDate = Date.Today.Date.ToShortDateString
                dtSecondDate = Date.Today.Date.ToShortDateString
                'Yesterday
            Case "aj_1219"
                dtFirstDate = Date.Today.AddDays(-1).ToShortDateString
                dtSecondDate = Date.Today.AddDays(-1).Date.ToShortDateString
                'This Week
            Case "aj_1220"
                dtFirstDate = Date.Today.AddDays(Date.Today.DayOfWeek * -1).ToShortDateString
                dtSecondDate = Date.Today.Date.ToShortDateString
                'Last Week
            Case "aj_1221"
                dtFirstDate = Date.Today.AddDays((7 + Date.Today.DayOfWeek) * -1).ToShortDateString
                dtSecondDate = Date.Today.AddDays((1 + Date.Today.DayOfWeek) * -1).ToShortDateString
                'This Month
            Case "aj_1222"
                dtFirstDate = Date.Today.Month.ToString & "aj_2973" & Date.Today.Year.ToString
                dtSecondDate = Date.Today.Date.ToShortDateString
                'Last Month
            Case "aj_1223"
                If Date.Today.Month = 1 Then
                    dtFirstDate = "aj_2974" & Date.Today.Year - 1
                    dtSecondDate = "aj_2981" & Date.Today.Year - 1
                Else
                    dtFirstDate = Date.Today.Month - 1 & "aj_2973" & Date.Today.Year.ToString
                    On Error Resume Next
                    dtSecondDate = CDate(Date.Today.Month - 1 & "aj_2982" & Date.Today.Year.ToString).ToShortDateString
                    If Err.Number Then
                        Err.Clear()
                        dtSecondDate = CDate(Date.Today.Month - 1 & "aj_2983" & Date.Today.Year.ToString).ToShortDateString
                        If Err.Number Then
                            Err.Clear()
                            dtSecondDate = CDate(Date.Today.Month - 1 & "aj_2984" & Date.Today.Year.ToString).ToShortDateString
                            If Err.Number Then
                                On Error GoTo 0
                                dtSecondDate = CDate(Date.Today.Month - 1 & "aj_2985" & Date.Today.Year.ToString).ToShortDateString
                            End If
                        End If
                    End If
                    On Error GoTo 0
                End If
                'This Year
            Case "aj_1224"
                dtFirstDate = "aj_2975" & Date.Today.Year.ToString
                dtSecondDate = Date.Today.Date.ToShortDateString
                'Last Year
            Case "aj_1225"
                dtFirstDate = "aj_2975" & CType(Date.Today.Year - 1, String)
                dtSecondDate = "aj_2981" & CType(Date.Today.Year - 1, String)
            Case Else
                'we dont set dates here
                Return True
        End Select

        If dtFirstDate = "aj_46" Then
            Return True
        End If

        sDate = dtFirstDate
        eDate = dtSecondDate

        Return True
    End Function

#End Region

    Public Function Aj_2986(ByVal szPath As String)
        Dim lngPID As Long

        lngPID = RegTools.NativeMethods.GetDesktopWindow()

        RegTools.RunShellExecute("aj_1775", szPath, Nothing, Nothing, 1)

    End Function

End Module
