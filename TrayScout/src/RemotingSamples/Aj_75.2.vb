Imports System
Namespace RemotingSamples
''' <summary>
''' Remote callers reach this one instance by reference, not by copy.
''' </summary>
Public Class Aj_75
  Inherits System.MarshalByRefObject
  Public Function Aj_76() As Boolean

  End Function
  Public Function Aj_77() As Boolean

  End Function
  Public Function Aj_78() As String
    Return aj_44.aj_227("aj_79")
  End Function

End Class
End Namespace
