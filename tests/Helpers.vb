Imports System.Collections.Generic
Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports Mono.Data.Sqlite
Imports quadeTro

''' <summary>
''' What the test classes share: fresh SQLite databases from db/schema.sql, quadeTro's settings
''' (RegTools.g) pointed at one, reflection on the programs' members, and the answering of the
''' message boxes and dialogs the code opens.
''' </summary>
Friend Module Helpers

    Friend ReadOnly Q As Assembly = GetType(ScoutSettings).Assembly
    Friend Const AnyMember As BindingFlags = BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic

    ' A fresh database at db made from db/schema.sql, found in the nearest folder above the tests that holds it.
    Friend Sub CreateDb(ByVal db As String)
        Dim dir As String = AppDomain.CurrentDomain.BaseDirectory
        Do Until File.Exists(Path.Combine(dir, "db", "schema.sql"))
            dir = Path.GetDirectoryName(dir.TrimEnd("/"c, "\"c))
        Loop
        SqliteConnection.CreateFile(db)
        Exec(db, File.ReadAllText(Path.Combine(dir, "db", "schema.sql")))
    End Sub

    ' quadeTro's settings (RegTools.g) with the database location set as the start would have read
    ' it (g.Refresh reads it from the registry, but stops before it at a folder name read from the
    ' empty string table).
    Friend Function UseDb(ByVal db As String) As ScoutSettings
        Dim s As New ScoutSettings
        SetMember(s, "mdbLocation", db)
        SetMember(Q.GetType("quadeTro.RegTools"), "g", s)
        Return s
    End Function

    ' A fresh database with one Config row, and quadeTro's settings (RegTools.g) loaded from it by
    ' the settings class itself once its location is set.
    Friend Function NewDb(Optional ByVal mailPort As Integer = 25, Optional ByVal owner As Boolean = False) As String
        Dim db As String = Path.Combine(Path.GetTempPath(), "quadetro-" & Guid.NewGuid().ToString("N") & ".mdb")
        CreateDb(db)
        Exec(db, "INSERT INTO Config (scoutLogLength, scoutMaxLogLength, emServer, emPort, emTimeOut) VALUES (200, 500, '127.0.0.1', " & mailPort & ", 5)")
        ' The owner's details only: no serial and no version key.
        If owner Then Exec(db, "INSERT INTO registration (RefuseUpdate, scoutRegContact, scoutRegEMail, scoutRegCompanyName, scoutRegAddr1, scoutRegCity, scoutRegSt, scoutRegZip, scoutRegCPUID, RegUpdate) " & _
            "VALUES (0, 'Ann Smith', 'ann@example.test', 'Smith Ltd', '1 Main St', 'Lansing', 'MI', '48901', 'CPU-1', 0)")
        UseDb(db).LoadStaticData()
        Return db
    End Function

    ' Runs the SQL on the database db, with the values for its ? parameters, and gives the first value it reads.
    Friend Function Exec(ByVal db As String, ByVal sql As String, ByVal ParamArray values() As Object) As Object
        Using cn As New SqliteConnection("Data Source=" & db), cmd As New SqliteCommand(sql, cn)
            cn.Open()
            For Each v As Object In values
                cmd.Parameters.Add(New SqliteParameter With {.Value = v})
            Next
            Return cmd.ExecuteScalar()
        End Using
    End Function

    ' A field or property of o, or of the type t (o Nothing) or o (a Type) for a shared one.
    Friend Function Member(ByVal o As Object, ByVal name As String, Optional ByVal t As Type = Nothing) As Object
        If TypeOf o Is Type Then t = CType(o, Type) : o = Nothing
        t = If(t, o.GetType())
        Dim f As FieldInfo = t.GetField(name, AnyMember)
        If f IsNot Nothing Then Return f.GetValue(o)
        Return t.GetProperty(name, AnyMember).GetValue(o, Nothing)
    End Function

    Friend Sub SetMember(ByVal o As Object, ByVal name As String, ByVal value As Object, Optional ByVal t As Type = Nothing)
        If TypeOf o Is Type Then t = CType(o, Type) : o = Nothing
        t = If(t, o.GetType())
        t.GetField(name, AnyMember).SetValue(o, value)
    End Sub

    ' Calls a method of o, private ones too.
    Friend Function Run(ByVal o As Object, ByVal name As String, ByVal ParamArray args() As Object) As Object
        Return o.GetType().GetMethod(name, AnyMember).Invoke(o, args)
    End Function

    ''' <summary>
    ''' Answers the message boxes and modal dialogs the code opens, one answer each (the text of a
    ''' button to press; none closes the window), and keeps the texts they showed (a dialog's name,
    ''' or its title where it has none).
    ''' </summary>
    Friend Class Answers
        Implements IDisposable
        Public ReadOnly Shown As New List(Of String)
        Private ReadOnly Queue As Queue(Of String)
        Private WithEvents Tm As New System.Windows.Forms.Timer With {.Interval = 50}

        Public Sub New(ByVal ParamArray answers() As String)
            Queue = New Queue(Of String)(answers)
            Tm.Start()
        End Sub

        Private Sub Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Tm.Tick
            For Each f As Form In Application.OpenForms
                If f.Modal AndAlso f.Visible Then
                    Dim text As FieldInfo = f.GetType().GetField("msgbox_text", AnyMember)
                    Shown.Add(If(text IsNot Nothing, CStr(text.GetValue(f)), If(f.Name <> "", f.Name, f.Text)))
                    Dim answer As String = If(Queue.Count > 0, Queue.Dequeue(), "")
                    For Each c As Control In AllControls(f)
                        If TypeOf c Is Button AndAlso c.Text.Replace("&", "") = answer Then CType(c, Button).PerformClick() : Exit Sub
                    Next
                    f.Close()
                    Exit Sub
                End If
            Next
        End Sub

        Private Shared Function AllControls(ByVal c As Control) As List(Of Control)
            Dim l As New List(Of Control)
            For Each k As Control In c.Controls
                l.Add(k) : l.AddRange(AllControls(k))
            Next
            Return l
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            Tm.Stop()
        End Sub
    End Class

End Module
