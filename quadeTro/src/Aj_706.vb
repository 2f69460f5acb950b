Option Strict Off
Option Explicit On
Public Class Aj_706
    ' name and text for tool tips
    Private szTipName() As String
    Private szTip() As String

    '-----------------------------------------------------------------------
    ' Class_Initialize - load the tips
    Public Sub New()
        ' load all known tips
        LoadTips()
    End Sub

    '-----------------------------------------------------------------------
    ' ShowHint - Locate tip and return it to the form
    '		returns "" if the tip was not found
    Public Function Aj_708(ByVal o As Object) As String

        Dim pos As Integer

        Try
            If o.tooltiptext.ToString.Trim <> Aj_44.aj_227("aj_46") Then
                Return o.tooltiptext.ToString.Trim
            End If
        Catch ex As Exception
        End Try

        ' no tips were loaded
        If szTipName Is Nothing Then Return Aj_44.aj_227("aj_46")

        ' locate tip in the array (using indexing)
        pos = Array.BinarySearch(szTipName, o.Name.ToString.ToUpper)

        ' found it in the list
        If (pos >= 0) Then Return szTip(pos)

        ' not found, return blank
        Return Aj_44.aj_227("aj_46")

    End Function

    '-----------------------------------------------------------------------
    ' LoadTips - Load all known tips
    Private Sub LoadTips()

        ' create socpe connection
        Dim conn As New OleDb.OleDbConnection
        Dim rs As OleDb.OleDbDataReader
        Dim cmd As New OleDb.OleDbCommand

        Dim i As Long
        Dim cnt As Long

        Try

            ' initialize the conn connect to the database
            RegTools.OpenDB(conn)
            cmd.Connection = conn

            ' determine how many tips we'll have
            cmd.CommandText = Aj_44.aj_227("aj_710")
            cnt = cmd.ExecuteScalar

            ' establish arrays
            ReDim szTipName(cnt)
            ReDim szTip(cnt)

            ' retrieve tips from the database
            cmd.CommandText = Aj_44.aj_227("aj_711")
            rs = cmd.ExecuteReader
            i = -1
            Do While rs.Read
                i = i + 1
                szTipName(i) = rs.Item(Aj_44.aj_227("aj_386")).ToString.ToUpper
                szTip(i) = rs.Item(Aj_44.aj_227("aj_712")).ToString
            Loop
            ReDim Preserve szTipName(i)
            ReDim Preserve szTip(i)

        Catch ex As Exception
            ' if an error occured, simply don't set the tips, no cosmetic for this
            ' problem or it will simply annoy the user
            Aj_1921.Aj_1953(Aj_44.aj_227("aj_713") & vbCrLf & ex.Message, RegTools.PutMsgTypes.gblInfo, 0)
        Finally
            If rs IsNot Nothing Then rs.Close()
            RegTools.CloseDB(conn)
        End Try

    End Sub
End Class
