''' <summary>
''' Progress window returned by Aj_1925, whose list box fills the form when it loads. A click or key
''' press closes the window only once the list box Tag equals the aj_1976 lookup value, so it stays
''' open while the Tag still holds the value Aj_1925 set.
''' </summary>
Public Class Aj_1971


    Private Sub MsgWindow_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ListBox1.Top = 0
        ListBox1.Left = 0
        ListBox1.Height = Me.Height - 15
        ListBox1.Width = Me.Width - 5

    End Sub

    Private Sub ListBox1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListBox1.MouseDown
        ChkifDone()
    End Sub

    Private Sub ListBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ListBox1.KeyPress
        ChkifDone()
    End Sub

    Private Sub MsgWindow_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
        ChkifDone()
    End Sub
    Private Function ChkifDone() As Boolean
        If ListBox1.Tag = aj_44.aj_227("aj_1976") Then
            Me.Close()
        End If
    End Function
End Class
