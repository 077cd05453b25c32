''' <summary>
''' Keeps 16 bytes for table command 125. When Table_Version is 1, they are exchanged with conv_buf
''' at positions 1 to 16, and a 1-based default indexer reads them.
''' </summary>
Public Class LpcVersion
    Inherits SolnoLio.cTable

    Private lpc(15) As Byte
    Public Sub New()
        m_intTableCommandID = 125
    End Sub
    Default Public ReadOnly Property Card_Index(ByVal index As Integer) As Byte
        Get
            ' Accepts 1 to 16, so Card_Index(1) reads lpc(0) and Card_Index(16) reads lpc(15); any
            ' other value shows a message box and returns 0.
            If ((index > 0) And (index < 17)) Then
                Return lpc(index - 1)
            Else
                MessageBox.Show("No lpc " & index)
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
        Dim i As Integer

        For i = 0 To 15
            ' The position is i + 1, so lpc(0) pairs with buffer position 1 and lpc(15) with
            ' position 16.
            DalnoMex.Utilities.ElementConverter(conv_buf, lpc(i), data_direction, i + 1)
        Next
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

    Public Overrides Sub ValueValidation(row_num As Integer, col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)

    End Sub

End Class
