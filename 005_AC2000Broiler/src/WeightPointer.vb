' Holds two integer counters, indexed 0 and 1 (one per scale). CopyData fills them from the base
' class conversion buffer, but only when the table version is 1, and they are read or written
' through the default indexed property. Last_100_Weights uses the larger counter to decide whether
' any weights exist and how many rows to show.
Imports System.Windows.Forms
Imports DalnoMex
Imports SolnoLio
Public Class WeightPointer
    Inherits cAC2000Table
    Private weight_pointer_array() As Integer
    Public Sub New()
        ReDim weight_pointer_array(1)
        m_intTableCommandID = Tablesi.WeightPointer
    End Sub
    Default Public Property Item(ByVal i As Integer) As Integer
        Get
            Try
                ' An index outside 0..1 throws; the message box appears and the getter returns 0.
                Return weight_pointer_array(i)
            Catch ex As Exception
                MessageBox.Show(ex.Message, "WeightPointer::Property Item")
            End Try

        End Get
        Set(ByVal value As Integer)
            Try
                weight_pointer_array(i) = value
            Catch ex As Exception
                MessageBox.Show(ex.Message, "WeightPointer::Property Item")
            End Try

        End Set
    End Property
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        ' data converter table nuber version 1

        If Me.Table_Version = 1 Then
            CopyDataVer1(data_direction)
        End If

    End Sub
    Private Sub CopyDataVer1(ByVal data_direction As DataDirection)
        Dim i As Integer
        Dim index As Integer = 1
        Try
            ' Converts entry 0, then entry 1, starting at buffer position 1.
            For i = 0 To weight_pointer_array.Length - 1
                ElementConverter(conv_buf, weight_pointer_array(i), data_direction, index, IsBigEndian)
            Next
        Catch ex As Exception
            MessageBox.Show(ex.Message, "WeightPointer::CopyDataVer1")
        End Try
    End Sub
End Class
