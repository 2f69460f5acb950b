Option Explicit On

Imports Microsoft.Win32
Imports System.Data.OleDb
'-----------------------------------------------------------------------
''' <summary>
''' Holds settings from the assembly location, the operating system, the registry and two
''' single-row database queries, and exposes them only through read-only properties. Nothing is
''' loaded until Refresh runs. Each call replaces whatever the previous call set.
''' </summary>
Public Class AppGlobals
	'-----------------------------------------------------------------------
	Public Structure CompanyInfo
		''' <summary>
		''' Filled only when the first query in LoadStaticData returns a row; if it returns
		''' none, every field keeps the value it had before.
		''' </summary>
		Dim RefuseUpdate As Boolean
		Dim Name As String
		Dim email As String
		Dim CompanyName As String
		Dim CompanyAddr1, CompanyAddr2 As String
		Dim CompanyCity As String
		Dim CompanySt As String
		Dim CompanyZip As String
		Dim CompanyCityst As String
		Dim cpuID As String
		Dim RegistrationCode As String
		Dim RegUpdate As Boolean
	End Structure
	''' <summary>
	''' Because CompanyInfo is a structure, callers receive a copy, so assigning to its fields
	''' never changes the values held here.
	''' </summary>
	Public ReadOnly Property C_Info() As CompanyInfo
		Get
			Return mC_Info
		End Get
	End Property

	Private mdbLocation As String
	Private mAppPath As String
	''' <summary>
	''' The polling interval, the three tooltip delays and the minimum interval are constants
	''' assigned in InitializeGlobals and are never read from the database.
	''' </summary>
	Private mPollingInterval As Integer
	Private mC_Info As CompanyInfo
	Private mAutoPopDelay As Integer, mDBVersionID As String
	Private mInitialDelay, mReshowDelay As Integer
	Private mVersion, mdbVersion As String
	Private mSerial As String
	Private mMinInterval As Integer
	Private mWebSite As String
	Private mDefTimeOut As Integer
	''' <summary>
	''' Loaded through CShort, so a stored length above 32767 fails conversion; under Resume
	''' Next the field then keeps its earlier value.
	''' </summary>
	Private mLogLength, mMaxLogLength As Short
	Private mDateDispUTC As Boolean
	''' <summary>
	''' All e-mail fields, along with the web site, timeouts, log lengths, time servers and FTP
	''' password, come from the second query in LoadStaticData.
	''' </summary>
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
	Private mTimeServer1, mTimeServer2 As String
	Private mTimeSyncFreq, mTSProxy As Short
	Private mProdCost As String
	Private mFTPAnonPW As String

	'-----------------------------------------------------------------------
	Public ReadOnly Property ProdCost() As String
		Get
			Return mProdCost
		End Get
	End Property

	'-----------------------------------------------------------------------
	Public ReadOnly Property FTPAnonPW() As String
		Get
			Return mFTPAnonPW
		End Get
	End Property

	'---------------------------------------------------------------------------------
	Public ReadOnly Property AppPath() As String
		Get
			Return mAppPath
		End Get
	End Property

	'---------------------------------------------------------------------------------
	Public ReadOnly Property dbLocation() As String
		Get
			Return mdbLocation
		End Get
	End Property
	'---------------------------------------------------------------------------------
	Public ReadOnly Property DBVersionID() As String
		Get
			Return mDBVersionID
		End Get
	End Property
	'---------------------------------------------------------------------------------
	Public ReadOnly Property PollingInterval() As Integer
		Get
			Return mPollingInterval
		End Get
	End Property
	'---------------------------------------------------------------------------------
	Public ReadOnly Property AutoPopDelay() As String
		Get
			' The delay is stored as an Integer and returned as text, so 5000 becomes "5000".
			Return CStr(mAutoPopDelay)
		End Get
	End Property
	'---------------------------------------------------------------------------------
	Public ReadOnly Property InitialDelay() As String
		Get
			Return CStr(mInitialDelay)
		End Get
	End Property
	'---------------------------------------------------------------------------------
	Public ReadOnly Property ReshowDelay() As String
		Get
			Return CStr(mReshowDelay)
		End Get
	End Property
	'---------------------------------------------------------------------------------
	Public ReadOnly Property Version() As String
		Get
			Return mVersion
		End Get
	End Property
	'---------------------------------------------------------------------------------
	Public ReadOnly Property dbVersion() As String
		Get
			Return mVersion
		End Get
	End Property
	'---------------------------------------------------------------------------------
	Public ReadOnly Property Serial() As String
		Get
			Return mSerial
		End Get
	End Property
	'---------------------------------------------------------------------------------
	Public ReadOnly Property minInterval() As Integer
		Get
			Return mMinInterval
		End Get
	End Property
	'---------------------------------------------------------------------------------
	Public ReadOnly Property WebSite() As String
		Get
			Return mWebSite
		End Get
	End Property
	'---------------------------------------------------------------------------------
	Public ReadOnly Property DefTimeOut() As Integer
		Get
			Return mDefTimeOut
		End Get
	End Property
	'---------------------------------------------------------------------------------
	Public ReadOnly Property LogLength() As Integer
		Get
			' Widens the Short field to Integer for callers.
			Return mLogLength
		End Get
	End Property
	'---------------------------------------------------------------------------------
	Public ReadOnly Property MaxLogLength() As Integer
		Get
			Return mMaxLogLength
		End Get
	End Property
	'---------------------------------------------------------------------------------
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

	''' <summary>
	''' InitializeGlobals runs first and sets the constants, operating system details and
	''' registry location. LoadStaticData then overwrites the database-backed fields. Calling
	''' only LoadStaticData leaves those first values as they were.
	''' </summary>
	Public Sub Refresh()
		Call InitializeGlobals()
		Call LoadStaticData()
	End Sub

	'-----------------------------------------------------------------------
	Private mosVersionText As String
	Private mosVersionComplete As String
	Private mosPlatform As PlatformID
	Private mosMajorVersion As String
	Private mosMinorVersion As String
	Private mosRevision As String
	Private mosBuild As String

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

	'--------------------------------------------------------------------------
	Private Sub InitializeGlobals()
		' The version and product cost are looked up from the string table, not read from the
		' assembly or the database.
		mVersion = aj_44.aj_227("aj_665")
		mPollingInterval = 10000
		mAutoPopDelay = 5000
		mInitialDelay = 700
		mReshowDelay = 500
		mMinInterval = 1
		mProdCost = aj_44.aj_227("aj_666")

		'os info
		Dim myOS As OperatingSystem = Environment.OSVersion
		' Each Version part is stored as text. For example, version 5.1.2600.0 gives complete
		' "5.1.2600.0", major "5", minor "1", build "2600" and revision "0".
		mosVersionText = GetOSVersionText(myOS)
		mosVersionComplete = myOS.Version.ToString
		mosPlatform = myOS.Platform
		mosMajorVersion = myOS.Version.Major.ToString
		mosMinorVersion = myOS.Version.Minor.ToString
		mosRevision = myOS.Version.Revision.ToString
		mosBuild = myOS.Version.Build.ToString

		' Passes the running assembly's file path to DataAccess.GetParentFolder, so the value
		' follows wherever the executable is installed.
		mAppPath = RegTools.GetFolderName(System.Reflection.Assembly.GetExecutingAssembly.Location)
		Dim RegKey As RegistryKey = Registry.LocalMachine
		' This stays in force to the end of the sub. If the key cannot be opened, RegKey
		' becomes Nothing, the next two statements fail and are skipped, and mdbLocation keeps
		' its previous value.
		On Error Resume Next
		RegKey = RegKey.OpenSubKey(aj_44.aj_227("aj_667"))
		' GetValue returns the second argument when the named value is absent from an opened
		' key, so a missing value yields that default rather than an error.
		mdbLocation = RegKey.GetValue(aj_44.aj_227("aj_668"), aj_44.aj_227("aj_48")).ToString
		RegKey.Close()
	End Sub

	'-----------------------------------------------------------------------
	'Loads static data from db:
	Public Sub LoadStaticData()
		'Refresh the static data
		Dim SQLCommand As OleDbCommand = New OleDbCommand
		Dim SQLDReader As OleDbDataReader
		Dim objdbConn As New OleDbConnection
		' One connection serves both queries and is closed at the end, or when the first query fails.
		Call RegTools.OpenDB(objdbConn)
		On Error GoTo LoadFailed
		Dim StrQry As String

		'Load constants from tblConstants:
		StrQry = aj_44.aj_227("aj_671")
		SQLCommand.CommandText = StrQry
		SQLCommand.Connection = objdbConn
		' SingleRow asks the provider for a single row, and only that first row is read here.
		SQLDReader = SQLCommand.ExecuteReader(CommandBehavior.SingleRow)
		'the query is built so on the first row we have the company id seldata
		If SQLDReader.Read = True Then
			' An error here closes the reader and connection. A missing column, or a DBNull passed
			' to CBool, raises an exception to the caller before the second query runs.
			mC_Info.RefuseUpdate = CBool(SQLDReader.Item(aj_44.aj_227("aj_672")))
			mC_Info.Name = SQLDReader.Item(aj_44.aj_227("aj_65")).ToString
			mC_Info.email = SQLDReader.Item(aj_44.aj_227("aj_673")).ToString
			mC_Info.CompanyName = SQLDReader.Item(aj_44.aj_227("aj_517")).ToString
			mC_Info.CompanyAddr1 = SQLDReader.Item(aj_44.aj_227("aj_674")).ToString
			mC_Info.CompanyAddr2 = SQLDReader.Item(aj_44.aj_227("aj_675")).ToString
			mC_Info.CompanyCity = SQLDReader.Item(aj_44.aj_227("aj_521")).ToString
			mC_Info.CompanySt = SQLDReader.Item(aj_44.aj_227("aj_522")).ToString
			mC_Info.CompanyZip = SQLDReader.Item(aj_44.aj_227("aj_523")).ToString
			' City, state and zip are each trimmed and joined with the same separator lookup,
			' and the outer Trim calls strip whitespace left at either end. For example, "
			' Austin ", "TX" and "78701 " become Austin, TX and 78701 joined by that
			' separator.
			mC_Info.CompanyCityst = Trim(Trim(Trim(SQLDReader.Item(aj_44.aj_227("aj_521")).ToString) & aj_44.aj_227("aj_345") & Trim(SQLDReader.Item(aj_44.aj_227("aj_522")).ToString)) & aj_44.aj_227("aj_345") & Trim(SQLDReader.Item(aj_44.aj_227("aj_523")).ToString))
			mC_Info.cpuID = SQLDReader.Item(aj_44.aj_227("aj_676")).ToString
			mC_Info.RegUpdate = CBool(SQLDReader.Item(aj_44.aj_227("aj_677")))
			mSerial = SQLDReader.Item(aj_44.aj_227("aj_678")).ToString
			mDBVersionID = SQLDReader.Item(aj_44.aj_227("aj_679")).ToString
		End If
		SQLDReader.Close()

		' From here on, a failing statement is skipped and execution continues, so each field
		' below is set independently of the others.
		On Error Resume Next
		StrQry = aj_44.aj_227("aj_680")
		SQLCommand.CommandText = StrQry
		SQLCommand.Connection = objdbConn
		SQLDReader = SQLCommand.ExecuteReader(CommandBehavior.SingleRow)
		' If Read returns False, every Item call below fails and is skipped, leaving all these
		' fields at their earlier values.
		SQLDReader.Read()
		mWebSite = SQLDReader.Item(aj_44.aj_227("aj_681")).ToString
		mDefTimeOut = CType(SQLDReader.Item(aj_44.aj_227("aj_682")), Integer)
		' An Integer compared with Nothing is compared with zero, so a stored 0 becomes 5000.
		If mDefTimeOut = Nothing Then
			mDefTimeOut = 5000
		End If

		' The value is converted to Integer and then to Short. For example, 40000 overflows
		' CShort, the assignment is skipped, and mLogLength keeps its old value.
		mLogLength = CShort(CInt(SQLDReader.Item(aj_44.aj_227("aj_683"))))
		mMaxLogLength = CShort(CInt(SQLDReader.Item(aj_44.aj_227("aj_684"))))
		' Keeps the maximum at least as large as the length. For example, a length of 500 with
		' a maximum of 200 leaves both at 500.
		If mMaxLogLength < mLogLength Then
			mMaxLogLength = mLogLength
		End If
		mDateDispUTC = CBool(SQLDReader.Item(aj_44.aj_227("aj_685")))

		memServer = SQLDReader.Item(aj_44.aj_227("aj_686")).ToString
		memAddr = SQLDReader.Item(aj_44.aj_227("aj_687")).ToString
		memUseCDO = CBool(SQLDReader.Item(aj_44.aj_227("aj_688")))
		' CBool is given the column's text, so it accepts "True", "False" or a numeric string.
		' An empty string fails, and the field keeps its earlier value.
		memUseLogon = CBool(SQLDReader.Item(aj_44.aj_227("aj_689")).ToString)
		memAccount = SQLDReader.Item(aj_44.aj_227("aj_690")).ToString
		' Trim removes padding around the stored password before it is kept.
		memPassword = SQLDReader.Item(aj_44.aj_227("aj_691")).ToString.Trim
		memUseSPA = CBool(SQLDReader.Item(aj_44.aj_227("aj_692")))
		memPort = CType(SQLDReader.Item(aj_44.aj_227("aj_693")), Integer)
		' A stored 0 falls back to 25, the standard SMTP port.
		If memPort = Nothing Then
			memPort = 25
		End If
		memSecure = CBool(SQLDReader.Item(aj_44.aj_227("aj_694")))
		memTimeOut = CType(SQLDReader.Item(aj_44.aj_227("aj_695")), Integer)
		' As with the port, a stored 0 means the default of 60 is used.
		If memTimeOut = Nothing Then
			memTimeOut = 60
		End If

		mTimeServer1 = SQLDReader.Item(aj_44.aj_227("aj_696")).ToString
		mTimeServer2 = SQLDReader.Item(aj_44.aj_227("aj_697")).ToString
		' Clamps the frequency to at least 1. A stored 0 or -3 gives 1, while 24 stays 24.
		mTimeSyncFreq = CShort(Math.Max(SQLDReader.Item(aj_44.aj_227("aj_698")), 1))
		mTSProxy = CShort(SQLDReader.Item(aj_44.aj_227("aj_699")))
		mFTPAnonPW = SQLDReader.Item(aj_44.aj_227("aj_700")).ToString

		SQLDReader.Close()

		' Because of Resume Next, the connection is still closed when reads in the second
		' block have failed.
		Call RegTools.CloseDB(objdbConn)
		' Restores normal error handling so that failures after this point propagate again.
		On Error GoTo 0
		Exit Sub

