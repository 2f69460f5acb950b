Public Class RunStats

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Drives the once-a-second refresh; it is started in the Load handler.
    ''' </summary>
    Dim t As New Timer
    Private Sub CmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdClose.Click
        Close()
    End Sub
    ''' <summary>
    ''' Fills the labels once before the first tick so values show immediately, then ticks every
    ''' 1000 ms.
    ''' </summary>
    Private Sub RunStat_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        LoadStats()
        t.Interval = (1000)
        AddHandler t.Tick, AddressOf TimerEventProcessor
        t.Start()

    End Sub
    Private Sub RunStat_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        t.Stop()
        RemoveHandler t.Tick, AddressOf TimerEventProcessor
    End Sub
    ''' <summary>
    ''' Shows shared counters from Aj_840 and RegTools as text; called on load, by the Refresh button
    ''' and on each timer tick.
    ''' </summary>
    Private Sub LoadStats()
        Me.lblTaskQueSize.Text = Aj_840.TaskQueue.Count.ToString
        Me.lblMaxQueueSize.Text = Aj_840.MaxQueuedTasks.ToString
        Me.lblCurDBConn.Text = RegTools.CurDBConnections.ToString
        Me.lblMaxConn.Text = RegTools.MaxDBConnections.ToString
        Me.lclCurTask.Text = Aj_840.CurTasks.ToString
    End Sub
    Private Sub CmdRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdRefresh.Click
        LoadStats()
    End Sub
    ''' <summary>
    ''' Stopping the timer during LoadStats and restarting it makes the next tick come a full
    ''' interval after this refresh.
    ''' </summary>
    Private Sub TimerEventProcessor(ByVal myObject As Object, ByVal myEventArgs As EventArgs)
        t.Stop()
        LoadStats()
        t.Start()
    End Sub
End Class
