Imports System.IO
Imports System.Resources
Imports System.Security.Cryptography
Imports System.Text

Module aj_44
    ' decrypted string table, loaded on first use
    Private ht As New Hashtable
    ''' <summary>
    ''' The flag is set before reading, so if loading throws, later calls never retry and see only
    ''' the entries added so far.
    ''' </summary>
    Private bLoaded As Boolean = False

    Public Function aj_227(ByVal token As String) As String
        If Not bLoaded Then
            bLoaded = True
            Dim entries As IDictionaryEnumerator
            Dim reader As New ResourceReader("aj_TrayScout.resources")
            entries = reader.GetEnumerator()
            While entries.MoveNext()
                ' Each raw value loses its first and last characters, is turned into bytes,
                ' decrypted and whitespace-trimmed, then stripped of trailing nulls and of its
                ' outer characters again.
                ht.Add(entries.Key, TrimPadding(aj_29(TrimEnds(CStr(entries.Value))).Trim()))
            End While
        End If
        ' A token that is not in the table gets the Hashtable's Nothing.
        Return CStr(ht(token))
    End Function

    ' drop the first and last character
    Private Function TrimEnds(ByVal sz As String) As String
        ' Needs at least two characters; a one-character string makes Substring throw.
        Return sz.Substring(1, sz.Length - 2)
    End Function

    ' drop trailing nulls, then the first and last character
    Private Function TrimPadding(ByVal sz As String) As String
        ' For example "[ab]" followed by two nulls becomes "[ab]" and then "ab".
        Do While sz.EndsWith(vbNullChar)
            sz = sz.Substring(0, sz.Length - 1)
        Loop
        Return sz.Substring(1, sz.Length - 2)
    End Function

    Friend Function aj_29(ByVal sz As String) As String
        Dim b() As Byte = aj_11(sz)
        Return aj_66(b)
    End Function

    ' turn the encoded text back into bytes
    Friend Function aj_11(ByVal sz As String) As Byte()
        Dim b() As Byte
        Dim hi, lo As Short
        Dim digits As String = "hjukldmnarstpbvw"
        ReDim b(sz.Length \ 2 - 1)
        Dim i As Integer
        For i = 0 To sz.Length - 1 Step 2
            ' Each character stands for its position in the digit string, and two make one byte,
            ' high then low: positions 3 and 10 give 3*16+10 = 58; an odd length or a character
            ' not in the string makes this throw.
            hi = CShort(digits.IndexOf(sz.Substring(i, 1)))
            lo = CShort(digits.IndexOf(sz.Substring(i + 1, 1)))
            b(i \ 2) = CByte(hi * 16 Or lo)
        Next
        Return b
    End Function

    Friend Function aj_66(ByVal b() As Byte) As String
        Dim cs As CryptoStream
        Dim plain() As Byte
        Dim rgbKey() As Byte
        Dim rgbIV() As Byte
        Dim ms As MemoryStream
        Dim rm As RijndaelManaged
        Dim result As String

        rgbKey = Encoding.ASCII.GetBytes("KEY_PLACEHOLDER_")
        rgbIV = Encoding.ASCII.GetBytes("IV_PLACEHOLDER__")

        rm = New RijndaelManaged
        ms = New MemoryStream(b)
        cs = New CryptoStream(ms, rm.CreateDecryptor(rgbKey, rgbIV), CryptoStreamMode.Read)
        ' ReDim to b.Length gives b.Length+1 bytes, more than the decrypted text fills, so the
        ' zero tail is what TrimPadding later strips as nulls.
        ReDim plain(b.Length)
        cs.Read(plain, 0, plain.Length)
        ' ASCII turns any byte above 127 into a question mark.
        result = New String(Encoding.ASCII.GetChars(plain))
        cs.Close()
        ms.Close()
        Return result
    End Function
End Module
