Imports System.Runtime.CompilerServices

''' <summary>
''' The tables count grid rows with index.increase(): like DalnoMex's Utilities.increase, it
''' returns the current value and leaves the index one higher.
''' </summary>
Public Module modIntegerExtensions
    <Extension()>
    Public Function increase(ByRef value As Integer) As Integer
        increase = value
        value += 1
    End Function
End Module
