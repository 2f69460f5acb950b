Option Strict Off
Option Explicit On 
Imports Microsoft.Win32

''' <summary>
''' Holds application-wide settings in private fields that only InitializeGlobals and LoadStaticData
''' write and read-only properties expose, so every value stays as last loaded until Refresh runs
''' again.
''' </summary>
Public Class ScoutSettings
    Dim mdbLocation As String
    Dim mAppPath As String
    Dim mPollingInterval As Integer
    ''' <summary>
    ''' Registration details, filled member by member from the first row of the registration table
    ''' in LoadStaticData.
    ''' </summary>
    Dim mC_Info As CompanyInfo
    Dim mAutoPopDelay As Integer
    Dim mDBVersionID As String
    Dim mInitialDelay As Integer
    Dim mReshowDelay As Integer
    Dim mVersion As String
    Dim mdbVersion As String
    Dim mSerial As String
    Dim mMinInterval As Integer
    Dim mWebSite As String
    Dim mDefTimeOut As Integer
    ''' <summary>
    ''' LogLength and MaxLogLength are Short, so a stored value above 32767 fails to convert; inside
    ''' LoadStaticData's Resume Next block that leaves the field at its prior value.
    ''' </summary>
    Dim mLogLength As Short
    Dim mMaxLogLength As Short
    Dim mDateDispUTC As Boolean
    Dim memServer As String
    Dim memAddr As String
    Dim memUseCDO As Boolean
    Dim memUseLogon As Boolean
    Dim memAccount As String
    Dim memPassword As String
    Dim memUseSPA As Boolean
    Dim memPort As Integer
    Dim memSecure As Boolean
    Dim memTimeOut As Integer
    Dim mTimeServer1 As String
    Dim mTimeServer2 As String
    Dim mTimeSyncFreq As Short
    Dim mTSProxy As Short
    Dim mProdCost As String
    Dim mFTPAnonPW As String
    Dim mosVersionText As String
    Dim mosVersionComplete As String
    Dim mosPlatform As PlatformID
    Dim mosMajorVersion As String
    Dim mosMinorVersion As String
    Dim mosRevision As String
    Dim mosBuild As String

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
    ''' The three tooltip timing values are kept as Integer but handed out as strings through CStr.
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
    ''' Widens the Short field to Integer on the way out.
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

    Public ReadOnly Property TimeSyncFreq() As Short
        Get
            TimeSyncFreq = mTimeSyncFreq
        End Get
    End Property

    Public ReadOnly Property TSProxy() As Short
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

    ''' <summary>
    ''' A value type, so C_Info hands back a copy, and changing a member of the returned value does
    ''' not alter the stored settings.
    ''' </summary>
    Public Structure CompanyInfo
        Dim RefuseUpdate As Boolean
        Dim Name As String
        Dim email As String
        Dim CompanyName As String
        Dim CompanyAddr1 As String
        Dim CompanyAddr2 As String
        Dim CompanyCity As String
        Dim CompanySt As String
        Dim CompanyZip As String
        ''' <summary>
        ''' Combined "city, state zip" line built in LoadStaticData from the separate city, state
        ''' and zip columns.
        ''' </summary>
        Dim CompanyCityst As String
        Dim cpuID As String
        Dim RegistrationCode As String
        Dim RegUpdate As Boolean
    End Structure

    ''' <summary>
    ''' Runs the code, OS and registry setup first, then the database reads; a second call reloads
    ''' every field in place.
    ''' </summary>
    Public Sub Refresh()
        InitializeGlobals()
        LoadStaticData()
    End Sub

    ''' <summary>
    ''' Sets the values that come from code, the running operating system and the registry rather
    ''' than from the database.
    ''' </summary>
    Private Sub InitializeGlobals()

        mVersion = "1.0.4"
        mPollingInterval = 10000 '(milli seconds)
        mAutoPopDelay = 5000 'auto popup delay in milliSeconds
        mInitialDelay = 700 '.7 seconds to check 1st time through
        mReshowDelay = 500

        mMinInterval = 1
        ' Fixed multi-line text joined with vbCrLf, exposed unchanged through ProdCost.
        mProdCost = "siScout-C basic is $150.00 US" + vbCrLf + "   includes one year of upgrades." + vbCrLf + vbCrLf + _
            "siScout-S Standard is $199.95 US" + vbCrLf + _
            "Upgrade cost is $49.95 (30% less than full price.)" + vbCrLf + "   includes one year of upgrades." + vbCrLf + vbCrLf + _
            "siScout-P and ASP are $999.95 US" + vbCrLf + "   includes one year of upgrades." + vbCrLf + vbCrLf + _
            "Upgrade to Professional is $300.00 (30% less than full price.)"

        ' pull the OS Version here and distribute it out. 
        With Environment.OSVersion
            ' The label comes from OS_Info; the other fields copy the raw Version parts as
            ' strings.
            mosVersionText = OS_Info(Environment.OSVersion())
            mosVersionComplete = .Version.ToString
            mosPlatform = .Platform
            mosMajorVersion = .Version.Major.ToString
            mosMinorVersion = .Version.Minor.ToString
            mosRevision = .Version.Revision.ToString
            mosBuild = .Version.Build.ToString
        End With

        ' Built from the full path of the running assembly file.
        mAppPath = RegTools.GetFolderName(System.Reflection.Assembly.GetExecutingAssembly.Location)

        ' first regkey to scan
        Dim regkey As RegistryKey = Microsoft.Win32.Registry.LocalMachine

        'get the data for the open table 
        On Error Resume Next
        ' With Resume Next active, a missing key makes OpenSubKey return Nothing, the GetValue and
        ' Close calls then fail and are skipped, and mdbLocation keeps the empty default set first;
        ' when the key exists but has no Location value, GetValue returns the given empty default.
        mdbLocation = ""
        regkey = regkey.OpenSubKey("Software\\obneto Software\\quadeTro\\")
        mdbLocation = regkey.GetValue("Location", "")
        regkey.Close()

    End Sub

    ''' <summary>
    ''' Reads the registration row and then the Config row over one connection and closes it at the
    ''' end.
    ''' </summary>
    Sub LoadStaticData()

        Dim sqlConnection As New OleDb.OleDbConnection
        Dim reader As OleDb.OleDbDataReader
        Dim sqlCommand As New OleDb.OleDbCommand
        Dim sqlText As String

        RegTools.OpenDB(sqlConnection)
        ' load registration array from registration table
        sqlText = "SELECT * FROM registration"
        sqlCommand.CommandText = sqlText
        sqlCommand.Connection = sqlConnection
        ' SingleRow asks the provider for one row, and only the first row read is ever used.
        reader = sqlCommand.ExecuteReader(CommandBehavior.SingleRow)

        ' With no registration row, every C_Info member, mSerial and mDBVersionID keep their
        ' previous values; errors up to here are not trapped and reach the caller, since Resume
        ' Next takes effect only once it executes below.
        If reader.Read() Then
            ' RefuseUpdate and RegUpdate take the column value directly, relying on implicit
            ' conversion under Option Strict Off.
            mC_Info.RefuseUpdate = reader.Item("RefuseUpdate")
            mC_Info.Name = reader.Item("scoutRegContact").ToString
            mC_Info.email = reader.Item("scoutRegEMail").ToString
            mC_Info.CompanyName = reader.Item("scoutRegCompanyName").ToString
            mC_Info.CompanyAddr1 = reader.Item("scoutRegAddr1").ToString
            mC_Info.CompanyAddr2 = reader.Item("scoutRegAddr2").ToString
            mC_Info.CompanyCity = reader.Item("scoutRegCity").ToString
            mC_Info.CompanySt = reader.Item("scoutRegSt").ToString
            mC_Info.CompanyZip = reader.Item("scoutRegZip").ToString
            ' Each part is trimmed before joining and the whole trimmed again, e.g. "Springfield
            ' ", "IL" and "62701" give "Springfield, IL 62701"; when all three are empty the
            ' result is just ",".
            mC_Info.CompanyCityst = Trim(Trim(Trim(reader.Item("scoutRegCity").ToString) & ", " & Trim(reader.Item("scoutRegSt").ToString)) & " " & Trim(reader.Item("scoutRegZip").ToString))
            mC_Info.cpuID = reader.Item("scoutRegCPUID").ToString
            mC_Info.RegUpdate = reader.Item("RegUpdate")
            mSerial = reader.Item("scoutRegSerial").ToString
            mDBVersionID = reader.Item("scoutDBVersionID").ToString
        End If
        ' Closed before the command is reused, since an open reader keeps the connection busy.
        reader.Close()

        ' load configuration data from config table

        On Error Resume Next
        ' From here each failing line is skipped, so a missing column or an unconvertible value
        ' leaves only that field unchanged while the rest still load; if Read finds no row, every
        ' Item call fails in turn and all config fields keep their prior values.
        sqlText = "SELECT * FROM Config"
        sqlCommand.CommandText = sqlText
        sqlCommand.Connection = sqlConnection
        reader = sqlCommand.ExecuteReader(CommandBehavior.SingleRow)
        reader.Read()
        mWebSite = reader.Item("scoutWebSite").ToString
        mDefTimeOut = reader.Item("scoutDefTimeOut")
        ' A stored zero falls back to a default: 5000 here, and below port 25 and an email timeout
        ' of 60.
        If mDefTimeOut = 0 Then mDefTimeOut = 5000
        mLogLength = CInt(reader.Item("scoutLogLength"))
        mMaxLogLength = CInt(reader.Item("scoutMaxLogLength"))
        ' Keeps MaxLogLength at least LogLength, e.g. a stored 500 and 300 become 500 and 500.
        If mMaxLogLength < mLogLength Then
            mMaxLogLength = mLogLength
        End If
        mDateDispUTC = reader.Item("scoutDateDispUTC")

        ' email settings 
        memServer = reader.Item("emServer").ToString
        memAddr = reader.Item("emAddr").ToString
        memUseCDO = reader.Item("emUseCDO")
        ' Converted through text, so CBool needs the value to read as True, False or a number.
        memUseLogon = CBool(reader.Item("emUseLogon").ToString)
        memAccount = reader.Item("emAccount").ToString
        ' Only the password has surrounding spaces removed.
        memPassword = reader.Item("emPassword").ToString.Trim
        memUseSPA = reader.Item("emUseSPA")
        memPort = reader.Item("emPort")
        If memPort = 0 Then memPort = 25
        memSecure = reader.Item("emSecure")
        memTimeOut = reader.Item("emTimeOut")
        If memTimeOut = 0 Then memTimeOut = 60

        mTimeServer1 = reader.Item("scoutTimeServer1").ToString
        mTimeServer2 = reader.Item("scoutTimeServer2").ToString
        ' Math.Max keeps the frequency at 1 or more, so a stored 0 or negative value becomes 1.
        mTimeSyncFreq = Math.Max(reader.Item("scoutTimeSyncFreq"), 1)
        mTSProxy = reader.Item("scoutTSProxy")
        mFTPAnonPW = reader.Item("scoutFTPAnonPW").ToString
        reader.Close()
        RegTools.CloseDB(sqlConnection)
        On Error GoTo 0
    End Sub

    ''' <summary>
    ''' Maps Platform plus one version number to a short label ending in a space; an NT major
    ''' version not listed, such as 6 or 10, gives "unknown ", and a Win32Windows minor version not
    ''' listed leaves returnString unassigned, so the function returns Nothing.
    ''' </summary>
    Public Function OS_Info(ByVal osInfo As OperatingSystem) As String
        Dim returnString As String
        Dim majorVersion As Integer
        Dim minorVersion As Integer
        Dim checkVersion As Integer
        With osInfo
            Select Case .Platform
                Case PlatformID.Win32Windows
                    minorVersion = .Version.Minor
                    ' For Win32Windows only the minor version picks the label.
                    Select Case minorVersion
                        Case 0
                            returnString = "WinNT "
                        Case 10
                            checkVersion = .Version.Revision
                            If checkVersion.ToString = "2222A" Then
                                returnString = "Win98SE "
                            Else
                                returnString = "Win98 "
                            End If
                        Case 90
                            returnString = "WinME "
                    End Select
                Case PlatformID.Win32NT
                    majorVersion = .Version.Major
                    ' For Win32NT the major version picks the label, with the minor version
                    ' splitting major 5 into two labels.
                    Select Case majorVersion
                        Case 3
                            returnString = "Win31 "
                        Case 4
                            returnString = "Win95 "
                        Case 5
                            If .Version.Minor = 0 Then
                                returnString = "Win2k "
                            Else
                                returnString = "WinXP "
                            End If
                        Case Else
                            returnString = "unknown "
                    End Select
                Case Else
                    returnString = "unknown "
            End Select
        End With
        Return returnString
    End Function

    ' The empty text that the settings dialog (Options) blanks and compares its fields with.
    Public Const DEFAULT_BLANK As String = ""
End Class
