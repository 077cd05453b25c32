' Sorts objects in descending order. Compare swaps the arguments of a wrapped IComparer when one
' was given; otherwise it negates the natural IComparable ordering of whichever argument supports
' it.
Option Explicit On
Option Strict On
Imports System.Collections.Generic

Imports System.Runtime.CompilerServices
Public Class ReverseComparer
    Implements IComparer
    Private comparer As IComparer

    Public Sub New()
    End Sub

    Public Sub New(comparer As IComparer)
        Me.comparer = comparer
    End Sub

    Public Function Compare(x As Object, y As Object) As Integer Implements IComparer.Compare
        If comparer IsNot Nothing Then
            Return comparer.Compare(y, x)
        End If

        If Not (x Is Nothing) AndAlso TypeOf x Is IComparable Then
            Return -(DirectCast(x, IComparable)).CompareTo(y)
        End If

        If Not (y Is Nothing) AndAlso TypeOf y Is IComparable Then
            Return (DirectCast(y, IComparable)).CompareTo(x)
        End If

        ' This is reached when both arguments are Nothing, or when neither of them implements
        ' IComparable.
        Throw New ArgumentException("Neither argument supports the IComparable interface")
    End Function
End Class
