''' <summary>
''' Sorts ListView rows by one column, comparing its cells as text, numbers or dates according to
''' that column's entry in cTypes. Each branch reads the subitem at column from both rows and
''' multiplies the result by order, so an order of -1 reverses the sort. Any exception, such as a
''' missing cTypes entry or a row with too few subitems, makes the two rows compare equal.
''' </summary>
Public Class Aj_1893
    Implements System.Collections.IComparer
    Public Enum ColTypeEnum
        coltypetext = 1
        coltypenum = 2
        coltypedate = 3
    End Enum
    Public column As Integer
    Public order As Integer
    Public dType As Integer
    ''' <summary>
    ''' Holds one ColTypeEnum value per column; Collection is 1-based, so column 0 reads item 1.
    ''' </summary>
    Public cTypes As New Collection
    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        Dim item1, item2 As ListViewItem
        Dim ItemText1, ItemText2 As Long
        Dim ItemDt1, ItemDt2 As Date
        Try

            item1 = x
            item2 = y


            'These are all that are implemented to choose
            Select Case cTypes.Item(column + 1)
                Case Aj_1893.ColTypeEnum.coltypetext
                    Compare = String.Compare(item1.SubItems(column).Text.ToString, item2.SubItems(column).Text.ToString) * order
                Case Aj_1893.ColTypeEnum.coltypenum
                    ' Val gives a Double that is stored in a Long, so fractions are rounded away:
                    ' "2.4" and "2" compare equal.
                    ItemText1 = Val(item1.SubItems(column).Text.ToString)
                    ItemText2 = Val(item2.SubItems(column).Text.ToString)
                    Select Case ItemText1
                        Case ItemText2
                            Compare = 0
                        Case Is > ItemText2
                            Compare = order
                        Case Else
                            Compare = order * -1
                    End Select
                Case Aj_1893.ColTypeEnum.coltypedate
                    ' Text that is not a date is replaced by one fixed date from aj_44.aj_227, so
                    ' such rows sort together.
                    If IsDate(item1.SubItems(column).Text.ToString) Then
                        ItemDt1 = CDate(item1.SubItems(column).Text.ToString)
                    Else
                        ItemDt1 = CDate(aj_44.aj_227("aj_1838"))
                    End If
                    If IsDate(item2.SubItems(column).Text.ToString) Then
                        ItemDt2 = CDate(item2.SubItems(column).Text.ToString)
                    Else
                        ItemDt2 = CDate(aj_44.aj_227("aj_1838"))
                    End If
                    Select Case ItemDt1
                        Case ItemDt2
                            Compare = 0
                        Case Is > ItemDt2
                            Compare = order
                        Case Else
                            Compare = order * -1
                    End Select

            End Select

        Catch ex As Exception
            Compare = 0
        End Try

    End Function


End Class
