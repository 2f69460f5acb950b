' Holds program-wide settings in private fields that read-only properties publish. Refresh fills
' them in two steps. First InitializeGlobals sets fixed values, operating-system details, the
' program folder and the database location from the registry. Then LoadStaticData reads company
' and registration data from the scoutPublic row, and mail, log, time-sync and web settings from
' scoutSystem row 1. Until then fields hold their type defaults, and On Error Resume Next lets a
' missing registry entry or scoutSystem table leave values in place instead of raising.
#Region " Imports "
Imports obnetoJobObjects.JobGlobals
Imports obnetoJobObjects.JobFunctions
Imports Microsoft.Win32

#End Region

Public Class ScoutGlobals

#Region "Class Data"
    ''' <summary>
    ''' Company and registration details copied from the scoutPublic row; CompanyCityst is built
    ''' from the city, state and zip columns rather than read.
    ''' </summary>
    Structure CompanyInfo
        Dim RefuseUpdate As Boolean
        Dim Name As String
        Dim email As String
        Dim CompanyName As String
        Dim CompanyAddr1 As String
        Dim CompanyAddr2 As String
        Dim CompanyCity As String
        Dim CompanySt As String
        Dim CompanyZip As String
        Dim CompanyCityst As String
        Dim cpuID As String
        Dim RegistrationCode As String
        Dim RegUpdate As Boolean
    End Structure
#End Region

