''' <summary>
''' Sorts ListView rows by one column, acting as the IComparer a ListView calls during a sort. The
''' caller sets column to the zero-based subitem index and order to 1 or -1 before the sort runs.
''' Each column's type is stored in cTypes as a ColTypeEnum value, one entry per column. Compare
''' reads the type for the column and compares the two cells as text, as whole numbers or as dates.
''' It then multiplies the sign by order.
''' </summary>
Public Class Aj_1909
    Implements System.Collections.IComparer

    Public column As Integer
    Public order As Integer
    Public dType As Integer
    Public cTypes As New Collection

    Public Enum ColTypeEnum As Integer
        coltypetext = 1
        coltypenum = 2
        coltypedate = 3
    End Enum

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
        Dim itemX, itemY As ListViewItem
        Dim numX, numY As Long
        Dim dateX, dateY As Date
        Try
            itemX = CType(x, ListViewItem)
            itemY = CType(y, ListViewItem)
            ' Collection is 1-based, so column 0 reads cTypes(1).
            Select Case cTypes(column + 1)
                Case ColTypeEnum.coltypetext
                    Compare = String.Compare(itemX.SubItems(column).Text.ToString, itemY.SubItems(column).Text.ToString) * order
                Case ColTypeEnum.coltypenum
                    ' Val reads only the leading number, so "12 ms" gives 12 and text with no
                    ' leading digits gives 0. Example: 5 against 3 with order -1 returns -1, so 5
                    ' sorts first.
                    numX = CLng(Val(itemX.SubItems(column).Text.ToString))
                    numY = CLng(Val(itemY.SubItems(column).Text.ToString))
                    If numX = numY Then
                        Compare = 0
                    ElseIf numX > numY Then
                        Compare = order
                    Else
                        Compare = order * -1
                    End If
                Case ColTypeEnum.coltypedate
                    If IsDate(itemX.SubItems(column).Text.ToString) Then
                        dateX = CDate(itemX.SubItems(column).Text.ToString)
                    Else
                        ' Cells that are not dates sort as 1 January 1900, which puts them before
                        ' every real date when ascending.
                        dateX = CDate("01/01/1900")
                    End If
                    If IsDate(itemY.SubItems(column).Text.ToString) Then
                        dateY = CDate(itemY.SubItems(column).Text.ToString)
                    Else
                        dateY = CDate("01/01/1900")
                    End If
                    If Date.Compare(dateX, dateY) = 0 Then
                        Compare = 0
                    ElseIf Date.Compare(dateX, dateY) > 0 Then
                        Compare = order
                    Else
                        Compare = order * -1
                    End If
            End Select
        Catch ex As Exception
            ' Any failure makes the two rows equal, for example a column missing from cTypes or a
            ' row with fewer subitems.
            Compare = 0
        End Try
    End Function
End Class
