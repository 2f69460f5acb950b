Imports Microsoft.Win32
Imports System.IO
Partial Public Class Aj_1

  Public Sub New()
    MyBase.New()

    'This call is required by the Windows Form Designer.
    InitializeComponent()

  End Sub

  Private Sub About_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
    Dim ctrl As System.Windows.Forms.Control
    ' Only direct child controls get these handlers. Together with the form's own, any key or
    ' click closes the form, except on the control named by resource aj_26.
    For Each ctrl In Me.Controls
      If ctrl.Name <> aj_44.aj_227("aj_26") Then
        AddHandler ctrl.KeyPress, AddressOf About_KeyPress
        AddHandler ctrl.MouseDown, AddressOf About_MouseDown
      End If
    Next ctrl

    TextBox1.Text = aj_44.aj_227("aj_42") & vbCrLf & vbCrLf
    TextBox1.Text &= aj_44.aj_227("aj_43")
    TextBox1.Text &= aj_44.aj_227("aj_45")
    TextBox1.Text &= aj_44.aj_227("aj_46")
    TextBox1.Text &= aj_44.aj_227("aj_47")

    txtVersion.Text = RegTools.g.Version
    txtLicense.Text = RegTools.g.C_Info.Name & vbCrLf

    ' Each line is added only when its trimmed value differs from resource aj_48.
    If Trim(RegTools.g.C_Info.CompanyName) <> aj_44.aj_227("aj_48") Then
      txtLicense.Text &= RegTools.g.C_Info.CompanyName & vbCrLf
    End If

    If Trim(RegTools.g.C_Info.CompanyAddr1) <> aj_44.aj_227("aj_48") Then
      txtLicense.Text &= RegTools.g.C_Info.CompanyAddr1 & vbCrLf
    End If

    If Trim(RegTools.g.C_Info.CompanyAddr2) <> aj_44.aj_227("aj_48") Then
      txtLicense.Text &= RegTools.g.C_Info.CompanyAddr2 & vbCrLf
    End If

    If Trim(RegTools.g.C_Info.CompanyCityst) <> aj_44.aj_227("aj_48") Then
      txtLicense.Text &= RegTools.g.C_Info.CompanyCityst & vbCrLf
    End If

    If Trim(RegTools.g.Serial) <> aj_44.aj_227("aj_48") Then
      txtLicense.Text &= RegTools.g.Serial & vbCrLf
    End If

    lblBuild.Text = Application.ProductVersion

    ' The link spans the whole label text, and its LinkData holds the address the click handler
    ' opens.
    WebLink.Links.Add(0, RegTools.g.WebSite.Length, RegTools.g.WebSite)
    AddHandler WebLink.LinkClicked, AddressOf weblink_LinkClicked
  End Sub

  Private Sub weblink_LinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs)
    ' Launch failures are swallowed, and the link is already marked visited by then.
    Try
      WebLink.Links(WebLink.Links.IndexOf(e.Link)).Visited = True
      Process.Start(e.Link.LinkData.ToString)
    Catch ex As Exception
    End Try
  End Sub

  Private Sub About_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
    Me.Close()
  End Sub

  Private Sub About_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDown
    Me.Close()
  End Sub

End Class

Module aj_44
  Private ht As New Hashtable()
  Private bLoaded As Boolean = False
  ' internal string function to decrypt string resources
  Public Function aj_227(ByVal token As String) As String
    ' The table is filled on the first call only, and a token with no entry returns Nothing.
    If Not bLoaded Then
      bLoaded = True
      Dim rr As New System.Resources.ResourceReader("aj_TrayScout.resources")

      Dim en As IDictionaryEnumerator = rr.GetEnumerator()
      While en.MoveNext
        Dim key As Object = en.Key
        Dim de As New DictionaryEntry(key, StripNullsAndEnds(aj_29(StripEnds(CStr(en.Value))).Trim))

        ht.Add(de.Key, de.Value)
      End While
    End If
    Return CType(ht(token), String)
  End Function

  ' Local functions used to support decryption of string resources
  Private Function StripEnds(ByVal sz As String) As String
    ' Needs at least two characters, or Substring throws.
    Return sz.Substring(1, sz.Length - 2)
  End Function

  Private Function StripNullsAndEnds(ByVal sz As String) As String
    While sz.EndsWith(Chr(0))
      sz = sz.Substring(0, sz.Length - 1)
    End While
    Return StripEnds(sz)
  End Function

  Friend Function aj_29(ByVal sz As String) As String
    Return aj_66(aj_11(sz))
  End Function
  Friend Function aj_11(ByVal sz As String) As Byte()
    Dim rgch As String = "hjukldmnarstpbvw"
    ' Each character pair becomes one byte, so table positions 3 and 10 give 3*16 Or 10 = 58. An
    ' odd length or a character outside rgch throws.
    Dim val() As Byte = New Byte(sz.Length \ 2 - 1) {}

    For l As Integer = 0 To sz.Length - 1 Step 2
      Dim ch1 As Short = CType(rgch.IndexOf(sz.Substring(l, 1)), Short)
      Dim ch2 As Short = CType(rgch.IndexOf(sz.Substring(l + 1, 1)), Short)
      val(l \ 2) = CType(ch1 * 16 Or ch2, Byte)
    Next
    Return val
  End Function


  Friend Function aj_66(ByVal b() As Byte) As String
    ' 16-byte key and IV (placeholders)
    Dim rgbKey() As Byte = New Byte(15) {}
    Dim rgbIV() As Byte = New Byte(15) {}

    Dim rjm As System.Security.Cryptography.RijndaelManaged = New System.Security.Cryptography.RijndaelManaged
    Dim ms As System.IO.MemoryStream = New System.IO.MemoryStream(b)
    Dim cs As System.Security.Cryptography.CryptoStream = New System.Security.Cryptography.CryptoStream(ms, rjm.CreateDecryptor(rgbKey, rgbIV), System.Security.Cryptography.CryptoStreamMode.Read)

    ' One byte longer than the input, and the unused tail stays zero, which StripNullsAndEnds
    ' removes.
    Dim bOut(b.Length) As Byte
    cs.Read(bOut, 0, bOut.Length)
    Dim g As String = New String(System.Text.Encoding.ASCII.GetChars(bOut))

    cs.Close()
    ms.Close()

    Return g
  End Function


End Module