#Region "Public Static Data"
    Private mC_Info As CompanyInfo
    Private mProdCost As String
    Private mFTPAnonPW As String
    ''' <summary>
    ''' Operating-system details captured from Environment.OSVersion in InitializeGlobals, with the
    ''' numeric parts kept as decimal text.
    ''' </summary>
    Private mosVersionText, mosVersionComplete   As String
    Private mosPlatform                          As PlatformID
    Private mosMajorVersion, mosMinorVersion     As String
    Private mosRevision, mosBuild                As String

    Private mdbLocation As String
    Private mAppPath As String
    ''' <summary>
    ''' InitializeGlobals resets these Integer settings to fixed values on every Refresh;
    ''' AutoPopDelay, InitialDelay and ReshowDelay are handed out as strings by their properties.
    ''' </summary>
    Private mPollingInterval As Integer
    Private mAutoPopDelay As Integer
    Private mDBVersionID As String
    Private mInitialDelay As Integer
    Private mReshowDelay As Integer
    Private mVersion As String
    Private mdbVersion As String
    Private mSerial As String
    Private mMinInterval As Integer

    Private mWebSite As String
    ''' <summary>
    ''' Settings from scoutSystem row 1. The Int16 fields are filled by narrowing conversions, so a
    ''' stored number outside the Int16 range raises, the assignment is skipped under Resume Next,
    ''' and the field keeps its earlier value.
    ''' </summary>
    Private mDefTimeOut As Integer
    Private mLogLength As Int16
    Private mMaxLogLength As Int16
    Private mDateDispUTC As Boolean
    Private memServer As String
    Private memAddr As String
    Private memUseCDO As Boolean
    Private memUseLogon As Boolean
    Private memAccount As String
    Private memPassword As String
    Private memUseSPA As Boolean
    Private memPort As Integer
    Private memSecure As Boolean
    Private memTimeOut As Integer
    Private mTimeServer1 As String
    Private mTimeServer2 As String
    Private mTimeSyncFreq, mTSProxy As Int16
#End Region

#Region "Public Static Properties"
    ''' <summary>
    ''' CompanyInfo is a Structure, so callers receive a copy and changing its members does not
    ''' alter the stored company data.
    ''' </summary>
    Public ReadOnly Property C_Info() As CompanyInfo
        Get
            C_Info = mC_Info
        End Get
    End Property
    Public ReadOnly Property ProdCost() As String
        Get
            ProdCost = mProdCost
        End Get
    End Property
    Public ReadOnly Property FTPAnonPW() As String
        Get
            FTPAnonPW = mFTPAnonPW
        End Get
    End Property
    Public ReadOnly Property AppPath() As String
        Get
            AppPath = mAppPath
        End Get
    End Property
    Public ReadOnly Property dbLocation() As String
        Get
            dbLocation = mdbLocation
        End Get
    End Property
    Public ReadOnly Property DBVersionID() As String
        Get
            DBVersionID = mDBVersionID
        End Get
    End Property
    Public ReadOnly Property PollingInterval() As Integer
        Get
            PollingInterval = mPollingInterval
        End Get
    End Property
    ''' <summary>
    ''' Stored as Integer but returned as its decimal text.
    ''' </summary>
    Public ReadOnly Property AutoPopDelay() As String
        Get
            AutoPopDelay = CStr(mAutoPopDelay)
        End Get
    End Property
    Public ReadOnly Property InitialDelay() As String
        Get
            InitialDelay = CStr(mInitialDelay)
        End Get
    End Property
    Public ReadOnly Property ReshowDelay() As String
        Get
            ReshowDelay = CStr(mReshowDelay)
        End Get
    End Property
    Public ReadOnly Property Version() As String
        Get
            Version = mVersion
        End Get
    End Property
    Public ReadOnly Property dbVersion() As String
        Get
            dbVersion = mVersion
        End Get
    End Property
    Public ReadOnly Property Serial() As String
        Get
            Serial = mSerial
        End Get
    End Property
    Public ReadOnly Property minInterval() As Integer
        Get
            minInterval = mMinInterval
        End Get
    End Property
    Public ReadOnly Property WebSite() As String
        Get
            WebSite = mWebSite
        End Get
    End Property
    Public ReadOnly Property DefTimeOut() As Integer
        Get
            DefTimeOut = mDefTimeOut
        End Get
    End Property
    ''' <summary>
    ''' The Int16 field widens to Integer here, which cannot fail.
    ''' </summary>
    Public ReadOnly Property LogLength() As Integer
        Get
            LogLength = mLogLength
        End Get
    End Property
    Public ReadOnly Property MaxLogLength() As Integer
        Get
            MaxLogLength = mMaxLogLength
        End Get
    End Property
    Public ReadOnly Property DateDispUTC() As Boolean
        Get
            DateDispUTC = mDateDispUTC
        End Get
    End Property
    Public ReadOnly Property emServer() As String
        Get
            emServer = memServer
        End Get
    End Property
    Public ReadOnly Property emAddr() As String
        Get
            emAddr = memAddr
        End Get
    End Property
    Public ReadOnly Property emUseCDO() As Boolean
        Get
            emUseCDO = memUseCDO
        End Get
    End Property
    Public ReadOnly Property emUseLogon() As Boolean
        Get
            emUseLogon = memUseLogon
        End Get
    End Property
    Public ReadOnly Property emAccount() As String
        Get
            emAccount = memAccount
        End Get
    End Property
    Public ReadOnly Property emPassword() As String
        Get
            emPassword = memPassword
        End Get
    End Property
    Public ReadOnly Property emUseSPA() As Boolean
        Get
            emUseSPA = memUseSPA
        End Get
    End Property
    Public ReadOnly Property emPort() As Integer
        Get
            emPort = memPort
        End Get
    End Property
    Public ReadOnly Property emSecure() As Boolean
        Get
            emSecure = memSecure
        End Get
    End Property
    Public ReadOnly Property emTimeOut() As Integer
        Get
            emTimeOut = memTimeOut
        End Get
    End Property
    Public ReadOnly Property TimeServer1() As String
        Get
            TimeServer1 = mTimeServer1
        End Get
    End Property
    Public ReadOnly Property TimeServer2() As String
        Get
            TimeServer2 = mTimeServer2
        End Get
    End Property
    Public ReadOnly Property TimeSyncFreq() As Int16
        Get
            TimeSyncFreq = mTimeSyncFreq
        End Get
    End Property
    Public ReadOnly Property TSProxy() As Int16
        Get
            TSProxy = mTSProxy
        End Get
    End Property
    Public ReadOnly Property osVersionText() As String
        Get
            osVersionText = mosVersionText
        End Get
    End Property
    Public ReadOnly Property osVersionComplete() As String
        Get
            osVersionComplete = mosVersionComplete
        End Get
    End Property
    Public ReadOnly Property osPlatform() As PlatformID
        Get
            osPlatform = mosPlatform
        End Get
    End Property
    Public ReadOnly Property osMajorVersion() As String
        Get
            osMajorVersion = mosMajorVersion
        End Get
    End Property
    Public ReadOnly Property osMinorVersion() As String
        Get
            osMinorVersion = mosMinorVersion
        End Get
    End Property
    Public ReadOnly Property osRevision() As String
        Get
            osRevision = mosRevision
        End Get
    End Property
    Public ReadOnly Property osBuild() As String
        Get
            osBuild = mosBuild
        End Get
    End Property

#End Region

#Region "Constructor and Shared Routines"
    ''' <summary>
    ''' InitializeGlobals runs first and LoadStaticData second; calling LoadStaticData alone rereads
    ''' only the database-backed fields and leaves the fixed values and registry location as they
    ''' were.
    ''' </summary>
    Public Sub Refresh()
        Call InitializeGlobals()
        Call LoadStaticData()

    End Sub

    Private Sub InitializeGlobals()
        Dim osInfo As OperatingSystem

        ' These constants are reapplied on every Refresh; none of them comes from the database or
        ' the registry.
        mVersion = StringTable.GetString("aj_1432")
        mPollingInterval = 10000
        mAutoPopDelay = 5000
        mInitialDelay = 700
        mReshowDelay = 500
        mMinInterval = 1

        mProdCost = StringTable.GetString("aj_1433")
        osInfo = Environment.OSVersion
        mosVersionText = GetOSVersionName(osInfo)
        mosVersionComplete = osInfo.Version.ToString
        mosPlatform = osInfo.Platform
        mosMajorVersion = osInfo.Version.Major.ToString
        mosMinorVersion = osInfo.Version.Minor.ToString
        mosRevision = osInfo.Version.Revision.ToString
        mosBuild = osInfo.Version.Build.ToString
        ' Only the folder part of the running assembly's path is kept, via JobUtil.PathOnly.
        mAppPath = JobUtil.PathOnly(System.Reflection.Assembly.GetExecutingAssembly.Location)

        '////////////////// ** get the database location and other setup Info.
        Dim scoutKey As RegistryKey
        scoutKey = Registry.LocalMachine
        On Error Resume Next
        ' The string-table default is assigned first so it survives any failure below. If the
        ' subkey is missing, OpenSubKey returns Nothing, the GetValue and Close lines raise and
        ' are skipped, and the default stays; if the key exists without a JobsDB value, GetValue
        ' returns the same default.
        mdbLocation = StringTable.GetString("aj_46")
        scoutKey = scoutKey.OpenSubKey("Software\\obneto Software\\quadeTro\\")
        mdbLocation = scoutKey.GetValue("JobsDB", StringTable.GetString("aj_46"))
        scoutKey.Close()
    End Sub

    Public Sub LoadStaticData()
        Dim conn As New OleDb.OleDbConnection
        Dim command As New OleDb.OleDbCommand
        Dim rdr As OleDb.OleDbDataReader

        Call JobUtil.OpenDB(conn)
        ' Failures in this first query are not trapped, because Resume Next is switched on only
        ' after it, so a missing scoutPublic table or column raises to the caller.
        Dim SQL As String = "Select * from scoutPublic"
        command.CommandText = SQL
        command.Connection = conn
        ' Only the first row is read; if the table is empty, the company data, serial and database
        ' version keep their previous values.
        rdr = command.ExecuteReader(CommandBehavior.SingleRow)
        If rdr.Read Then
            mC_Info.RefuseUpdate = rdr("RefuseUpdate")
            mC_Info.Name = rdr("Name").ToString
            mC_Info.email = rdr("email").ToString
            mC_Info.CompanyName = rdr("CompanyName").ToString
            mC_Info.CompanyAddr1 = rdr("CompanyAddr1").ToString
            mC_Info.CompanyAddr2 = rdr("CompanyAddr2").ToString
            mC_Info.CompanyCity = rdr("CompanyCity").ToString
            mC_Info.CompanySt = rdr("CompanySt").ToString
            mC_Info.CompanyZip = rdr("CompanyZip").ToString
            ' Each part is trimmed before being joined with the string-table separator, and each
            ' joined result is trimmed again, so blanks around the column values do not reach the
            ' combined text.
            mC_Info.CompanyCityst = Trim(Trim(Trim(rdr("CompanyCity").ToString) & StringTable.GetString("aj_137") & Trim(rdr("CompanySt").ToString)) & StringTable.GetString("aj_137") & Trim(rdr("CompanyZip").ToString))
            mC_Info.cpuID = rdr("cpuID").ToString
            mC_Info.RegUpdate = rdr("RegUpdate")
            mSerial = rdr("serial").ToString     ' keep a freeze of the registered serial number.
            mDBVersionID = rdr("dbVersion").ToString
        End If
        rdr.Close()
        On Error Resume Next    ' Lets keep compatibility... be able to load data even if table scoutSystem is missing.
        SQL = "Select * from scoutSystem where ID = 1;"
        command.CommandText = SQL
        command.Connection = conn
        ' Under Resume Next each failing line is skipped and the next one runs. If the table or
        ' row 1 is missing, every rdr(...) line fails and its field keeps its old value. The zero
        ' checks below still run, so a timeout, port or mail timeout still at 0 becomes 5000, 25
        ' or 60.
        rdr = command.ExecuteReader(CommandBehavior.SingleRow)
        rdr.Read()
        mWebSite = rdr("webSite").ToString
        mDefTimeOut = rdr("defTimeOut")
        If mDefTimeOut = 0 Then mDefTimeOut = 5000

        mLogLength = CInt(rdr("logLength"))
        mMaxLogLength = CInt(rdr("maxLogLength"))
        ' MaxLogLength is raised to at least LogLength; for example logLength 500 with
        ' maxLogLength 200 leaves both at 500.
        If mMaxLogLength < mLogLength Then mMaxLogLength = mLogLength

        mDateDispUTC = rdr("dateDispUTC")
        memServer = rdr("emServer").ToString
        memAddr = rdr("emAddr").ToString
        memUseCDO = rdr("emUseCDO")
        ' The column is converted through its text, so a null gives an empty string, CBool raises,
        ' the line is skipped and the previous value stays.
        memUseLogon = CBool(rdr("emUseLogon").ToString)
        memAccount = rdr("emAccount").ToString
        memPassword = rdr("emPassword").ToString.Trim
        memUseSPA = rdr("emUseSPA")
        memPort = rdr("emPort")
        If memPort = 0 Then memPort = 25
        memSecure = rdr("emSecure")
        memTimeOut = rdr("emTimeOut")
        If memTimeOut = 0 Then memTimeOut = 60
        mTimeServer1 = rdr("timeServer1").ToString
        mTimeServer2 = rdr("timeServer2").ToString
        ' Stored values below 1 are raised to 1, so a frequency of 0 becomes 1.
        mTimeSyncFreq = Math.Max(rdr("timeSyncFreq"), 1)
        mTSProxy = rdr("timeSyncProxy")
        mFTPAnonPW = rdr("anonPW").ToString
        rdr.Close()

        ' Because of Resume Next, this close runs even after failures above, and only afterwards
        ' is error trapping switched off.
        Call JobUtil.CloseDB(conn)

        On Error GoTo 0
    End Sub
    ''' <summary>
    ''' This maps the platform and version numbers to a display name from the string table.
    ''' An NT major version not listed here, such as 6, gets the same name as an unknown platform;
    ''' a Win32Windows minor version not listed returns Nothing.
    ''' </summary>
    Public Function GetOSVersionName(ByVal osInfo As OperatingSystem) As String
        ' BuildNumber takes Version.Revision, and its decimal text is compared with a string-table
        ' value to choose between two names for minor version 10.
        Dim BuildNumber As Integer
        With osInfo
            Select Case .Platform
                Case PlatformID.Win32Windows
                    Select Case .Version.Minor
                        Case 0
                            GetOSVersionName = StringTable.GetString("aj_1450")
                        Case 10
                            BuildNumber = .Version.Revision
                            If BuildNumber.ToString = StringTable.GetString("aj_1451") Then
                                GetOSVersionName = StringTable.GetString("aj_1452")
                            Else
                                GetOSVersionName = StringTable.GetString("aj_1453")
                            End If
                        Case 90
                            GetOSVersionName = StringTable.GetString("aj_1454")
                    End Select

                Case PlatformID.Win32NT
                    ' For NT the name depends on the major version; within major 5 only minor 0
                    ' gets its own name, while every other minor shares the second.
                    Select Case .Version.Major
                        Case 3
                            GetOSVersionName = StringTable.GetString("aj_1455")
                        Case 4
                            GetOSVersionName = StringTable.GetString("aj_1456")
                        Case 5
                            If .Version.Minor = 0 Then
                                GetOSVersionName = StringTable.GetString("aj_1457")
                            Else
                                GetOSVersionName = StringTable.GetString("aj_1458")
                            End If
                        Case Else
                            GetOSVersionName = StringTable.GetString("aj_591")
                    End Select

                Case Else
                    GetOSVersionName = StringTable.GetString("aj_591")
            End Select
        End With
    End Function

#End Region

End Class
