' Holds four integer weight pointers that are exchanged with the communication buffer and read or
' written by index; the grid methods neither show nor edit them. CopyData copies them only for
' table version 1, and indexing or copy errors are shown in a message box instead of being thrown.
Imports DalnoMex
Imports SolnoLio

Public Class WeightPointer
    Inherits cTable
    Private weight_pointer(3) As Integer

    ''' <summary>
    ''' An index outside 0 to 3 shows a message box; the getter then returns 0, and the setter
    ''' stores nothing.
    ''' </summary>
    Default Property Item(ByVal i As Integer) As Integer
        Get
            Try
                Return weight_pointer(i)
            Catch ex As Exception
                MessageBox.Show(ex.Message, "WeightPointer::Property Item")
            End Try

        End Get
        Set(value As Integer)
            Try
                weight_pointer(i) = value
            Catch ex As Exception
                MessageBox.Show(ex.Message, "WeightPointer::Property Item")
            End Try

        End Set
    End Property

    Public Sub New()

        m_intTableCommandID = 99
        _ShowColumnsHeader = True
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)

        If Table_Version = 1 Then
            CopyDataVer1(data_direction)
        End If


    End Sub

    Private Sub CopyDataVer1(ByVal data_direction As DalnoMex.DataDirection)
        Dim nof_bytes As Integer
        Dim byte_index As Integer
        Try
            Dim counter As Integer = 0
            ' Len of an Integer is its size in bytes, 4, so the loop walks the buffer in 4-byte
            ' steps from position 1. A 17-byte buffer gives positions 1, 5, 9 and 13, one per
            ' pointer. A longer buffer pushes counter past 3 and raises an exception, which is
            ' caught below.
            Dim temp_Len = Len(weight_pointer(0))
            nof_bytes = conv_buf.Length - 1
            For byte_index = 1 To nof_bytes Step temp_Len
                Utilities.ElementConverter(conv_buf, weight_pointer(counter), data_direction, byte_index)
                counter += 1

            Next

        Catch ex As Exception
            MessageBox.Show(ex.Message, "WeightPointer::CopyDataVer1")
        End Try
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()

    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)

    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

    End Sub

    Overrides Sub ValueValidation(ByVal row_num As Integer, col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)

    End Sub
End Class