LoadFailed:
		If SQLDReader IsNot Nothing Then SQLDReader.Close()
		Call RegTools.CloseDB(objdbConn)
		Throw Err.GetException()
	End Sub

	'--------------------------------------------------------------------------------
	Public Function GetOSVersionText(ByVal osInfo As OperatingSystem) As String
		With osInfo
			Select Case .Platform
				Case PlatformID.Win32Windows
					' On this platform only minor versions 0, 10 and 90 are recognised. Any
					' other minor value falls through and returns Nothing.
					Select Case .Version.Minor
						Case 0
							Return aj_44.aj_227("aj_703")
						Case 10
							Dim s As Int32 = .Version.Revision
							' The revision is compared as text with a looked-up value, and any
							' other revision takes the second text.
							If s.ToString = aj_44.aj_227("aj_704") Then
								Return aj_44.aj_227("aj_705")
							Else
								Return aj_44.aj_227("aj_706")
							End If
						Case 90
							Return aj_44.aj_227("aj_707")
					End Select
				Case PlatformID.Win32NT
					' Only major versions 3, 4 and 5 are matched. Major 6 or higher falls
					' through and returns Nothing.
					Select Case .Version.Major
						Case 3
							Return aj_44.aj_227("aj_708")
						Case 4
							Return aj_44.aj_227("aj_709")
						Case 5
							' Within major version 5, minor 0 has its own text, and every
							' other minor value shares the second one.
							If .Version.Minor = 0 Then
								Return aj_44.aj_227("aj_710")
							Else
								Return aj_44.aj_227("aj_711")
							End If
					End Select
				' Any PlatformID other than the two handled above receives the same generic
				' text.
				Case Else
					Return aj_44.aj_227("aj_712")
			End Select
		End With
	End Function

	' Header keys of the HTTPS page check (Aj_772): the first three name the status-line parts.
	Public Const HTTPHdr_Version As String = "HTTP_VERSION"
	Public Const HTTPHdr_Status As String = "HTTP_STATUS"
	Public Const HTTPHdr_Explanation As String = "HTTP_EXPLANATION"
	Public Const HTTPHdr_TransmissionDate As String = "Date"
	Public Const HTTPHdr_Server As String = "Server"
	Public Const HTTPHdr_MIMEVersion As String = "MIME-Version"
	Public Const HTTPHdr_ContentType As String = "Content-Type"
	Public Const HTTPHdr_LastModified As String = "Last-Modified"
	Public Const HTTPHdr_AcceptRanges As String = "Accept-Ranges"
	Public Const HTTPHdr_Connection As String = "Connection"
	Public Const HTTPHdr_ETag As String = "ETag"
	Public Const HTTPHdr_ContentLength As String = "Content-Length"
	Public Const HTTPHdr_ProxyAuthType As String = "Proxy-Authenticate"

End Class
