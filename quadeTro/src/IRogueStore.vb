Imports System.Windows.Forms

''' <summary>
''' Contract for a store of named entries that are deleted and updated by Integer ID. AddRogue takes
''' only a name and returns an Integer, and WriteToListView fills a supplied ListView.
''' </summary>
Public Interface IRogueStore

    Function InitDatabase(ByVal ID As Integer) As Boolean   ' Initialise database
    Function AddRogue(ByVal rName As String) As Integer   ' Add to DB
    Function DeleteRogue(ByVal ID As Integer) As Boolean   ' Delete rogue
    Function UpdateRecord(ByVal ID As Integer) As Boolean   ' Update record
    Function GetData(ByVal obj As Object) As Boolean    ' GetData("name from status")
    Function WriteToListView(ByVal lv As ListView) As Boolean  ' Write list to listview

End Interface
