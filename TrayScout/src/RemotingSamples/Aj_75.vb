#Const cDebug = 0
Option Strict Off
Option Explicit On 

imports System
imports System.IO.Ports
imports Microsoft.Win32
imports Microsoft.VisualBasic

Namespace RemotingSamples
    ''' <summary>
    ''' As a MarshalByRefObject it is reached by remoting callers through a proxy.
    ''' </summary>
    Partial Public Class Aj_75 : Inherits MarshalByRefObject

        Public Function Aj_76() As Boolean
        End Function

        Public Function Aj_77() As Boolean
        End Function

        ''' <summary>
        ''' Returns the string stored under token aj_79.
        ''' </summary>
        Public Function Aj_78() As String
            Return (aj_44.aj_227("aj_79"))
        End Function
    End Class
End Namespace
