Option Strict On
Option Explicit On 

Imports Microsoft.Win32
Imports System.ComponentModel
Imports System.Net.Sockets
Imports System.Threading
Imports System.Configuration.ConfigurationSettings
Imports System.Data.SqlClient
Imports System.EventArgs
Imports System.Runtime
Imports System.Runtime.InteropServices


Partial Public Class ScoutTrayForm

    ''' <summary>
    ''' Executive service object and the thread that runs it; ShutdownScout joins this thread
    ''' and then sets both fields to Nothing.
    ''' </summary>
    Dim ajmService As ExecutiveService
    Dim ajmThread As System.Threading.Thread

    ''' <summary>
    ''' Monitor service and its thread, released by ShutdownScout in the same way after a join
    ''' of up to 20 seconds.
    ''' </summary>
    Dim mntService As MonitorService
    Dim mntThread As System.Threading.Thread

    ''' <summary>
    ''' Loaded once in Startup from the ICONS resource before the tray icon is built;
    ''' StatusChange shows green for a running service and yellow otherwise.
    ''' </summary>
    Public icoGreen, icoRed, icoYellow, icoMaroon As Icon

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        Startup()

    End Sub

    ''' <summary>
    ''' Runs from the constructor, so the delay, the single-copy check and the icon loading all
    ''' finish before the form appears. ScoutDefs must be created and refreshed first, because
    ''' OpenSelect and CleanUp later read AppPath from it.
    ''' </summary>
    Private Sub Startup()

        'Store MainForm handle
        ScoutGlobals.fMainForm = Me

        'Location of startup path, files
        ScoutGlobals.ScoutDefs = New ScoutDefinitions

        'Merge configuration files
        ScoutGlobals.ScoutDefs.Refresh()

        ' Hiding the form and clearing TopLevel keeps this 1x1, fully transparent form out of
        ' view, which leaves the tray icon as the only visible surface.
        Me.Hide()
        TopLevel = False


        'Get the command line arguments 

        Dim objArgHash As New System.Collections.Hashtable
        ' ParseCommandLine fills objArgHash with the parsed switches; when it fails, the error
        ' is reported and the delay step is skipped.
        If Not ScoutGlobals.ParseCommandLine(Command(), objArgHash) Then
            ' Could not automatically handle command line
            ExecutiveControl.PutMsg("Failed to process command line:" & Command(), ScoutGlobals.PutMsgTypes.gblError, 0)

        Else

            Dim intDelay As Integer
            Dim sDelay As String

            ' Search command line for a delay input (Max of 30 is used)
            sDelay = CStr(objArgHash.Item("d"))

            ' A missing or non-numeric d value skips the wait. For d=5 the thread sleeps 5000
            ' ms; d=45 is capped at 30, giving 30000 ms; zero or negative values never sleep.
            If IsNumeric(sDelay) Then
                intDelay = Math.Min(CInt(objArgHash.Item("d")), 30)
                If intDelay > 0 Then
                    'Slow it down to avoid race
                    System.Threading.Thread.Sleep(intDelay * 1000)
                End If
            End If

        End If

        ' Check to see if another version is active (Find another process by name that matches this one)

        Dim sProc() As Process = System.Diagnostics.Process.GetProcessesByName(System.Diagnostics.Process.GetCurrentProcess.ProcessName)

        Dim blExistingProc As Boolean = True
        ' GetProcessesByName includes the current process, so the upper bound is 0 when this
        ' is the only copy. A value of 1 or more means another copy is already running, and
        ' this one exits through End. The delay above runs first, so a delayed copy sleeps
        ' before reaching this check.
        blExistingProc = (UBound(sProc) > 0)
        If blExistingProc Then
            Me.Close()
            End
        End If


        Dim rm As New System.Resources.ResourceManager("TrayScout.ICONS", GetType(ScoutTrayForm).Assembly)


        icoGreen = CType(rm.GetObject("TrayScoutGreenCircle1"), Icon)

        icoYellow = CType(rm.GetObject("TrayScoutYellowCircle1"), Icon)
        icoRed = CType(rm.GetObject("TrayScoutRedCircle1"), Icon)

        'Maroon glyph is used for system tray
        icoMaroon = CType(rm.GetObject("ajSM"), Icon)

        ' Must follow the icon loads because it shows icoMaroon; the end of Startup then
        ' replaces that icon with icoGreen.
        Initializenotifyicon()

        ' Start up ScoutThread
        StartUpScout()


        'Display initial service status
        Me.NotifyIcon.Icon = Me.icoGreen

    End Sub

    Private Sub Initializenotifyicon()
        ' Replaces the designer-created NotifyIcon with a fresh instance; the menu handlers
        ' and StatusChange all use this new one.
        NotifyIcon = New System.Windows.Forms.NotifyIcon
        Dim menuitems() As System.Windows.Forms.MenuItem

        'Create the notify icon menu
        NotifyIcon.Icon = icoMaroon
        ' NotifyIcon.Text throws ArgumentException above 63 characters, so a longer prefix
        ' here or in StatusChange would fail.
        NotifyIcon.Text = "TrayScout Stopped: " & Now.ToString
        NotifyIcon.Visible = True

        ' The menu order fixes the indexes used elsewhere: 0 Open, 1 separator, 2 Start
        ' Executive, 3 Stop Executive, 4 separator, 5 Exit, 6 About.
        menuitems = New System.Windows.Forms.MenuItem() { _
          New System.Windows.Forms.MenuItem("Open", _
          New System.EventHandler(AddressOf OpenSelect)), _
          New System.Windows.Forms.MenuItem("-"), _
          New System.Windows.Forms.MenuItem("Start Executive", _
          New System.EventHandler(AddressOf StartExecutive)), _
          New System.Windows.Forms.MenuItem("Stop Executive", _
          New System.EventHandler(AddressOf StopExecutive)), _
          New System.Windows.Forms.MenuItem("-"), _
          New System.Windows.Forms.MenuItem("Exit", _
          New System.EventHandler(AddressOf ExitSelect)), _
        New System.Windows.Forms.MenuItem("About", _
        New System.EventHandler(AddressOf AboutSelect))}

        menuitems(0).DefaultItem = False
        ' The default item is drawn in bold; Stop Executive stays the default until
        ' StatusChange changes it.
        menuitems(3).DefaultItem = True

        Dim m As System.Windows.Forms.ContextMenu = New System.Windows.Forms.ContextMenu(menuitems)
        NotifyIcon.ContextMenu = m

    End Sub

    ''' <summary>
    ''' These menu handlers only forward to ScoutGlobals and ignore their sender and event
    ''' arguments.
    ''' </summary>
    Sub StartExecutive(ByVal sender As Object, ByVal e As EventArgs)
        ScoutGlobals.StartExec()

    End Sub

    Sub StopExecutive(ByVal sender As Object, ByVal e As EventArgs)
        ScoutGlobals.StopExec()
    End Sub

    Sub OpenSelect(ByVal sender As Object, ByVal e As EventArgs)

        Cursor.Current = Cursors.WaitCursor
        Try
            ' Get a handle to an application window.
            ' Bring the window to the top
            Dim pList() As Process
            Dim hWnd As IntPtr
            Dim bresult As Boolean
            ' Any failure while finding or activating the window is logged as CORRECTABLE
            ' rather than raised, and the outer Finally still restores the cursor.
            Try
                ' Get handle to the first instance of the application (could be many) 
                pList = Process.GetProcessesByName("TrayScout")
                ' Only the first TrayScout process found is activated; when none exists, the
                ' executable is launched from AppPath instead.
                If pList.Length > 0 Then
                    'Get handle of the first process in the list 
                    hWnd = pList(0).MainWindowHandle
                    'Perform IsIconic on the window
                    bresult = ScoutGlobals.NativeMethods.IsIconic(hWnd)
                    'Perfom ShowWindow with value of 9 if window is minimized
                    If bresult Then
                        ScoutGlobals.NativeMethods.ShowWindow(hWnd, 9)
                    End If
                    'Send this window to the top of the window stack
                    ScoutGlobals.NativeMethods.SetForegroundWindow(hWnd)
                Else
                    'No instance of the application was active, open a new one from disk
                    ScoutGlobals.CreateShellExecute(ScoutGlobals.AddBackslash(ScoutGlobals.ScoutDefs.AppPath) & "TrayScout.exe", "Open", 0, 0)
                End If
            Catch ex As Exception
                ScoutGlobals.LogEvent("An unexpected error occurred attempting to open a window for TrayScout:" & ex.Message, "CORRECTABLE")
            End Try

        Finally
            Cursor.Current = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' Shutdown order matters: the service threads are stopped and joined before the icon is
    ''' hidden, and then End terminates the process without further form events.
    ''' </summary>
    Sub ExitSelect(ByVal sender As Object, ByVal e As EventArgs)

        NotifyIcon.Text = "TrayScout stopped"
        ShutdownScout()

        NotifyIcon.Visible = False
        Me.Close()
        End

    End Sub

    Sub AboutSelect(ByVal sender As Object, ByVal e As EventArgs)

        Dim frmAbout As New AboutForm()
        frmAbout.Show()

    End Sub

    Sub StatsSelect(ByVal sender As Object, ByVal e As EventArgs)

        Dim stat As New StatsForm()
        stat.Show()

    End Sub

    ''' <summary>
    ''' Any status other than Running, including Abend, takes the stopped branch with the yellow
    ''' icon. The running branch makes menu item 3 the default and clears item 2; the stopped
    ''' branch makes item 2 the default and clears item 3.
    ''' </summary>
    Private Sub StatusChange(ByVal s As Object, ByVal e As StatusChangeEventArgs)

        If e.Status = ServiceStatus.Running Then
            CType(NotifyIcon.ContextMenu, Menu).MenuItems(2).DefaultItem = False
            CType(NotifyIcon.ContextMenu, Menu).MenuItems(3).DefaultItem = True


            Me.NotifyIcon.Icon = icoGreen
            NotifyIcon.Text = "TrayScout active: " & Now.ToString
            ScoutGlobals.LogEvent("TrayScout ajiServer started.", "INFO")
        Else
            CType(NotifyIcon.ContextMenu, Menu).MenuItems(2).DefaultItem = True
            CType(NotifyIcon.ContextMenu, Menu).MenuItems(3).DefaultItem = False

            Me.NotifyIcon.Icon = icoYellow
            ScoutGlobals.LogEvent("AJM stopped.", "INFO")
            NotifyIcon.Text = "TrayScout stopped: " & Now.ToString

        End If

    End Sub

    ''' <summary>
    ''' Signals stop through the shared StopService flag and then waits on each thread in turn,
    ''' so shutdown can take up to 40 seconds.
    ''' </summary>
    Private Sub ShutdownScout()

        ' Stop the service thread by setting the flag in GBL
        ExecutiveControl.StopService = True

        ScoutGlobals.LogEvent("Driving scout termination by dummy connect to stimulate execution of thread code.", "INFO")

        ' Wait up to 20 seconds for each service thread to finish
        Try
            ' An exception from Join, for example when the thread field is Nothing, is ignored
            ' so that the remaining cleanup still runs.
            ajmThread.Join(20000)
        Catch ex As Exception
        End Try

        Try
            mntThread.Join(20000)
        Catch ex As Exception
        End Try

        mntThread = Nothing
        mntService = Nothing

        ajmThread = Nothing
        ajmService = Nothing

        ' Runs only after both threads have been joined or have timed out and their references
        ' have been released.
        ExecutiveControl.st.stStop()
        ScoutGlobals.LogEvent("Service stopped and ajmThread joined.", "INFO")

    End Sub


    Public Sub CleanUp()

        ' Static, so the flag keeps its value between calls: the first call sets it and
        ' carries on, and any later call blocks its thread forever because Sleep(-1) is an
        ' infinite wait.
        Static blAlreadyExecuting As Boolean

        If blAlreadyExecuting Then

            System.Threading.Thread.Sleep(-1)

        End If

        blAlreadyExecuting = True

        ' The icon is hidden before the process ends, so it does not linger in the tray after
        ' End.
        NotifyIcon.Visible = False

        ' Clean up JALRINIA Executive Thread
        ExecutiveControl.StopService = True

        ExecutiveControl.PutMsg("Terminating JALRINIA Executive Control", ScoutGlobals.PutMsgTypes.gblInfo, 0)
        ExecutiveControl.PutMsg("Starting external JALRINIA Executive service", ScoutGlobals.PutMsgTypes.gblInfo, 0)

        ' Spawn the executive as a separate process
        Dim TempProcess As Process
        TempProcess = New Process
        ' Launches ajmGone.exe from AppPath with the -DNoEx argument as a separate process;
        ' this form does not wait for it before closing and ending.
        TempProcess.StartInfo.FileName = ScoutGlobals.AddBackslash(ScoutGlobals.ScoutDefs.AppPath) & "ajmGone.exe"
        TempProcess.StartInfo.Arguments = "-DNoEx"
        TempProcess.Start()

        Me.Close()
        End

    End Sub

End Class
