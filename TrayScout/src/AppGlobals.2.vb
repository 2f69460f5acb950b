' Holds application-wide settings and exposes them through read-only properties, with no setters.
' Refresh fills the fields in two steps, first InitializeGlobals and then LoadStaticData.
' InitializeGlobals sets hard-coded timing values and reads OS version details and the application
' folder. It also takes the database location from a machine-wide registry value. LoadStaticData
' opens the database, reads one registration row and one settings row, and substitutes defaults
' for some zero values.
Imports System.Data.OleDb
Imports Microsoft.Win32

Public Class AppGlobals

    ''' <summary>
    ''' Comes from the registry in InitializeGlobals and falls back to the GetText default when that
    ''' value name is missing under the key.
    ''' </summary>
    Private mdbLocation As String
    Private mAppPath As String
    Private mPollingInterval As Integer
    ''' <summary>
    ''' Filled only when the registration query returns a row, so a query with no rows leaves the
    ''' previous contents unchanged.
    ''' </summary>
    Private mC_Info As CustomerInfo
    Private mAutoPopDelay As Integer
    Private mDBVersionID As String
    Private mInitialDelay As Integer
    Private mReshowDelay As Integer
    Private mVersion As String
    Private mdbVersion As String
    Private mSerial As String
    Private mMinInterval As Integer
    Private mWebSite As String
    Private mDefTimeOut As Integer
    Private mLogLength As Short
    Private mMaxLogLength As Short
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
    Private mTimeSyncFreq As Short
    Private mTSProxy As Short
    Private mProdCost As String
    Private mFTPAnonPW As String
    Private mosVersionText As String
    Private mosVersionComplete As String
    Private mosPlatform As System.PlatformID
    Private mosMajorVersion As String
    Private mosMinorVersion As String
    Private mosRevision As String
    Private mosBuild As String

    ''' <summary>
    ''' This is a value type, so code that reads C_Info gets a copy, and changing that copy does not
    ''' change the stored registration data.
    ''' </summary>
    Structure CustomerInfo
        Public RefuseUpdate As Boolean
        Public Name As String
        Public email As String
        Public CompanyName As String
        Public CompanyAddr1 As String
        Public CompanyAddr2 As String
        Public CompanyCity As String
        Public CompanySt As String
        Public CompanyZip As String
        Public CompanyCityst As String
        Public cpuID As String
        Public RegistrationCode As String
        Public RegUpdate As Boolean
    End Structure

    '---------------------------------------------------------------------
    'Properties
    '---------------------------------------------------------------------


    Public ReadOnly Property C_Info() As CustomerInfo
        Get
            Return mC_Info
        End Get
    End Property

    Public ReadOnly Property ProdCost() As String
        Get
            Return mProdCost
        End Get
    End Property

    Public ReadOnly Property FTPAnonPW() As String
        Get
            Return mFTPAnonPW
        End Get
    End Property


    Public ReadOnly Property AppPath() As String
        Get
            Return mAppPath
        End Get
    End Property

    Public ReadOnly Property dbLocation() As String
        Get
            Return mdbLocation
        End Get
    End Property

    Public ReadOnly Property DBVersionID() As String
        Get
            Return mDBVersionID
        End Get
    End Property

    Public ReadOnly Property PollingInterval() As Integer
        Get
            Return mPollingInterval
        End Get
    End Property

    ''' <summary>
    ''' The delay is stored as an Integer but returned as text, so 5000 comes back as "5000".
    ''' </summary>
    Public ReadOnly Property AutoPopDelay() As String
        Get
            Return CStr(mAutoPopDelay)
        End Get
    End Property

    Public ReadOnly Property InitialDelay() As String
        Get
            Return CStr(mInitialDelay)
        End Get
    End Property

    Public ReadOnly Property ReshowDelay() As String
        Get
            Return CStr(mReshowDelay)
        End Get
    End Property

    Public ReadOnly Property Version() As String
        Get
            Return mVersion
        End Get
    End Property

    Public ReadOnly Property dbVersion() As String
        Get
            Return mVersion
        End Get
    End Property

    Public ReadOnly Property Serial() As String
        Get
            Return mSerial
        End Get
    End Property

    Public ReadOnly Property minInterval() As Integer
        Get
            Return mMinInterval
        End Get
    End Property

    Public ReadOnly Property WebSite() As String
        Get
            Return mWebSite
        End Get
    End Property

    Public ReadOnly Property DefTimeOut() As Integer
        Get
            Return mDefTimeOut
        End Get
    End Property

    ''' <summary>
    ''' Widens the stored Short to Integer for callers.
    ''' </summary>
    Public ReadOnly Property LogLength() As Integer
        Get
            Return mLogLength
        End Get
    End Property

    Public ReadOnly Property MaxLogLength() As Integer
        Get
            Return mMaxLogLength
        End Get
    End Property


    Public ReadOnly Property DateDispUTC() As Boolean
        Get
            Return mDateDispUTC
        End Get
    End Property

    Public ReadOnly Property emServer() As String
        Get
            Return memServer
        End Get
    End Property

    Public ReadOnly Property emAddr() As String
        Get
            Return memAddr
        End Get
    End Property

    Public ReadOnly Property emUseCDO() As Boolean
        Get
            Return memUseCDO
        End Get
    End Property

    Public ReadOnly Property emUseLogon() As Boolean
        Get
            Return memUseLogon
        End Get
    End Property

    Public ReadOnly Property emAccount() As String
        Get
            Return memAccount
        End Get
    End Property

    Public ReadOnly Property emPassword() As String
        Get
            Return memPassword
        End Get
    End Property

    Public ReadOnly Property emUseSPA() As Boolean
        Get
            Return memUseSPA
        End Get
    End Property

    Public ReadOnly Property emPort() As Integer
        Get
            Return memPort
        End Get
    End Property

    Public ReadOnly Property emSecure() As Boolean
        Get
            Return memSecure
        End Get
    End Property

    Public ReadOnly Property emTimeOut() As Integer
        Get
            Return memTimeOut
        End Get
    End Property

    Public ReadOnly Property TimeServer1() As String
        Get
            Return mTimeServer1
        End Get
    End Property

    Public ReadOnly Property TimeServer2() As String
        Get
            Return mTimeServer2
        End Get
    End Property

    Public ReadOnly Property TimeSyncFreq() As Short
        Get
            Return mTimeSyncFreq
        End Get
    End Property

    Public ReadOnly Property TSProxy() As Short
        Get
            Return mTSProxy
        End Get
    End Property

    Public ReadOnly Property osVersionText() As String
        Get
            Return mosVersionText
        End Get
    End Property

    Public ReadOnly Property osVersionComplete() As String
        Get
            Return mosVersionComplete
        End Get
    End Property

    Public ReadOnly Property osPlatform() As PlatformID
        Get
            Return mosPlatform
        End Get
    End Property

    Public ReadOnly Property osMajorVersion() As String
        Get
            Return mosMajorVersion
        End Get
    End Property

    Public ReadOnly Property osMinorVersion() As String
        Get
            Return mosMinorVersion
        End Get
    End Property

    Public ReadOnly Property osRevision() As String
        Get
            Return mosRevision
        End Get
    End Property

    Public ReadOnly Property osBuild() As String
        Get
            Return mosBuild
        End Get
    End Property

    '---------------------------------------------------------------------
    ' Methods
    '---------------------------------------------------------------------

    Public Sub Refresh()
        ' The calls run in a fixed order, so the hard-set values and OS data are refreshed before
        ' the database reads.
        InitializeGlobals()
        LoadStaticData()
    End Sub

    Private Sub InitializeGlobals()
        ' Initializes all Application Globals
        ' Initializes custom OS version info

        Dim osInfo As System.OperatingSystem

        ' Initialize all System Globals

        mVersion = GetText("aj_649")
        ' These are hard-set constants that are not read from the database or the registry.
        mPollingInterval = 10000
        mAutoPopDelay = 5000
        mInitialDelay = 700
        mReshowDelay = 500
        mMinInterval = 1
        mProdCost = GetText("aj_650")

        ' Get OS Info
        osInfo = Environment.OSVersion

        mosVersionText = GetOSVersionText(osInfo)
        ' Gives the full dotted version (major, minor, build and revision), while the lines below
        ' keep each part as separate text.
        mosVersionComplete = osInfo.Version.ToString()
        mosPlatform = osInfo.Platform
        mosMajorVersion = osInfo.Version.Major.ToString()
        mosMinorVersion = osInfo.Version.Minor.ToString()
        mosRevision = osInfo.Version.Revision.ToString()
        mosBuild = osInfo.Version.Build.ToString()

        ' The folder is derived by passing the running assembly's file path to GetFolder.
        mAppPath = GetFolder(System.Reflection.Assembly.GetExecutingAssembly().Location)

        ' Read Registry for system Constants
        ' Set database directory and name (mdbLocation)

        Dim reg As RegistryKey

        reg = Microsoft.Win32.Registry.LocalMachine
        ' Resume Next stays active for the rest of this method. If the key is missing, OpenSubKey
        ' returns Nothing, so GetValue and Close both raise errors that are skipped, and
        ' mdbLocation keeps its previous value.
        On Error Resume Next
        reg = reg.OpenSubKey("Software\\obneto Software\\quadeTro\\")
        mdbLocation = CStr(reg.GetValue(GetText("aj_652"), GetText("aj_48")))
        reg.Close()

    End Sub

    Public Sub LoadStaticData()
        ' Abstracts static data from db tables and hard set constants

        Dim cn As OleDbConnection, rs As OleDbDataReader, cm As OleDbCommand
        Dim rsStr As String

        cn = New OleDbConnection()
        cm = New OleDbCommand()
        ' The error handler is set only after this call, so a failure to open the database goes
        ' straight to the caller.
        OpenDatabase(cn)
        On Error GoTo LoadFailed

        ' (Re)load registration info
        rsStr = GetText("aj_655")
        cm.CommandText = rsStr
        cm.Connection = cn
        ' SingleRow tells the provider that only the first row is wanted.
        rs = cm.ExecuteReader(System.Data.CommandBehavior.SingleRow)

        If rs.Read Then
            ' This is an implicit conversion from the column value, so a DBNull here raises an
            ' error that jumps to LoadFailed.
            mC_Info.RefuseUpdate = rs.Item(GetText("aj_656"))
            mC_Info.Name = rs.Item(GetText("aj_65")).ToString
            mC_Info.email = rs.Item(GetText("aj_657")).ToString
            mC_Info.CompanyName = rs.Item(GetText("aj_501")).ToString
            mC_Info.CompanyAddr1 = rs.Item(GetText("aj_658")).ToString
            mC_Info.CompanyAddr2 = rs.Item(GetText("aj_659")).ToString
            mC_Info.CompanyCity = rs.Item(GetText("aj_505")).ToString
            mC_Info.CompanySt = rs.Item(GetText("aj_506")).ToString
            mC_Info.CompanyZip = rs.Item(GetText("aj_507")).ToString
            ' Joins city, state and zip with a separator. Each part is trimmed, then the partial
            ' result and the full result are trimmed again, so no spaces are left at the ends of
            ' any piece or of the whole.
            mC_Info.CompanyCityst = Trim(Trim(Trim(rs.Item(GetText("aj_505")).ToString) & GetText("aj_361") & Trim(rs.Item(GetText("aj_506")).ToString)) & GetText("aj_361") & Trim(rs.Item(GetText("aj_507")).ToString))
            mC_Info.cpuID = rs.Item(GetText("aj_660")).ToString
            mC_Info.RegUpdate = rs.Item(GetText("aj_661"))
            mSerial = rs.Item(GetText("aj_662")).ToString
            ' Serial and DBVersionID are read from the registration row, so they also stay
            ' unchanged when that row is missing.
            mDBVersionID = rs.Item(GetText("aj_663")).ToString()

        End If
        ' The reader must be closed before the same command and connection run the second query.
        rs.Close()

        ' From here on, every failing line is skipped and execution continues, so LoadFailed is
        ' never reached for the settings row. If that row is missing, each field read fails and
        ' its field keeps its previous value.
        On Error Resume Next
        rsStr = GetText("aj_664")

        cm.CommandText = rsStr
        cm.Connection = cn
        rs = cm.ExecuteReader(System.Data.CommandBehavior.SingleRow)
        rs.Read()

        ' (Re)load Other static app data
        mWebSite = rs.Item(GetText("aj_665")).ToString
        mDefTimeOut = CInt(rs.Item(GetText("aj_666")))
        ' Because of this check, a stored 0, or a failed read that leaves the default 0, becomes
        ' 5000.
        If mDefTimeOut = 0 Then mDefTimeOut = 5000
        mLogLength = CInt(rs.Item(GetText("aj_667")))
        mMaxLogLength = CInt(rs.Item(GetText("aj_668")))
        ' For example, LogLength 200 and MaxLogLength 100 give MaxLogLength 200.
        If mMaxLogLength < mLogLength Then mMaxLogLength = mLogLength
        mDateDispUTC = rs.Item(GetText("aj_669"))

        ' Load SMTP static data
        memServer = rs.Item(GetText("aj_670")).ToString
        memAddr = rs.Item(GetText("aj_671")).ToString
        memUseCDO = rs.Item(GetText("aj_672"))
        memUseLogon = rs.Item(GetText("aj_673")).ToString
        memAccount = rs.Item(GetText("aj_674")).ToString
        ' Leading and trailing spaces stored with the value are removed.
        memPassword = rs.Item(GetText("aj_675")).ToString.Trim
        memUseSPA = rs.Item(GetText("aj_676"))
        memPort = CInt(rs.Item(GetText("aj_677")))
        ' A stored 0 falls back to 25, the standard SMTP port.
        If memPort = 0 Then memPort = 25
        memSecure = rs.Item(GetText("aj_678"))
        memTimeOut = CInt(rs.Item(GetText("aj_679")))
        ' A zero timeout falls back to 60.
        If memTimeOut = 0 Then memTimeOut = 60

        ' Load timesync servers
        mTimeServer1 = rs.Item(GetText("aj_680")).ToString
        mTimeServer2 = rs.Item(GetText("aj_681")).ToString
        ' Forces a minimum of 1, so a stored 0 or a negative value becomes 1.
        mTimeSyncFreq = Math.Max(rs.Item(GetText("aj_682")), 1)
        mTSProxy = rs.Item(GetText("aj_683"))
        mFTPAnonPW = rs.Item(GetText("aj_684")).ToString
        rs.Close()
        CloseDatabase(cn)

        ' Clears the skip-errors mode before the normal exit.
        On Error GoTo 0
        Exit Sub

