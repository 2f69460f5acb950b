' Runs as a hidden tray application. On construction it loads shared settings, exits if another
' copy is running, loads four status icons and builds the tray menu, then starts the test
' executive and the monitor on separate threads. The tray icon, its text and the bold menu entry
' follow the Running or Stopped status, driven both by the Start/Stop menu items and by the
' monitor's StatusChange event. Exit sets the shared stop flag, waits a bounded time for both
' threads, drops them and stops the shared monitor object before ending the process.
Option Strict Off
Option Explicit On 
Public Class TrayScout
    Private ajmService As TrayMonitor
    Private ajmThread As System.Threading.Thread
    Private mntService As ServiceMonitor
    Private mntThread As System.Threading.Thread
    Public icoGreen As System.Drawing.Icon
    Public icoRed As System.Drawing.Icon
    Public icoYellow As System.Drawing.Icon
    Public icoMaroon As System.Drawing.Icon
    'Main Module
    <STAThread()> _
    Public Shared Sub Main()
        System.Windows.Forms.Application.Run(New TrayScout)
    End Sub
    Sub New()
        MyBase.New()
        InitializeComponent()   ' This call is required by the Windows Form Designer.
        Startup()   ' Add any initialization after the InitializeComponent() call
    End Sub

    Private Sub Startup()
        ' Settings are loaded before anything else because the threads started later read
        ' RegTools.g, for example the executive's polling interval and the default mail timeout.
        RegTools.g = New AppGlobals
        RegTools.g.Refresh()
        Me.Hide()
        Me.TopLevel = False
        ' Check to see if an instance of this application is already running.
        ' If so, exit the application. This prevents opening the same
        ' application more than once.

        If UBound(Process.GetProcessesByName(Process.GetCurrentProcess.ProcessName)) > 0 Then
            Me.Close()
            End
        End If


        Dim im As System.Resources.ResourceManager = New System.Resources.ResourceManager("aj_1139", GetType(TrayScout).Assembly)
        icoGreen = CType(im.GetObject("aj_1140"), System.Drawing.Icon)
        icoYellow = CType(im.GetObject("aj_1141"), System.Drawing.Icon)
        icoRed = CType(im.GetObject("aj_1142"), System.Drawing.Icon)
        icoMaroon = CType(im.GetObject("aj_1143"), System.Drawing.Icon)

        ' The icon starts maroon while the threads are being started and turns green only after
        ' StartUpScout returns.
        InitializeNotifyIcon()
        StartUpScout()
        NotifyIcon.Icon = icoGreen
    End Sub
    ''' <summary>
    ''' Starts the executive (due-test queue and its workers) and the monitor, each on its own thread.
    ''' </summary>
    Private Sub StartUpScout()
        ajmService = New TrayMonitor
        mntService = New ServiceMonitor
        ' The handler is attached before the monitor thread starts so that no StatusChange raised
        ' by mntStart is missed.
        AddHandler mntService.StatusChange, AddressOf StatusChange
        mntThread = New System.Threading.Thread(AddressOf mntService.mntStart)
        mntThread.Start()
        ' SvcStart stays in its polling loop until Aj_840.StopService is set, so it must have a
        ' thread of its own.
        ajmThread = New System.Threading.Thread(AddressOf ajmService.SvcStart)
        ajmThread.Start()
    End Sub
#Region "Form Initialization"

    Private Sub InitializeNotifyIcon()
        NotifyIcon = New System.Windows.Forms.NotifyIcon
        NotifyIcon.Icon = icoMaroon
        NotifyIcon.Text = "TrayScout - " & Now.ToString
        NotifyIcon.Visible = True

        ' StatusChange reaches Start and Stop by index 2 and 3, so adding or moving items ahead of
        ' them means changing those indexes too.
        Dim mnuArray(6) As MenuItem
        mnuArray(0) = New MenuItem("Open", New EventHandler(AddressOf OpenSelect))
        mnuArray(0).DefaultItem = False
        mnuArray(1) = New MenuItem("-")
        mnuArray(2) = New MenuItem("Start", New EventHandler(AddressOf StartExecutive))

        mnuArray(3) = New MenuItem("Stop", New EventHandler(AddressOf StopExecutive))
        mnuArray(3).DefaultItem = True
        mnuArray(4) = New MenuItem("-")
        mnuArray(5) = New MenuItem("Exit", New EventHandler(AddressOf ExitSelect))
        mnuArray(6) = New MenuItem("About", New EventHandler(AddressOf AboutSelect))

        Dim mnuMain As ContextMenu
        mnuMain = New ContextMenu(mnuArray)
        Me.NotifyIcon.ContextMenu = mnuMain

    End Sub

#End Region

#Region "Menu Event Handlers"
    Overloads Sub StartExecutive(ByVal sender As Object, ByVal e As System.EventArgs)
        ' SvcContinue only sets ServiceStat back to "R"; queueing resumes on the executive's next
        ' polling pass. The status event is raised here rather than by the service.
        ajmService.SvcContinue()
        StatusChange(Me, New StatusChangeEventArgs(ServiceStatus.Running))

    End Sub
    Overloads Sub StopExecutive(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Pausing only stops new tests from being queued; tests already queued and the worker
        ' threads are left alone.
        ajmService.SvcPause()
        StatusChange(Me, New StatusChangeEventArgs(ServiceStatus.Stopped))

    End Sub
    Overloads Sub OpenSelect(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim p As System.Diagnostics.Process(), a As IntPtr
        Cursor.Current = Cursors.WaitCursor
        Try
            p = System.Diagnostics.Process.GetProcessesByName("quadeTro")
            ' Brings the first quadeTro console forward, restoring it only when it is minimized.
            ' quadeTro.exe is launched only when none is running.
            If p.Length > 0 Then
                a = p(0).MainWindowHandle
                If RegTools.NativeMethods.IsIconic(a) Then
                    RegTools.NativeMethods.ShowWindowAsync(a, 9)
                End If
                RegTools.NativeMethods.SetForegroundWindow(a)
            Else : RegTools.ShellOpen(RegTools.AddSlash(RegTools.g.AppPath) & "quadeTro.exe", "Open", Nothing, Nothing)
            End If

        Catch ex As Exception
            RegTools.WriteLog("ERROR: " & ex.Message, "OpenSelect")
        Finally
            Cursor.Current = Cursors.Default
        End Try

    End Sub
    Overloads Sub ExitSelect(ByVal sender As Object, ByVal e As System.EventArgs)
        NotifyIcon.Text = "TrayScout Shutdown Initiated"
        ' This blocks the UI thread while each service thread is joined, for up to 20 seconds
        ' each; End then terminates the process whether or not they finished.
        ShutdownScout()
        NotifyIcon.Visible = False
        Me.Close()
        End
    End Sub
    Overloads Sub AboutSelect(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim frmAbout As Aj_1
        frmAbout = New Aj_1
        frmAbout.Show()

    End Sub
#End Region

    ''' <summary>
    ''' Runs both from the menu handlers and as the monitor's StatusChange handler. Any status other
    ''' than Running, including Abend, shows the yellow icon and the Halted text.
    ''' </summary>
    Private Sub StatusChange(ByVal s As Object, ByVal e As StatusChangeEventArgs)
        If e.Status = ServiceStatus.Running Then
            Me.NotifyIcon.ContextMenu.MenuItems.Item(2).DefaultItem = False
            Me.NotifyIcon.ContextMenu.MenuItems.Item(3).DefaultItem = True
            Me.NotifyIcon.Icon = icoGreen
            NotifyIcon.Text = "Trayscout Started. " & Now.ToString
            ' Log the start message in TrayScout.log.
            RegTools.WriteLog("Trayscout service successfully started.", "INFO")

        Else
            Me.NotifyIcon.ContextMenu.MenuItems.Item(2).DefaultItem = True
            Me.NotifyIcon.ContextMenu.MenuItems.Item(3).DefaultItem = False
            Me.NotifyIcon.Icon = icoYellow
            ' Log the stop message in TrayScout.log.
            RegTools.WriteLog("Trayscout service stopping.", "INFO")

            NotifyIcon.Text = "Trayscout Halted. " & Now.ToString
        End If
    End Sub

    Private Sub ShutdownScout()
        ' Instruct the service to shutdown. The service object will raise
        ' the ServiceStatusChange event when the service stops.
        Aj_840.StopService = True
        RegTools.WriteLog("Trayscout service halting", "INFO")

        Try
            ' Join with a timeout returns after 20000 ms even if the thread is still running, and
            ' any exception is ignored so shutdown always continues.
            ajmThread.Join(20000)
        Catch exc As Exception
        End Try
        Try
            mntThread.Join(20000)
        Catch exc As Exception
        End Try

        mntThread = Nothing
        mntService = Nothing
        ajmThread = Nothing
        ajmService = Nothing

        'Notify the monitor thread to tell all monitor services to stop.
        Aj_840.st.stStop()
        RegTools.WriteLog("Trayscout successfully shut down.", "INFO")

    End Sub

End Class
