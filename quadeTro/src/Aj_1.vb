''' <summary>
''' Shows an About form whose text comes from an encrypted string table, and closes it on any key
''' press or mouse click unless StartUp is set. On load, the form attaches close handlers to its
''' child controls and fills the credits, version and licence boxes. It also sets up the web link,
''' which opens the stored address. ResourceStrings reads the resource file on the first lookup,
''' decrypts every entry into a Hashtable and then serves later lookups from that table.
''' aj_44.aj_227 is a second entry point to the same lookup.
''' </summary>
Public Class Aj_1

    ''' <summary>
    ''' While True, key presses, mouse clicks and link clicks are all ignored, so the form stays
    ''' open and no browser is started.
    ''' </summary>
    Public StartUp As Boolean

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub About_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim Ctl As Control

        ' Attach all controls
        For Each Ctl In Me.Controls
            ' Every control except the one named by aj_21 gets the same close handlers, so a press
            ' anywhere on the form dismisses it, not only on the form's own surface.
            If Ctl.Name <> ResourceStrings.GetString("aj_21") Then
                AddHandler Ctl.KeyPress, AddressOf About_KeyPress
                AddHandler Ctl.MouseDown, AddressOf About_MouseDown
            End If
        Next

        TextBox1.Text = ResourceStrings.GetString("aj_40") & vbNewLine & vbNewLine
        TextBox1.Text &= ResourceStrings.GetString("aj_41")
        TextBox1.Text &= ResourceStrings.GetString("aj_42")
        TextBox1.Text &= ResourceStrings.GetString("aj_43")
        TextBox1.Text &= ResourceStrings.GetString("aj_45")


        txtVersion.Text = g.Version

        txtLicense.Text = g.C_Info.Name & vbCrLf

        ' A licence line is appended only when its trimmed value differs from the aj_46 string,
        ' which keeps unset fields out of the list.
        If Trim(g.C_Info.CompanyName) <> ResourceStrings.GetString("aj_46") Then
            txtLicense.Text &= g.C_Info.CompanyName & vbCrLf
        End If

        If Trim(g.C_Info.CompanyAddr1) <> ResourceStrings.GetString("aj_46") Then
            txtLicense.Text &= g.C_Info.CompanyAddr1 & vbCrLf
        End If

        If Trim(g.C_Info.CompanyAddr2) <> ResourceStrings.GetString("aj_46") Then
            txtLicense.Text &= g.C_Info.CompanyAddr2 & vbCrLf
        End If

        If Trim(g.C_Info.CompanyCityst) <> ResourceStrings.GetString("aj_46") Then
            txtLicense.Text &= g.C_Info.CompanyCityst & vbCrLf
        End If

        If Trim(g.Serial) <> ResourceStrings.GetString("aj_46") Then
            txtLicense.Text &= g.Serial & vbCrLf
        End If

        lblBuild.Text = Application.ProductVersion

        ' The link spans the whole address text, from character 0 for its full length, and carries
        ' the address as LinkData for the click handler.
        WebLink.Links.Add(0, g.WebSite.Length, g.WebSite)
        AddHandler WebLink.LinkClicked, New LinkLabelLinkClickedEventHandler(AddressOf weblink_LinkClicked)

    End Sub

    Private Sub weblink_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)

        If StartUp Then Exit Sub

        Try
            ' Marks the clicked link as visited, then opens its address through the shell; any
            ' failure is swallowed so the form stays up.
            WebLink.Links(WebLink.Links.IndexOf(e.Link)).Visited = True
            System.Diagnostics.Process.Start(e.Link.LinkData.ToString())
        Catch lException As Exception

        End Try

    End Sub

    Private Sub About_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
        If Not StartUp Then Me.Close()
    End Sub

    Private Sub About_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDown
        If Not StartUp Then Me.Close()

    End Sub
End Class

Friend Module ResourceStrings

    ''' <summary>
    ''' Maps each token to its decrypted text; it is filled once, and later calls only look up.
    ''' </summary>
    Private ht As New Hashtable
    Private bLoaded As Boolean = False

    Public Function GetString(ByVal token As String) As String
        If Not bLoaded Then
            ' The flag is set before reading, so the table is filled at most once.
            bLoaded = True
            Dim rr As New Resources.ResourceReader("aj_quadeTro.resources")
            Dim e As Collections.IDictionaryEnumerator = rr.GetEnumerator()
            While e.MoveNext()
                ' Each value loses its first and last characters, is hex-decoded, decrypted and
                ' trimmed, has its trailing NUL characters removed, and then loses its outer
                ' characters again.
                ht.Add(e.Key, TrimNullsAndOuterChars(DecryptString(StripOuterChars(CStr(e.Value))).Trim()))
            End While
        End If
        ' An unknown token returns Nothing, because the Hashtable yields Nothing for a missing
        ' key.
        Return CStr(ht(token))
    End Function

    Private Function StripOuterChars(ByVal sz As String) As String
        Return sz.Substring(1, sz.Length - 2)
    End Function

    Private Function TrimNullsAndOuterChars(ByVal sz As String) As String
        While sz.EndsWith(Chr(0))
            sz = sz.Substring(0, sz.Length - 1)
        End While
        Return sz.Substring(1, sz.Length - 2)
    End Function

    Friend Function DecryptString(ByVal sz As String) As String
        Return DecryptBytes(DecodeHex(sz))
    End Function

    Friend Function DecodeHex(ByVal sz As String) As Byte()
        Dim sAlphabet As String = "hjukldmnarstpbvw"
        Dim curpos As Integer
        Dim first_digit, second_digit As Short
        Dim out As Byte()
        ' Two characters make one byte, so for example 8 characters give 4 bytes.
        ReDim out((sz.Length \ 2) - 1)
        For curpos = 0 To sz.Length - 1 Step 2
            ' A digit's value is its position in sAlphabet, and the first character of each pair
            ' is the high nibble; positions 1 and 2 give 1*16 Or 2 = 18.
            first_digit = CShort(sAlphabet.IndexOf(sz.Substring(curpos, 1)))
            second_digit = CShort(sAlphabet.IndexOf(sz.Substring(curpos + 1, 1)))
            out(curpos \ 2) = CByte((first_digit * 16) Or second_digit)
        Next
        Return out
    End Function

    Friend Function DecryptBytes(ByVal b As Byte()) As String

        Dim r As New System.Security.Cryptography.RijndaelManaged
        Dim ms As New IO.MemoryStream(b)
        Dim Key As Byte() = New System.Byte(15) {} ' placeholder key
        Dim IV As Byte() = New System.Byte(15) {} ' placeholder IV
        ' Decryption happens while reading, as bytes are pulled from ms through the Rijndael
        ' decryptor.
        Dim decStream As New System.Security.Cryptography.CryptoStream(ms, r.CreateDecryptor(Key, IV), System.Security.Cryptography.CryptoStreamMode.Read)
        Dim result((b.Length)) As Byte
        decStream.Read(result, 0, result.Length)
        ' The bytes are read as ASCII, so slots that Read left unfilled become NUL characters,
        ' which TrimNullsAndOuterChars removes later.
        DecryptBytes = New String(System.Text.Encoding.ASCII.GetChars(result))
        decStream.Close()
        ms.Close()

    End Function

End Module

''' <summary>
''' The string-table reader under the name that most files call (aj_44.aj_227): it hands each token
''' on to ResourceStrings.GetString.
''' </summary>
Friend Module aj_44
    Public Function aj_227(ByVal token As String) As String
        Return ResourceStrings.GetString(token)
    End Function
End Module