LoadFailed:
        ' rs is Nothing when ExecuteReader itself failed, so this check guards the Close call.
        If rs IsNot Nothing Then rs.Close()
        CloseDatabase(cn)
        ' Turns the recorded error back into an exception, so the caller sees the original failure
        ' after cleanup.
        Throw Err.GetException()

    End Sub

    ''' <summary>
    ''' Maps the platform, and then the major, minor or revision numbers, to a display text from
    ''' GetText. Any Win32Windows or Win32NT combination not listed here, such as NT major 6, leaves
    ''' the variable unset and returns Nothing. Every other platform gets the fallback text.
    ''' </summary>
    Function GetOSVersionText(ByVal osInfo As System.OperatingSystem) As String
        Dim OSVersionText As String
        Dim OSRevision As Int32
        With osInfo
            Select Case .Platform
                Case PlatformID.Win32Windows
                    Select Case .Version.Minor
                        Case 0
                            OSVersionText = GetText("aj_687")

                        Case 10

                            OSRevision = .Version.Revision
                            ' The revision is compared as text, not as a number.
                            If OSRevision.ToString = GetText("aj_688") Then
                                OSVersionText = GetText("aj_689")

                            Else
                                OSVersionText = GetText("aj_690")
                            End If

                        Case 90
                            OSVersionText = GetText("aj_691")
                    End Select
                Case PlatformID.Win32NT
                    Select Case .Version.Major
                        Case 3
                            OSVersionText = GetText("aj_692")
                        Case 4
                            OSVersionText = GetText("aj_693")
                        Case 5
                            If .Version.Minor = 0 Then
                                OSVersionText = GetText("aj_694")
                            Else
                                OSVersionText = GetText("aj_695")
                            End If
                    End Select
                Case Else
                    OSVersionText = GetText("aj_696")
            End Select
        End With
        Return OSVersionText
    End Function

    ''' <summary>
    ''' Does nothing, so every property returns its type's default value until Refresh has run.
    ''' </summary>
    Public Sub New()
    End Sub

End Class
