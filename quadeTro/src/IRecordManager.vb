''' <summary>
''' Contract for record stores keyed by integer ID: open, save, delete, name-to-ID lookup, update
''' from an object, and filling a ListView.
''' </summary>
Public Interface IRecordManager

    Function Open(ByVal ID As Integer) As Boolean

    Function FindID(ByVal rName As String) As Integer

    Function Save(ByVal ID As Integer) As Boolean

    Function Delete(ByVal ID As Integer) As Boolean

    Function Update(ByVal obj As Object) As Boolean

    Function FillList(ByVal lv As System.Windows.Forms.ListView) As Boolean

End Interface
