Option Strict On
Option Explicit On 

Imports VB = Microsoft.VisualBasic
''' <summary>
''' Steps through a welcome guide whose pages are the .rtf files in info\welcome under the
''' application path, shown in TxtInfo. Load counts the files into PgCount and then calls
''' CmdNext_Click, which moves CurPage from 0 to page 1. Next and Back share the same button-state
''' logic. Page n is read from n.rtf, so the files are expected to be numbered 1 to PgCount. With no
''' files, Load stops early and Activated closes the form.
''' </summary>
Public Class Welcome

    Private CurPage As Integer
    Private PgCount As Integer

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private Sub CmdNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdNext.Click

        CurPage = CurPage + 1
        ' Clicking past the last page closes the form: with three pages, page 3 labels the button
        ' Finished and the next click makes CurPage 4.
        If CurPage > PgCount Then
            Me.Close()
        Else
            ShowPage(CurPage)
            If CurPage = 1 Then
                CmdPrev.Enabled = False
            Else
                CmdPrev.Enabled = True
            End If
            If CurPage = PgCount Then
                CmdNext.Text = "Finished"
            Else
                CmdNext.Text = "Next >"
            End If
        End If
    End Sub

    Private Sub CmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCancel.Click
        Me.Close()
    End Sub

    Private Sub Welcome_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
    End Sub

    Private Sub Welcome_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Aj_1921.Prologue(Me)
        Dim fvar As String
        Dim flist As String = RegTools.AddSlash(RegTools.g.AppPath) & "info\welcome\*.rtf"
        CurPage = 0
        AddHandler TxtInfo.LinkClicked, AddressOf Link_Clicked
        fvar = Dir$(flist, FileAttribute.Normal)
        Do Until fvar = ""
            PgCount = PgCount + 1
            fvar = Dir$()   ' Get next entry.
        Loop
        If PgCount = 0 Then Exit Sub

        Me.Visible = True       ' Must be before "CmdNext_Click" else this window shows on top of main form
        Call CmdNext_Click(sender, e)

    End Sub

    Private Sub CmdPrev_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdPrev.Click
        ' Back is disabled on page 1, so CurPage does not drop below 1 here.
        CurPage = CurPage - 1
        Call ShowPage(CurPage)
        If CurPage = 1 Then
            CmdPrev.Enabled = False
        Else
            CmdPrev.Enabled = True
        End If
        If CurPage = PgCount Then
            CmdNext.Text = "Finished"
        Else
            CmdNext.Text = "Next >"
        End If
    End Sub
    ' Subroutine to display each page
    Private Function ShowPage(ByVal cPage As Integer) As Boolean
        Dim flist As Object = RegTools.AddSlash(RegTools.g.AppPath) & "info\welcome\" & cPage & ".rtf"
        TxtInfo.LoadFile(CType(flist, String))
    End Function

    Private Sub Welcome_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        If PgCount = 0 Then Me.Close()
    End Sub

    ' Subroutine to launch the website
    Protected Sub Link_Clicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkClickedEventArgs)
        ' The link text is handed to the shell, which opens it with the default handler for its
        ' scheme.
        System.Diagnostics.Process.Start(e.LinkText)
    End Sub

End Class
