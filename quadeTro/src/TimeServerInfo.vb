''' <summary>
''' The time servers that the settings dialog offers. Options names this class and calls FillList,
''' FindIndex and Fetch; it was missing from the files. The program keeps no list of time servers,
''' only the two it syncs with (Config's primary and secondary server, read into g), so those are
''' the servers here: 1 is the primary, 2 the secondary.
''' </summary>
Public Class TimeServerInfo

    ''' <summary>
    ''' Fetch sets these: Status is True when the server was found.
    ''' </summary>
    Public Status As Boolean
    Public ID As Integer
    Public Name As String

    Private Function Servers() As String()
        Return New String() {"", g.TimeServer1, g.TimeServer2}
    End Function

    ''' <summary>
    ''' Adds each configured time server's name to obj (a combo box's Items, or anything with an Add).
    ''' </summary>
    Public Function FillList(ByVal obj As Object) As Boolean
        Dim s As String() = Servers()
        For i As Integer = 1 To 2
            If Trim(s(i)) <> "" And Not obj.Contains(s(i)) Then obj.Add(s(i))
        Next
        Return True
    End Function

    ''' <summary>
    ''' Returns 1 or 2 for the primary or secondary server of this name, or 0 when there is none.
    ''' </summary>
    Public Function FindIndex(ByVal szName As String) As Integer
        Dim s As String() = Servers()
        For i As Integer = 1 To 2
            If Trim(szName) <> "" And String.Compare(Trim(s(i)), Trim(szName), True) = 0 Then Return i
        Next
        Return 0
    End Function

    ''' <summary>
    ''' Loads the time server with this index into the fields and returns whether it was found.
    ''' </summary>
    Public Function Fetch(ByVal idx As Integer) As Boolean
        Status = (idx = 1 Or idx = 2)
        ID = 0 : Name = ""
        If Status Then ID = idx : Name = Servers()(idx)
        Return Status
    End Function

End Class

''' <summary>
''' The details window that Options' Details buttons open for a time server (missing from the
''' files): which server it is, and the sync frequency and proxy the settings use with it.
''' </summary>
Public Class TimeServerDetails
    Inherits System.Windows.Forms.Form

    Public Sub New(ByVal ts As TimeServerInfo)
        MyBase.New()
        Text = ts.Name
        FormBorderStyle = FormBorderStyle.FixedDialog
        Dim lbl As New Label
        lbl.Dock = DockStyle.Fill
        lbl.Text = IIf(ts.ID = 1, "Primary", "Secondary") & " time server: " & ts.Name & vbCrLf & _
            "Synchronised every " & g.TimeSyncFreq & " hours" & IIf(g.TSProxy > 0, " through a proxy", "") & "."
        Controls.Add(lbl)
    End Sub

End Class
