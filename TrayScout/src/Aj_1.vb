Option Strict Off
Option Explicit On 
Public Class Aj_1

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Every control except the one whose Name equals aj_227("aj_26") gets the close handlers, and
    ''' the designer gives WebLink that name, so clicking the link opens it instead of closing the
    ''' dialog.
    ''' </summary>
    Private Sub About_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load


        ' set the form so that any key press or click on the form will close it
        Dim ctlControl As Control
        For Each ctlControl In Me.Controls
            If ctlControl.Name <> aj_44.aj_227("aj_26") Then
                ' add the key press handler to every control on the dialog
                ' so that any key will kill it
                AddHandler ctlControl.KeyPress, AddressOf About_KeyPress

                ' add the mouse down handler to every control on the dialog.
                AddHandler ctlControl.MouseDown, AddressOf About_MouseDown
            End If
        Next

        ' Each line reassigns the whole text: the first string is followed by two line breaks, and
        ' the next four are joined straight on with no separator between them.
        TextBox1.Text = aj_44.aj_227("aj_42") & vbCrLf & vbCrLf
        TextBox1.Text = TextBox1.Text & aj_44.aj_227("aj_43")
        TextBox1.Text = TextBox1.Text & aj_44.aj_227("aj_45")
        TextBox1.Text = TextBox1.Text & aj_44.aj_227("aj_46")
        TextBox1.Text = TextBox1.Text & aj_44.aj_227("aj_47")

        txtVersion.Text = RegTools.g.Version

        ' The name always comes first; each later field is added with its own line break only when
        ' its trimmed value differs from the aj_48 string, so a skipped field leaves no blank
        ' line.
        txtLicense.Text = RegTools.g.C_Info.Name & vbCrLf
        If Trim(RegTools.g.C_Info.CompanyName) <> aj_44.aj_227("aj_48") Then txtLicense.Text = txtLicense.Text & RegTools.g.C_Info.CompanyName & vbCrLf
        If Trim(RegTools.g.C_Info.CompanyAddr1) <> aj_44.aj_227("aj_48") Then txtLicense.Text = txtLicense.Text & RegTools.g.C_Info.CompanyAddr1 & vbCrLf
        If Trim(RegTools.g.C_Info.CompanyAddr2) <> aj_44.aj_227("aj_48") Then txtLicense.Text = txtLicense.Text & RegTools.g.C_Info.CompanyAddr2 & vbCrLf
        If Trim(RegTools.g.C_Info.CompanyCityst) <> aj_44.aj_227("aj_48") Then txtLicense.Text = txtLicense.Text & RegTools.g.C_Info.CompanyCityst & vbCrLf
        If Trim(RegTools.g.Serial) <> aj_44.aj_227("aj_48") Then txtLicense.Text = txtLicense.Text & RegTools.g.Serial & vbCrLf


        ' make up the version string
        lblBuild.Text = Application.ProductVersion


        ' setup the web link
        WebLink.Links.Add(0, RegTools.g.WebSite.Length, RegTools.g.WebSite)
        ' The link added above starts at character 0, runs for WebSite.Length characters and
        ' carries the site as LinkData, which this handler later passes to Process.Start.
        AddHandler WebLink.LinkClicked, AddressOf Me.weblink_LinkClicked
    End Sub


    Private Sub weblink_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)
        ' fire up webbrowser with clicked link
        Try
            ' Any exception from opening the link is caught and dropped, so a failure leaves the
            ' dialog open with no message.
            WebLink.Links(WebLink.Links.IndexOf(e.Link)).Visited = True
            System.Diagnostics.Process.Start(e.Link.LinkData.ToString())

        Catch exn As Exception
        End Try
    End Sub

    ''' <summary>
    ''' KeyPreview is set in the designer, so the form sees key presses before its controls;
    ''' KeyPress fires only for character keys, so keys such as arrows do not close it.
    ''' </summary>
    Private Sub About_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
        ' bye bye
        Me.Close()
    End Sub

    Private Sub About_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDown
        ' bye bye
        Me.Close()
    End Sub
End Class
