''' <summary>
''' Pages through Pg1.rtf, Pg2.rtf and so on in the help\Welcome folder. Load counts the files in
''' that folder to set PgCount, then calls CmdNext_Click to step CurPage from 0 to 1. Next and Prev
''' move CurPage by one, reload the page, disable Prev on page 1 and relabel Next as Done on the
''' last page. Next past the last page closes the form, and Activated closes it when no pages were
''' found.
''' </summary>
Public Class Welcome

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Zero before the first page is shown, then 1-based.
    ''' </summary>
    Dim CurPage As Integer
    ''' <summary>
    ''' Number of files found in the Welcome folder, counted once in Load.
    ''' </summary>
    Dim PgCount As Integer
    Private Sub CmdNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdNext.Click
        CurPage = CurPage + 1
        ' Pressing Done on the last page pushes CurPage past PgCount, which closes the form
        ' instead of loading a page.
        If CurPage > PgCount Then
            Me.Close()
            Exit Sub
        End If
        ShowPage(CurPage)
        If CurPage = 1 Then
            CmdPrev.Enabled = False
        Else
            CmdPrev.Enabled = True
        End If
        If CurPage = PgCount Then
            CmdNext.Text = "&Done"
        Else
            CmdNext.Text = "&Next"
        End If
    End Sub

    Private Sub CmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCancel.Click
        Me.Close()
    End Sub

    Private Sub Welcome_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
    End Sub

    Private Sub Welcome_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Utils.Prologue(Me)

        Dim Fname As String
        Dim Path As String

        Path = Globals.AddBackslash(Globals.g.AppPath) & "help\Welcome\"

        'just to set Pgcount
        CurPage = 0 'init to zero, didn't reset
        AddHandler Me.TxtInfo.LinkClicked, AddressOf Link_Clicked

        ' Dir with a path starts the listing and Dir() with no argument returns the next match
        ' until it yields an empty string; every normal file counts as a page, while ShowPage
        ' expects names Pg1.rtf to PgN.rtf.
        Fname = Dir(Path, FileAttribute.Normal)
        Do While Fname <> ""
            PgCount = PgCount + 1
            Fname = Dir()
        Loop

        ' With no pages the form is never made visible; Activated then closes it.
        If PgCount = 0 Then
            Exit Sub
        End If

        Me.Visible = True
        ' Reuses the Next handler to move from page 0 to page 1 and set the button states.
        CmdNext_Click(sender, e)
    End Sub

    Private Sub CmdPrev_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdPrev.Click
        CurPage = CurPage - 1
        ShowPage(CurPage)
        If CurPage = 1 Then
            CmdPrev.Enabled = False
        Else
            CmdPrev.Enabled = True
        End If
        If CurPage = PgCount Then
            CmdNext.Text = "&Done"
        Else
            CmdNext.Text = "&Next"
        End If
    End Sub

    Private Function ShowPage(ByVal cPage As Integer) As Boolean
        Dim FName As Object

        FName = Globals.AddBackslash(Globals.g.AppPath) & "help\Welcome\Pg" & CStr(cPage) & ".rtf"
        ' cPage comes straight from CurPage, e.g. 2 loads help\Welcome\Pg2.rtf.
        TxtInfo.LoadFile(CStr(FName))
    End Function

    Private Sub Welcome_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        If PgCount = 0 Then
            Me.Close()
        End If
    End Sub

    Protected Sub Link_Clicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkClickedEventArgs)
        ' Opens the clicked link text with the system's default handler for it.
        System.Diagnostics.Process.Start(e.LinkText)
    End Sub

End Class
