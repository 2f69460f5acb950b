' Progress dialog: SetRange stores the maximum, and IncPBar turns a count into a percentage capped
' at 100, updates the bar and label, then pumps pending messages. Closing is cancelled until
' pCloseOK is set.
Imports System.ComponentModel
Public Class Aj_2214

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private pMax As Long
    Public pCloseOK As Boolean = False

    Public Sub SetRange(ByVal MaxCount As Integer)
        pMax = MaxCount
    End Sub

    Public Sub IncPBar(ByVal cCount As Integer)
        Dim iPer As Double
        ' For example, 3 of 12 gives 25; pMax must be set first, because a zero divisor gives a
        ' non-number.
        iPer = (cCount / pMax) * 100
        If iPer > 100 Then iPer = 100
        Me.ProgressBar1.Value = iPer
        Me.Label1.Text = CStr(Me.ProgressBar1.Value) & " %"
        Application.DoEvents()
    End Sub

    Private Sub Progress_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        If pCloseOK Then Exit Sub
        e.Cancel = True
    End Sub
End Class
