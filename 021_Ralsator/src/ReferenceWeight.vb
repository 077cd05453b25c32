' Holds two single-precision reference weights as a related table. They are exposed through a
' 1-based default property and packed only for table versions 1 and 10. Its grid members are
' empty, so another table edits, copies and transmits these weights.
#Region "Option Statements"

Option Explicit On
Option Strict Off

#End Region

#Region "Imports Statements"

Imports SolnoLio
Imports DalnoMex

#End Region

Public Class ReferenceWeight
    Inherits cTable

#Region "Variables Decleration"

    ''' <summary>
    ''' The bound of 1 gives two elements, 0 and 1.
    ''' </summary>
    Public reference_weight(1) As Single

#End Region

#Region "Constructors"

    Public Sub New()
        MyBase.New()
        m_intTableCommandID = 79
        _ShowColumnsHeader = True

    End Sub

#End Region

#Region "Properties"

    ''' <summary>
    ''' Index 1 maps to element 0 and index 2 to element 1; any other index shows a message, with
    ''' Get returning 0 and Set changing nothing.
    ''' </summary>
    Default Public Property Weight(ByVal index As Integer) As Single
        Get
            If index >= 1 And index <= 2 Then
                Return CSng(reference_weight(index - 1))
            Else
                MessageBox.Show("No weight at index " & CStr(index))
                Return 0
            End If
        End Get
        Set(value As Single)
            If index >= 1 And index <= 2 Then
                reference_weight(index - 1) = value
            Else
                MessageBox.Show("No weight at index " & CStr(index))
            End If
        End Set
    End Property

#End Region

#Region "CopyData"

    Public Overrides Sub CopyData(data_direction As DataDirection)
        If Table_Version = 1 Or Table_Version = 10 Then CopyDataVer1(data_direction)


    End Sub
    Private Sub CopyDataVer1(data_direction As DataDirection)
        Try
            ElementConverter(conv_buf, reference_weight(0), data_direction, 1)
            ' Each Single takes four bytes, so the weights are placed at positions 1 and 5.
            ElementConverter(conv_buf, reference_weight(1), data_direction, 5)
        Catch ex As Exception
            ' This table rethrows rather than showing a message, so a packing error reaches the
            ' caller of CopyData.
            Throw
        End Try


    End Sub
#End Region

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

        Return True

    End Function

    Public Overrides Sub SetRowsAndColsNum()


    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)


    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)


    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
    End Sub

End Class
