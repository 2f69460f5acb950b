Public Class Aj_2234

    Private pMax As Int64
    Public pCloseOK As Boolean = False

    Public Sub New()
        InitializeComponent()
    End Sub

    Public Sub SetRange(ByVal MaxCount As Integer)
        pMax = MaxCount
    End Sub

    Public Sub IncPBar(ByVal cCount As Integer)
        Dim lPcDone As Double
        ' Call SetRange first; with cCount 30 and a range of 120 this gives 25, and counts
        ' past the range stay at 100.
        lPcDone = (cCount / pMax) * 100
        If lPcDone > 100 Then lPcDone = 100
        ProgressBar1.Value = CInt(lPcDone)
        Label1.Text = CStr(ProgressBar1.Value) & "%"
        ' DoEvents lets the window repaint while the caller keeps the UI thread busy.
        System.Windows.Forms.Application.DoEvents()
    End Sub

    Private Sub Progress_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Closing is refused until pCloseOK is set True.
        If pCloseOK Then Exit Sub
        e.Cancel = True
    End Sub
End Class
