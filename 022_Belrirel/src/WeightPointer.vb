' Holds four integer weight pointers filled from the conversion buffer, and exposes them through a
' default indexed property. The class has no grid display, so its grid overrides are empty, and
' PrepareGridForDisplay returns True. Only table version 1 is copied.
Imports DalnoMex
Imports SolnoLio
Imports System.Windows.Forms

Public Class WeightPointer
    Inherits cTable

    ''' <summary>
    ''' Holds four values, indexed 0 to 3.
    ''' </summary>
    Private weight_pointer(3) As Integer

    Public Sub New()

        ' Command ID 100 identifies this table to the cTable base.
        m_intTableCommandID = 100
        _ShowColumnsHeader = True

    End Sub

    ''' <summary>
    ''' An index outside 0 to 3 shows a message box instead of throwing. In that case Get returns 0,
    ''' and Set stores nothing.
    ''' </summary>
    Default Public Property Item(ByVal i As Integer) As Integer
        Get
            Try
                Return weight_pointer(i)
            Catch ex As Exception
                MessageBox.Show(ex.Message, "WeightPointer::Property Item")
            End Try
        End Get
        Set(ByVal value As Integer)
            Try
                weight_pointer(i) = value
            Catch ex As Exception
                MessageBox.Show(ex.Message, "WeightPointer::Property Item")
            End Try
        End Set
    End Property

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)

        If Table_Version = 1 Then
            CopyDataVer1(data_direction)
        End If

    End Sub
    Private Sub CopyDataVer1(ByVal data_direction As DataDirection)
        Dim i, num_of_obj_elements, j As Integer

        num_of_obj_elements = 1

        Try
            j = 0
            ' Len of an Integer is 4, so one value is taken per four bytes. A 17-byte buffer gives
            ' i = 1, 5, 9, 13, which fills all four pointers.
            For i = 1 To conv_buf.Length - 1 Step Len(weight_pointer(0))
                Utilities.ElementConverter(conv_buf, weight_pointer(j), data_direction, num_of_obj_elements, IsBigEndian)
                j += 1
            Next
        Catch ex As Exception
            MessageBox.Show(ex.Message, "WeightPointer::CopyDataVer1")
        End Try

    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

        Return True

    End Function

    Public Overrides Sub SetRowsAndColsNum()

    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)

    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable,
                                  ByRef dg_display As datagridDisplay,
                         Optional ByRef AbortTransmit As Boolean = False)

    End Sub

    Public Overrides Sub ValueValidation(row_num As Integer, col_num As Integer, ByRef dg_table As datagridTable)

    End Sub

End Class
