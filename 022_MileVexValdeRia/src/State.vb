Imports System.Threading

''' <summary>
''' Bundles a symbol with a ManualResetEvent supplied by the caller, so both can travel as one
''' object.
''' </summary>
Public Class State
    Public Symbol As String
    Public manualEvent As ManualResetEvent
    Public Sub New(ByVal Symbol As String, ByVal manualEvent As ManualResetEvent)
        Me.Symbol = Symbol
        Me.manualEvent = manualEvent
    End Sub

End Class
