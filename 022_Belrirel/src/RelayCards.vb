' Keeps eight relay-card bytes that CopyData exchanges with conv_buf for table version 1, one byte
' per card at positions 1 to 8, and exposes them through a 1-based indexer. The grid-related
' overrides leave the data untouched.
Imports System.Windows.Forms
Imports SolnoLio
Imports DalnoMex.Utilities
Imports DalnoMex
Public Class RelayCards
    Inherits cTable
    Dim relay_cards(7) As Byte
    Public Sub New()
        MyBase.New()
        m_intTableCommandID = 75
        _ShowColumnsHeader = True
    End Sub

    Default Public ReadOnly Property RelayCard(ByVal index As Integer) As Byte
        Get
            ' Card numbers run 1 to 8 and map to array slots 0 to 7; any other number shows a
            ' message box and returns 0.
            If index > 0 And index < 9 Then
                Return relay_cards(index - 1)
            Else
                MessageBox.Show("No relay card " & index)
                Return 0
            End If
        End Get
    End Property

    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        If Table_Version = 1 Then
            CopyDataVer1(data_direction)
        End If
    End Sub

    Private Sub CopyDataVer1(ByVal data_direction As DalnoMex.DataDirection)
        Dim index As Integer
        For index = 0 To 7
            ' Positions are fixed rather than cursor-driven: slot 0 sits at buffer position 1 and
            ' slot 7 at position 8.
            ElementConverter(conv_buf, relay_cards(index), data_direction, index + 1)
        Next
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        Return True
    End Function

    Public Overloads Overrides Sub SetRowsAndColsNum()

    End Sub

    Public Overloads Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)

    End Sub

    Public Overloads Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

    End Sub

    Public Overloads Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)

    End Sub
End Class
