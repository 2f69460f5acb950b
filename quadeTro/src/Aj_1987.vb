Public Class Aj_1987

    Private Sub MsgWindow_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Stretches the list to fill the window and ignores the designer's layout.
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

    ''' <summary>
    ''' Clicks and keys on the list or on the form close the window only once Tag is "Done".
    ''' KeyPreview lets the form see keys first.
    ''' </summary>
    Private Function ChkifDone() As Boolean
        If ListBox1.Tag = "Done" Then
            Me.Close()
        End If
    End Function
End Class
